Namespace My
    ' Start of Easys: the VB application framework opens the Form1 default instance as the main window.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Easy.Form1
            AddHandler System.Windows.Forms.Application.Idle, AddressOf FormenAnschließen
            AppsTaste()
            System.Windows.Forms.Application.AddMessageFilter(New UnterdrücktesZeichen)
            System.Windows.Forms.Application.AddMessageFilter(New FremdeLeertaste)
            System.Windows.Forms.Application.AddMessageFilter(New OrdnerbaumStern)
            System.Windows.Forms.Application.AddMessageFilter(New BaumPfeil)
        End Sub
    End Class
End Namespace
