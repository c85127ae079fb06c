<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyApps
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyApps))
        Me.Tv = New System.Windows.Forms.TreeView()
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.LblHilfe = New System.Windows.Forms.Label()
        Me.LblMoment = New System.Windows.Forms.Label()
        Me.LstMemos = New System.Windows.Forms.ListBox()
        Me.Cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LstSwd = New System.Windows.Forms.ListBox()
        Me.TimerCounter = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Tv
        '
        Me.Tv.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Tv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Tv.Location = New System.Drawing.Point(0, 0)
        Me.Tv.Name = "Tv"
        Me.Tv.Size = New System.Drawing.Size(400, 500)
        Me.Tv.TabIndex = 0
        Me.Tv.Visible = False
        '
        'rtf
        '
        Me.rtf.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtf.Location = New System.Drawing.Point(8, 8)
        Me.rtf.Name = "rtf"
        Me.rtf.Size = New System.Drawing.Size(400, 400)
        Me.rtf.TabIndex = 1
        Me.rtf.Text = ""
        Me.rtf.Visible = False
        '
        'LblHilfe
        '
        Me.LblHilfe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHilfe.Location = New System.Drawing.Point(280, 24)
        Me.LblHilfe.Name = "LblHilfe"
        Me.LblHilfe.Size = New System.Drawing.Size(300, 120)
        Me.LblHilfe.TabIndex = 4
        Me.LblHilfe.Text = "Hilfstext "
        Me.LblHilfe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblHilfe.UseCompatibleTextRendering = True
        Me.LblHilfe.UseMnemonic = False
        Me.LblHilfe.Visible = False
        '
        'LblMoment
        '
        Me.LblMoment.AccessibleName = "Moment bitte..."
        Me.LblMoment.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LblMoment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblMoment.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMoment.Location = New System.Drawing.Point(50, 150)
        Me.LblMoment.Name = "LblMoment"
        Me.LblMoment.Size = New System.Drawing.Size(120, 20)
        Me.LblMoment.TabIndex = 5
        Me.LblMoment.Text = "Moment bitte..."
        Me.LblMoment.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblMoment.UseCompatibleTextRendering = True
        Me.LblMoment.UseMnemonic = False
        Me.LblMoment.Visible = False
        '
        'LstMemos
        '
        Me.LstMemos.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstMemos.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstMemos.FormattingEnabled = True
        Me.LstMemos.Location = New System.Drawing.Point(8, 8)
        Me.LstMemos.Name = "LstMemos"
        Me.LstMemos.Size = New System.Drawing.Size(120, 195)
        Me.LstMemos.Sorted = True
        Me.LstMemos.TabIndex = 6
        Me.LstMemos.Visible = False
        '
        'Cm
        '
        Me.Cm.Name = "Cm"
        Me.Cm.Size = New System.Drawing.Size(61, 4)
        '
        'LstSwd
        '
        Me.LstSwd.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstSwd.FormattingEnabled = True
        Me.LstSwd.Location = New System.Drawing.Point(0, 20)
        Me.LstSwd.Name = "LstSwd"
        Me.LstSwd.Size = New System.Drawing.Size(300, 494)
        Me.LstSwd.Sorted = True
        Me.LstSwd.TabIndex = 7
        Me.LstSwd.Visible = False
        '
        'TimerCounter
        '
        Me.TimerCounter.Interval = 60000
        '
        'MyApps
        '
        Me.AccessibleName = "Apps"
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1012, 650)
        Me.Controls.Add(Me.LstSwd)
        Me.Controls.Add(Me.LstMemos)
        Me.Controls.Add(Me.LblMoment)
        Me.Controls.Add(Me.LblHilfe)
        Me.Controls.Add(Me.rtf)
        Me.Controls.Add(Me.Tv)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "MyApps"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tv As TreeView
    Friend WithEvents rtf As RichTextBox
    Friend WithEvents LblHilfe As Label
    Friend WithEvents LblMoment As Label
    Friend WithEvents LstMemos As ListBox
    Friend WithEvents Cm As ContextMenuStrip
    Friend WithEvents LstSwd As ListBox
    Friend WithEvents TimerCounter As Timer
End Class
