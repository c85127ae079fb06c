Public Class warten
    Private Abbruch As Boolean

    Private Sub warten_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Escape Then Abbruch = True
    End Sub

    Private Sub warten_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' ÄÖÜAktiv: kopieren's word check restores the umlauts of TmpES into EingabeES and puts
        ' the timing into Prompt. Escape or an error leaves EingabeES as it was.
        Dim Alt As String = EingabeES
        Abbruch = False : KopierFehler = False
        Refresh()
        TmpES = EingabeES
        Using k As New kopieren
            k.TimeConsumingOperation(k.BackgroundWorker1, 0)
        End Using
        Application.DoEvents()
        If KopierFehler Then Prompt = EingabeES
        If Abbruch Or KopierFehler Then EingabeES = Alt
        If Not Abbruch Then mld.ShowDialog()
        ' Closed after Shown returns: closing inside Shown keeps Mono from raising Shown again.
        BeginInvoke(New MethodInvoker(AddressOf Close))
    End Sub
End Class
