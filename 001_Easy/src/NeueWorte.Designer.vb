<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class NeueWorte
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NeueWorte))
        Me.RtfWort = New System.Windows.Forms.RichTextBox()
        Me.LstJNA = New System.Windows.Forms.ListBox()
        Me.LstSchreibweise = New System.Windows.Forms.ListBox()
        Me.LblSilben = New System.Windows.Forms.Label()
        Me.Rtfs = New System.Windows.Forms.RichTextBox()
        Me.CmdSpeichern = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'RtfWort
        '
        Me.RtfWort.AcceptsTab = True
        Me.RtfWort.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfWort.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RtfWort.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfWort.DetectUrls = False
        Me.RtfWort.Location = New System.Drawing.Point(8, 8)
        Me.RtfWort.MaxLength = 100
        Me.RtfWort.Multiline = False
        Me.RtfWort.Name = "RtfWort"
        Me.RtfWort.ReadOnly = True
        Me.RtfWort.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfWort.ShortcutsEnabled = False
        Me.RtfWort.Size = New System.Drawing.Size(300, 20)
        Me.RtfWort.TabIndex = 0
        Me.RtfWort.Text = ""
        '
        'LstJNA
        '
        Me.LstJNA.AccessibleName = "Auswahl Ja Nein Abbrechen"
        Me.LstJNA.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstJNA.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstJNA.FormattingEnabled = True
        Me.LstJNA.Location = New System.Drawing.Point(8, 50)
        Me.LstJNA.Name = "LstJNA"
        Me.LstJNA.Size = New System.Drawing.Size(250, 78)
        Me.LstJNA.TabIndex = 1
        '
        'LstSchreibweise
        '
        Me.LstSchreibweise.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstSchreibweise.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstSchreibweise.FormattingEnabled = True
        Me.LstSchreibweise.Location = New System.Drawing.Point(8, 160)
        Me.LstSchreibweise.Name = "LstSchreibweise"
        Me.LstSchreibweise.Size = New System.Drawing.Size(300, 78)
        Me.LstSchreibweise.TabIndex = 2
        Me.LstSchreibweise.UseTabStops = False
        Me.LstSchreibweise.Visible = False
        '
        'LblSilben
        '
        Me.LblSilben.BackColor = System.Drawing.SystemColors.ControlDark
        Me.LblSilben.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblSilben.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSilben.Location = New System.Drawing.Point(8, 250)
        Me.LblSilben.Name = "LblSilben"
        Me.LblSilben.Size = New System.Drawing.Size(147, 16)
        Me.LblSilben.TabIndex = 10
        Me.LblSilben.Text = "Längen der Silben?"
        Me.LblSilben.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblSilben.UseCompatibleTextRendering = True
        Me.LblSilben.UseMnemonic = False
        '
        'Rtfs
        '
        Me.Rtfs.AcceptsTab = True
        Me.Rtfs.AccessibleName = "Längen der Silben angeben"
        Me.Rtfs.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Rtfs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Rtfs.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtfs.DetectUrls = False
        Me.Rtfs.Location = New System.Drawing.Point(260, 250)
        Me.Rtfs.MaxLength = 12
        Me.Rtfs.Multiline = False
        Me.Rtfs.Name = "Rtfs"
        Me.Rtfs.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.Rtfs.ShortcutsEnabled = False
        Me.Rtfs.Size = New System.Drawing.Size(100, 96)
        Me.Rtfs.TabIndex = 3
        Me.Rtfs.Text = ""
        '
        'CmdSpeichern
        '
        Me.CmdSpeichern.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdSpeichern.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdSpeichern.Location = New System.Drawing.Point(30, 300)
        Me.CmdSpeichern.Name = "CmdSpeichern"
        Me.CmdSpeichern.Size = New System.Drawing.Size(75, 23)
        Me.CmdSpeichern.TabIndex = 4
        Me.CmdSpeichern.Text = "Speichern"
        Me.CmdSpeichern.UseCompatibleTextRendering = True
        Me.CmdSpeichern.UseMnemonic = False
        Me.CmdSpeichern.UseVisualStyleBackColor = True
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbruch.Location = New System.Drawing.Point(130, 300)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.CmdAbbruch.TabIndex = 5
        Me.CmdAbbruch.Text = "Abbrechen"
        Me.CmdAbbruch.UseCompatibleTextRendering = True
        Me.CmdAbbruch.UseMnemonic = False
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        '
        'NeueWorte
        '
        Me.AccessibleName = "Neue Worte"
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(300, 434)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdSpeichern)
        Me.Controls.Add(Me.Rtfs)
        Me.Controls.Add(Me.LblSilben)
        Me.Controls.Add(Me.LstSchreibweise)
        Me.Controls.Add(Me.LstJNA)
        Me.Controls.Add(Me.RtfWort)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NeueWorte"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RtfWort As RichTextBox
    Friend WithEvents LstJNA As ListBox
    Friend WithEvents LstSchreibweise As ListBox
    Friend WithEvents LblSilben As Label
    Friend WithEvents Rtfs As RichTextBox
    Friend WithEvents CmdSpeichern As Button
    Friend WithEvents CmdAbbruch As Button
End Class
