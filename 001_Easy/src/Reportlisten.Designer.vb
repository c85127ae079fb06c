<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Reportlisten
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Reportlisten))
        Me.lbl = New System.Windows.Forms.Label()
        Me.Lst = New System.Windows.Forms.ListBox()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdNeu = New System.Windows.Forms.Button()
        Me.CmdAbbrechen = New System.Windows.Forms.Button()
        Me.CmdLöschen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl
        '
        Me.lbl.AccessibleName = "Wähle das gewünschte Tabellenformular"
        Me.lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbl.Location = New System.Drawing.Point(8, 8)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(203, 13)
        Me.lbl.TabIndex = 0
        Me.lbl.Text = "Wähle das gewünschte TabellenFormular"
        Me.lbl.UseCompatibleTextRendering = True
        Me.lbl.UseMnemonic = False
        '
        'Lst
        '
        Me.Lst.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Lst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Lst.FormattingEnabled = True
        Me.Lst.Location = New System.Drawing.Point(20, 30)
        Me.Lst.Name = "Lst"
        Me.Lst.Size = New System.Drawing.Size(250, 143)
        Me.Lst.Sorted = True
        Me.Lst.TabIndex = 1
        Me.Lst.Visible = False
        '
        'CmdOk
        '
        Me.CmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOk.Location = New System.Drawing.Point(8, 200)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(30, 18)
        Me.CmdOk.TabIndex = 2
        Me.CmdOk.Text = "Ok"
        Me.CmdOk.UseCompatibleTextRendering = True
        Me.CmdOk.UseMnemonic = False
        Me.CmdOk.UseVisualStyleBackColor = True
        Me.CmdOk.Visible = False
        '
        'CmdNeu
        '
        Me.CmdNeu.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdNeu.Location = New System.Drawing.Point(50, 200)
        Me.CmdNeu.Name = "CmdNeu"
        Me.CmdNeu.Size = New System.Drawing.Size(90, 18)
        Me.CmdNeu.TabIndex = 3
        Me.CmdNeu.Text = "Neues Formular..."
        Me.CmdNeu.UseCompatibleTextRendering = True
        Me.CmdNeu.UseMnemonic = False
        Me.CmdNeu.UseVisualStyleBackColor = True
        Me.CmdNeu.Visible = False
        '
        'CmdAbbrechen
        '
        Me.CmdAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbrechen.Location = New System.Drawing.Point(225, 200)
        Me.CmdAbbrechen.Name = "CmdAbbrechen"
        Me.CmdAbbrechen.Size = New System.Drawing.Size(60, 18)
        Me.CmdAbbrechen.TabIndex = 5
        Me.CmdAbbrechen.Text = "Abbrechen"
        Me.CmdAbbrechen.UseCompatibleTextRendering = True
        Me.CmdAbbrechen.UseMnemonic = False
        Me.CmdAbbrechen.UseVisualStyleBackColor = True
        Me.CmdAbbrechen.Visible = False
        '
        'CmdLöschen
        '
        Me.CmdLöschen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdLöschen.Location = New System.Drawing.Point(145, 200)
        Me.CmdLöschen.Name = "CmdLöschen"
        Me.CmdLöschen.Size = New System.Drawing.Size(73, 18)
        Me.CmdLöschen.TabIndex = 4
        Me.CmdLöschen.Text = "Liste Löschen"
        Me.CmdLöschen.UseCompatibleTextRendering = True
        Me.CmdLöschen.UseMnemonic = False
        Me.CmdLöschen.UseVisualStyleBackColor = True
        Me.CmdLöschen.Visible = False
        '
        'Reportlisten
        '
        Me.AccessibleName = "TabellenFormulare"
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(500, 373)
        Me.Controls.Add(Me.CmdLöschen)
        Me.Controls.Add(Me.CmdAbbrechen)
        Me.Controls.Add(Me.CmdNeu)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.Lst)
        Me.Controls.Add(Me.lbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Reportlisten"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbl As Label
    Friend WithEvents Lst As ListBox
    Friend WithEvents CmdOk As Button
    Friend WithEvents CmdNeu As Button
    Friend WithEvents CmdAbbrechen As Button
    Friend WithEvents CmdLöschen As Button
End Class
