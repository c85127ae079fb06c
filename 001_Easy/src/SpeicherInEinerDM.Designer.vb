<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpeicherInEinerDM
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
        LsvDm = New ListView()
        CmdOK = New Button()
        CmdAbbruch = New Button()
        SuspendLayout()
        ' 
        ' LsvDm
        ' 
        LsvDm.Location = New Point(82, 82)
        LsvDm.Name = "LsvDm"
        LsvDm.Size = New Size(450, 400)
        LsvDm.TabIndex = 0
        LsvDm.UseCompatibleStateImageBehavior = False
        LsvDm.View = View.List
        ' 
        ' CmdOK
        ' 
        CmdOK.FlatStyle = FlatStyle.System
        CmdOK.Location = New Point(20, 450)
        CmdOK.Name = "CmdOK"
        CmdOK.Size = New Size(75, 23)
        CmdOK.TabIndex = 1
        CmdOK.Text = "OK"
        CmdOK.UseVisualStyleBackColor = True
        ' 
        ' CmdAbbruch
        ' 
        CmdAbbruch.FlatStyle = FlatStyle.System
        CmdAbbruch.Location = New Point(150, 450)
        CmdAbbruch.Name = "CmdAbbruch"
        CmdAbbruch.Size = New Size(75, 23)
        CmdAbbruch.TabIndex = 2
        CmdAbbruch.Text = "Abbruch"
        CmdAbbruch.UseVisualStyleBackColor = True
        ' 
        ' SpeicherInEinerDM
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(584, 561)
        Controls.Add(CmdAbbruch)
        Controls.Add(CmdOK)
        Controls.Add(LsvDm)
        Name = "SpeicherInEinerDM"
        Text = "Speicher Text in einer DM"
        WindowState = FormWindowState.Maximized
        ResumeLayout(False)
    End Sub

    Friend WithEvents LsvDm As ListView
    Friend WithEvents CmdOK As Button
    Friend WithEvents CmdAbbruch As Button
End Class
