''' <summary>
''' Lets the user edit field values one at a time. On load, field names from KopfZeile fill the
''' list, and EingabeES is split on Chr(7) into EFeld. Selecting a name shows its value in Rtf, and
''' typing writes it back into EFeld. OK joins EFeld back into EingabeES; Cancel empties it.
''' </summary>
Public Class feldinhalteändern
    Dim EFeld As Array
    Dim FeldN As Array

    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles CmdAbbruch.Click
        ' An empty EingabeES is what the form leaves behind on cancel.
        EingabeES = ""
        Me.Close()
    End Sub

    Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles CmdOk.Click
        EingabeES = ""
        ' Joins FeldN.Length - 1 values, each followed by Chr(7); four name parts yield three
        ' values.
        For i As Integer = 0 To FeldN.Length - 2
            EingabeES &= EFeld(i).ToString & Chr(7)
        Next
        Me.Close()
    End Sub

    Private Sub feldinhalteändern_Load(sender As Object, e As EventArgs) Handles Me.Load
        LstFelder.Items.Clear()
        ' Skips KopfZeile's first two characters before splitting; the last two split parts are
        ' not listed.
        FeldN = KopfZeile.Substring(2).Split(Chr(7))
        For i As Integer = 0 To FeldN.Length - 3
            LstFelder.Items.Add(FeldN(i).ToString)
        Next
        EFeld = EingabeES.Split(Chr(7))
        Me.Text = "Feldinhalte ändern  Easys " & ProgId.ToString
    End Sub

    Private Sub feldinhalteändern_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            ' The key press is suppressed so the focused control does not receive it.
            Case Keys.Control Or Keys.Shift Or Keys.T
                e.SuppressKeyPress = True
                TöneAnAus()
        End Select
    End Sub

    Private Sub feldinhalteändern_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        LstFelder.Visible = True
        LstFelder.SelectedIndex = 0
        LstFelder.Focus()
        Rtf.Text = EFeld(0).ToString
    End Sub

    Private Sub LstFelder_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstFelder.SelectedIndexChanged
        Rtf.Text = EFeld(LstFelder.SelectedIndex).ToString
    End Sub

    Private Sub Rtf_TextChanged(sender As Object, e As EventArgs) Handles Rtf.TextChanged
        ' Storing each edit at the selected index keeps it when another field is picked.
        EFeld(LstFelder.SelectedIndex) = Rtf.Text
    End Sub
End Class
