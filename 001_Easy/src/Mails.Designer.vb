Partial Class mails
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mails))
        Me.RtfHeader = New System.Windows.Forms.RichTextBox()
        Me.RtfBody = New System.Windows.Forms.RichTextBox()
        Me.LstAnlagen = New System.Windows.Forms.ListBox()
        Me.Cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LstKonten = New System.Windows.Forms.ListBox()
        Me.LsvMails = New System.Windows.Forms.ListView()
        Me.ColVon = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColBetreff = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColAn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColDatum = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.CmBody = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmMailListe = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TimerWarten = New System.Windows.Forms.Timer(Me.components)
        Me.RtfAn = New System.Windows.Forms.RichTextBox()
        Me.RtfCc = New System.Windows.Forms.RichTextBox()
        Me.RtfBcc = New System.Windows.Forms.RichTextBox()
        Me.RtfBetreff = New System.Windows.Forms.RichTextBox()
        Me.LblProgress = New System.Windows.Forms.Label()
        Me.LSVShadow = New System.Windows.Forms.ListView()
        Me.CmAnlagen = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMBBearbeiten = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LstWichtig = New System.Windows.Forms.ListBox()
        Me.ChkLesBestätigung = New System.Windows.Forms.CheckBox()
        Me.Lsv = New System.Windows.Forms.ListView()
        Me.LsvThemen = New System.Windows.Forms.ListView()
        Me.LblHilfe = New System.Windows.Forms.Label()
        Me.CmHtml = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmBlock = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lsvOrdner = New System.Windows.Forms.ListView()
        Me.LblAnlagen = New System.Windows.Forms.Label()
        Me.BWNotify = New System.ComponentModel.BackgroundWorker()
        Me.TimernachEDK = New System.Windows.Forms.Timer(Me.components)
        Me.TimerInDieMail = New System.Windows.Forms.Timer(Me.components)
        Me.TxtAn = New System.Windows.Forms.TextBox()
        Me.TxtBcc = New System.Windows.Forms.TextBox()
        Me.TxtBetreff = New System.Windows.Forms.TextBox()
        Me.TxtCc = New System.Windows.Forms.TextBox()
        Me.TimerBreak = New System.Windows.Forms.Timer(Me.components)
        Me.tv = New System.Windows.Forms.TreeView()
        Me.LstImap = New System.Windows.Forms.ListBox()
        Me.CmTv = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TxtStatus = New System.Windows.Forms.TextBox()
        Me.TimerOnline = New System.Windows.Forms.Timer(Me.components)
        Me.timerImapStatus = New System.Windows.Forms.Timer(Me.components)
        Me.TimerImapMailVerschieben = New System.Windows.Forms.Timer(Me.components)
        Me.CmImapLst = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LabelVorRichEditNötig = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'RtfHeader
        '
        Me.RtfHeader.AccessibleName = ""
        Me.RtfHeader.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RtfHeader.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfHeader.DetectUrls = False
        Me.RtfHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfHeader.Location = New System.Drawing.Point(10, 280)
        Me.RtfHeader.MaxLength = 10000
        Me.RtfHeader.Name = "RtfHeader"
        Me.RtfHeader.ReadOnly = True
        Me.RtfHeader.Size = New System.Drawing.Size(600, 400)
        Me.RtfHeader.TabIndex = 2
        Me.RtfHeader.Text = ""
        Me.RtfHeader.Visible = False
        '
        'RtfBody
        '
        Me.RtfBody.AccessibleName = "MailBody"
        Me.RtfBody.AutoWordSelection = True
        Me.RtfBody.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfBody.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfBody.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfBody.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RtfBody.Location = New System.Drawing.Point(8, 280)
        Me.RtfBody.Name = "RtfBody"
        Me.RtfBody.RightMargin = 800
        Me.RtfBody.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RtfBody.Size = New System.Drawing.Size(1024, 360)
        Me.RtfBody.TabIndex = 4
        Me.RtfBody.Text = ""
        Me.RtfBody.Visible = False
        '
        'LstAnlagen
        '
        Me.LstAnlagen.AccessibleName = "Anlagen"
        Me.LstAnlagen.BackColor = System.Drawing.SystemColors.Window
        Me.LstAnlagen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstAnlagen.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstAnlagen.FormattingEnabled = True
        Me.LstAnlagen.ItemHeight = 18
        Me.LstAnlagen.Location = New System.Drawing.Point(90, 240)
        Me.LstAnlagen.Name = "LstAnlagen"
        Me.LstAnlagen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstAnlagen.Size = New System.Drawing.Size(500, 20)
        Me.LstAnlagen.TabIndex = 3
        Me.LstAnlagen.Visible = False
        '
        'Cm
        '
        Me.Cm.Name = "Cm"
        Me.Cm.Size = New System.Drawing.Size(61, 4)
        '
        'LstKonten
        '
        Me.LstKonten.AccessibleName = "Kontenwahl"
        Me.LstKonten.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstKonten.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstKonten.FormattingEnabled = True
        Me.LstKonten.ItemHeight = 18
        Me.LstKonten.Location = New System.Drawing.Point(8, 0)
        Me.LstKonten.Name = "LstKonten"
        Me.LstKonten.Size = New System.Drawing.Size(400, 54)
        Me.LstKonten.TabIndex = 7
        Me.LstKonten.Visible = False
        '
        'LsvMails
        '
        Me.LsvMails.AllowColumnReorder = True
        Me.LsvMails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LsvMails.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColVon, Me.ColBetreff, Me.ColAn, Me.ColDatum})
        Me.LsvMails.FullRowSelect = True
        Me.LsvMails.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvMails.HideSelection = False
        Me.LsvMails.Location = New System.Drawing.Point(8, 8)
        Me.LsvMails.MultiSelect = False
        Me.LsvMails.Name = "LsvMails"
        Me.LsvMails.Size = New System.Drawing.Size(600, 180)
        Me.LsvMails.TabIndex = 6
        Me.LsvMails.UseCompatibleStateImageBehavior = False
        Me.LsvMails.View = System.Windows.Forms.View.Details
        Me.LsvMails.Visible = False
        '
        'ColVon
        '
        Me.ColVon.Text = "Von"
        Me.ColVon.Width = 100
        '
        'ColBetreff
        '
        Me.ColBetreff.Text = "Betreff"
        Me.ColBetreff.Width = 150
        '
        'ColAn
        '
        Me.ColAn.Text = "an / Anl."
        Me.ColAn.Width = 80
        '
        'ColDatum
        '
        Me.ColDatum.Text = "Datum"
        Me.ColDatum.Width = 100
        '
        'WebBrowser1
        '
        Me.WebBrowser1.ContextMenuStrip = Me.CmBody
        Me.WebBrowser1.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser1.Location = New System.Drawing.Point(8, 260)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.Size = New System.Drawing.Size(500, 400)
        Me.WebBrowser1.TabIndex = 3
        Me.WebBrowser1.Visible = False
        '
        'CmBody
        '
        Me.CmBody.Name = "CmBody"
        Me.CmBody.Size = New System.Drawing.Size(61, 4)
        '
        'CmMailListe
        '
        Me.CmMailListe.Name = "CmMailListe"
        Me.CmMailListe.Size = New System.Drawing.Size(61, 4)
        '
        'TimerWarten
        '
        Me.TimerWarten.Interval = 60000
        '
        'RtfAn
        '
        Me.RtfAn.AccessibleName = "An"
        Me.RtfAn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfAn.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfAn.DetectUrls = False
        Me.RtfAn.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfAn.Location = New System.Drawing.Point(80, 60)
        Me.RtfAn.MaxLength = 16000
        Me.RtfAn.Name = "RtfAn"
        Me.RtfAn.RightMargin = 800
        Me.RtfAn.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfAn.Size = New System.Drawing.Size(940, 18)
        Me.RtfAn.TabIndex = 0
        Me.RtfAn.Text = ""
        Me.RtfAn.Visible = False
        '
        'RtfCc
        '
        Me.RtfCc.AccessibleName = "CC"
        Me.RtfCc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfCc.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfCc.DetectUrls = False
        Me.RtfCc.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfCc.Location = New System.Drawing.Point(80, 80)
        Me.RtfCc.MaxLength = 16000
        Me.RtfCc.Name = "RtfCc"
        Me.RtfCc.RightMargin = 800
        Me.RtfCc.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfCc.Size = New System.Drawing.Size(940, 18)
        Me.RtfCc.TabIndex = 1
        Me.RtfCc.Text = ""
        Me.RtfCc.Visible = False
        '
        'RtfBcc
        '
        Me.RtfBcc.AccessibleName = "BCC"
        Me.RtfBcc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfBcc.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfBcc.DetectUrls = False
        Me.RtfBcc.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfBcc.Location = New System.Drawing.Point(80, 100)
        Me.RtfBcc.MaxLength = 16000
        Me.RtfBcc.Name = "RtfBcc"
        Me.RtfBcc.RightMargin = 800
        Me.RtfBcc.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfBcc.Size = New System.Drawing.Size(940, 18)
        Me.RtfBcc.TabIndex = 2
        Me.RtfBcc.Text = ""
        Me.RtfBcc.Visible = False
        '
        'RtfBetreff
        '
        Me.RtfBetreff.AccessibleName = ""
        Me.RtfBetreff.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtfBetreff.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfBetreff.DetectUrls = False
        Me.RtfBetreff.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfBetreff.Location = New System.Drawing.Point(80, 140)
        Me.RtfBetreff.MaxLength = 500
        Me.RtfBetreff.Multiline = False
        Me.RtfBetreff.Name = "RtfBetreff"
        Me.RtfBetreff.RightMargin = 800
        Me.RtfBetreff.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Horizontal
        Me.RtfBetreff.Size = New System.Drawing.Size(940, 18)
        Me.RtfBetreff.TabIndex = 3
        Me.RtfBetreff.Text = ""
        Me.RtfBetreff.Visible = False
        '
        'LblProgress
        '
        Me.LblProgress.AutoSize = True
        Me.LblProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblProgress.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblProgress.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblProgress.Location = New System.Drawing.Point(20, 50)
        Me.LblProgress.Name = "LblProgress"
        Me.LblProgress.Size = New System.Drawing.Size(79, 15)
        Me.LblProgress.TabIndex = 18
        Me.LblProgress.Text = "Moment bitte..."
        Me.LblProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblProgress.UseMnemonic = False
        Me.LblProgress.Visible = False
        '
        'LSVShadow
        '
        Me.LSVShadow.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LSVShadow.HideSelection = False
        Me.LSVShadow.Location = New System.Drawing.Point(8, 88)
        Me.LSVShadow.MultiSelect = False
        Me.LSVShadow.Name = "LSVShadow"
        Me.LSVShadow.Size = New System.Drawing.Size(121, 97)
        Me.LSVShadow.TabIndex = 19
        Me.LSVShadow.UseCompatibleStateImageBehavior = False
        Me.LSVShadow.View = System.Windows.Forms.View.Details
        Me.LSVShadow.Visible = False
        '
        'CmAnlagen
        '
        Me.CmAnlagen.Name = "CmAnlagen"
        Me.CmAnlagen.Size = New System.Drawing.Size(61, 4)
        '
        'cMBBearbeiten
        '
        Me.cMBBearbeiten.Name = "cMBBearbeiten"
        Me.cMBBearbeiten.Size = New System.Drawing.Size(61, 4)
        '
        'LstWichtig
        '
        Me.LstWichtig.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstWichtig.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstWichtig.FormattingEnabled = True
        Me.LstWichtig.ItemHeight = 18
        Me.LstWichtig.Location = New System.Drawing.Point(151, 0)
        Me.LstWichtig.Name = "LstWichtig"
        Me.LstWichtig.Size = New System.Drawing.Size(150, 18)
        Me.LstWichtig.TabIndex = 6
        Me.LstWichtig.Visible = False
        '
        'ChkLesBestätigung
        '
        Me.ChkLesBestätigung.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChkLesBestätigung.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkLesBestätigung.Location = New System.Drawing.Point(322, 0)
        Me.ChkLesBestätigung.Name = "ChkLesBestätigung"
        Me.ChkLesBestätigung.Size = New System.Drawing.Size(110, 13)
        Me.ChkLesBestätigung.TabIndex = 5
        Me.ChkLesBestätigung.Text = "Lesebestätigung"
        Me.ChkLesBestätigung.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ChkLesBestätigung.UseCompatibleTextRendering = True
        Me.ChkLesBestätigung.UseMnemonic = False
        Me.ChkLesBestätigung.UseVisualStyleBackColor = True
        Me.ChkLesBestätigung.Visible = False
        '
        'Lsv
        '
        Me.Lsv.AutoArrange = False
        Me.Lsv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Lsv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.Lsv.HideSelection = False
        Me.Lsv.LabelWrap = False
        Me.Lsv.Location = New System.Drawing.Point(50, 240)
        Me.Lsv.MultiSelect = False
        Me.Lsv.Name = "Lsv"
        Me.Lsv.ShowGroups = False
        Me.Lsv.Size = New System.Drawing.Size(400, 97)
        Me.Lsv.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.Lsv.TabIndex = 22
        Me.Lsv.TileSize = New System.Drawing.Size(300, 98)
        Me.Lsv.UseCompatibleStateImageBehavior = False
        Me.Lsv.View = System.Windows.Forms.View.List
        Me.Lsv.Visible = False
        '
        'LsvThemen
        '
        Me.LsvThemen.AccessibleName = ""
        Me.LsvThemen.AllowColumnReorder = True
        Me.LsvThemen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LsvThemen.Cursor = System.Windows.Forms.Cursors.Default
        Me.LsvThemen.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvThemen.HideSelection = False
        Me.LsvThemen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LsvThemen.Location = New System.Drawing.Point(8, 8)
        Me.LsvThemen.MultiSelect = False
        Me.LsvThemen.Name = "LsvThemen"
        Me.LsvThemen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LsvThemen.Size = New System.Drawing.Size(600, 180)
        Me.LsvThemen.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LsvThemen.TabIndex = 24
        Me.LsvThemen.TileSize = New System.Drawing.Size(400, 97)
        Me.LsvThemen.UseCompatibleStateImageBehavior = False
        Me.LsvThemen.View = System.Windows.Forms.View.List
        Me.LsvThemen.Visible = False
        '
        'LblHilfe
        '
        Me.LblHilfe.AutoSize = True
        Me.LblHilfe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblHilfe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHilfe.Location = New System.Drawing.Point(650, 50)
        Me.LblHilfe.Name = "LblHilfe"
        Me.LblHilfe.Size = New System.Drawing.Size(2, 19)
        Me.LblHilfe.TabIndex = 25
        Me.LblHilfe.UseCompatibleTextRendering = True
        Me.LblHilfe.UseMnemonic = False
        Me.LblHilfe.Visible = False
        '
        'CmHtml
        '
        Me.CmHtml.Name = "CmHtml"
        Me.CmHtml.Size = New System.Drawing.Size(61, 4)
        '
        'CmBlock
        '
        Me.CmBlock.Name = "CmBlock"
        Me.CmBlock.Size = New System.Drawing.Size(61, 4)
        '
        'lsvOrdner
        '
        Me.lsvOrdner.BackgroundImageTiled = True
        Me.lsvOrdner.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lsvOrdner.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvOrdner.HideSelection = False
        Me.lsvOrdner.Location = New System.Drawing.Point(8, 8)
        Me.lsvOrdner.MultiSelect = False
        Me.lsvOrdner.Name = "lsvOrdner"
        Me.lsvOrdner.ShowGroups = False
        Me.lsvOrdner.Size = New System.Drawing.Size(250, 180)
        Me.lsvOrdner.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lsvOrdner.TabIndex = 26
        Me.lsvOrdner.TileSize = New System.Drawing.Size(160, 13)
        Me.lsvOrdner.UseCompatibleStateImageBehavior = False
        Me.lsvOrdner.View = System.Windows.Forms.View.List
        Me.lsvOrdner.Visible = False
        '
        'LblAnlagen
        '
        Me.LblAnlagen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblAnlagen.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAnlagen.Location = New System.Drawing.Point(8, 240)
        Me.LblAnlagen.Name = "LblAnlagen"
        Me.LblAnlagen.Size = New System.Drawing.Size(75, 19)
        Me.LblAnlagen.TabIndex = 38
        Me.LblAnlagen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblAnlagen.UseCompatibleTextRendering = True
        Me.LblAnlagen.UseMnemonic = False
        Me.LblAnlagen.Visible = False
        '
        'TxtAn
        '
        Me.TxtAn.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtAn.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtAn.Location = New System.Drawing.Point(0, 60)
        Me.TxtAn.MaxLength = 10
        Me.TxtAn.Name = "TxtAn"
        Me.TxtAn.ShortcutsEnabled = False
        Me.TxtAn.Size = New System.Drawing.Size(75, 19)
        Me.TxtAn.TabIndex = 39
        Me.TxtAn.TabStop = False
        Me.TxtAn.Text = "An:"
        Me.TxtAn.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TxtAn.Visible = False
        '
        'TxtBcc
        '
        Me.TxtBcc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtBcc.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtBcc.Location = New System.Drawing.Point(0, 100)
        Me.TxtBcc.MaxLength = 10
        Me.TxtBcc.Name = "TxtBcc"
        Me.TxtBcc.ShortcutsEnabled = False
        Me.TxtBcc.Size = New System.Drawing.Size(75, 19)
        Me.TxtBcc.TabIndex = 40
        Me.TxtBcc.TabStop = False
        Me.TxtBcc.Text = "BCC:"
        Me.TxtBcc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TxtBcc.Visible = False
        '
        'TxtBetreff
        '
        Me.TxtBetreff.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtBetreff.Cursor = System.Windows.Forms.Cursors.No
        Me.TxtBetreff.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtBetreff.Location = New System.Drawing.Point(0, 140)
        Me.TxtBetreff.MaxLength = 10
        Me.TxtBetreff.Name = "TxtBetreff"
        Me.TxtBetreff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtBetreff.ShortcutsEnabled = False
        Me.TxtBetreff.Size = New System.Drawing.Size(75, 19)
        Me.TxtBetreff.TabIndex = 41
        Me.TxtBetreff.TabStop = False
        Me.TxtBetreff.Text = "Betreff:"
        Me.TxtBetreff.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TxtBetreff.Visible = False
        '
        'TxtCc
        '
        Me.TxtCc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtCc.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCc.Location = New System.Drawing.Point(0, 80)
        Me.TxtCc.MaxLength = 10
        Me.TxtCc.Name = "TxtCc"
        Me.TxtCc.ShortcutsEnabled = False
        Me.TxtCc.Size = New System.Drawing.Size(75, 19)
        Me.TxtCc.TabIndex = 42
        Me.TxtCc.TabStop = False
        Me.TxtCc.Text = "CC:"
        Me.TxtCc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TxtCc.Visible = False
        '
        'TimerBreak
        '
        Me.TimerBreak.Interval = 5000
        '
        'tv
        '
        Me.tv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tv.Location = New System.Drawing.Point(0, 0)
        Me.tv.Name = "tv"
        Me.tv.PathSeparator = "."
        Me.tv.Size = New System.Drawing.Size(300, 200)
        Me.tv.TabIndex = 43
        Me.tv.Visible = False
        '
        'LstImap
        '
        Me.LstImap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstImap.FormattingEnabled = True
        Me.LstImap.Location = New System.Drawing.Point(0, 0)
        Me.LstImap.Name = "LstImap"
        Me.LstImap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstImap.Size = New System.Drawing.Size(950, 548)
        Me.LstImap.TabIndex = 44
        Me.LstImap.Visible = False
        '
        'CmTv
        '
        Me.CmTv.Name = "CmTv"
        Me.CmTv.Size = New System.Drawing.Size(61, 4)
        '
        'TxtStatus
        '
        Me.TxtStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.TxtStatus.Location = New System.Drawing.Point(0, 700)
        Me.TxtStatus.MaxLength = 200
        Me.TxtStatus.Name = "TxtStatus"
        Me.TxtStatus.Size = New System.Drawing.Size(500, 20)
        Me.TxtStatus.TabIndex = 45
        Me.TxtStatus.TabStop = False
        '
        'TimerOnline
        '
        Me.TimerOnline.Interval = 5000
        '
        'timerImapStatus
        '
        Me.timerImapStatus.Interval = 2500
        '
        'TimerImapMailVerschieben
        '
        Me.TimerImapMailVerschieben.Interval = 6000
        '
        'CmImapLst
        '
        Me.CmImapLst.Name = "CmImapLst"
        Me.CmImapLst.Size = New System.Drawing.Size(61, 4)
        '
        'LabelVorRichEditNötig
        '
        Me.LabelVorRichEditNötig.AutoSize = True
        Me.LabelVorRichEditNötig.Location = New System.Drawing.Point(0, 140)
        Me.LabelVorRichEditNötig.Name = "LabelVorRichEditNötig"
        Me.LabelVorRichEditNötig.Size = New System.Drawing.Size(10, 13)
        Me.LabelVorRichEditNötig.TabIndex = 46
        Me.LabelVorRichEditNötig.Text = " "
        '
        'mails
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(1012, 733)
        Me.Controls.Add(Me.LabelVorRichEditNötig)
        Me.Controls.Add(Me.TxtStatus)
        Me.Controls.Add(Me.LstImap)
        Me.Controls.Add(Me.tv)
        Me.Controls.Add(Me.TxtCc)
        Me.Controls.Add(Me.TxtBetreff)
        Me.Controls.Add(Me.TxtBcc)
        Me.Controls.Add(Me.TxtAn)
        Me.Controls.Add(Me.LblAnlagen)
        Me.Controls.Add(Me.lsvOrdner)
        Me.Controls.Add(Me.LblHilfe)
        Me.Controls.Add(Me.LsvThemen)
        Me.Controls.Add(Me.Lsv)
        Me.Controls.Add(Me.ChkLesBestätigung)
        Me.Controls.Add(Me.LstWichtig)
        Me.Controls.Add(Me.LSVShadow)
        Me.Controls.Add(Me.LblProgress)
        Me.Controls.Add(Me.RtfBetreff)
        Me.Controls.Add(Me.RtfBcc)
        Me.Controls.Add(Me.RtfCc)
        Me.Controls.Add(Me.RtfAn)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.LsvMails)
        Me.Controls.Add(Me.LstKonten)
        Me.Controls.Add(Me.LstAnlagen)
        Me.Controls.Add(Me.RtfBody)
        Me.Controls.Add(Me.RtfHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "mails"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RtfHeader As RichTextBox
    Friend WithEvents RtfBody As RichTextBox
    Friend WithEvents LstAnlagen As ListBox
End Class
