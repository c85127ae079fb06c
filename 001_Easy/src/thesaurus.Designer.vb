<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class thesaurus
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Lst = New System.Windows.Forms.ListBox()
        Me.Cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'Lst
        '
        Me.Lst.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Lst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Lst.FormattingEnabled = True
        Me.Lst.Location = New System.Drawing.Point(0, 50)
        Me.Lst.Name = "Lst"
        Me.Lst.Size = New System.Drawing.Size(200, 299)
        Me.Lst.TabIndex = 0
        '
        'Cm
        '
        Me.Cm.Name = "Cm"
        Me.Cm.Size = New System.Drawing.Size(61, 4)
        '
        'thesaurus
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 500)
        Me.Controls.Add(Me.Lst)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "thesaurus"
        Me.Text = "thesaurus - Liste der gefundenen Synonyme"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Lst As System.Windows.Forms.ListBox
    Friend WithEvents Cm As System.Windows.Forms.ContextMenuStrip
End Class
