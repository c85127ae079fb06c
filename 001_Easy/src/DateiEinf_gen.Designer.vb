Partial Class DateiEinfügen
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DateiEinfügen))
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.cmdAbbruch = New System.Windows.Forms.Button()
        Me.Tv = New System.Windows.Forms.TreeView()
        Me.Rtf = New System.Windows.Forms.RichTextBox()
        Me.LblMoment = New System.Windows.Forms.Label()
        Me.cmLstBox = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Lsv = New System.Windows.Forms.ListView()
        Me.TimerTvOffset = New System.Windows.Forms.Timer(Me.components)
        Me.TimerWarte = New System.Windows.Forms.Timer(Me.components)
        Me.LblHilfe = New System.Windows.Forms.Label()
        Me.Lst = New System.Windows.Forms.ListBox()
        Me.timerBeep = New System.Windows.Forms.Timer(Me.components)
        Me.TVLW = New System.Windows.Forms.TreeView()
        Me.CmLW = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LstBrenner = New System.Windows.Forms.ListBox()
        Me.LsvMc = New System.Windows.Forms.ListView()
        Me.cmMc = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LstÖffnenMit = New System.Windows.Forms.ListBox()
        Me.TxtStatus = New System.Windows.Forms.TextBox()
        Me.BgDos = New System.ComponentModel.BackgroundWorker()
        Me.CmKonv = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BgDosMld = New System.Windows.Forms.TextBox()
        Me.BgDosCancel = New System.Windows.Forms.Button()
        Me.BgDosProgressBar = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CmdOk
        '
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOk.Location = New System.Drawing.Point(20, 460)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(75, 18)
        Me.CmdOk.TabIndex = 1
        Me.CmdOk.Text = " Weiter"
        Me.CmdOk.UseCompatibleTextRendering = True
        Me.CmdOk.UseMnemonic = False
        Me.CmdOk.UseVisualStyleBackColor = True
        Me.CmdOk.Visible = False
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAbbruch.Location = New System.Drawing.Point(150, 460)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.Size = New System.Drawing.Size(75, 18)
        Me.cmdAbbruch.TabIndex = 2
        Me.cmdAbbruch.Text = " Abbrechen"
        Me.cmdAbbruch.UseCompatibleTextRendering = True
        Me.cmdAbbruch.UseMnemonic = False
        Me.cmdAbbruch.UseVisualStyleBackColor = True
        Me.cmdAbbruch.Visible = False
        '
        'Tv
        '
        Me.Tv.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Tv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Tv.FullRowSelect = True
        Me.Tv.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Tv.Location = New System.Drawing.Point(8, 8)
        Me.Tv.Name = "Tv"
        Me.Tv.ShowLines = False
        Me.Tv.Size = New System.Drawing.Size(450, 500)
        Me.Tv.TabIndex = 3
        Me.Tv.Visible = False
        '
        'Rtf
        '
        Me.Rtf.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtf.DetectUrls = False
        Me.Rtf.Location = New System.Drawing.Point(8, 8)
        Me.Rtf.Name = "Rtf"
        Me.Rtf.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.Rtf.Size = New System.Drawing.Size(300, 280)
        Me.Rtf.TabIndex = 6
        Me.Rtf.Text = ""
        Me.Rtf.Visible = False
        '
        'LblMoment
        '
        Me.LblMoment.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LblMoment.AutoSize = True
        Me.LblMoment.BackColor = System.Drawing.SystemColors.Control
        Me.LblMoment.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblMoment.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblMoment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblMoment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMoment.Location = New System.Drawing.Point(20, 200)
        Me.LblMoment.Name = "LblMoment"
        Me.LblMoment.Size = New System.Drawing.Size(2, 18)
        Me.LblMoment.TabIndex = 7
        Me.LblMoment.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblMoment.UseMnemonic = False
        Me.LblMoment.Visible = False
        '
        'cmLstBox
        '
        Me.cmLstBox.Name = "cm"
        Me.cmLstBox.Size = New System.Drawing.Size(61, 4)
        '
        'cm
        '
        Me.cm.Name = "cm"
        Me.cm.Size = New System.Drawing.Size(61, 4)
        '
        'Lsv
        '
        Me.Lsv.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Lsv.AutoArrange = False
        Me.Lsv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Lsv.FullRowSelect = True
        Me.Lsv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.Lsv.HideSelection = False
        Me.Lsv.LabelWrap = False
        Me.Lsv.Location = New System.Drawing.Point(8, 8)
        Me.Lsv.MultiSelect = False
        Me.Lsv.Name = "Lsv"
        Me.Lsv.ShowGroups = False
        Me.Lsv.Size = New System.Drawing.Size(350, 400)
        Me.Lsv.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.Lsv.TabIndex = 8
        Me.Lsv.TileSize = New System.Drawing.Size(350, 400)
        Me.Lsv.UseCompatibleStateImageBehavior = False
        Me.Lsv.View = System.Windows.Forms.View.List
        Me.Lsv.Visible = False
        '
        'TimerTvOffset
        '
        Me.TimerTvOffset.Interval = 300
        '
        'TimerWarte
        '
        Me.TimerWarte.Interval = 200
        '
        'LblHilfe
        '
        Me.LblHilfe.AutoSize = True
        Me.LblHilfe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblHilfe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHilfe.Location = New System.Drawing.Point(500, 50)
        Me.LblHilfe.Name = "LblHilfe"
        Me.LblHilfe.Size = New System.Drawing.Size(2, 19)
        Me.LblHilfe.TabIndex = 9
        Me.LblHilfe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblHilfe.UseCompatibleTextRendering = True
        Me.LblHilfe.UseMnemonic = False
        Me.LblHilfe.Visible = False
        '
        'Lst
        '
        Me.Lst.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Lst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Lst.ColumnWidth = 500
        Me.Lst.FormattingEnabled = True
        Me.Lst.Location = New System.Drawing.Point(0, 0)
        Me.Lst.Name = "Lst"
        Me.Lst.ScrollAlwaysVisible = True
        Me.Lst.Size = New System.Drawing.Size(390, 481)
        Me.Lst.Sorted = True
        Me.Lst.TabIndex = 10
        Me.Lst.Visible = False
        '
        'timerBeep
        '
        Me.timerBeep.Interval = 2000
        '
        'TVLW
        '
        Me.TVLW.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.TVLW.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TVLW.Location = New System.Drawing.Point(8, 8)
        Me.TVLW.Name = "TVLW"
        Me.TVLW.ShowLines = False
        Me.TVLW.Size = New System.Drawing.Size(300, 400)
        Me.TVLW.TabIndex = 14
        Me.TVLW.Visible = False
        '
        'CmLW
        '
        Me.CmLW.Name = "CmLW"
        Me.CmLW.Size = New System.Drawing.Size(61, 4)
        '
        'LstBrenner
        '
        Me.LstBrenner.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstBrenner.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstBrenner.FormattingEnabled = True
        Me.LstBrenner.Location = New System.Drawing.Point(50, 50)
        Me.LstBrenner.Name = "LstBrenner"
        Me.LstBrenner.Size = New System.Drawing.Size(300, 195)
        Me.LstBrenner.TabIndex = 15
        Me.LstBrenner.Visible = False
        '
        'LsvMc
        '
        Me.LsvMc.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LsvMc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LsvMc.HideSelection = False
        Me.LsvMc.Location = New System.Drawing.Point(0, 0)
        Me.LsvMc.MultiSelect = False
        Me.LsvMc.Name = "LsvMc"
        Me.LsvMc.ShowGroups = False
        Me.LsvMc.Size = New System.Drawing.Size(600, 400)
        Me.LsvMc.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LsvMc.TabIndex = 16
        Me.LsvMc.UseCompatibleStateImageBehavior = False
        Me.LsvMc.View = System.Windows.Forms.View.List
        Me.LsvMc.Visible = False
        '
        'cmMc
        '
        Me.cmMc.Name = "cmMc"
        Me.cmMc.Size = New System.Drawing.Size(61, 4)
        '
        'LstÖffnenMit
        '
        Me.LstÖffnenMit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstÖffnenMit.FormattingEnabled = True
        Me.LstÖffnenMit.Location = New System.Drawing.Point(50, 0)
        Me.LstÖffnenMit.Name = "LstÖffnenMit"
        Me.LstÖffnenMit.Size = New System.Drawing.Size(72, 93)
        Me.LstÖffnenMit.Sorted = True
        Me.LstÖffnenMit.TabIndex = 17
        Me.LstÖffnenMit.Visible = False
        '
        'TxtStatus
        '
        Me.TxtStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtStatus.Enabled = False
        Me.TxtStatus.Location = New System.Drawing.Point(0, 520)
        Me.TxtStatus.MaxLength = 200
        Me.TxtStatus.Name = "TxtStatus"
        Me.TxtStatus.ShortcutsEnabled = False
        Me.TxtStatus.Size = New System.Drawing.Size(500, 13)
        Me.TxtStatus.TabIndex = 18
        Me.TxtStatus.TabStop = False
        '
        'BgDos
        '
        Me.BgDos.WorkerReportsProgress = True
        '
        'CmKonv
        '
        Me.CmKonv.Name = "CmKonv"
        Me.CmKonv.Size = New System.Drawing.Size(61, 4)
        '
        'BgDosMld
        '
        Me.BgDosMld.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.BgDosMld.Enabled = False
        Me.BgDosMld.Location = New System.Drawing.Point(0, 100)
        Me.BgDosMld.MaxLength = 200
        Me.BgDosMld.Name = "BgDosMld"
        Me.BgDosMld.ShortcutsEnabled = False
        Me.BgDosMld.Size = New System.Drawing.Size(100, 13)
        Me.BgDosMld.TabIndex = 19
        Me.BgDosMld.TabStop = False
        Me.BgDosMld.Text = "Konvertierung läuft ..."
        Me.BgDosMld.Visible = False
        '
        'BgDosCancel
        '
        Me.BgDosCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BgDosCancel.Location = New System.Drawing.Point(120, 100)
        Me.BgDosCancel.Name = "BgDosCancel"
        Me.BgDosCancel.Size = New System.Drawing.Size(75, 13)
        Me.BgDosCancel.TabIndex = 20
        Me.BgDosCancel.Text = "Abbrechen"
        Me.BgDosCancel.UseVisualStyleBackColor = True
        Me.BgDosCancel.Visible = False
        '
        'BgDosProgressBar
        '
        Me.BgDosProgressBar.AutoSize = True
        Me.BgDosProgressBar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BgDosProgressBar.Location = New System.Drawing.Point(220, 100)
        Me.BgDosProgressBar.Name = "BgDosProgressBar"
        Me.BgDosProgressBar.Size = New System.Drawing.Size(24, 13)
        Me.BgDosProgressBar.TabIndex = 21
        Me.BgDosProgressBar.Text = "0 %"
        Me.BgDosProgressBar.Visible = False
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(228, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Label1"
        '
        'DateiEinfügen
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1012, 612)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BgDosProgressBar)
        Me.Controls.Add(Me.BgDosCancel)
        Me.Controls.Add(Me.BgDosMld)
        Me.Controls.Add(Me.TxtStatus)
        Me.Controls.Add(Me.LstÖffnenMit)
        Me.Controls.Add(Me.LsvMc)
        Me.Controls.Add(Me.LstBrenner)
        Me.Controls.Add(Me.TVLW)
        Me.Controls.Add(Me.Lst)
        Me.Controls.Add(Me.LblHilfe)
        Me.Controls.Add(Me.Lsv)
        Me.Controls.Add(Me.LblMoment)
        Me.Controls.Add(Me.Rtf)
        Me.Controls.Add(Me.Tv)
        Me.Controls.Add(Me.cmdAbbruch)
        Me.Controls.Add(Me.CmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "DateiEinfügen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CmdOk As Button
    Friend WithEvents cmdAbbruch As Button
    Friend WithEvents Tv As TreeView
    Friend WithEvents Rtf As RichTextBox
    Friend WithEvents LblMoment As Label
    Friend WithEvents cmLstBox As ContextMenuStrip
    Friend WithEvents cm As ContextMenuStrip
    Friend WithEvents Lsv As ListView
    Friend WithEvents TimerTvOffset As Timer
    Friend WithEvents TimerWarte As Timer
    Friend WithEvents LblHilfe As Label
    Friend WithEvents Lst As ListBox
    Friend WithEvents timerBeep As Timer
    Friend WithEvents TVLW As TreeView
    Friend WithEvents CmLW As ContextMenuStrip
    Friend WithEvents LstBrenner As ListBox
    Friend WithEvents LsvMc As ListView
    Friend WithEvents cmMc As ContextMenuStrip
    Friend WithEvents LstÖffnenMit As ListBox
    Friend WithEvents TxtStatus As TextBox
    Friend WithEvents BgDos As System.ComponentModel.BackgroundWorker
    Friend WithEvents CmKonv As ContextMenuStrip
    Friend WithEvents BgDosMld As TextBox
    Friend WithEvents BgDosCancel As Button
    Friend WithEvents BgDosProgressBar As Label
End Class
