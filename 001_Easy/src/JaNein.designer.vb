<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JaNein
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
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdAbb = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Lbl
        '
        Me.Lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl.Location = New System.Drawing.Point(10, 62)
        Me.Lbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl.Name = "Lbl"
        Me.Lbl.Size = New System.Drawing.Size(400, 28)
        Me.Lbl.TabIndex = 0
        Me.Lbl.Text = "Label1"
        Me.Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lbl.UseCompatibleTextRendering = True
        Me.Lbl.UseMnemonic = False
        '
        'CmdOk
        '
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.CmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOk.Location = New System.Drawing.Point(453, 62)
        Me.CmdOk.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(40, 28)
        Me.CmdOk.TabIndex = 1
        Me.CmdOk.Text = "Ja"
        Me.CmdOk.UseMnemonic = False
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'CmdAbb
        '
        Me.CmdAbb.DialogResult = System.Windows.Forms.DialogResult.No
        Me.CmdAbb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbb.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAbb.Location = New System.Drawing.Point(493, 62)
        Me.CmdAbb.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdAbb.Name = "CmdAbb"
        Me.CmdAbb.Size = New System.Drawing.Size(100, 28)
        Me.CmdAbb.TabIndex = 2
        Me.CmdAbb.Text = "Nein"
        Me.CmdAbb.UseMnemonic = False
        Me.CmdAbb.UseVisualStyleBackColor = True
        '
        'JaNein
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(600, 321)
        Me.Controls.Add(Me.CmdAbb)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.Lbl)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "JaNein"
        Me.Text = "Abfrage"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Lbl As Label
    Friend WithEvents CmdOk As Button
    Friend WithEvents CmdAbb As Button
End Class
