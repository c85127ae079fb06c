<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ersetzZeichenkette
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ersetzZeichenkette))
        Me.LblSW = New System.Windows.Forms.Label()
        Me.LblEW = New System.Windows.Forms.Label()
        Me.RtfSW = New System.Windows.Forms.RichTextBox()
        Me.RTFEW = New System.Windows.Forms.RichTextBox()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.CmdSynListe = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblSW
        '
        Me.LblSW.AccessibleName = ""
        Me.LblSW.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblSW.Location = New System.Drawing.Point(0, 100)
        Me.LblSW.Name = "LblSW"
        Me.LblSW.Size = New System.Drawing.Size(130, 13)
        Me.LblSW.TabIndex = 0
        Me.LblSW.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblSW.UseCompatibleTextRendering = True
        Me.LblSW.UseMnemonic = False
        '
        'LblEW
        '
        Me.LblEW.AccessibleName = ""
        Me.LblEW.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblEW.Location = New System.Drawing.Point(0, 200)
        Me.LblEW.Name = "LblEW"
        Me.LblEW.Size = New System.Drawing.Size(130, 13)
        Me.LblEW.TabIndex = 1
        Me.LblEW.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblEW.UseCompatibleTextRendering = True
        Me.LblEW.UseMnemonic = False
        '
        'RtfSW
        '
        Me.RtfSW.AccessibleName = "Zu suchender Text"
        Me.RtfSW.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RtfSW.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RtfSW.Cursor = System.Windows.Forms.Cursors.Default
        Me.RtfSW.DetectUrls = False
        Me.RtfSW.Location = New System.Drawing.Point(150, 100)
        Me.RtfSW.MaxLength = 200
        Me.RtfSW.Multiline = False
        Me.RtfSW.Name = "RtfSW"
        Me.RtfSW.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedHorizontal
        Me.RtfSW.Size = New System.Drawing.Size(300, 13)
        Me.RtfSW.TabIndex = 2
        Me.RtfSW.Text = ""
        '
        'RTFEW
        '
        Me.RTFEW.AccessibleName = "Ersetzen durch"
        Me.RTFEW.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.RTFEW.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RTFEW.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTFEW.DetectUrls = False
        Me.RTFEW.Location = New System.Drawing.Point(150, 200)
        Me.RTFEW.MaxLength = 200
        Me.RTFEW.Multiline = False
        Me.RTFEW.Name = "RTFEW"
        Me.RTFEW.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedHorizontal
        Me.RTFEW.Size = New System.Drawing.Size(300, 13)
        Me.RTFEW.TabIndex = 3
        Me.RTFEW.Text = ""
        '
        'CmdOK
        '
        Me.CmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOK.Location = New System.Drawing.Point(50, 300)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(75, 23)
        Me.CmdOK.TabIndex = 4
        Me.CmdOK.Text = "OK"
        Me.CmdOK.UseCompatibleTextRendering = True
        Me.CmdOK.UseMnemonic = False
        Me.CmdOK.UseVisualStyleBackColor = True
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
        'CmdSynListe
        '
        Me.CmdSynListe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdSynListe.Location = New System.Drawing.Point(50, 270)
        Me.CmdSynListe.Name = "CmdSynListe"
        Me.CmdSynListe.Size = New System.Drawing.Size(120, 23)
        Me.CmdSynListe.TabIndex = 6
        Me.CmdSynListe.Text = "Button1"
        Me.CmdSynListe.UseCompatibleTextRendering = True
        Me.CmdSynListe.UseMnemonic = False
        Me.CmdSynListe.UseVisualStyleBackColor = True
        '
        'ersetzZeichenkette
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.CmdAbbruch
        Me.ClientSize = New System.Drawing.Size(584, 361)
        Me.Controls.Add(Me.CmdSynListe)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.RTFEW)
        Me.Controls.Add(Me.RtfSW)
        Me.Controls.Add(Me.LblEW)
        Me.Controls.Add(Me.LblSW)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ersetzZeichenkette"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblSW As Label
    Friend WithEvents LblEW As Label
    Friend WithEvents RtfSW As RichTextBox
    Friend WithEvents RTFEW As RichTextBox
    Friend WithEvents CmdOK As Button
    Friend WithEvents CmdAbbruch As Button
    Friend WithEvents CmdSynListe As Button
End Class
