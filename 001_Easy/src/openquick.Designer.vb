<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class openquick
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.lblHilfe = New System.Windows.Forms.Label()
        Me.LblDateiname = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'rtf
        '
        Me.rtf.AccessibleName = "Dateiname"
        Me.rtf.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtf.DetectUrls = False
        Me.rtf.Location = New System.Drawing.Point(8, 100)
        Me.rtf.MaxLength = 1024
        Me.rtf.Multiline = False
        Me.rtf.Name = "rtf"
        Me.rtf.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtf.Size = New System.Drawing.Size(600, 20)
        Me.rtf.TabIndex = 0
        Me.rtf.Text = ""
        Me.rtf.Visible = False
        '
        'lblHilfe
        '
        Me.lblHilfe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblHilfe.Location = New System.Drawing.Point(20, 200)
        Me.lblHilfe.Name = "lblHilfe"
        Me.lblHilfe.Size = New System.Drawing.Size(300, 50)
        Me.lblHilfe.TabIndex = 1
        Me.lblHilfe.Text = "Label1"
        Me.lblHilfe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblHilfe.UseCompatibleTextRendering = True
        Me.lblHilfe.UseMnemonic = False
        Me.lblHilfe.Visible = False
        '
        'LblDateiname
        '
        Me.LblDateiname.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblDateiname.Location = New System.Drawing.Point(8, 50)
        Me.LblDateiname.Name = "LblDateiname"
        Me.LblDateiname.Size = New System.Drawing.Size(63, 15)
        Me.LblDateiname.TabIndex = 2
        Me.LblDateiname.Text = "Dateiname:"
        Me.LblDateiname.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblDateiname.UseCompatibleTextRendering = True
        Me.LblDateiname.UseMnemonic = False
        '
        'openquick
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(650, 261)
        Me.Controls.Add(Me.LblDateiname)
        Me.Controls.Add(Me.lblHilfe)
        Me.Controls.Add(Me.rtf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "openquick"
        Me.Text = "Schnellzugriff"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rtf As RichTextBox
    Friend WithEvents lblHilfe As Label
    Friend WithEvents LblDateiname As Label
End Class
