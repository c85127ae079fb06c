<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CdPlayer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CmdPlay = New System.Windows.Forms.Button()
        Me.CmdStop = New System.Windows.Forms.Button()
        Me.LblTitelNr = New System.Windows.Forms.Label()
        Me.CmdVorher = New System.Windows.Forms.Button()
        Me.CmdNächster = New System.Windows.Forms.Button()
        Me.CmdRev = New System.Windows.Forms.Button()
        Me.CmdCueV = New System.Windows.Forms.Button()
        Me.CmdLautstärke = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CmdPlay
        '
        Me.CmdPlay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdPlay.Location = New System.Drawing.Point(10, 100)
        Me.CmdPlay.Name = "CmdPlay"
        Me.CmdPlay.Size = New System.Drawing.Size(75, 23)
        Me.CmdPlay.TabIndex = 0
        Me.CmdPlay.Text = "Start"
        Me.CmdPlay.UseMnemonic = False
        Me.CmdPlay.UseVisualStyleBackColor = True
        '
        'CmdStop
        '
        Me.CmdStop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdStop.Location = New System.Drawing.Point(100, 100)
        Me.CmdStop.Name = "CmdStop"
        Me.CmdStop.Size = New System.Drawing.Size(75, 23)
        Me.CmdStop.TabIndex = 1
        Me.CmdStop.Text = "Abbrechen"
        Me.CmdStop.UseMnemonic = False
        Me.CmdStop.UseVisualStyleBackColor = True
        '
        'LblTitelNr
        '
        Me.LblTitelNr.AutoSize = True
        Me.LblTitelNr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblTitelNr.Location = New System.Drawing.Point(10, 450)
        Me.LblTitelNr.Name = "LblTitelNr"
        Me.LblTitelNr.Size = New System.Drawing.Size(39, 13)
        Me.LblTitelNr.TabIndex = 2
        Me.LblTitelNr.Text = "Label1"
        Me.LblTitelNr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblTitelNr.UseMnemonic = False
        '
        'CmdVorher
        '
        Me.CmdVorher.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdVorher.Location = New System.Drawing.Point(200, 100)
        Me.CmdVorher.Name = "CmdVorher"
        Me.CmdVorher.Size = New System.Drawing.Size(100, 23)
        Me.CmdVorher.TabIndex = 3
        Me.CmdVorher.Text = "Vorheriger Titel"
        Me.CmdVorher.UseMnemonic = False
        Me.CmdVorher.UseVisualStyleBackColor = True
        '
        'CmdNächster
        '
        Me.CmdNächster.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdNächster.Location = New System.Drawing.Point(320, 100)
        Me.CmdNächster.Name = "CmdNächster"
        Me.CmdNächster.Size = New System.Drawing.Size(100, 23)
        Me.CmdNächster.TabIndex = 4
        Me.CmdNächster.Text = "Nächster Titel"
        Me.CmdNächster.UseMnemonic = False
        Me.CmdNächster.UseVisualStyleBackColor = True
        '
        'CmdRev
        '
        Me.CmdRev.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdRev.Location = New System.Drawing.Point(100, 420)
        Me.CmdRev.Name = "CmdRev"
        Me.CmdRev.Size = New System.Drawing.Size(75, 23)
        Me.CmdRev.TabIndex = 5
        Me.CmdRev.Text = "Rücksprung"
        Me.CmdRev.UseMnemonic = False
        Me.CmdRev.UseVisualStyleBackColor = True
        '
        'CmdCueV
        '
        Me.CmdCueV.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdCueV.Location = New System.Drawing.Point(200, 420)
        Me.CmdCueV.Name = "CmdCueV"
        Me.CmdCueV.Size = New System.Drawing.Size(120, 23)
        Me.CmdCueV.TabIndex = 6
        Me.CmdCueV.Text = "Sprung vorwärts"
        Me.CmdCueV.UseMnemonic = False
        Me.CmdCueV.UseVisualStyleBackColor = True
        '
        'CmdLautstärke
        '
        Me.CmdLautstärke.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdLautstärke.Location = New System.Drawing.Point(330, 420)
        Me.CmdLautstärke.Name = "CmdLautstärke"
        Me.CmdLautstärke.Size = New System.Drawing.Size(120, 23)
        Me.CmdLautstärke.TabIndex = 7
        Me.CmdLautstärke.Text = "Lautstärke"
        Me.CmdLautstärke.UseMnemonic = False
        Me.CmdLautstärke.UseVisualStyleBackColor = True
        '
        'CdPlayer
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(494, 471)
        Me.Controls.Add(Me.CmdLautstärke)
        Me.Controls.Add(Me.CmdCueV)
        Me.Controls.Add(Me.CmdRev)
        Me.Controls.Add(Me.CmdNächster)
        Me.Controls.Add(Me.CmdVorher)
        Me.Controls.Add(Me.LblTitelNr)
        Me.Controls.Add(Me.CmdStop)
        Me.Controls.Add(Me.CmdPlay)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "CdPlayer"
        Me.Text = "CdPlayer"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CmdPlay As System.Windows.Forms.Button
    Friend WithEvents CmdStop As System.Windows.Forms.Button
    Friend WithEvents LblTitelNr As System.Windows.Forms.Label
    Friend WithEvents CmdVorher As System.Windows.Forms.Button
    Friend WithEvents CmdNächster As System.Windows.Forms.Button
    Friend WithEvents CmdRev As System.Windows.Forms.Button
    Friend WithEvents CmdCueV As System.Windows.Forms.Button
    Friend WithEvents CmdLautstärke As System.Windows.Forms.Button
End Class
