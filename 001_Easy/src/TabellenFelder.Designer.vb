<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TabellenFelder
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabellenFelder))
        Me.LstAlle = New System.Windows.Forms.ListBox()
        Me.LstGewählt = New System.Windows.Forms.ListBox()
        Me.LblVerfügbar = New System.Windows.Forms.Label()
        Me.LblGewählt = New System.Windows.Forms.Label()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.cmdAbbruch = New System.Windows.Forms.Button()
        Me.LblName = New System.Windows.Forms.Label()
        Me.RtfName = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'LstAlle
        '
        Me.LstAlle.AccessibleName = "Verfügbare Feldnamen. Auswahl mit Leertaste"
        Me.LstAlle.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstAlle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstAlle.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstAlle.FormattingEnabled = True
        Me.LstAlle.Location = New System.Drawing.Point(8, 51)
        Me.LstAlle.Name = "LstAlle"
        Me.LstAlle.Size = New System.Drawing.Size(150, 325)
        Me.LstAlle.Sorted = True
        Me.LstAlle.TabIndex = 0
        Me.LstAlle.Visible = False
        '
        'LstGewählt
        '
        Me.LstGewählt.AccessibleName = "Gewählte Felder. Auswahl mit Leertaste. Reihenfolge mit Plus und Minus"
        Me.LstGewählt.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstGewählt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstGewählt.FormattingEnabled = True
        Me.LstGewählt.Location = New System.Drawing.Point(200, 51)
        Me.LstGewählt.Name = "LstGewählt"
        Me.LstGewählt.Size = New System.Drawing.Size(150, 325)
        Me.LstGewählt.TabIndex = 1
        Me.LstGewählt.Visible = False
        '
        'LblVerfügbar
        '
        Me.LblVerfügbar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblVerfügbar.Location = New System.Drawing.Point(8, 8)
        Me.LblVerfügbar.Name = "LblVerfügbar"
        Me.LblVerfügbar.Size = New System.Drawing.Size(150, 50)
        Me.LblVerfügbar.TabIndex = 2
        Me.LblVerfügbar.Text = " "
        Me.LblVerfügbar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblVerfügbar.UseCompatibleTextRendering = True
        Me.LblVerfügbar.UseMnemonic = False
        Me.LblVerfügbar.Visible = False
        '
        'LblGewählt
        '
        Me.LblGewählt.AccessibleName = ""
        Me.LblGewählt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblGewählt.Location = New System.Drawing.Point(200, 0)
        Me.LblGewählt.Name = "LblGewählt"
        Me.LblGewählt.Size = New System.Drawing.Size(180, 50)
        Me.LblGewählt.TabIndex = 3
        Me.LblGewählt.Text = " "
        Me.LblGewählt.UseCompatibleTextRendering = True
        Me.LblGewählt.UseMnemonic = False
        Me.LblGewählt.Visible = False
        '
        'CmdOk
        '
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.Enabled = False
        Me.CmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOk.Location = New System.Drawing.Point(100, 450)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(75, 20)
        Me.CmdOk.TabIndex = 4
        Me.CmdOk.Text = " OK"
        Me.CmdOk.UseCompatibleTextRendering = True
        Me.CmdOk.UseMnemonic = False
        Me.CmdOk.UseVisualStyleBackColor = True
        Me.CmdOk.Visible = False
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAbbruch.Location = New System.Drawing.Point(200, 450)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.Size = New System.Drawing.Size(100, 20)
        Me.cmdAbbruch.TabIndex = 5
        Me.cmdAbbruch.Text = " Abbrechen"
        Me.cmdAbbruch.UseCompatibleTextRendering = True
        Me.cmdAbbruch.UseMnemonic = False
        Me.cmdAbbruch.UseVisualStyleBackColor = True
        Me.cmdAbbruch.Visible = False
        '
        'LblName
        '
        Me.LblName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblName.Location = New System.Drawing.Point(10, 400)
        Me.LblName.Name = "LblName"
        Me.LblName.Size = New System.Drawing.Size(67, 13)
        Me.LblName.TabIndex = 6
        Me.LblName.Text = "Listenname?"
        Me.LblName.UseCompatibleTextRendering = True
        Me.LblName.UseMnemonic = False
        '
        'RtfName
        '
        Me.RtfName.AccessibleName = "Listenname?"
        Me.RtfName.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RtfName.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfName.DetectUrls = False
        Me.RtfName.Location = New System.Drawing.Point(80, 400)
        Me.RtfName.MaxLength = 64
        Me.RtfName.Multiline = False
        Me.RtfName.Name = "RtfName"
        Me.RtfName.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfName.Size = New System.Drawing.Size(300, 13)
        Me.RtfName.TabIndex = 4
        Me.RtfName.Text = ""
        '
        'TabellenFelder
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(492, 473)
        Me.Controls.Add(Me.RtfName)
        Me.Controls.Add(Me.LblName)
        Me.Controls.Add(Me.cmdAbbruch)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.LblGewählt)
        Me.Controls.Add(Me.LblVerfügbar)
        Me.Controls.Add(Me.LstGewählt)
        Me.Controls.Add(Me.LstAlle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "TabellenFelder"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LstAlle As ListBox
    Friend WithEvents LstGewählt As ListBox
    Friend WithEvents LblVerfügbar As Label
    Friend WithEvents LblGewählt As Label
    Friend WithEvents CmdOk As Button
    Friend WithEvents cmdAbbruch As Button
    Friend WithEvents LblName As Label
    Friend WithEvents RtfName As RichTextBox
End Class
