<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class etikett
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(etikett))
        Me.LstSorte = New System.Windows.Forms.ListBox()
        Me.LstEmpfänger = New System.Windows.Forms.ListBox()
        Me.lstAbEtikett = New System.Windows.Forms.ListBox()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LstSorte
        '
        Me.LstSorte.AccessibleName = ""
        Me.LstSorte.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstSorte.FormattingEnabled = True
        Me.LstSorte.Location = New System.Drawing.Point(10, 50)
        Me.LstSorte.Name = "LstSorte"
        Me.LstSorte.Size = New System.Drawing.Size(200, 91)
        Me.LstSorte.TabIndex = 0
        '
        'LstEmpfänger
        '
        Me.LstEmpfänger.AccessibleName = ""
        Me.LstEmpfänger.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstEmpfänger.FormattingEnabled = True
        Me.LstEmpfänger.Location = New System.Drawing.Point(50, 200)
        Me.LstEmpfänger.Name = "LstEmpfänger"
        Me.LstEmpfänger.Size = New System.Drawing.Size(200, 91)
        Me.LstEmpfänger.TabIndex = 1
        '
        'lstAbEtikett
        '
        Me.lstAbEtikett.AccessibleName = ""
        Me.lstAbEtikett.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstAbEtikett.FormattingEnabled = True
        Me.lstAbEtikett.Location = New System.Drawing.Point(100, 320)
        Me.lstAbEtikett.Name = "lstAbEtikett"
        Me.lstAbEtikett.Size = New System.Drawing.Size(200, 195)
        Me.lstAbEtikett.TabIndex = 2
        '
        'CmdOK
        '
        Me.CmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOK.Location = New System.Drawing.Point(50, 550)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(75, 23)
        Me.CmdOK.TabIndex = 3
        Me.CmdOK.Text = "OK"
        Me.CmdOK.UseCompatibleTextRendering = True
        Me.CmdOK.UseMnemonic = False
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbruch.Location = New System.Drawing.Point(150, 550)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(120, 23)
        Me.CmdAbbruch.TabIndex = 4
        Me.CmdAbbruch.Text = "Abbrechen"
        Me.CmdAbbruch.UseCompatibleTextRendering = True
        Me.CmdAbbruch.UseMnemonic = False
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        '
        'etikett
        '
        Me.AccessibleName = "Etikettenwahl"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(584, 562)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.lstAbEtikett)
        Me.Controls.Add(Me.LstEmpfänger)
        Me.Controls.Add(Me.LstSorte)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "etikett"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LstSorte As ListBox
    Friend WithEvents LstEmpfänger As ListBox
    Friend WithEvents lstAbEtikett As ListBox
    Friend WithEvents CmdOK As Button
    Friend WithEvents CmdAbbruch As Button
End Class
