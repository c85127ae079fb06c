<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class memo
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
        Me.Lbl = New System.Windows.Forms.Label()
        Me.Txt = New System.Windows.Forms.TextBox()
        Me.Lst = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'Lbl
        '
        Me.Lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Lbl.Location = New System.Drawing.Point(10, 20)
        Me.Lbl.Name = "Lbl"
        Me.Lbl.Size = New System.Drawing.Size(120, 28)
        Me.Lbl.TabIndex = 2
        Me.Lbl.Text = "Neues Memo:"
        Me.Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lbl.UseMnemonic = False
        '
        'Txt
        '
        Me.Txt.AccessibleName = "Neues Memo, Enter speichert"
        Me.Txt.Location = New System.Drawing.Point(130, 20)
        Me.Txt.Name = "Txt"
        Me.Txt.Size = New System.Drawing.Size(700, 28)
        Me.Txt.TabIndex = 1
        '
        'Lst
        '
        Me.Lst.AccessibleName = "Memos"
        Me.Lst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lst.IntegralHeight = False
        Me.Lst.Location = New System.Drawing.Point(10, 60)
        Me.Lst.Name = "Lst"
        Me.Lst.Size = New System.Drawing.Size(820, 250)
        Me.Lst.TabIndex = 0
        '
        'memo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(840, 321)
        Me.Controls.Add(Me.Lst)
        Me.Controls.Add(Me.Txt)
        Me.Controls.Add(Me.Lbl)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "memo"
        Me.Text = "Memos"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lbl As Label
    Friend WithEvents Txt As TextBox
    Friend WithEvents Lst As ListBox
End Class
