<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QDialog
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
        Me.RtfInhalt = New System.Windows.Forms.RichTextBox()
        Me.RtfName = New System.Windows.Forms.RichTextBox()
        Me.RtfDK = New System.Windows.Forms.RichTextBox()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.RtfProzent = New System.Windows.Forms.RichTextBox()
        Me.LblInh = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'RtfInhalt
        '
        Me.RtfInhalt.AccessibleName = "Inhalt"
        Me.RtfInhalt.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfInhalt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RtfInhalt.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfInhalt.DetectUrls = False
        Me.RtfInhalt.Location = New System.Drawing.Point(120, 10)
        Me.RtfInhalt.Multiline = False
        Me.RtfInhalt.Name = "RtfInhalt"
        Me.RtfInhalt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfInhalt.Size = New System.Drawing.Size(600, 13)
        Me.RtfInhalt.TabIndex = 0
        Me.RtfInhalt.Text = ""
        Me.RtfInhalt.Visible = False
        '
        'RtfName
        '
        Me.RtfName.AccessibleName = "Name"
        Me.RtfName.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RtfName.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfName.DetectUrls = False
        Me.RtfName.Location = New System.Drawing.Point(120, 50)
        Me.RtfName.Multiline = False
        Me.RtfName.Name = "RtfName"
        Me.RtfName.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfName.Size = New System.Drawing.Size(300, 13)
        Me.RtfName.TabIndex = 1
        Me.RtfName.Text = ""
        Me.RtfName.Visible = False
        '
        'RtfDK
        '
        Me.RtfDK.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfDK.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RtfDK.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfDK.DetectUrls = False
        Me.RtfDK.Location = New System.Drawing.Point(10, 100)
        Me.RtfDK.Multiline = False
        Me.RtfDK.Name = "RtfDK"
        Me.RtfDK.ReadOnly = True
        Me.RtfDK.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfDK.ShortcutsEnabled = False
        Me.RtfDK.Size = New System.Drawing.Size(300, 20)
        Me.RtfDK.TabIndex = 2
        Me.RtfDK.Text = ""
        Me.RtfDK.Visible = False
        '
        'CmdOK
        '
        Me.CmdOK.AccessibleName = "OK"
        Me.CmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOK.Location = New System.Drawing.Point(50, 300)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(75, 23)
        Me.CmdOK.TabIndex = 3
        Me.CmdOK.Text = "OK"
        Me.CmdOK.UseCompatibleTextRendering = True
        Me.CmdOK.UseMnemonic = False
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAbbrechen.Location = New System.Drawing.Point(200, 300)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(75, 23)
        Me.cmdAbbrechen.TabIndex = 4
        Me.cmdAbbrechen.Text = "Abbrechen"
        Me.cmdAbbrechen.UseCompatibleTextRendering = True
        Me.cmdAbbrechen.UseMnemonic = False
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'RtfProzent
        '
        Me.RtfProzent.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfProzent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RtfProzent.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfProzent.DetectUrls = False
        Me.RtfProzent.Location = New System.Drawing.Point(10, 130)
        Me.RtfProzent.MaxLength = 300
        Me.RtfProzent.Multiline = False
        Me.RtfProzent.Name = "RtfProzent"
        Me.RtfProzent.ReadOnly = True
        Me.RtfProzent.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfProzent.ShortcutsEnabled = False
        Me.RtfProzent.Size = New System.Drawing.Size(300, 20)
        Me.RtfProzent.TabIndex = 3
        Me.RtfProzent.Text = ""
        Me.RtfProzent.Visible = False
        '
        'LblInh
        '
        Me.LblInh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblInh.Location = New System.Drawing.Point(10, 10)
        Me.LblInh.Name = "LblInh"
        Me.LblInh.Size = New System.Drawing.Size(100, 23)
        Me.LblInh.TabIndex = 7
        Me.LblInh.Text = "Inhalt:"
        Me.LblInh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblInh.UseCompatibleTextRendering = True
        Me.LblInh.UseMnemonic = False
        '
        'lblName
        '
        Me.lblName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblName.Location = New System.Drawing.Point(10, 50)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(100, 20)
        Me.lblName.TabIndex = 8
        Me.lblName.Text = "Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblName.UseCompatibleTextRendering = True
        Me.lblName.UseMnemonic = False
        '
        'QDialog
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.LblInh)
        Me.Controls.Add(Me.RtfProzent)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.RtfDK)
        Me.Controls.Add(Me.RtfName)
        Me.Controls.Add(Me.RtfInhalt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "QDialog"
        Me.Text = "QuickStart"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RtfInhalt As RichTextBox
    Friend WithEvents RtfName As RichTextBox
    Friend WithEvents RtfDK As RichTextBox
    Friend WithEvents CmdOK As Button
    Friend WithEvents cmdAbbrechen As Button
    Friend WithEvents RtfProzent As RichTextBox
    Friend WithEvents LblInh As Label
    Friend WithEvents lblName As Label
End Class
