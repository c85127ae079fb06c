<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class kopieren
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Starten = New System.Windows.Forms.Button()
        Me.Stoppen = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.Lbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Starten
        '
        Me.Starten.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Starten.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Starten.Location = New System.Drawing.Point(102, 120)
        Me.Starten.Name = "Starten"
        Me.Starten.Size = New System.Drawing.Size(80, 23)
        Me.Starten.TabIndex = 2
        Me.Starten.Text = "Starten"
        Me.Starten.UseCompatibleTextRendering = True
        Me.Starten.UseMnemonic = False
        Me.Starten.UseVisualStyleBackColor = True
        '
        'Stoppen
        '
        Me.Stoppen.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.Stoppen.AutoSize = True
        Me.Stoppen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Stoppen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Stoppen.Location = New System.Drawing.Point(300, 50)
        Me.Stoppen.Name = "Stoppen"
        Me.Stoppen.Size = New System.Drawing.Size(80, 24)
        Me.Stoppen.TabIndex = 3
        Me.Stoppen.Text = "Abbrechen"
        Me.Stoppen.UseMnemonic = False
        Me.Stoppen.UseVisualStyleBackColor = False
        Me.Stoppen.Visible = False
        '
        'Lbl
        '
        Me.Lbl.AutoSize = True
        Me.Lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lbl.Location = New System.Drawing.Point(10, 50)
        Me.Lbl.Name = "Lbl"
        Me.Lbl.Size = New System.Drawing.Size(2, 17)
        Me.Lbl.TabIndex = 4
        Me.Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lbl.UseMnemonic = False
        '
        'kopieren
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(494, 371)
        Me.Controls.Add(Me.Lbl)
        Me.Controls.Add(Me.Stoppen)
        Me.Controls.Add(Me.Starten)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "kopieren"
        Me.Text = "Dateiverarbeitung"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Starten As Button
    Friend WithEvents Stoppen As Button
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Public WithEvents Lbl As Label
End Class
