<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Bausteine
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Bausteine))
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.lsv = New System.Windows.Forms.ListView()
        Me.cmBlock = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmLst = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmRtf = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LsvTbs = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'rtf
        '
        Me.rtf.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtf.DetectUrls = False
        Me.rtf.Location = New System.Drawing.Point(8, 8)
        Me.rtf.Name = "rtf"
        Me.rtf.Size = New System.Drawing.Size(500, 400)
        Me.rtf.TabIndex = 5
        Me.rtf.Text = "TBS:<Name für den TBS>"
        Me.rtf.Visible = False
        '
        'lsv
        '
        Me.lsv.AccessibleName = "Verfügbare Feldnamen"
        Me.lsv.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.lsv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsv.HideSelection = False
        Me.lsv.Location = New System.Drawing.Point(100, 100)
        Me.lsv.MultiSelect = False
        Me.lsv.Name = "lsv"
        Me.lsv.Size = New System.Drawing.Size(120, 297)
        Me.lsv.TabIndex = 8
        Me.lsv.UseCompatibleStateImageBehavior = False
        Me.lsv.View = System.Windows.Forms.View.List
        Me.lsv.Visible = False
        '
        'cmBlock
        '
        Me.cmBlock.Name = "cmBlock"
        Me.cmBlock.Size = New System.Drawing.Size(61, 4)
        '
        'CmLst
        '
        Me.CmLst.Name = "CmLst"
        Me.CmLst.Size = New System.Drawing.Size(61, 4)
        '
        'CmRtf
        '
        Me.CmRtf.Name = "CmRtf"
        Me.CmRtf.Size = New System.Drawing.Size(61, 4)
        '
        'LsvTbs
        '
        Me.LsvTbs.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LsvTbs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LsvTbs.HideSelection = False
        Me.LsvTbs.Location = New System.Drawing.Point(0, 0)
        Me.LsvTbs.MultiSelect = False
        Me.LsvTbs.Name = "LsvTbs"
        Me.LsvTbs.Size = New System.Drawing.Size(400, 400)
        Me.LsvTbs.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LsvTbs.TabIndex = 9
        Me.LsvTbs.UseCompatibleStateImageBehavior = False
        Me.LsvTbs.View = System.Windows.Forms.View.List
        Me.LsvTbs.Visible = False
        '
        'Bausteine
        '
        Me.AccessibleDescription = "TBS"
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1012, 733)
        Me.Controls.Add(Me.LsvTbs)
        Me.Controls.Add(Me.lsv)
        Me.Controls.Add(Me.rtf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Bausteine"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rtf As RichTextBox
    Friend WithEvents lsv As ListView
    Friend WithEvents cmBlock As ContextMenuStrip
    Friend WithEvents CmLst As ContextMenuStrip
    Friend WithEvents CmRtf As ContextMenuStrip
    Friend WithEvents LsvTbs As ListView
End Class
