<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ewigeTermineBearbeiten
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'rtf
        '
        Me.rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtf.DetectUrls = False
        Me.rtf.Location = New System.Drawing.Point(0, 0)
        Me.rtf.Name = "rtf"
        Me.rtf.Size = New System.Drawing.Size(400, 400)
        Me.rtf.TabIndex = 0
        Me.rtf.Text = ""
        '
        'cm
        '
        Me.cm.Name = "cm"
        Me.cm.Size = New System.Drawing.Size(181, 26)
        '
        'ewigeTermineBearbeiten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.rtf)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ewigeTermineBearbeiten"
        Me.Text = "ewigeTermineBearbeiten"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtf As RichTextBox
    Friend WithEvents cm As ContextMenuStrip
End Class
