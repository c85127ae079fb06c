<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class feiertage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Feiertage))
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LblHilfe = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'rtf
        '
        Me.rtf.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtf.DetectUrls = False
        Me.rtf.Location = New System.Drawing.Point(8, 8)
        Me.rtf.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.rtf.Name = "rtf"
        Me.rtf.ReadOnly = True
        Me.rtf.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtf.ShortcutsEnabled = False
        Me.rtf.Size = New System.Drawing.Size(400, 450)
        Me.rtf.TabIndex = 0
        Me.rtf.Text = ""
        Me.rtf.Visible = False
        '
        'cm
        '
        Me.cm.Name = "cm"
        Me.cm.Size = New System.Drawing.Size(61, 4)
        '
        'LblHilfe
        '
        Me.LblHilfe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHilfe.Location = New System.Drawing.Point(420, 100)
        Me.LblHilfe.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LblHilfe.Name = "LblHilfe"
        Me.LblHilfe.Size = New System.Drawing.Size(160, 80)
        Me.LblHilfe.TabIndex = 1
        Me.LblHilfe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblHilfe.UseCompatibleTextRendering = True
        Me.LblHilfe.UseMnemonic = False
        '
        'feiertage
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1020, 741)
        Me.Controls.Add(Me.LblHilfe)
        Me.Controls.Add(Me.rtf)
        Me.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "feiertage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rtf As RichTextBox
    Friend WithEvents cm As ContextMenuStrip
    Friend WithEvents LblHilfe As Label
End Class
