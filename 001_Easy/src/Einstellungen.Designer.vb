<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class einstellungen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(einstellungen))
        Me.Tv = New System.Windows.Forms.TreeView()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.LblHilfe = New System.Windows.Forms.Label()
        Me.LblThema = New System.Windows.Forms.Label()
        Me.Rtf = New System.Windows.Forms.RichTextBox()
        Me.cmdGrund = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Tv
        '
        Me.Tv.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Tv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Tv.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tv.Location = New System.Drawing.Point(0, 30)
        Me.Tv.Name = "Tv"
        Me.Tv.ShowPlusMinus = False
        Me.Tv.Size = New System.Drawing.Size(450, 500)
        Me.Tv.TabIndex = 0
        Me.Tv.Visible = False
        '
        'CmdOk
        '
        Me.CmdOk.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOk.Location = New System.Drawing.Point(50, 550)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(80, 23)
        Me.CmdOk.TabIndex = 1
        Me.CmdOk.Text = "OK"
        Me.CmdOk.UseCompatibleTextRendering = True
        Me.CmdOk.UseMnemonic = False
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.CmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbruch.Location = New System.Drawing.Point(130, 550)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.CmdAbbruch.TabIndex = 2
        Me.CmdAbbruch.Text = " Abbrechen"
        Me.CmdAbbruch.UseCompatibleTextRendering = True
        Me.CmdAbbruch.UseMnemonic = False
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        '
        'LblHilfe
        '
        Me.LblHilfe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblHilfe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHilfe.Location = New System.Drawing.Point(460, 24)
        Me.LblHilfe.Name = "LblHilfe"
        Me.LblHilfe.Size = New System.Drawing.Size(230, 120)
        Me.LblHilfe.TabIndex = 3
        Me.LblHilfe.Text = "Label1"
        Me.LblHilfe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblHilfe.UseCompatibleTextRendering = True
        Me.LblHilfe.UseMnemonic = False
        '
        'LblThema
        '
        Me.LblThema.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblThema.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblThema.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblThema.Location = New System.Drawing.Point(50, 0)
        Me.LblThema.Name = "LblThema"
        Me.LblThema.Size = New System.Drawing.Size(100, 20)
        Me.LblThema.TabIndex = 4
        Me.LblThema.Text = "Aktuell:"
        Me.LblThema.UseCompatibleTextRendering = True
        Me.LblThema.UseMnemonic = False
        '
        'Rtf
        '
        Me.Rtf.AccessibleName = "Antwort- und WeiterleitungsDesigner"
        Me.Rtf.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtf.DetectUrls = False
        Me.Rtf.Location = New System.Drawing.Point(10, 50)
        Me.Rtf.MaxLength = 1024
        Me.Rtf.Name = "Rtf"
        Me.Rtf.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.Rtf.Size = New System.Drawing.Size(300, 300)
        Me.Rtf.TabIndex = 5
        Me.Rtf.Text = ""
        Me.Rtf.Visible = False
        '
        'cmdGrund
        '
        Me.cmdGrund.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.cmdGrund.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdGrund.Location = New System.Drawing.Point(250, 550)
        Me.cmdGrund.Name = "cmdGrund"
        Me.cmdGrund.Size = New System.Drawing.Size(120, 23)
        Me.cmdGrund.TabIndex = 6
        Me.cmdGrund.Text = "Grundeinstellungen"
        Me.cmdGrund.UseCompatibleTextRendering = True
        Me.cmdGrund.UseMnemonic = False
        Me.cmdGrund.UseVisualStyleBackColor = True
        '
        'einstellungen
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1012, 611)
        Me.Controls.Add(Me.cmdGrund)
        Me.Controls.Add(Me.Rtf)
        Me.Controls.Add(Me.LblThema)
        Me.Controls.Add(Me.LblHilfe)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.Tv)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "einstellungen"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tv As TreeView
    Friend WithEvents CmdOk As Button
    Friend WithEvents CmdAbbruch As Button
    Friend WithEvents LblHilfe As Label
    Friend WithEvents LblThema As Label
    Friend WithEvents Rtf As RichTextBox
    Friend WithEvents cmdGrund As Button
End Class
