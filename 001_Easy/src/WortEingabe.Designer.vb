<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WortEingabe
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
        Me.Lbl = New System.Windows.Forms.Label()
        Me.Txt = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Lbl
        '
        Me.Lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl.Location = New System.Drawing.Point(10, 62)
        Me.Lbl.Name = "Lbl"
        Me.Lbl.Size = New System.Drawing.Size(200, 28)
        Me.Lbl.TabIndex = 0
        Me.Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lbl.UseMnemonic = False
        '
        'Txt
        '
        Me.Txt.AccessibleName = "Eingabe"
        Me.Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt.Location = New System.Drawing.Point(215, 62)
        Me.Txt.Name = "Txt"
        Me.Txt.Size = New System.Drawing.Size(600, 28)
        Me.Txt.TabIndex = 1
        '
        'WortEingabe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(840, 321)
        Me.Controls.Add(Me.Txt)
        Me.Controls.Add(Me.Lbl)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "WortEingabe"
        Me.Text = "Eingabe"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lbl As Label
    Friend WithEvents Txt As TextBox
End Class
