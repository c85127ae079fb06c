<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class notizen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(notizen))
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.Cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmBlock = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LabelVorRichEditNötig = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'rtf
        '
        Me.rtf.AccessibleName = ""
        Me.rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtf.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rtf.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rtf.Location = New System.Drawing.Point(8, 8)
        Me.rtf.Name = "rtf"
        Me.rtf.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtf.Size = New System.Drawing.Size(1020, 650)
        Me.rtf.TabIndex = 0
        Me.rtf.Text = ""
        Me.rtf.Visible = False
        '
        'Cm
        '
        Me.Cm.Name = "Cm"
        Me.Cm.Size = New System.Drawing.Size(61, 4)
        '
        'CmBlock
        '
        Me.CmBlock.Name = "CmBlock"
        Me.CmBlock.Size = New System.Drawing.Size(61, 4)
        '
        'LabelVorRichEditNötig
        '
        Me.LabelVorRichEditNötig.AutoSize = True
        Me.LabelVorRichEditNötig.Location = New System.Drawing.Point(0, 0)
        Me.LabelVorRichEditNötig.Name = "LabelVorRichEditNötig"
        Me.LabelVorRichEditNötig.Size = New System.Drawing.Size(10, 13)
        Me.LabelVorRichEditNötig.TabIndex = 2
        Me.LabelVorRichEditNötig.Text = " "
        '
        'notizen
        '
        Me.AccessibleDescription = ""
        Me.AccessibleName = "Notizen"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1012, 650)
        Me.Controls.Add(Me.LabelVorRichEditNötig)
        Me.Controls.Add(Me.rtf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "notizen"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cm As ContextMenuStrip
    Friend WithEvents CmBlock As ContextMenuStrip
    Friend WithEvents rtf As RichTextBox
    Friend WithEvents LabelVorRichEditNötig As Label
End Class
