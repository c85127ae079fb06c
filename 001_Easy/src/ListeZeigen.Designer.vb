<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListeZeigen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ListeZeigen))
        Me.LstAuswahl = New System.Windows.Forms.ListBox()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LstAuswahl
        '
        Me.LstAuswahl.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstAuswahl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstAuswahl.FormattingEnabled = True
        Me.LstAuswahl.Location = New System.Drawing.Point(8, 8)
        Me.LstAuswahl.Name = "LstAuswahl"
        Me.LstAuswahl.Size = New System.Drawing.Size(300, 195)
        Me.LstAuswahl.Sorted = True
        Me.LstAuswahl.TabIndex = 0
        Me.LstAuswahl.Visible = False
        '
        'CmdOK
        '
        Me.CmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOK.Location = New System.Drawing.Point(20, 250)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(75, 23)
        Me.CmdOK.TabIndex = 1
        Me.CmdOK.Text = "OK"
        Me.CmdOK.UseCompatibleTextRendering = True
        Me.CmdOK.UseMnemonic = False
        Me.CmdOK.UseVisualStyleBackColor = True
        Me.CmdOK.Visible = False
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbruch.Location = New System.Drawing.Point(120, 250)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.CmdAbbruch.TabIndex = 2
        Me.CmdAbbruch.Text = "Abbrechen"
        Me.CmdAbbruch.UseCompatibleTextRendering = True
        Me.CmdAbbruch.UseMnemonic = False
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        Me.CmdAbbruch.Visible = False
        '
        'ListeZeigen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1020, 611)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.LstAuswahl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "ListeZeigen"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LstAuswahl As ListBox
    Friend WithEvents CmdOK As Button
    Friend WithEvents CmdAbbruch As Button
End Class
