<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class grafik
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(grafik))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.Lbl = New System.Windows.Forms.Label()
        Me.LstP = New System.Windows.Forms.ListBox()
        Me.lsv = New System.Windows.Forms.ListView()
        Me.TimerDias = New System.Windows.Forms.Timer(Me.components)
        Me.CmdRück = New System.Windows.Forms.Button()
        Me.CmdVor = New System.Windows.Forms.Button()
        Me.CmdEnde = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'CmdOK
        '
        Me.CmdOK.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        resources.ApplyResources(Me.CmdOK, "CmdOK")
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.UseCompatibleTextRendering = True
        Me.CmdOK.UseMnemonic = False
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'Lbl
        '
        Me.Lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Lbl, "Lbl")
        Me.Lbl.Name = "Lbl"
        Me.Lbl.UseCompatibleTextRendering = True
        Me.Lbl.UseMnemonic = False
        '
        'LstP
        '
        Me.LstP.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.LstP.BackColor = System.Drawing.SystemColors.WindowText
        Me.LstP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstP.FormattingEnabled = True
        resources.ApplyResources(Me.LstP, "LstP")
        Me.LstP.Name = "LstP"
        '
        'lsv
        '
        Me.lsv.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.lsv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        resources.ApplyResources(Me.lsv, "lsv")
        Me.lsv.MultiSelect = False
        Me.lsv.Name = "lsv"
        Me.lsv.Scrollable = False
        Me.lsv.ShowGroups = False
        Me.lsv.UseCompatibleStateImageBehavior = False
        Me.lsv.View = System.Windows.Forms.View.List
        '
        'TimerDias
        '
        Me.TimerDias.Interval = 7000
        '
        'CmdRück
        '
        Me.CmdRück.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        resources.ApplyResources(Me.CmdRück, "CmdRück")
        Me.CmdRück.Name = "CmdRück"
        Me.CmdRück.UseCompatibleTextRendering = True
        Me.CmdRück.UseMnemonic = False
        Me.CmdRück.UseVisualStyleBackColor = True
        '
        'CmdVor
        '
        Me.CmdVor.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        resources.ApplyResources(Me.CmdVor, "CmdVor")
        Me.CmdVor.Name = "CmdVor"
        Me.CmdVor.UseCompatibleTextRendering = True
        Me.CmdVor.UseMnemonic = False
        Me.CmdVor.UseVisualStyleBackColor = True
        '
        'CmdEnde
        '
        Me.CmdEnde.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        resources.ApplyResources(Me.CmdEnde, "CmdEnde")
        Me.CmdEnde.Name = "CmdEnde"
        Me.CmdEnde.UseCompatibleTextRendering = True
        Me.CmdEnde.UseMnemonic = False
        Me.CmdEnde.UseVisualStyleBackColor = True
        '
        'grafik
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.CmdEnde)
        Me.Controls.Add(Me.CmdVor)
        Me.Controls.Add(Me.CmdRück)
        Me.Controls.Add(Me.lsv)
        Me.Controls.Add(Me.LstP)
        Me.Controls.Add(Me.Lbl)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.PictureBox1)
        Me.KeyPreview = True
        Me.Name = "grafik"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CmdOK As Button
    Friend WithEvents Lbl As Label
    Friend WithEvents LstP As ListBox
    Friend WithEvents lsv As ListView
    Friend WithEvents TimerDias As Timer
    Friend WithEvents CmdRück As Button
    Friend WithEvents CmdVor As Button
    Friend WithEvents CmdEnde As Button
End Class
