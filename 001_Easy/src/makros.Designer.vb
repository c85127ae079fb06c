<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class makros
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
        Me.Txt = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Txt
        '
        Me.Txt.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Txt.Location = New System.Drawing.Point(0, 0)
        Me.Txt.MaxLength = 64
        Me.Txt.Name = "Txt"
        Me.Txt.Size = New System.Drawing.Size(100, 13)
        Me.Txt.TabIndex = 0
        Me.Txt.Text = "Makro Tastaturcode"
        '
        'makros
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me.Txt)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "makros"
        Me.Text = "Makros"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Txt As TextBox
End Class
