<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class rechner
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rechner))
        Me.lHilfe = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lHilfe
        '
        Me.lHilfe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lHilfe.Location = New System.Drawing.Point(50, 50)
        Me.lHilfe.Name = "lHilfe"
        Me.lHilfe.Size = New System.Drawing.Size(100, 30)
        Me.lHilfe.TabIndex = 0
        Me.lHilfe.Text = "Label1"
        Me.lHilfe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lHilfe.UseCompatibleTextRendering = True
        Me.lHilfe.UseMnemonic = False
        Me.lHilfe.Visible = False
        '
        'rechner
        '
        Me.AccessibleName = "Rechner"
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.lHilfe)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "rechner"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lHilfe As Label
End Class
