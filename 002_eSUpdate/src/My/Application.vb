Namespace My
    ' Start of eSUpdate: the VB application framework opens the Form1 default instance as the main window.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.eSUpdate.Form1
        End Sub
    End Class
End Namespace
