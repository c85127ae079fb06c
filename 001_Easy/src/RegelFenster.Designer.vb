<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegelFenster
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    'ACHTUNG: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Modifizieren kann mit dem Windows Form-Designer erfolgen.  
    'Das Modifizieren mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RegelFenster))
        Me.LstWelchesFeld = New System.Windows.Forms.ListBox()
        Me.LstWasTun = New System.Windows.Forms.ListBox()
        Me.CmdNeueRegel = New System.Windows.Forms.Button()
        Me.CmdRegelSave = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.LstOrdner = New System.Windows.Forms.ListBox()
        Me.LstRegelliste = New System.Windows.Forms.ListBox()
        Me.RtfSuchwort = New System.Windows.Forms.RichTextBox()
        Me.CmdOrdner = New System.Windows.Forms.Button()
        Me.LSuche = New System.Windows.Forms.TextBox()
        Me.LblOrd = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LstWelchesFeld
        '
        Me.LstWelchesFeld.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstWelchesFeld.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstWelchesFeld.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstWelchesFeld.FormattingEnabled = True
        Me.LstWelchesFeld.Location = New System.Drawing.Point(8, 100)
        Me.LstWelchesFeld.Name = "LstWelchesFeld"
        Me.LstWelchesFeld.Size = New System.Drawing.Size(150, 78)
        Me.LstWelchesFeld.TabIndex = 1
        '
        'LstWasTun
        '
        Me.LstWasTun.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstWasTun.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstWasTun.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstWasTun.FormattingEnabled = True
        Me.LstWasTun.Location = New System.Drawing.Point(0, 250)
        Me.LstWasTun.Name = "LstWasTun"
        Me.LstWasTun.Size = New System.Drawing.Size(300, 52)
        Me.LstWasTun.TabIndex = 2
        '
        'CmdNeueRegel
        '
        Me.CmdNeueRegel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdNeueRegel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdNeueRegel.Location = New System.Drawing.Point(240, 500)
        Me.CmdNeueRegel.Name = "CmdNeueRegel"
        Me.CmdNeueRegel.Size = New System.Drawing.Size(150, 23)
        Me.CmdNeueRegel.TabIndex = 3
        Me.CmdNeueRegel.Text = " Neue Regel erstellen... "
        Me.CmdNeueRegel.UseCompatibleTextRendering = True
        Me.CmdNeueRegel.UseMnemonic = False
        Me.CmdNeueRegel.UseVisualStyleBackColor = True
        '
        'CmdRegelSave
        '
        Me.CmdRegelSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdRegelSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdRegelSave.Location = New System.Drawing.Point(8, 500)
        Me.CmdRegelSave.Name = "CmdRegelSave"
        Me.CmdRegelSave.Size = New System.Drawing.Size(98, 23)
        Me.CmdRegelSave.TabIndex = 4
        Me.CmdRegelSave.Text = " Regel speichern"
        Me.CmdRegelSave.UseCompatibleTextRendering = True
        Me.CmdRegelSave.UseMnemonic = False
        Me.CmdRegelSave.UseVisualStyleBackColor = True
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbruch.Location = New System.Drawing.Point(100, 500)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(98, 23)
        Me.CmdAbbruch.TabIndex = 5
        Me.CmdAbbruch.Text = " Abbrechen"
        Me.CmdAbbruch.UseCompatibleTextRendering = True
        Me.CmdAbbruch.UseMnemonic = False
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        '
        'LstOrdner
        '
        Me.LstOrdner.AccessibleName = "Ordnerliste"
        Me.LstOrdner.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstOrdner.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstOrdner.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstOrdner.FormattingEnabled = True
        Me.LstOrdner.Location = New System.Drawing.Point(80, 370)
        Me.LstOrdner.Name = "LstOrdner"
        Me.LstOrdner.Size = New System.Drawing.Size(150, 117)
        Me.LstOrdner.TabIndex = 3
        '
        'LstRegelliste
        '
        Me.LstRegelliste.AccessibleName = "RegelListe"
        Me.LstRegelliste.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstRegelliste.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstRegelliste.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstRegelliste.FormattingEnabled = True
        Me.LstRegelliste.Location = New System.Drawing.Point(8, 8)
        Me.LstRegelliste.Name = "LstRegelliste"
        Me.LstRegelliste.Size = New System.Drawing.Size(200, 52)
        Me.LstRegelliste.Sorted = True
        Me.LstRegelliste.TabIndex = 0
        '
        'RtfSuchwort
        '
        Me.RtfSuchwort.AccessibleName = "Suchwort"
        Me.RtfSuchwort.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfSuchwort.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RtfSuchwort.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfSuchwort.DetectUrls = False
        Me.RtfSuchwort.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtfSuchwort.Location = New System.Drawing.Point(110, 200)
        Me.RtfSuchwort.MaxLength = 64
        Me.RtfSuchwort.Multiline = False
        Me.RtfSuchwort.Name = "RtfSuchwort"
        Me.RtfSuchwort.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RtfSuchwort.Size = New System.Drawing.Size(300, 18)
        Me.RtfSuchwort.TabIndex = 2
        Me.RtfSuchwort.Text = ""
        Me.RtfSuchwort.WordWrap = False
        '
        'CmdOrdner
        '
        Me.CmdOrdner.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdOrdner.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOrdner.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOrdner.Location = New System.Drawing.Point(8, 320)
        Me.CmdOrdner.Name = "CmdOrdner"
        Me.CmdOrdner.Size = New System.Drawing.Size(150, 23)
        Me.CmdOrdner.TabIndex = 3
        Me.CmdOrdner.Text = " Neuen Ordner anlegen..."
        Me.CmdOrdner.UseCompatibleTextRendering = True
        Me.CmdOrdner.UseMnemonic = False
        Me.CmdOrdner.UseVisualStyleBackColor = True
        '
        'LSuche
        '
        Me.LSuche.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LSuche.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LSuche.Cursor = System.Windows.Forms.Cursors.Default
        Me.LSuche.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LSuche.Location = New System.Drawing.Point(8, 200)
        Me.LSuche.MaxLength = 5
        Me.LSuche.Name = "LSuche"
        Me.LSuche.ReadOnly = True
        Me.LSuche.ShortcutsEnabled = False
        Me.LSuche.Size = New System.Drawing.Size(80, 19)
        Me.LSuche.TabIndex = 9
        Me.LSuche.TabStop = False
        Me.LSuche.Text = "nach:"
        Me.LSuche.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LblOrd
        '
        Me.LblOrd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblOrd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblOrd.Location = New System.Drawing.Point(8, 370)
        Me.LblOrd.Name = "LblOrd"
        Me.LblOrd.Size = New System.Drawing.Size(75, 19)
        Me.LblOrd.TabIndex = 10
        Me.LblOrd.Text = "Ordner:"
        Me.LblOrd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblOrd.UseCompatibleTextRendering = True
        Me.LblOrd.UseMnemonic = False
        '
        'RegelFenster
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 542)
        Me.Controls.Add(Me.LblOrd)
        Me.Controls.Add(Me.LSuche)
        Me.Controls.Add(Me.CmdOrdner)
        Me.Controls.Add(Me.RtfSuchwort)
        Me.Controls.Add(Me.LstRegelliste)
        Me.Controls.Add(Me.LstOrdner)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdRegelSave)
        Me.Controls.Add(Me.CmdNeueRegel)
        Me.Controls.Add(Me.LstWasTun)
        Me.Controls.Add(Me.LstWelchesFeld)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "RegelFenster"
        Me.Text = "Regelfenster"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LstWelchesFeld As System.Windows.Forms.ListBox
    Friend WithEvents LstWasTun As System.Windows.Forms.ListBox
    Friend WithEvents CmdNeueRegel As System.Windows.Forms.Button
    Friend WithEvents CmdRegelSave As System.Windows.Forms.Button
    Friend WithEvents CmdAbbruch As System.Windows.Forms.Button
    Friend WithEvents LstOrdner As System.Windows.Forms.ListBox
    Friend WithEvents LstRegelliste As System.Windows.Forms.ListBox
    Friend WithEvents RtfSuchwort As System.Windows.Forms.RichTextBox
    Friend WithEvents CmdOrdner As System.Windows.Forms.Button
    Friend WithEvents LSuche As System.Windows.Forms.TextBox
    Friend WithEvents LblOrd As System.Windows.Forms.Label
End Class
