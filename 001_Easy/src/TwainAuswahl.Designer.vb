<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TwainAuswahl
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
    'Das Bearbeiten mit dem Code-Editor ist NICHT möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LFarbe = New System.Windows.Forms.ListBox()
        Me.LAufl = New System.Windows.Forms.ListBox()
        Me.LHell = New System.Windows.Forms.ListBox()
        Me.LKontrast = New System.Windows.Forms.ListBox()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.CmdZurücksetzen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LFarbe
        '
        Me.LFarbe.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LFarbe.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LFarbe.FormattingEnabled = True
        Me.LFarbe.ItemHeight = 16
        Me.LFarbe.Location = New System.Drawing.Point(0, 0)
        Me.LFarbe.Margin = New System.Windows.Forms.Padding(4)
        Me.LFarbe.Name = "LFarbe"
        Me.LFarbe.Size = New System.Drawing.Size(159, 48)
        Me.LFarbe.TabIndex = 0
        Me.LFarbe.Visible = False
        '
        'LAufl
        '
        Me.LAufl.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LAufl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LAufl.FormattingEnabled = True
        Me.LAufl.ItemHeight = 16
        Me.LAufl.Location = New System.Drawing.Point(180, 0)
        Me.LAufl.Margin = New System.Windows.Forms.Padding(4)
        Me.LAufl.Name = "LAufl"
        Me.LAufl.Size = New System.Drawing.Size(159, 80)
        Me.LAufl.TabIndex = 1
        Me.LAufl.Visible = False
        '
        'LHell
        '
        Me.LHell.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LHell.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LHell.FormattingEnabled = True
        Me.LHell.ItemHeight = 16
        Me.LHell.Location = New System.Drawing.Point(0, 120)
        Me.LHell.Margin = New System.Windows.Forms.Padding(4)
        Me.LHell.Name = "LHell"
        Me.LHell.Size = New System.Drawing.Size(159, 304)
        Me.LHell.TabIndex = 2
        Me.LHell.Visible = False
        '
        'LKontrast
        '
        Me.LKontrast.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LKontrast.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LKontrast.FormattingEnabled = True
        Me.LKontrast.ItemHeight = 16
        Me.LKontrast.Location = New System.Drawing.Point(180, 120)
        Me.LKontrast.Margin = New System.Windows.Forms.Padding(4)
        Me.LKontrast.Name = "LKontrast"
        Me.LKontrast.Size = New System.Drawing.Size(159, 304)
        Me.LKontrast.TabIndex = 3
        Me.LKontrast.Visible = False
        '
        'CmdOk
        '
        Me.CmdOk.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOk.Location = New System.Drawing.Point(13, 450)
        Me.CmdOk.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(100, 28)
        Me.CmdOk.TabIndex = 4
        Me.CmdOk.Text = "OK"
        Me.CmdOk.UseCompatibleTextRendering = True
        Me.CmdOk.UseMnemonic = False
        Me.CmdOk.UseVisualStyleBackColor = True
        Me.CmdOk.Visible = False
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.CmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbruch.Location = New System.Drawing.Point(133, 450)
        Me.CmdAbbruch.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(133, 28)
        Me.CmdAbbruch.TabIndex = 5
        Me.CmdAbbruch.Text = "Abbrechen"
        Me.CmdAbbruch.UseCompatibleTextRendering = True
        Me.CmdAbbruch.UseMnemonic = False
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        Me.CmdAbbruch.Visible = False
        '
        'CmdZurücksetzen
        '
        Me.CmdZurücksetzen.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.CmdZurücksetzen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdZurücksetzen.Location = New System.Drawing.Point(413, 450)
        Me.CmdZurücksetzen.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdZurücksetzen.Name = "CmdZurücksetzen"
        Me.CmdZurücksetzen.Size = New System.Drawing.Size(133, 28)
        Me.CmdZurücksetzen.TabIndex = 6
        Me.CmdZurücksetzen.Text = "Zurücksetzen"
        Me.CmdZurücksetzen.UseCompatibleTextRendering = True
        Me.CmdZurücksetzen.UseMnemonic = False
        Me.CmdZurücksetzen.UseVisualStyleBackColor = True
        Me.CmdZurücksetzen.Visible = False
        '
        'TwainAuswahl
        '
        Me.AccessibleName = "ScanEinstellungen"
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 473)
        Me.Controls.Add(Me.CmdZurücksetzen)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.LKontrast)
        Me.Controls.Add(Me.LHell)
        Me.Controls.Add(Me.LAufl)
        Me.Controls.Add(Me.LFarbe)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TwainAuswahl"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TwainAuswahl"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LFarbe As ListBox
    Friend WithEvents LAufl As ListBox
    Friend WithEvents LHell As ListBox
    Friend WithEvents LKontrast As ListBox
    Friend WithEvents CmdOk As Button
    Friend WithEvents CmdAbbruch As Button
    Friend WithEvents CmdZurücksetzen As Button
End Class
