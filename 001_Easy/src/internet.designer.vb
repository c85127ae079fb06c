<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class internet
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(internet))
        Me.Web = New System.Windows.Forms.WebBrowser()
        Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LblHilfe = New System.Windows.Forms.Label()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'Web
        '
        Me.Web.ContextMenuStrip = Me.cm
        Me.Web.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Web.IsWebBrowserContextMenuEnabled = False
        Me.Web.Location = New System.Drawing.Point(0, 0)
        Me.Web.MinimumSize = New System.Drawing.Size(20, 20)
        Me.Web.Name = "Web"
        Me.Web.ScriptErrorsSuppressed = True
        Me.Web.Size = New System.Drawing.Size(1012, 733)
        Me.Web.TabIndex = 0
        Me.Web.Visible = False
        '
        'cm
        '
        Me.cm.Name = "cm"
        Me.cm.ShowItemToolTips = False
        Me.cm.Size = New System.Drawing.Size(61, 4)
        '
        'LblHilfe
        '
        Me.LblHilfe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHilfe.Location = New System.Drawing.Point(100, 200)
        Me.LblHilfe.Name = "LblHilfe"
        Me.LblHilfe.Size = New System.Drawing.Size(300, 100)
        Me.LblHilfe.TabIndex = 1
        Me.LblHilfe.Text = "Label1"
        Me.LblHilfe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblHilfe.UseCompatibleTextRendering = True
        Me.LblHilfe.UseMnemonic = False
        Me.LblHilfe.Visible = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(8, 8)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(250, 250)
        Me.WebBrowser1.TabIndex = 2
        Me.WebBrowser1.Visible = False
        '
        'internet
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Cursor
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1012, 733)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.LblHilfe)
        Me.Controls.Add(Me.Web)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "internet"
        Me.Text = " "
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Web As WebBrowser
    Friend WithEvents LblHilfe As Label
    Friend WithEvents cm As ContextMenuStrip
    Friend WithEvents WebBrowser1 As WebBrowser
End Class
