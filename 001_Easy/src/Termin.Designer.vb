<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Termin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Termin))
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LstMTage = New System.Windows.Forms.ListBox()
        Me.LstMonatsnamen = New System.Windows.Forms.ListBox()
        Me.CmdWeiter = New System.Windows.Forms.Button()
        Me.CmdAbbrechen = New System.Windows.Forms.Button()
        Me.LstAbstand = New System.Windows.Forms.ListBox()
        Me.LstWieOft = New System.Windows.Forms.ListBox()
        Me.LstWochentage = New System.Windows.Forms.ListBox()
        Me.LstEinsBisVier = New System.Windows.Forms.ListBox()
        Me.LstJahr = New System.Windows.Forms.ListBox()
        Me.LstAbMonat = New System.Windows.Forms.ListBox()
        Me.LblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'rtf
        '
        Me.rtf.AccessibleName = ""
        Me.rtf.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtf.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtf.Location = New System.Drawing.Point(8, 8)
        Me.rtf.Name = "rtf"
        Me.rtf.ReadOnly = True
        Me.rtf.Size = New System.Drawing.Size(700, 500)
        Me.rtf.TabIndex = 0
        Me.rtf.Text = ""
        Me.rtf.Visible = False
        '
        'cm
        '
        Me.cm.Name = "cm"
        Me.cm.Size = New System.Drawing.Size(61, 4)
        '
        'LstMTage
        '
        Me.LstMTage.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstMTage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstMTage.FormattingEnabled = True
        Me.LstMTage.Location = New System.Drawing.Point(0, 100)
        Me.LstMTage.Name = "LstMTage"
        Me.LstMTage.Size = New System.Drawing.Size(90, 91)
        Me.LstMTage.TabIndex = 0
        Me.LstMTage.Visible = False
        '
        'LstMonatsnamen
        '
        Me.LstMonatsnamen.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstMonatsnamen.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstMonatsnamen.FormattingEnabled = True
        Me.LstMonatsnamen.Location = New System.Drawing.Point(100, 100)
        Me.LstMonatsnamen.Name = "LstMonatsnamen"
        Me.LstMonatsnamen.Size = New System.Drawing.Size(90, 91)
        Me.LstMonatsnamen.TabIndex = 1
        Me.LstMonatsnamen.Visible = False
        '
        'CmdWeiter
        '
        Me.CmdWeiter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdWeiter.Location = New System.Drawing.Point(50, 250)
        Me.CmdWeiter.Name = "CmdWeiter"
        Me.CmdWeiter.Size = New System.Drawing.Size(60, 23)
        Me.CmdWeiter.TabIndex = 5
        Me.CmdWeiter.Text = "Weiter"
        Me.CmdWeiter.UseCompatibleTextRendering = True
        Me.CmdWeiter.UseMnemonic = False
        Me.CmdWeiter.UseVisualStyleBackColor = True
        Me.CmdWeiter.Visible = False
        '
        'CmdAbbrechen
        '
        Me.CmdAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbrechen.Location = New System.Drawing.Point(150, 250)
        Me.CmdAbbrechen.Name = "CmdAbbrechen"
        Me.CmdAbbrechen.Size = New System.Drawing.Size(100, 23)
        Me.CmdAbbrechen.TabIndex = 6
        Me.CmdAbbrechen.Text = "Abbrechen"
        Me.CmdAbbrechen.UseCompatibleTextRendering = True
        Me.CmdAbbrechen.UseMnemonic = False
        Me.CmdAbbrechen.UseVisualStyleBackColor = True
        Me.CmdAbbrechen.Visible = False
        '
        'LstAbstand
        '
        Me.LstAbstand.AccessibleName = "Tagesabstand"
        Me.LstAbstand.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstAbstand.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstAbstand.FormattingEnabled = True
        Me.LstAbstand.Location = New System.Drawing.Point(190, 100)
        Me.LstAbstand.Name = "LstAbstand"
        Me.LstAbstand.Size = New System.Drawing.Size(100, 91)
        Me.LstAbstand.TabIndex = 3
        Me.LstAbstand.Visible = False
        '
        'LstWieOft
        '
        Me.LstWieOft.AccessibleName = "Wie oft eintragen"
        Me.LstWieOft.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstWieOft.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstWieOft.FormattingEnabled = True
        Me.LstWieOft.Location = New System.Drawing.Point(290, 100)
        Me.LstWieOft.Name = "LstWieOft"
        Me.LstWieOft.Size = New System.Drawing.Size(90, 91)
        Me.LstWieOft.TabIndex = 4
        Me.LstWieOft.Visible = False
        '
        'LstWochentage
        '
        Me.LstWochentage.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstWochentage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstWochentage.FormattingEnabled = True
        Me.LstWochentage.Location = New System.Drawing.Point(100, 100)
        Me.LstWochentage.Name = "LstWochentage"
        Me.LstWochentage.Size = New System.Drawing.Size(120, 91)
        Me.LstWochentage.TabIndex = 1
        Me.LstWochentage.Visible = False
        '
        'LstEinsBisVier
        '
        Me.LstEinsBisVier.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstEinsBisVier.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstEinsBisVier.FormattingEnabled = True
        Me.LstEinsBisVier.Location = New System.Drawing.Point(0, 100)
        Me.LstEinsBisVier.Name = "LstEinsBisVier"
        Me.LstEinsBisVier.Size = New System.Drawing.Size(90, 91)
        Me.LstEinsBisVier.TabIndex = 0
        Me.LstEinsBisVier.Visible = False
        '
        'LstJahr
        '
        Me.LstJahr.AccessibleName = "für"
        Me.LstJahr.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstJahr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstJahr.FormattingEnabled = True
        Me.LstJahr.Location = New System.Drawing.Point(400, 100)
        Me.LstJahr.Name = "LstJahr"
        Me.LstJahr.Size = New System.Drawing.Size(81, 91)
        Me.LstJahr.TabIndex = 2
        Me.LstJahr.Visible = False
        '
        'LstAbMonat
        '
        Me.LstAbMonat.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstAbMonat.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstAbMonat.FormattingEnabled = True
        Me.LstAbMonat.Location = New System.Drawing.Point(290, 100)
        Me.LstAbMonat.Name = "LstAbMonat"
        Me.LstAbMonat.Size = New System.Drawing.Size(90, 91)
        Me.LstAbMonat.TabIndex = 2
        Me.LstAbMonat.Visible = False
        '
        'LblStatus
        '
        Me.LblStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblStatus.Location = New System.Drawing.Point(8, 510)
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Size = New System.Drawing.Size(800, 20)
        Me.LblStatus.TabIndex = 8
        Me.LblStatus.Text = "Label1"
        Me.LblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblStatus.UseCompatibleTextRendering = True
        Me.LblStatus.UseMnemonic = False
        '
        'Termin
        '
        Me.AccessibleDescription = ""
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1012, 733)
        Me.Controls.Add(Me.LblStatus)
        Me.Controls.Add(Me.LstAbMonat)
        Me.Controls.Add(Me.LstJahr)
        Me.Controls.Add(Me.LstEinsBisVier)
        Me.Controls.Add(Me.LstWochentage)
        Me.Controls.Add(Me.LstWieOft)
        Me.Controls.Add(Me.LstAbstand)
        Me.Controls.Add(Me.CmdAbbrechen)
        Me.Controls.Add(Me.CmdWeiter)
        Me.Controls.Add(Me.LstMonatsnamen)
        Me.Controls.Add(Me.LstMTage)
        Me.Controls.Add(Me.rtf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Termin"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rtf As System.Windows.Forms.RichTextBox
    Friend WithEvents cm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LstMTage As System.Windows.Forms.ListBox
    Friend WithEvents LstMonatsnamen As System.Windows.Forms.ListBox
    Friend WithEvents CmdWeiter As System.Windows.Forms.Button
    Friend WithEvents CmdAbbrechen As System.Windows.Forms.Button
    Friend WithEvents LstAbstand As System.Windows.Forms.ListBox
    Friend WithEvents LstWieOft As System.Windows.Forms.ListBox
    Friend WithEvents LstWochentage As System.Windows.Forms.ListBox
    Friend WithEvents LstEinsBisVier As System.Windows.Forms.ListBox
    Friend WithEvents LstJahr As System.Windows.Forms.ListBox
    Friend WithEvents LstAbMonat As System.Windows.Forms.ListBox
    Friend WithEvents LblStatus As System.Windows.Forms.Label
End Class
