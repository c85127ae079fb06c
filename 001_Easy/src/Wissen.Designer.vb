<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Wissen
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
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Wissen))
        Me.LstNw = New System.Windows.Forms.ListBox()
        Me.Rtf = New System.Windows.Forms.RichTextBox()
        Me.lblHilfe = New System.Windows.Forms.Label()
        Me.Cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lsvVögel = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'LstNw
        '
        Me.LstNw.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstNw.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstNw.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstNw.FormattingEnabled = True
        Me.LstNw.Location = New System.Drawing.Point(8, 30)
        Me.LstNw.Name = "LstNw"
        Me.LstNw.Size = New System.Drawing.Size(300, 338)
        Me.LstNw.TabIndex = 0
        Me.LstNw.Visible = False
        '
        'Rtf
        '
        Me.Rtf.AccessibleName = "Ergebnisse"
        Me.Rtf.AcceptsTab = True
        Me.Rtf.AutoWordSelection = True
        Me.Rtf.BackColor = System.Drawing.SystemColors.Window
        Me.Rtf.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtf.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rtf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Rtf.Location = New System.Drawing.Point(8, 30)
        Me.Rtf.Name = "Rtf"
        Me.Rtf.ReadOnly = True
        Me.Rtf.RightMargin = 800
        Me.Rtf.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.Rtf.Size = New System.Drawing.Size(550, 500)
        Me.Rtf.TabIndex = 1
        Me.Rtf.Text = ""
        Me.Rtf.Visible = False
        '
        'lblHilfe
        '
        Me.lblHilfe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblHilfe.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHilfe.Location = New System.Drawing.Point(0, 0)
        Me.lblHilfe.Name = "lblHilfe"
        Me.lblHilfe.Size = New System.Drawing.Size(500, 18)
        Me.lblHilfe.TabIndex = 3
        Me.lblHilfe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblHilfe.UseCompatibleTextRendering = True
        Me.lblHilfe.UseMnemonic = False
        Me.lblHilfe.Visible = False
        '
        'Cm
        '
        Me.Cm.Name = "Cm"
        Me.Cm.Size = New System.Drawing.Size(61, 4)
        '
        'lsvVögel
        '
        Me.lsvVögel.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.lsvVögel.AutoArrange = False
        Me.lsvVögel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsvVögel.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvVögel.HideSelection = False
        Me.lsvVögel.LabelWrap = False
        Me.lsvVögel.Location = New System.Drawing.Point(8, 30)
        Me.lsvVögel.MultiSelect = False
        Me.lsvVögel.Name = "lsvVögel"
        Me.lsvVögel.ShowGroups = False
        Me.lsvVögel.Size = New System.Drawing.Size(200, 300)
        Me.lsvVögel.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lsvVögel.TabIndex = 7
        Me.lsvVögel.UseCompatibleStateImageBehavior = False
        Me.lsvVögel.View = System.Windows.Forms.View.List
        Me.lsvVögel.Visible = False
        '
        'Wissen
        '
        Me.AccessibleName = "Wissensbasis"
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1020, 700)
        Me.Controls.Add(Me.lsvVögel)
        Me.Controls.Add(Me.lblHilfe)
        Me.Controls.Add(Me.Rtf)
        Me.Controls.Add(Me.LstNw)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Wissen"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LstNw As ListBox
    Friend WithEvents Rtf As RichTextBox
    Friend WithEvents lblHilfe As System.Windows.Forms.Label
    Friend WithEvents Cm As ContextMenuStrip
    Friend WithEvents lsvVögel As ListView
End Class
