<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class quickies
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(quickies))
        Me.lsv = New System.Windows.Forms.ListView()
        Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'lsv
        '
        Me.lsv.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.lsv.Alignment = System.Windows.Forms.ListViewAlignment.Default
        Me.lsv.AutoArrange = False
        Me.lsv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsv.FullRowSelect = True
        Me.lsv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lsv.LabelWrap = False
        Me.lsv.Location = New System.Drawing.Point(8, 8)
        Me.lsv.MultiSelect = False
        Me.lsv.Name = "lsv"
        Me.lsv.ShowGroups = False
        Me.lsv.Size = New System.Drawing.Size(300, 500)
        Me.lsv.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lsv.TabIndex = 5
        Me.lsv.UseCompatibleStateImageBehavior = False
        Me.lsv.View = System.Windows.Forms.View.List
        Me.lsv.Visible = False
        '
        'cm
        '
        Me.cm.Name = "cm"
        Me.cm.Size = New System.Drawing.Size(61, 4)
        '
        'quickies
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1020, 561)
        Me.Controls.Add(Me.lsv)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "quickies"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lsv As System.Windows.Forms.ListView
End Class
