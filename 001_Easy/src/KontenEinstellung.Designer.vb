<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KontenEinstellung
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KontenEinstellung))
        Me.LsvKonten = New System.Windows.Forms.ListView()
        Me.RtfUsername = New System.Windows.Forms.RichTextBox()
        Me.RtfPasswort = New System.Windows.Forms.RichTextBox()
        Me.RtfVorundZuname = New System.Windows.Forms.RichTextBox()
        Me.RtfSmtp = New System.Windows.Forms.RichTextBox()
        Me.RtfSmtpPort = New System.Windows.Forms.RichTextBox()
        Me.RtfSsl = New System.Windows.Forms.RichTextBox()
        Me.RtfPop = New System.Windows.Forms.RichTextBox()
        Me.RtfPopPort = New System.Windows.Forms.RichTextBox()
        Me.CmdSpeichern = New System.Windows.Forms.Button()
        Me.CmdAbbrechen = New System.Windows.Forms.Button()
        Me.RtfEigeneMailadresse = New System.Windows.Forms.RichTextBox()
        Me.chkAufServerLassen = New System.Windows.Forms.TextBox()
        Me.chkAuthentification = New System.Windows.Forms.TextBox()
        Me.LblSmtpPort = New System.Windows.Forms.TextBox()
        Me.CmdNeuesKonto = New System.Windows.Forms.Button()
        Me.CmdPopT = New System.Windows.Forms.Button()
        Me.CmdSmtpT = New System.Windows.Forms.Button()
        Me.LblEigeneMailadr = New System.Windows.Forms.Label()
        Me.LblEigenerName = New System.Windows.Forms.Label()
        Me.LblPW = New System.Windows.Forms.Label()
        Me.LblPopNr = New System.Windows.Forms.Label()
        Me.LblPopSvr = New System.Windows.Forms.Label()
        Me.LblSmtpSvr = New System.Windows.Forms.Label()
        Me.LblSslJaNein = New System.Windows.Forms.Label()
        Me.LblUN = New System.Windows.Forms.Label()
        Me.LblVerfK = New System.Windows.Forms.Label()
        Me.LblSmtpP = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LsvKonten
        '
        Me.LsvKonten.AccessibleName = "Konten"
        Me.LsvKonten.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LsvKonten.AllowColumnReorder = True
        Me.LsvKonten.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LsvKonten.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LsvKonten.FullRowSelect = True
        Me.LsvKonten.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvKonten.HideSelection = False
        Me.LsvKonten.LabelWrap = False
        Me.LsvKonten.Location = New System.Drawing.Point(150, 8)
        Me.LsvKonten.MultiSelect = False
        Me.LsvKonten.Name = "LsvKonten"
        Me.LsvKonten.Size = New System.Drawing.Size(440, 17)
        Me.LsvKonten.TabIndex = 0
        Me.LsvKonten.UseCompatibleStateImageBehavior = False
        Me.LsvKonten.View = System.Windows.Forms.View.List
        '
        'RtfUsername
        '
        Me.RtfUsername.AccessibleName = "Username / Benutzername"
        Me.RtfUsername.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfUsername.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfUsername.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfUsername.DetectUrls = False
        Me.RtfUsername.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfUsername.Location = New System.Drawing.Point(220, 80)
        Me.RtfUsername.MaxLength = 256
        Me.RtfUsername.Multiline = False
        Me.RtfUsername.Name = "RtfUsername"
        Me.RtfUsername.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfUsername.Size = New System.Drawing.Size(200, 18)
        Me.RtfUsername.TabIndex = 2
        Me.RtfUsername.Text = ""
        '
        'RtfPasswort
        '
        Me.RtfPasswort.AccessibleName = "Passwort bzw. Kennwort"
        Me.RtfPasswort.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfPasswort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfPasswort.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfPasswort.DetectUrls = False
        Me.RtfPasswort.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfPasswort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RtfPasswort.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RtfPasswort.Location = New System.Drawing.Point(220, 100)
        Me.RtfPasswort.MaxLength = 256
        Me.RtfPasswort.Multiline = False
        Me.RtfPasswort.Name = "RtfPasswort"
        Me.RtfPasswort.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfPasswort.Size = New System.Drawing.Size(200, 18)
        Me.RtfPasswort.TabIndex = 4
        Me.RtfPasswort.Text = ""
        '
        'RtfVorundZuname
        '
        Me.RtfVorundZuname.AccessibleName = "Dein Vor- und Zuname"
        Me.RtfVorundZuname.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfVorundZuname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfVorundZuname.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfVorundZuname.DetectUrls = False
        Me.RtfVorundZuname.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfVorundZuname.Location = New System.Drawing.Point(220, 120)
        Me.RtfVorundZuname.MaxLength = 256
        Me.RtfVorundZuname.Multiline = False
        Me.RtfVorundZuname.Name = "RtfVorundZuname"
        Me.RtfVorundZuname.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfVorundZuname.Size = New System.Drawing.Size(200, 18)
        Me.RtfVorundZuname.TabIndex = 6
        Me.RtfVorundZuname.Text = ""
        '
        'RtfSmtp
        '
        Me.RtfSmtp.AccessibleName = "SMTP-Server für den Mailversand"
        Me.RtfSmtp.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfSmtp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfSmtp.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfSmtp.DetectUrls = False
        Me.RtfSmtp.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfSmtp.Location = New System.Drawing.Point(220, 140)
        Me.RtfSmtp.MaxLength = 64
        Me.RtfSmtp.Multiline = False
        Me.RtfSmtp.Name = "RtfSmtp"
        Me.RtfSmtp.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfSmtp.Size = New System.Drawing.Size(200, 18)
        Me.RtfSmtp.TabIndex = 8
        Me.RtfSmtp.Text = ""
        '
        'RtfSmtpPort
        '
        Me.RtfSmtpPort.AccessibleName = "SMTP Portnummer:"
        Me.RtfSmtpPort.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfSmtpPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfSmtpPort.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfSmtpPort.DetectUrls = False
        Me.RtfSmtpPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfSmtpPort.Location = New System.Drawing.Point(220, 160)
        Me.RtfSmtpPort.MaxLength = 3
        Me.RtfSmtpPort.Multiline = False
        Me.RtfSmtpPort.Name = "RtfSmtpPort"
        Me.RtfSmtpPort.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfSmtpPort.Size = New System.Drawing.Size(100, 18)
        Me.RtfSmtpPort.TabIndex = 10
        Me.RtfSmtpPort.Text = ""
        '
        'RtfSsl
        '
        Me.RtfSsl.AccessibleName = "Verschlüsselung (Leertaste)?"
        Me.RtfSsl.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfSsl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfSsl.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfSsl.DetectUrls = False
        Me.RtfSsl.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfSsl.Location = New System.Drawing.Point(220, 200)
        Me.RtfSsl.MaxLength = 3
        Me.RtfSsl.Multiline = False
        Me.RtfSsl.Name = "RtfSsl"
        Me.RtfSsl.ReadOnly = True
        Me.RtfSsl.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfSsl.Size = New System.Drawing.Size(120, 18)
        Me.RtfSsl.TabIndex = 13
        Me.RtfSsl.Text = "<ohne>"
        '
        'RtfPop
        '
        Me.RtfPop.AccessibleName = "Servername für Mailempfang (POP3)"
        Me.RtfPop.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfPop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfPop.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfPop.DetectUrls = False
        Me.RtfPop.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfPop.Location = New System.Drawing.Point(220, 270)
        Me.RtfPop.MaxLength = 64
        Me.RtfPop.Multiline = False
        Me.RtfPop.Name = "RtfPop"
        Me.RtfPop.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfPop.Size = New System.Drawing.Size(200, 18)
        Me.RtfPop.TabIndex = 17
        Me.RtfPop.Text = ""
        '
        'RtfPopPort
        '
        Me.RtfPopPort.AccessibleName = "Portnummer für den Mailempfang"
        Me.RtfPopPort.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfPopPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfPopPort.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfPopPort.DetectUrls = False
        Me.RtfPopPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfPopPort.Location = New System.Drawing.Point(220, 290)
        Me.RtfPopPort.MaxLength = 3
        Me.RtfPopPort.Multiline = False
        Me.RtfPopPort.Name = "RtfPopPort"
        Me.RtfPopPort.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfPopPort.Size = New System.Drawing.Size(100, 18)
        Me.RtfPopPort.TabIndex = 19
        Me.RtfPopPort.Text = ""
        '
        'CmdSpeichern
        '
        Me.CmdSpeichern.Enabled = False
        Me.CmdSpeichern.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdSpeichern.Location = New System.Drawing.Point(50, 400)
        Me.CmdSpeichern.Name = "CmdSpeichern"
        Me.CmdSpeichern.Size = New System.Drawing.Size(75, 23)
        Me.CmdSpeichern.TabIndex = 22
        Me.CmdSpeichern.Text = " Speichern"
        Me.CmdSpeichern.UseCompatibleTextRendering = True
        Me.CmdSpeichern.UseMnemonic = False
        Me.CmdSpeichern.UseVisualStyleBackColor = True
        '
        'CmdAbbrechen
        '
        Me.CmdAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbrechen.Location = New System.Drawing.Point(200, 400)
        Me.CmdAbbrechen.Name = "CmdAbbrechen"
        Me.CmdAbbrechen.Size = New System.Drawing.Size(75, 23)
        Me.CmdAbbrechen.TabIndex = 23
        Me.CmdAbbrechen.Text = " Abbrechen"
        Me.CmdAbbrechen.UseCompatibleTextRendering = True
        Me.CmdAbbrechen.UseMnemonic = False
        Me.CmdAbbrechen.UseVisualStyleBackColor = True
        '
        'RtfEigeneMailadresse
        '
        Me.RtfEigeneMailadresse.AccessibleName = "Deine Mailadresse"
        Me.RtfEigeneMailadresse.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfEigeneMailadresse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfEigeneMailadresse.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfEigeneMailadresse.DetectUrls = False
        Me.RtfEigeneMailadresse.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfEigeneMailadresse.Location = New System.Drawing.Point(220, 40)
        Me.RtfEigeneMailadresse.MaxLength = 128
        Me.RtfEigeneMailadresse.Multiline = False
        Me.RtfEigeneMailadresse.Name = "RtfEigeneMailadresse"
        Me.RtfEigeneMailadresse.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfEigeneMailadresse.Size = New System.Drawing.Size(200, 18)
        Me.RtfEigeneMailadresse.TabIndex = 2
        Me.RtfEigeneMailadresse.Text = ""
        '
        'chkAufServerLassen
        '
        Me.chkAufServerLassen.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.chkAufServerLassen.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.chkAufServerLassen.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAufServerLassen.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAufServerLassen.Location = New System.Drawing.Point(8, 310)
        Me.chkAufServerLassen.MaxLength = 50
        Me.chkAufServerLassen.Name = "chkAufServerLassen"
        Me.chkAufServerLassen.ReadOnly = True
        Me.chkAufServerLassen.ShortcutsEnabled = False
        Me.chkAufServerLassen.Size = New System.Drawing.Size(300, 17)
        Me.chkAufServerLassen.TabIndex = 21
        Me.chkAufServerLassen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkAuthentification
        '
        Me.chkAuthentification.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.chkAuthentification.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.chkAuthentification.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAuthentification.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAuthentification.Location = New System.Drawing.Point(8, 180)
        Me.chkAuthentification.MaxLength = 51
        Me.chkAuthentification.Name = "chkAuthentification"
        Me.chkAuthentification.ReadOnly = True
        Me.chkAuthentification.ShortcutsEnabled = False
        Me.chkAuthentification.Size = New System.Drawing.Size(300, 17)
        Me.chkAuthentification.TabIndex = 11
        Me.chkAuthentification.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LblSmtpPort
        '
        Me.LblSmtpPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblSmtpPort.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblSmtpPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSmtpPort.Location = New System.Drawing.Point(0, 160)
        Me.LblSmtpPort.MaxLength = 80
        Me.LblSmtpPort.Name = "LblSmtpPort"
        Me.LblSmtpPort.ReadOnly = True
        Me.LblSmtpPort.ShortcutsEnabled = False
        Me.LblSmtpPort.Size = New System.Drawing.Size(200, 24)
        Me.LblSmtpPort.TabIndex = 31
        Me.LblSmtpPort.TabStop = False
        Me.LblSmtpPort.Text = "SMTP Portnummer:"
        Me.LblSmtpPort.Visible = False
        '
        'CmdNeuesKonto
        '
        Me.CmdNeuesKonto.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdNeuesKonto.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdNeuesKonto.Location = New System.Drawing.Point(8, 28)
        Me.CmdNeuesKonto.Name = "CmdNeuesKonto"
        Me.CmdNeuesKonto.Size = New System.Drawing.Size(200, 17)
        Me.CmdNeuesKonto.TabIndex = 1
        Me.CmdNeuesKonto.Text = "Neues Konto anlegen ..."
        Me.CmdNeuesKonto.UseCompatibleTextRendering = True
        Me.CmdNeuesKonto.UseMnemonic = False
        Me.CmdNeuesKonto.UseVisualStyleBackColor = True
        '
        'CmdPopT
        '
        Me.CmdPopT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdPopT.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPopT.Location = New System.Drawing.Point(8, 330)
        Me.CmdPopT.Name = "CmdPopT"
        Me.CmdPopT.Size = New System.Drawing.Size(300, 17)
        Me.CmdPopT.TabIndex = 21
        Me.CmdPopT.Text = "Einstellungen für den Mailempfang testen..."
        Me.CmdPopT.UseCompatibleTextRendering = True
        Me.CmdPopT.UseMnemonic = False
        Me.CmdPopT.UseVisualStyleBackColor = True
        '
        'CmdSmtpT
        '
        Me.CmdSmtpT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdSmtpT.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSmtpT.Location = New System.Drawing.Point(8, 220)
        Me.CmdSmtpT.Name = "CmdSmtpT"
        Me.CmdSmtpT.Size = New System.Drawing.Size(400, 17)
        Me.CmdSmtpT.TabIndex = 14
        Me.CmdSmtpT.Text = "Einstellungen für den Mailversand testen..."
        Me.CmdSmtpT.UseCompatibleTextRendering = True
        Me.CmdSmtpT.UseMnemonic = False
        Me.CmdSmtpT.UseVisualStyleBackColor = True
        '
        'LblEigeneMailadr
        '
        Me.LblEigeneMailadr.AutoSize = True
        Me.LblEigeneMailadr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblEigeneMailadr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblEigeneMailadr.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblEigeneMailadr.Location = New System.Drawing.Point(8, 40)
        Me.LblEigeneMailadr.Name = "LblEigeneMailadr"
        Me.LblEigeneMailadr.Size = New System.Drawing.Size(183, 24)
        Me.LblEigeneMailadr.TabIndex = 35
        Me.LblEigeneMailadr.Text = "Deine eigene Mailadresse:"
        Me.LblEigeneMailadr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblEigeneMailadr.UseCompatibleTextRendering = True
        Me.LblEigeneMailadr.UseMnemonic = False
        '
        'LblEigenerName
        '
        Me.LblEigenerName.AutoSize = True
        Me.LblEigenerName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblEigenerName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblEigenerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblEigenerName.Location = New System.Drawing.Point(8, 120)
        Me.LblEigenerName.Name = "LblEigenerName"
        Me.LblEigenerName.Size = New System.Drawing.Size(162, 24)
        Me.LblEigenerName.TabIndex = 36
        Me.LblEigenerName.Text = "Dein Vor- und Zuname:"
        Me.LblEigenerName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblEigenerName.UseCompatibleTextRendering = True
        Me.LblEigenerName.UseMnemonic = False
        '
        'LblPW
        '
        Me.LblPW.AutoSize = True
        Me.LblPW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblPW.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblPW.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPW.Location = New System.Drawing.Point(8, 100)
        Me.LblPW.Name = "LblPW"
        Me.LblPW.Size = New System.Drawing.Size(144, 24)
        Me.LblPW.TabIndex = 37
        Me.LblPW.Text = "Passwort/Kennwort:"
        Me.LblPW.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblPW.UseCompatibleTextRendering = True
        Me.LblPW.UseMnemonic = False
        '
        'LblPopNr
        '
        Me.LblPopNr.AutoSize = True
        Me.LblPopNr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblPopNr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblPopNr.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPopNr.Location = New System.Drawing.Point(8, 290)
        Me.LblPopNr.Name = "LblPopNr"
        Me.LblPopNr.Size = New System.Drawing.Size(172, 24)
        Me.LblPopNr.TabIndex = 38
        Me.LblPopNr.Text = "Pop3/Imap Portnummer:"
        Me.LblPopNr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblPopNr.UseCompatibleTextRendering = True
        Me.LblPopNr.UseMnemonic = False
        '
        'LblPopSvr
        '
        Me.LblPopSvr.AutoSize = True
        Me.LblPopSvr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblPopSvr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblPopSvr.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPopSvr.Location = New System.Drawing.Point(8, 270)
        Me.LblPopSvr.Name = "LblPopSvr"
        Me.LblPopSvr.Size = New System.Drawing.Size(216, 24)
        Me.LblPopSvr.TabIndex = 39
        Me.LblPopSvr.Text = "Pop3/Imap Server für Empfang:"
        Me.LblPopSvr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblPopSvr.UseCompatibleTextRendering = True
        Me.LblPopSvr.UseMnemonic = False
        '
        'LblSmtpSvr
        '
        Me.LblSmtpSvr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblSmtpSvr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblSmtpSvr.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSmtpSvr.Location = New System.Drawing.Point(8, 140)
        Me.LblSmtpSvr.Name = "LblSmtpSvr"
        Me.LblSmtpSvr.Size = New System.Drawing.Size(200, 17)
        Me.LblSmtpSvr.TabIndex = 40
        Me.LblSmtpSvr.Text = "Smtp-Server für Versand:"
        Me.LblSmtpSvr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblSmtpSvr.UseCompatibleTextRendering = True
        Me.LblSmtpSvr.UseMnemonic = False
        '
        'LblSslJaNein
        '
        Me.LblSslJaNein.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblSslJaNein.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblSslJaNein.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSslJaNein.Location = New System.Drawing.Point(8, 200)
        Me.LblSslJaNein.Name = "LblSslJaNein"
        Me.LblSslJaNein.Size = New System.Drawing.Size(210, 17)
        Me.LblSslJaNein.TabIndex = 41
        Me.LblSslJaNein.Text = "Verschlüsselung (Leertaste):"
        Me.LblSslJaNein.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblSslJaNein.UseCompatibleTextRendering = True
        Me.LblSslJaNein.UseMnemonic = False
        '
        'LblUN
        '
        Me.LblUN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblUN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblUN.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUN.Location = New System.Drawing.Point(8, 80)
        Me.LblUN.Name = "LblUN"
        Me.LblUN.Size = New System.Drawing.Size(200, 17)
        Me.LblUN.TabIndex = 42
        Me.LblUN.Text = "Username/Benutzername:"
        Me.LblUN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblUN.UseCompatibleTextRendering = True
        Me.LblUN.UseMnemonic = False
        '
        'LblVerfK
        '
        Me.LblVerfK.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblVerfK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblVerfK.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblVerfK.Location = New System.Drawing.Point(8, 8)
        Me.LblVerfK.Name = "LblVerfK"
        Me.LblVerfK.Size = New System.Drawing.Size(130, 17)
        Me.LblVerfK.TabIndex = 43
        Me.LblVerfK.Text = "Verfügbare Konten:"
        Me.LblVerfK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblVerfK.UseCompatibleTextRendering = True
        Me.LblVerfK.UseMnemonic = False
        '
        'LblSmtpP
        '
        Me.LblSmtpP.AutoSize = True
        Me.LblSmtpP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblSmtpP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblSmtpP.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSmtpP.Location = New System.Drawing.Point(0, 160)
        Me.LblSmtpP.Name = "LblSmtpP"
        Me.LblSmtpP.Size = New System.Drawing.Size(143, 20)
        Me.LblSmtpP.TabIndex = 44
        Me.LblSmtpP.Text = "SMTP Portnummer:"
        Me.LblSmtpP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblSmtpP.UseMnemonic = False
        '
        'KontenEinstellung
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1012, 661)
        Me.Controls.Add(Me.LblSmtpP)
        Me.Controls.Add(Me.LblVerfK)
        Me.Controls.Add(Me.LblUN)
        Me.Controls.Add(Me.LblSslJaNein)
        Me.Controls.Add(Me.LblSmtpSvr)
        Me.Controls.Add(Me.LblPopSvr)
        Me.Controls.Add(Me.LblPopNr)
        Me.Controls.Add(Me.LblPW)
        Me.Controls.Add(Me.LblEigenerName)
        Me.Controls.Add(Me.LblEigeneMailadr)
        Me.Controls.Add(Me.CmdSmtpT)
        Me.Controls.Add(Me.CmdPopT)
        Me.Controls.Add(Me.CmdNeuesKonto)
        Me.Controls.Add(Me.LblSmtpPort)
        Me.Controls.Add(Me.chkAuthentification)
        Me.Controls.Add(Me.chkAufServerLassen)
        Me.Controls.Add(Me.RtfEigeneMailadresse)
        Me.Controls.Add(Me.CmdAbbrechen)
        Me.Controls.Add(Me.CmdSpeichern)
        Me.Controls.Add(Me.RtfPopPort)
        Me.Controls.Add(Me.RtfPop)
        Me.Controls.Add(Me.RtfSsl)
        Me.Controls.Add(Me.RtfSmtpPort)
        Me.Controls.Add(Me.RtfSmtp)
        Me.Controls.Add(Me.RtfVorundZuname)
        Me.Controls.Add(Me.RtfPasswort)
        Me.Controls.Add(Me.RtfUsername)
        Me.Controls.Add(Me.LsvKonten)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "KontenEinstellung"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LsvKonten As ListView
    Friend WithEvents RtfUsername As RichTextBox
    Friend WithEvents RtfPasswort As RichTextBox
    Friend WithEvents RtfVorundZuname As RichTextBox
    Friend WithEvents RtfSmtp As RichTextBox
    Friend WithEvents RtfSmtpPort As RichTextBox
    Friend WithEvents RtfSsl As RichTextBox
    Friend WithEvents RtfPop As RichTextBox
    Friend WithEvents RtfPopPort As RichTextBox
    Friend WithEvents CmdSpeichern As Button
    Friend WithEvents CmdAbbrechen As Button
    Friend WithEvents RtfEigeneMailadresse As RichTextBox
    Friend WithEvents chkAufServerLassen As TextBox
    Friend WithEvents chkAuthentification As TextBox
    Friend WithEvents LblSmtpPort As TextBox
    Friend WithEvents CmdNeuesKonto As Button
    Friend WithEvents CmdPopT As Button
    Friend WithEvents CmdSmtpT As Button
    Friend WithEvents LblEigeneMailadr As Label
    Friend WithEvents LblEigenerName As Label
    Friend WithEvents LblPW As Label
    Friend WithEvents LblPopNr As Label
    Friend WithEvents LblPopSvr As Label
    Friend WithEvents LblSmtpSvr As Label
    Friend WithEvents LblSslJaNein As Label
    Friend WithEvents LblUN As Label
    Friend WithEvents LblVerfK As Label
    Friend WithEvents LblSmtpP As Label
End Class
