<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EigDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EigDialog))
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'rtf
        '
        Me.rtf.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.rtf.Location = New System.Drawing.Point(8, 8)
        Me.rtf.Name = "rtf"
        Me.rtf.ReadOnly = True
        Me.rtf.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtf.Size = New System.Drawing.Size(450, 450)
        Me.rtf.TabIndex = 0
        Me.rtf.Text = "Kein Eintrag"
        Me.rtf.Visible = False
        '
        'EigDialog
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(484, 461)
        Me.Controls.Add(Me.rtf)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EigDialog"
        Me.Text = "Eigenschaftendialog"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rtf As RichTextBox
End Class
