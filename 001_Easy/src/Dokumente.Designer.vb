<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dokumente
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dokumente))
        Me.Rtf = New System.Windows.Forms.RichTextBox()
        Me.Cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.LblMoment = New System.Windows.Forms.Label()
        Me.Timer1Status = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.CmExtra = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.CmBlock = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lsv = New System.Windows.Forms.ListView()
        Me.CmAlleDM = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmBearb = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LblStatus = New System.Windows.Forms.Label()
        Me.TxtStatus = New System.Windows.Forms.TextBox()
        Me.LabelVorRichEditNötig = New System.Windows.Forms.Label()
        Me.BgTabellenAufbau = New System.ComponentModel.BackgroundWorker()
        Me.LblTabelle = New System.Windows.Forms.Label()
        Me.TxtTabelle = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Rtf
        '
        Me.Rtf.AcceptsTab = True
        Me.Rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Rtf.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Rtf, "Rtf")
        Me.Rtf.Name = "Rtf"
        '
        'Cm
        '
        Me.Cm.Name = "Cm"
        resources.ApplyResources(Me.Cm, "Cm")
        '
        'BackgroundWorker1
        '
        '
        'LblMoment
        '
        Me.LblMoment.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblMoment.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblMoment.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LblMoment, "LblMoment")
        Me.LblMoment.Name = "LblMoment"
        Me.LblMoment.UseCompatibleTextRendering = True
        Me.LblMoment.UseMnemonic = False
        '
        'Timer1Status
        '
        Me.Timer1Status.Enabled = True
        Me.Timer1Status.Interval = 300
        '
        'Timer1
        '
        Me.Timer1.Interval = 400
        '
        'CmExtra
        '
        Me.CmExtra.Name = "CmExtra"
        resources.ApplyResources(Me.CmExtra, "CmExtra")
        '
        'FolderDialog
        '
        Me.FolderDialog.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.FolderDialog.ShowNewFolderButton = False
        '
        'CmBlock
        '
        Me.CmBlock.Name = "CmBlock"
        resources.ApplyResources(Me.CmBlock, "CmBlock")
        '
        'lsv
        '
        Me.lsv.AllowColumnReorder = True
        Me.lsv.AllowDrop = True
        Me.lsv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsv.FullRowSelect = True
        Me.lsv.GridLines = True
        Me.lsv.HideSelection = False
        resources.ApplyResources(Me.lsv, "lsv")
        Me.lsv.Name = "lsv"
        Me.lsv.ShowGroups = False
        Me.lsv.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lsv.TileSize = New System.Drawing.Size(680, 20)
        Me.lsv.UseCompatibleStateImageBehavior = False
        Me.lsv.View = System.Windows.Forms.View.Tile
        '
        'CmAlleDM
        '
        Me.CmAlleDM.Name = "CmAlleDM"
        resources.ApplyResources(Me.CmAlleDM, "CmAlleDM")
        '
        'CmBearb
        '
        Me.CmBearb.Name = "CmBearb"
        resources.ApplyResources(Me.CmBearb, "CmBearb")
        '
        'LblStatus
        '
        Me.LblStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LblStatus, "LblStatus")
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.UseCompatibleTextRendering = True
        Me.LblStatus.UseMnemonic = False
        '
        'TxtStatus
        '
        Me.TxtStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtStatus.Cursor = System.Windows.Forms.Cursors.No
        resources.ApplyResources(Me.TxtStatus, "TxtStatus")
        Me.TxtStatus.Name = "TxtStatus"
        Me.TxtStatus.ShortcutsEnabled = False
        Me.TxtStatus.TabStop = False
        '
        'LabelVorRichEditNötig
        '
        resources.ApplyResources(Me.LabelVorRichEditNötig, "LabelVorRichEditNötig")
        Me.LabelVorRichEditNötig.Name = "LabelVorRichEditNötig"
        '
        'BgTabellenAufbau
        '
        '
        'LblTabelle
        '
        resources.ApplyResources(Me.LblTabelle, "LblTabelle")
        Me.LblTabelle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblTabelle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblTabelle.Name = "LblTabelle"
        '
        'TxtTabelle
        '
        Me.TxtTabelle.AcceptsReturn = True
        Me.TxtTabelle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtTabelle.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.TxtTabelle, "TxtTabelle")
        Me.TxtTabelle.Name = "TxtTabelle"
        Me.TxtTabelle.ReadOnly = True
        Me.TxtTabelle.TabStop = False
        '
        'Dokumente
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.Controls.Add(Me.TxtTabelle)
        Me.Controls.Add(Me.LblTabelle)
        Me.Controls.Add(Me.LabelVorRichEditNötig)
        Me.Controls.Add(Me.TxtStatus)
        Me.Controls.Add(Me.LblStatus)
        Me.Controls.Add(Me.lsv)
        Me.Controls.Add(Me.LblMoment)
        Me.Controls.Add(Me.Rtf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "Dokumente"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Rtf As System.Windows.Forms.RichTextBox
    Friend WithEvents Cm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents LblMoment As System.Windows.Forms.Label
    Friend WithEvents Timer1Status As System.Windows.Forms.Timer
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents CmExtra As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents CmBlock As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lsv As System.Windows.Forms.ListView
    Friend WithEvents CmAlleDM As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CmBearb As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LblStatus As System.Windows.Forms.Label
    Friend WithEvents TxtStatus As System.Windows.Forms.TextBox
    Friend WithEvents LabelVorRichEditNötig As System.Windows.Forms.Label
    Friend WithEvents BgTabellenAufbau As System.ComponentModel.BackgroundWorker
    Friend WithEvents LblTabelle As System.Windows.Forms.Label
    Friend WithEvents TxtTabelle As System.Windows.Forms.TextBox
End Class
