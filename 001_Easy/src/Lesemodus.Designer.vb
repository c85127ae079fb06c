<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Lesemodus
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
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.LsvTab = New System.Windows.Forms.ListView()
        Me.Cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LblStatus = New System.Windows.Forms.Label()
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
        Me.rtf.ReadOnly = True
        Me.rtf.ShortcutsEnabled = False
        Me.rtf.Size = New System.Drawing.Size(1000, 500)
        Me.rtf.TabIndex = 0
        Me.rtf.Text = ""
        Me.rtf.WordWrap = False
        '
        'LsvTab
        '
        Me.LsvTab.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LsvTab.HideSelection = False
        Me.LsvTab.Location = New System.Drawing.Point(8, 8)
        Me.LsvTab.MultiSelect = False
        Me.LsvTab.Name = "LsvTab"
        Me.LsvTab.ShowGroups = False
        Me.LsvTab.Size = New System.Drawing.Size(1000, 500)
        Me.LsvTab.TabIndex = 2
        Me.LsvTab.UseCompatibleStateImageBehavior = False
        Me.LsvTab.View = System.Windows.Forms.View.List
        Me.LsvTab.Visible = False
        '
        'Cm
        '
        Me.Cm.Name = "Cm"
        Me.Cm.Size = New System.Drawing.Size(61, 4)
        '
        'LblStatus
        '
        Me.LblStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblStatus.Location = New System.Drawing.Point(8, 550)
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Size = New System.Drawing.Size(600, 13)
        Me.LblStatus.TabIndex = 3
        Me.LblStatus.Text = "Label1"
        Me.LblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblStatus.UseCompatibleTextRendering = True
        Me.LblStatus.UseMnemonic = False
        '
        'Lesemodus
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1012, 650)
        Me.Controls.Add(Me.LblStatus)
        Me.Controls.Add(Me.LsvTab)
        Me.Controls.Add(Me.rtf)
        Me.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "Lesemodus"
        Me.Text = "Lesemodus"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rtf As RichTextBox
    Friend WithEvents LsvTab As ListView
    Friend WithEvents Cm As ContextMenuStrip
    Friend WithEvents LblStatus As Label
End Class
