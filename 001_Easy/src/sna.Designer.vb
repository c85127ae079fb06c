<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class sna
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
        CmdSpeichern = New System.Windows.Forms.Button()
        CmdNSpeichern = New System.Windows.Forms.Button()
        CmdAbbrechen = New System.Windows.Forms.Button()
        SuspendLayout()
        ' 
        ' CmdSpeichern
        ' 
        CmdSpeichern.AccessibleDescription = ""
        CmdSpeichern.AccessibleName = "Änderungen speichern"
        CmdSpeichern.BackColor = System.Drawing.SystemColors.Control
        CmdSpeichern.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        CmdSpeichern.Cursor = System.Windows.Forms.Cursors.Default
        CmdSpeichern.DialogResult = System.Windows.Forms.DialogResult.OK
        CmdSpeichern.FlatStyle = System.Windows.Forms.FlatStyle.System
        CmdSpeichern.Font = New System.Drawing.Font("Microsoft Sans Serif", 10F)
        CmdSpeichern.ForeColor = System.Drawing.SystemColors.ControlText
        CmdSpeichern.Location = New System.Drawing.Point(10, 200)
        CmdSpeichern.Name = "CmdSpeichern"
        CmdSpeichern.Size = New System.Drawing.Size(160, 23)
        CmdSpeichern.TabIndex = 1
        CmdSpeichern.UseCompatibleTextRendering = True
        CmdSpeichern.UseMnemonic = False
        CmdSpeichern.UseVisualStyleBackColor = True
        ' 
        ' CmdNSpeichern
        ' 
        CmdNSpeichern.AccessibleName = "Nicht speichern"
        CmdNSpeichern.DialogResult = System.Windows.Forms.DialogResult.No
        CmdNSpeichern.FlatStyle = System.Windows.Forms.FlatStyle.System
        CmdNSpeichern.Font = New System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        CmdNSpeichern.Location = New System.Drawing.Point(200, 200)
        CmdNSpeichern.Name = "CmdNSpeichern"
        CmdNSpeichern.Size = New System.Drawing.Size(100, 23)
        CmdNSpeichern.TabIndex = 2
        CmdNSpeichern.Text = "Nicht speichern"
        CmdNSpeichern.UseCompatibleTextRendering = True
        CmdNSpeichern.UseMnemonic = False
        CmdNSpeichern.UseVisualStyleBackColor = True
        ' 
        ' CmdAbbrechen
        ' 
        CmdAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        CmdAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.System
        CmdAbbrechen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        CmdAbbrechen.Location = New System.Drawing.Point(300, 200)
        CmdAbbrechen.Name = "CmdAbbrechen"
        CmdAbbrechen.Size = New System.Drawing.Size(100, 23)
        CmdAbbrechen.TabIndex = 3
        CmdAbbrechen.Text = "Abbrechen"
        CmdAbbrechen.UseCompatibleTextRendering = True
        CmdAbbrechen.UseMnemonic = False
        CmdAbbrechen.UseVisualStyleBackColor = True
        ' 
        ' sna
        ' 
        AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        CausesValidation = False
        ClientSize = New System.Drawing.Size(504, 171)
        Controls.Add(CmdAbbrechen)
        Controls.Add(CmdNSpeichern)
        Controls.Add(CmdSpeichern)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        KeyPreview = True
        MaximizeBox = False
        MinimizeBox = False
        Name = "sna"
        Text = "Sicherheitsabfrage"
        WindowState = System.Windows.Forms.FormWindowState.Maximized
        ResumeLayout(False)
    End Sub

    Friend WithEvents CmdSpeichern As Button
    Friend WithEvents CmdNSpeichern As Button
    Friend WithEvents CmdAbbrechen As Button
End Class
