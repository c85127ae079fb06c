<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class öffnen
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
        Me.lsv = New System.Windows.Forms.ListView()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lsv
        '
        Me.lsv.BackColor = System.Drawing.SystemColors.Window
        Me.lsv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lsv.FullRowSelect = True
        Me.lsv.Location = New System.Drawing.Point(0, 0)
        Me.lsv.MultiSelect = False
        Me.lsv.Name = "lsv"
        Me.lsv.Size = New System.Drawing.Size(90, 300)
        Me.lsv.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lsv.TabIndex = 0
        Me.lsv.UseCompatibleStateImageBehavior = False
        '
        'CmdOk
        '
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdOk.Location = New System.Drawing.Point(20, 350)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(75, 23)
        Me.CmdOk.TabIndex = 1
        Me.CmdOk.Text = "Ok"
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbruch.Location = New System.Drawing.Point(150, 350)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.CmdAbbruch.TabIndex = 2
        Me.CmdAbbruch.Text = "Abbrechen"
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        '
        'öffnen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 361)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.lsv)
        Me.Name = "öffnen"
        Me.Text = "öffnen mit Dialog"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lsv As ListView
    Friend WithEvents CmdOk As Button
    Friend WithEvents CmdAbbruch As Button
End Class
