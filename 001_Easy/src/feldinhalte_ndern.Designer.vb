<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class feldinhalteändern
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(feldinhalteändern))
        Me.LstFelder = New System.Windows.Forms.ListBox()
        Me.Rtf = New System.Windows.Forms.RichTextBox()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LstFelder
        '
        Me.LstFelder.AccessibleName = "Feldnamen"
        Me.LstFelder.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstFelder.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstFelder.FormattingEnabled = True
        Me.LstFelder.Location = New System.Drawing.Point(50, 0)
        Me.LstFelder.Name = "LstFelder"
        Me.LstFelder.Size = New System.Drawing.Size(120, 299)
        Me.LstFelder.TabIndex = 0
        Me.LstFelder.Visible = False
        '
        'Rtf
        '
        Me.Rtf.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Rtf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.Rtf.DetectUrls = False
        Me.Rtf.Location = New System.Drawing.Point(10, 320)
        Me.Rtf.Multiline = False
        Me.Rtf.Name = "Rtf"
        Me.Rtf.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedHorizontal
        Me.Rtf.Size = New System.Drawing.Size(580, 15)
        Me.Rtf.TabIndex = 1
        Me.Rtf.Text = ""
        '
        'CmdOk
        '
        Me.CmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOk.Location = New System.Drawing.Point(50, 400)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(75, 23)
        Me.CmdOk.TabIndex = 2
        Me.CmdOk.Text = "OK"
        Me.CmdOk.UseCompatibleTextRendering = True
        Me.CmdOk.UseMnemonic = False
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbruch.Location = New System.Drawing.Point(150, 400)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(150, 23)
        Me.CmdAbbruch.TabIndex = 3
        Me.CmdAbbruch.Text = "Änderungen verwerfen"
        Me.CmdAbbruch.UseCompatibleTextRendering = True
        Me.CmdAbbruch.UseMnemonic = False
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        '
        'feldinhalteändern
        '
        Me.AccessibleName = "FeldinhalteÄndern"
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1020, 741)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.Rtf)
        Me.Controls.Add(Me.LstFelder)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "feldinhalteändern"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LstFelder As ListBox
    Friend WithEvents Rtf As RichTextBox
    Friend WithEvents CmdOk As Button
    Friend WithEvents CmdAbbruch As Button
End Class
