''' <summary>
''' A dialog that collects a search string and a replacement string, or in column-delete mode a
''' start and end column, and converts both into the final text. Load fills the two boxes from
''' WortEins and WortZwei. Closing with OK runs each box through Konvert and copies FertigerString
''' back into WortEins and WortZwei, while Cancel clears them and UniCodeSuchWort. Konvert turns
''' markup such as &lt;TAB&gt;, &lt;ENTER&gt;, &lt;ASCII&gt;n and &lt;UNICODE&gt;a-b into real
''' characters.
''' </summary>
Public Class ersetzZeichenkette
    Private Sub CmdSynListe_Click(sender As Object, e As EventArgs) Handles CmdSynListe.Click
        ' The search text goes to the thesaurus through SynSuchWort, and on OK the chosen synonym
        ' is read back from Prompt.
        SynSuchWort = RtfSW.Text
        thesaurus.ShowDialog()
        If thesaurus.DialogResult = DialogResult.OK Then
            RTFEW.Text = Prompt
            RTFEW.Focus()
        End If
    End Sub

    Private Sub ersetzZeichenkette_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            UniCodeSuchWort = ""
            WortEins = ""
            WortZwei = ""
        End If

        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' Konvert returns its result only through FertigerString, so it must be copied before
            ' the next call overwrites it.
            Konvert(RtfSW.Text)
            WortEins = FertigerString

            ' Konvert clears UniCodeSuchWort first, so after this call it holds only the
            ' replacement's <UNICODE> input, or stays empty.
            Konvert(RTFEW.Text)
            WortZwei = FertigerString
        End If
    End Sub

    Private Sub ersetzZeichenkette_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyData
            ' Ctrl+Shift+T toggles sounds, and Enter closes the dialog as OK.
            Case Keys.T Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                TöneAnAus()
            Case Keys.Enter
                Me.DialogResult = Windows.Forms.DialogResult.OK
        End Select
    End Sub

    Private Sub ersetzZeichenkette_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CmdSynListe.Text = "Synonymliste zeigen"
        RtfSW.Text = WortEins
        RTFEW.Text = WortZwei
        ' The flag is reset here, so the next opening shows the normal search and replace labels.
        If SpalteLöschenIstAktiv = True Then
            SpalteLöschenIstAktiv = False
            LblEW.Text = "Lösche bis Spalte"
            LblSW.Text = "Lösche ab Spalte"
            RTFEW.AccessibleName = "Lösche bis Spalte"
            RtfSW.AccessibleName = "Lösche ab Spalte"
        Else
            LblEW.Text = "Ersetzen durch:"
            LblSW.Text = "Suche nach:"
        End If

        RTFEW.SelectAll()
        RtfSW.SelectAll()
        LblEW.Refresh()
        LblSW.Refresh()
        Me.Text = "ersetzZeichenkette  Easys " & ProgId.ToString
    End Sub
    Private Sub ersetzZeichenkette_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        RtfSW.Focus()
    End Sub
    Public Sub Konvert(Rein As String)
        Dim I1 As Double = 0
        Dim i2 As Double = 0
        Dim Tausch As Integer
        UniCodeSuchWort = ""
        ' Only the upper-case and capitalised spellings are replaced, so "<tab>" stays literal.
        Rein = Rein.ToString.Replace("<TAB>", vbTab)
        Rein = Rein.ToString.Replace("<Tab>", vbTab)
        Rein = Rein.ToString.Replace("<ENTER>", vbLf)
        Rein = Rein.ToString.Replace("<Enter>", vbLf)
        If Rein.ToString.StartsWith("<ASCII>") = True Or Rein.ToString.StartsWith("<Ascii>") = True Then
            ' Val reads the number after the seven-character tag, so "<ASCII>65" gives "A". Any
            ' text after the number is dropped, and an out-of-range value gives an empty string.
            Dim WertAsci As Integer = Val((Rein.Substring(7)))
            If WertAsci > 255 Or WertAsci < 6 Then
                Prompt = "Erlaubte Werte liegen zwischen 6 und 255!" & vbCrLf & "Deine Eingabe: " & WertAsci.ToString
                mld.ShowDialog()
                Rein = ""
            Else
                Rein = Chr(WertAsci)
            End If
        End If
        If Rein.ToString.StartsWith("<UNICODE>") = True Or Rein.ToString.StartsWith("<Unicode>") = True Then
            UniCodeSuchWort = Rein
            Rein = Rein.Substring(9)
            Rein = Rein.ToString.Replace(" ", "")
            ' InStr counts from 1, so Tausch-1 characters lie before the dash. For example,
            ' "65-67" gives Tausch 3, I1 65 and i2 67, which produces "ABC".
            Tausch = InStr(Rein, "-")
            If Tausch > 0 Then
                I1 = Val(Rein.Substring(0, Tausch - 1))
                i2 = Val(Rein.Substring(Tausch))
            Else
                I1 = Val((Rein))
                i2 = I1
            End If
            Rein = ""
            ' A reversed range, where I1 is greater than i2, gives an empty string without a
            ' message.
            If I1 <= i2 And (I1 < -32768 Or i2 > 65535) Then
                Prompt = "Erlaubte Werte liegen zwischen -32768 und 65535!" & vbCrLf & "Deine Eingabe: " & I1.ToString & "-" & i2.ToString
                mld.ShowDialog()
            ElseIf I1 <= i2 Then
                For X As Integer = I1 To i2
                    Rein += ChrW(X)
                Next
            End If
        End If
        FertigerString = Rein
    End Sub

    Private Sub RTFEW_GotFocus(sender As Object, e As EventArgs) Handles RTFEW.GotFocus
        Dim Wort As String
        Wort = "ersetzenDurch"
        ' The field is announced through JawsBefehl, and its whole content is selected so that
        ' typing replaces it.
        JawsBefehl("Say(" & Wort & ",0,0)")
        RTFEW.SelectAll()
    End Sub

    Private Sub RtfSW_GotFocus(sender As Object, e As EventArgs) Handles RtfSW.GotFocus
        Dim Wort As String
        Wort = "sucheNach"
        JawsBefehl("Say(" & Wort & ",0,0)")
        RtfSW.SelectAll()
    End Sub
    Private Sub RtfSW_KeyDown(sender As Object, e As KeyEventArgs) Handles RtfSW.KeyDown
        Dim Wort As String
        Select Case e.KeyData
            Case Keys.Alt Or Keys.A
                e.SuppressKeyPress = True
                RtfSW.SelectionStart = 0
                RtfSW.Text = "<ASCII>"
                Wort = "KleinerAskiGrößer"
                JawsBefehl("Say(" & Wort & ",0,0)")
                ' This puts the caret after the inserted tag, so the typed number follows it.
                RtfSW.SelectionStart = 8
            Case Keys.Alt Or Keys.U
                e.SuppressKeyPress = True
                RtfSW.Text = "<UNICODE>"
                Wort = "KleinerUnicodGrößer"
                JawsBefehl("Say(" & Wort & ",0,0)")
                RtfSW.SelectionStart = 10
        End Select
    End Sub

End Class
