Partial Class db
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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(db))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.LblMoment = New System.Windows.Forms.Label()
        Me.Timer1Status = New System.Windows.Forms.Timer(Me.components)
        Me.CMX = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmLst = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RTFfE = New System.Windows.Forms.RichTextBox()
        Me.LstAlleFeldnamen = New System.Windows.Forms.ListBox()
        Me.LstFNamen = New System.Windows.Forms.ListBox()
        Me.RPro = New System.Windows.Forms.RichTextBox()
        Me.Lsv = New System.Windows.Forms.ListView()
        Me.CmRPro = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LSVVorname = New System.Windows.Forms.ListView()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.LstKonten = New System.Windows.Forms.ListBox()
        Me.LsvTab = New System.Windows.Forms.ListView()
        Me.RDS = New System.Windows.Forms.RichTextBox()
        Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmBlock = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmBlockRPro = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmBlockLsv = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LstSpalten = New System.Windows.Forms.ListBox()
        Me.LstDSB = New System.Windows.Forms.ListBox()
        Me.LstOrtsWahl = New System.Windows.Forms.ListBox()
        Me.TimerBalken = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSpielProgrammierung = New System.Windows.Forms.Timer(Me.components)
        Me.TxtStatus = New System.Windows.Forms.TextBox()
        Me.BGMail = New System.ComponentModel.BackgroundWorker()
        Me.BGMailMld = New System.Windows.Forms.TextBox()
        Me.BGMailCancel = New System.Windows.Forms.Button()
        Me.BGMailProgressbar = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 400
        '
        'BackgroundWorker1
        '
        '
        'LblMoment
        '
        Me.LblMoment.AccessibleName = ""
        Me.LblMoment.BackColor = System.Drawing.SystemColors.ControlText
        Me.LblMoment.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblMoment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblMoment.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMoment.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblMoment.Location = New System.Drawing.Point(30, 200)
        Me.LblMoment.Margin = New System.Windows.Forms.Padding(0)
        Me.LblMoment.Name = "LblMoment"
        Me.LblMoment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblMoment.Size = New System.Drawing.Size(300, 30)
        Me.LblMoment.TabIndex = 3
        Me.LblMoment.Text = "Moment bitte"
        Me.LblMoment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblMoment.UseCompatibleTextRendering = True
        Me.LblMoment.UseMnemonic = False
        Me.LblMoment.Visible = False
        '
        'Timer1Status
        '
        Me.Timer1Status.Interval = 500
        '
        'CMX
        '
        Me.CMX.Name = "CMX"
        Me.CMX.Size = New System.Drawing.Size(61, 4)
        '
        'CmLst
        '
        Me.CmLst.Name = "CmLst"
        Me.CmLst.Size = New System.Drawing.Size(61, 4)
        '
        'RTFfE
        '
        Me.RTFfE.AccessibleName = "Felderweiterung"
        Me.RTFfE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTFfE.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTFfE.Location = New System.Drawing.Point(12, 8)
        Me.RTFfE.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.RTFfE.Name = "RTFfE"
        Me.RTFfE.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RTFfE.Size = New System.Drawing.Size(1020, 737)
        Me.RTFfE.TabIndex = 9
        Me.RTFfE.Text = ""
        Me.RTFfE.Visible = False
        '
        'LstAlleFeldnamen
        '
        Me.LstAlleFeldnamen.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstAlleFeldnamen.FormattingEnabled = True
        Me.LstAlleFeldnamen.ItemHeight = 16
        Me.LstAlleFeldnamen.Location = New System.Drawing.Point(68, 125)
        Me.LstAlleFeldnamen.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.LstAlleFeldnamen.Name = "LstAlleFeldnamen"
        Me.LstAlleFeldnamen.Size = New System.Drawing.Size(266, 352)
        Me.LstAlleFeldnamen.TabIndex = 10
        Me.LstAlleFeldnamen.Visible = False
        '
        'LstFNamen
        '
        Me.LstFNamen.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstFNamen.FormattingEnabled = True
        Me.LstFNamen.ItemHeight = 16
        Me.LstFNamen.Location = New System.Drawing.Point(28, 125)
        Me.LstFNamen.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.LstFNamen.Name = "LstFNamen"
        Me.LstFNamen.Size = New System.Drawing.Size(266, 352)
        Me.LstFNamen.TabIndex = 11
        Me.LstFNamen.Visible = False
        '
        'RPro
        '
        Me.RPro.AccessibleName = "Programmierfenster"
        Me.RPro.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RPro.Cursor = System.Windows.Forms.Cursors.Default
        Me.RPro.DetectUrls = False
        Me.RPro.Location = New System.Drawing.Point(8, 8)
        Me.RPro.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.RPro.Name = "RPro"
        Me.RPro.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RPro.Size = New System.Drawing.Size(1020, 500)
        Me.RPro.TabIndex = 12
        Me.RPro.Text = ""
        Me.RPro.Visible = False
        '
        'Lsv
        '
        Me.Lsv.AccessibleName = "Befehle"
        Me.Lsv.AutoArrange = False
        Me.Lsv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Lsv.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lsv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.Lsv.HideSelection = False
        Me.Lsv.LabelWrap = False
        Me.Lsv.Location = New System.Drawing.Point(10, 20)
        Me.Lsv.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.Lsv.MultiSelect = False
        Me.Lsv.Name = "Lsv"
        Me.Lsv.ShowGroups = False
        Me.Lsv.Size = New System.Drawing.Size(868, 613)
        Me.Lsv.TabIndex = 13
        Me.Lsv.TileSize = New System.Drawing.Size(654, 30)
        Me.Lsv.UseCompatibleStateImageBehavior = False
        Me.Lsv.View = System.Windows.Forms.View.Tile
        Me.Lsv.VirtualListSize = 600
        Me.Lsv.Visible = False
        '
        'CmRPro
        '
        Me.CmRPro.Name = "CmRPro"
        Me.CmRPro.Size = New System.Drawing.Size(61, 4)
        '
        'LSVVorname
        '
        Me.LSVVorname.AccessibleName = "VornamenWahl"
        Me.LSVVorname.AutoArrange = False
        Me.LSVVorname.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LSVVorname.FullRowSelect = True
        Me.LSVVorname.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LSVVorname.HideSelection = False
        Me.LSVVorname.LabelWrap = False
        Me.LSVVorname.Location = New System.Drawing.Point(50, 125)
        Me.LSVVorname.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.LSVVorname.MultiSelect = False
        Me.LSVVorname.Name = "LSVVorname"
        Me.LSVVorname.ShowGroups = False
        Me.LSVVorname.Size = New System.Drawing.Size(268, 117)
        Me.LSVVorname.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LSVVorname.TabIndex = 14
        Me.LSVVorname.TileSize = New System.Drawing.Size(300, 97)
        Me.LSVVorname.UseCompatibleStateImageBehavior = False
        Me.LSVVorname.View = System.Windows.Forms.View.List
        Me.LSVVorname.Visible = False
        '
        'CmdOK
        '
        Me.CmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOK.Location = New System.Drawing.Point(68, 245)
        Me.CmdOK.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 15
        Me.CmdOK.Text = "OK"
        Me.CmdOK.UseCompatibleTextRendering = True
        Me.CmdOK.UseMnemonic = False
        Me.CmdOK.UseVisualStyleBackColor = True
        Me.CmdOK.Visible = False
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbruch.Location = New System.Drawing.Point(172, 245)
        Me.CmdAbbruch.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(100, 30)
        Me.CmdAbbruch.TabIndex = 16
        Me.CmdAbbruch.Text = "Abbrechen"
        Me.CmdAbbruch.UseCompatibleTextRendering = True
        Me.CmdAbbruch.UseMnemonic = False
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        Me.CmdAbbruch.Visible = False
        '
        'LstKonten
        '
        Me.LstKonten.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstKonten.FormattingEnabled = True
        Me.LstKonten.ItemHeight = 16
        Me.LstKonten.Location = New System.Drawing.Point(0, 0)
        Me.LstKonten.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.LstKonten.Name = "LstKonten"
        Me.LstKonten.Size = New System.Drawing.Size(160, 112)
        Me.LstKonten.TabIndex = 17
        Me.LstKonten.Visible = False
        '
        'LsvTab
        '
        Me.LsvTab.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LsvTab.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LsvTab.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LsvTab.FullRowSelect = True
        Me.LsvTab.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvTab.HideSelection = False
        Me.LsvTab.LabelWrap = False
        Me.LsvTab.Location = New System.Drawing.Point(8, 8)
        Me.LsvTab.MultiSelect = False
        Me.LsvTab.Name = "LsvTab"
        Me.LsvTab.Scrollable = False
        Me.LsvTab.ShowGroups = False
        Me.LsvTab.Size = New System.Drawing.Size(800, 600)
        Me.LsvTab.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LsvTab.TabIndex = 18
        Me.LsvTab.TileSize = New System.Drawing.Size(350, 400)
        Me.LsvTab.UseCompatibleStateImageBehavior = False
        Me.LsvTab.View = System.Windows.Forms.View.List
        Me.LsvTab.Visible = False
        '
        'RDS
        '
        Me.RDS.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RDS.Cursor = System.Windows.Forms.Cursors.Default
        Me.RDS.DetectUrls = False
        Me.RDS.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RDS.Location = New System.Drawing.Point(10, 10)
        Me.RDS.Margin = New System.Windows.Forms.Padding(0)
        Me.RDS.Name = "RDS"
        Me.RDS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RDS.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Horizontal
        Me.RDS.Size = New System.Drawing.Size(1020, 650)
        Me.RDS.TabIndex = 20
        Me.RDS.Text = ""
        Me.RDS.Visible = False
        Me.RDS.WordWrap = False
        '
        'cm
        '
        Me.cm.Name = "cm"
        Me.cm.Size = New System.Drawing.Size(61, 4)
        '
        'CmBlock
        '
        Me.CmBlock.Name = "CmBlock"
        Me.CmBlock.Size = New System.Drawing.Size(61, 4)
        '
        'CmBlockRPro
        '
        Me.CmBlockRPro.Name = "CmBlockRPro"
        Me.CmBlockRPro.Size = New System.Drawing.Size(61, 4)
        '
        'CmBlockLsv
        '
        Me.CmBlockLsv.Name = "CmBlockLsv"
        Me.CmBlockLsv.Size = New System.Drawing.Size(61, 4)
        '
        'LstSpalten
        '
        Me.LstSpalten.AccessibleName = "Welche Spalten addieren"
        Me.LstSpalten.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstSpalten.FormattingEnabled = True
        Me.LstSpalten.ItemHeight = 16
        Me.LstSpalten.Location = New System.Drawing.Point(125, 30)
        Me.LstSpalten.Name = "LstSpalten"
        Me.LstSpalten.Size = New System.Drawing.Size(200, 144)
        Me.LstSpalten.TabIndex = 21
        Me.LstSpalten.Visible = False
        '
        'LstDSB
        '
        Me.LstDSB.AccessibleName = "Druckbefehle und Feldnamen"
        Me.LstDSB.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstDSB.FormattingEnabled = True
        Me.LstDSB.ItemHeight = 16
        Me.LstDSB.Location = New System.Drawing.Point(0, 0)
        Me.LstDSB.Name = "LstDSB"
        Me.LstDSB.Size = New System.Drawing.Size(250, 400)
        Me.LstDSB.TabIndex = 22
        Me.LstDSB.Visible = False
        '
        'LstOrtsWahl
        '
        Me.LstOrtsWahl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstOrtsWahl.FormattingEnabled = True
        Me.LstOrtsWahl.ItemHeight = 16
        Me.LstOrtsWahl.Location = New System.Drawing.Point(0, 0)
        Me.LstOrtsWahl.Name = "LstOrtsWahl"
        Me.LstOrtsWahl.Size = New System.Drawing.Size(200, 144)
        Me.LstOrtsWahl.Sorted = True
        Me.LstOrtsWahl.TabIndex = 24
        Me.LstOrtsWahl.Visible = False
        '
        'TimerBalken
        '
        Me.TimerBalken.Interval = 3000
        '
        'TimerSpielProgrammierung
        '
        Me.TimerSpielProgrammierung.Interval = 500
        '
        'TxtStatus
        '
        Me.TxtStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtStatus.Location = New System.Drawing.Point(0, 660)
        Me.TxtStatus.MaxLength = 300
        Me.TxtStatus.Name = "TxtStatus"
        Me.TxtStatus.ShortcutsEnabled = False
        Me.TxtStatus.Size = New System.Drawing.Size(700, 16)
        Me.TxtStatus.TabIndex = 26
        Me.TxtStatus.TabStop = False
        '
        'BGMail
        '
        '
        'BGMailMld
        '
        Me.BGMailMld.Location = New System.Drawing.Point(0, 100)
        Me.BGMailMld.MaxLength = 100
        Me.BGMailMld.Name = "BGMailMld"
        Me.BGMailMld.ReadOnly = True
        Me.BGMailMld.ShortcutsEnabled = False
        Me.BGMailMld.Size = New System.Drawing.Size(160, 23)
        Me.BGMailMld.TabIndex = 27
        Me.BGMailMld.TabStop = False
        Me.BGMailMld.Text = "Mailversand läuft ..."
        Me.BGMailMld.Visible = False
        '
        'BGMailCancel
        '
        Me.BGMailCancel.AutoSize = True
        Me.BGMailCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BGMailCancel.Location = New System.Drawing.Point(200, 100)
        Me.BGMailCancel.Name = "BGMailCancel"
        Me.BGMailCancel.Size = New System.Drawing.Size(94, 26)
        Me.BGMailCancel.TabIndex = 28
        Me.BGMailCancel.Text = "Abbrechen"
        Me.BGMailCancel.UseVisualStyleBackColor = True
        Me.BGMailCancel.Visible = False
        '
        'BGMailProgressbar
        '
        Me.BGMailProgressbar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BGMailProgressbar.Location = New System.Drawing.Point(300, 100)
        Me.BGMailProgressbar.Name = "BGMailProgressbar"
        Me.BGMailProgressbar.Size = New System.Drawing.Size(80, 13)
        Me.BGMailProgressbar.TabIndex = 29
        Me.BGMailProgressbar.Visible = False
        '
        'db
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(1028, 749)
        Me.Controls.Add(Me.BGMailProgressbar)
        Me.Controls.Add(Me.BGMailCancel)
        Me.Controls.Add(Me.BGMailMld)
        Me.Controls.Add(Me.TxtStatus)
        Me.Controls.Add(Me.LstOrtsWahl)
        Me.Controls.Add(Me.LstDSB)
        Me.Controls.Add(Me.LstSpalten)
        Me.Controls.Add(Me.RDS)
        Me.Controls.Add(Me.LsvTab)
        Me.Controls.Add(Me.LstKonten)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.LSVVorname)
        Me.Controls.Add(Me.Lsv)
        Me.Controls.Add(Me.RPro)
        Me.Controls.Add(Me.LstFNamen)
        Me.Controls.Add(Me.LstAlleFeldnamen)
        Me.Controls.Add(Me.RTFfE)
        Me.Controls.Add(Me.LblMoment)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.Name = "db"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents LblMoment As System.Windows.Forms.Label
    Friend WithEvents Timer1Status As System.Windows.Forms.Timer
    Friend WithEvents CMX As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CmLst As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RTFfE As System.Windows.Forms.RichTextBox
    Friend WithEvents LstAlleFeldnamen As System.Windows.Forms.ListBox
    Friend WithEvents LstFNamen As System.Windows.Forms.ListBox
    Friend WithEvents RPro As System.Windows.Forms.RichTextBox
    Friend WithEvents Lsv As System.Windows.Forms.ListView
    Friend WithEvents CmRPro As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LSVVorname As System.Windows.Forms.ListView
    Friend WithEvents CmdOK As System.Windows.Forms.Button
    Friend WithEvents CmdAbbruch As System.Windows.Forms.Button
End Class
