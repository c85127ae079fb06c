<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class video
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(video))
        Me.ButPlay = New System.Windows.Forms.Button()
        Me.ButCue = New System.Windows.Forms.Button()
        Me.ButReview = New System.Windows.Forms.Button()
        Me.ButStop = New System.Windows.Forms.Button()
        Me.Lbl = New System.Windows.Forms.Label()
        Me.TimerStatus = New System.Windows.Forms.Timer(Me.components)
        Me.TimerEinEinhalb = New System.Windows.Forms.Timer(Me.components)
        Me.ButAbAnfang = New System.Windows.Forms.Button()
        Me.Cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TimerReview = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCue = New System.Windows.Forms.Timer(Me.components)
        Me.AxWindowsMediaPlayer1 = New AxWMPLib.AxWindowsMediaPlayer()
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButPlay
        '
        Me.ButPlay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButPlay.Location = New System.Drawing.Point(0, 550)
        Me.ButPlay.Name = "ButPlay"
        Me.ButPlay.Size = New System.Drawing.Size(75, 23)
        Me.ButPlay.TabIndex = 0
        Me.ButPlay.Text = "Play"
        Me.ButPlay.UseCompatibleTextRendering = True
        Me.ButPlay.UseMnemonic = False
        Me.ButPlay.UseVisualStyleBackColor = True
        '
        'ButCue
        '
        Me.ButCue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButCue.Location = New System.Drawing.Point(180, 550)
        Me.ButCue.Name = "ButCue"
        Me.ButCue.Size = New System.Drawing.Size(75, 23)
        Me.ButCue.TabIndex = 1
        Me.ButCue.Text = "Vorwärts"
        Me.ButCue.UseCompatibleTextRendering = True
        Me.ButCue.UseMnemonic = False
        Me.ButCue.UseVisualStyleBackColor = True
        Me.ButCue.Visible = False
        '
        'ButReview
        '
        Me.ButReview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButReview.Location = New System.Drawing.Point(270, 550)
        Me.ButReview.Name = "ButReview"
        Me.ButReview.Size = New System.Drawing.Size(75, 23)
        Me.ButReview.TabIndex = 2
        Me.ButReview.Text = "Rückwärts"
        Me.ButReview.UseCompatibleTextRendering = True
        Me.ButReview.UseMnemonic = False
        Me.ButReview.UseVisualStyleBackColor = True
        Me.ButReview.Visible = False
        '
        'ButStop
        '
        Me.ButStop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButStop.Location = New System.Drawing.Point(90, 550)
        Me.ButStop.Name = "ButStop"
        Me.ButStop.Size = New System.Drawing.Size(75, 23)
        Me.ButStop.TabIndex = 3
        Me.ButStop.Text = "Stop"
        Me.ButStop.UseCompatibleTextRendering = True
        Me.ButStop.UseMnemonic = False
        Me.ButStop.UseVisualStyleBackColor = True
        '
        'Lbl
        '
        Me.Lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Lbl.Location = New System.Drawing.Point(0, 580)
        Me.Lbl.Name = "Lbl"
        Me.Lbl.Size = New System.Drawing.Size(10, 13)
        Me.Lbl.TabIndex = 6
        Me.Lbl.Text = " "
        Me.Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lbl.UseCompatibleTextRendering = True
        Me.Lbl.UseMnemonic = False
        Me.Lbl.Visible = False
        '
        'TimerStatus
        '
        Me.TimerStatus.Interval = 250
        '
        'TimerEinEinhalb
        '
        Me.TimerEinEinhalb.Interval = 2500
        '
        'ButAbAnfang
        '
        Me.ButAbAnfang.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButAbAnfang.Location = New System.Drawing.Point(360, 550)
        Me.ButAbAnfang.Name = "ButAbAnfang"
        Me.ButAbAnfang.Size = New System.Drawing.Size(75, 23)
        Me.ButAbAnfang.TabIndex = 4
        Me.ButAbAnfang.Text = "AbAnfang"
        Me.ButAbAnfang.UseCompatibleTextRendering = True
        Me.ButAbAnfang.UseMnemonic = False
        Me.ButAbAnfang.UseVisualStyleBackColor = True
        Me.ButAbAnfang.Visible = False
        '
        'Cm
        '
        Me.Cm.Name = "Cm"
        Me.Cm.Size = New System.Drawing.Size(61, 4)
        '
        'TimerReview
        '
        Me.TimerReview.Interval = 500
        '
        'TimerCue
        '
        Me.TimerCue.Interval = 500
        '
        'AxWindowsMediaPlayer1
        '
        Me.AxWindowsMediaPlayer1.Enabled = True
        Me.AxWindowsMediaPlayer1.Location = New System.Drawing.Point(0, 0)
        Me.AxWindowsMediaPlayer1.Name = "AxWindowsMediaPlayer1"
        Me.AxWindowsMediaPlayer1.OcxState = CType(resources.GetObject("AxWindowsMediaPlayer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWindowsMediaPlayer1.Size = New System.Drawing.Size(600, 300)
        Me.AxWindowsMediaPlayer1.TabIndex = 5
        Me.AxWindowsMediaPlayer1.TabStop = False
        '
        'video
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 600)
        Me.Controls.Add(Me.ButAbAnfang)
        Me.Controls.Add(Me.Lbl)
        Me.Controls.Add(Me.AxWindowsMediaPlayer1)
        Me.Controls.Add(Me.ButStop)
        Me.Controls.Add(Me.ButReview)
        Me.Controls.Add(Me.ButCue)
        Me.Controls.Add(Me.ButPlay)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "video"
        Me.Text = "Sound und Videos"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButPlay As Button
    Friend WithEvents ButCue As Button
    Friend WithEvents ButReview As Button
    Friend WithEvents ButStop As Button
    Friend WithEvents AxWindowsMediaPlayer1 As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents Lbl As Label
    Friend WithEvents TimerStatus As Timer
    Friend WithEvents TimerEinEinhalb As Timer
    Friend WithEvents ButAbAnfang As Button
    Friend WithEvents Cm As ContextMenuStrip
    Friend WithEvents TimerReview As Timer
    Friend WithEvents TimerCue As Timer
End Class
