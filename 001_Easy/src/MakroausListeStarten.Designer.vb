<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MakroausListeStarten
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
        Me.Lst = New System.Windows.Forms.ListBox()
        Me.CmdStart = New System.Windows.Forms.Button()
        Me.CmdAbbruch = New System.Windows.Forms.Button()
        Me.LblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Lst
        '
        Me.Lst.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Lst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Lst.FormattingEnabled = True
        Me.Lst.Location = New System.Drawing.Point(0, 0)
        Me.Lst.Name = "Lst"
        Me.Lst.Size = New System.Drawing.Size(480, 455)
        Me.Lst.Sorted = True
        Me.Lst.TabIndex = 0
        '
        'CmdStart
        '
        Me.CmdStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdStart.Location = New System.Drawing.Point(8, 460)
        Me.CmdStart.Name = "CmdStart"
        Me.CmdStart.Size = New System.Drawing.Size(75, 23)
        Me.CmdStart.TabIndex = 1
        Me.CmdStart.Text = "Makro starten"
        Me.CmdStart.UseMnemonic = False
        Me.CmdStart.UseVisualStyleBackColor = True
        '
        'CmdAbbruch
        '
        Me.CmdAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdAbbruch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAbbruch.Location = New System.Drawing.Point(130, 460)
        Me.CmdAbbruch.Name = "CmdAbbruch"
        Me.CmdAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.CmdAbbruch.TabIndex = 2
        Me.CmdAbbruch.Text = "Abbrechen"
        Me.CmdAbbruch.UseMnemonic = False
        Me.CmdAbbruch.UseVisualStyleBackColor = True
        '
        'LblStatus
        '
        Me.LblStatus.AutoSize = True
        Me.LblStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblStatus.Location = New System.Drawing.Point(10, 500)
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Size = New System.Drawing.Size(39, 13)
        Me.LblStatus.TabIndex = 3
        Me.LblStatus.Text = "Label1"
        Me.LblStatus.UseMnemonic = False
        '
        'MakroausListeStarten
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(500, 550)
        Me.Controls.Add(Me.LblStatus)
        Me.Controls.Add(Me.CmdAbbruch)
        Me.Controls.Add(Me.CmdStart)
        Me.Controls.Add(Me.Lst)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "MakroausListeStarten"
        Me.Text = "MakroausListeStarten"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lst As ListBox
    Friend WithEvents CmdStart As Button
    Friend WithEvents CmdAbbruch As Button
    Friend WithEvents LblStatus As Label
End Class
