''' <summary>
''' Dialog that takes an unknown word from the shared Prompt value and lets the user either save it
''' with a spelling category to NeueWorteDatei or add it to the ignore list in nichtDatei. Load
''' copies Prompt and fills both lists. J or Enter moves focus to the spelling list, a digit key
''' there picks a category and moves focus to Rtfs, and Enter in Rtfs triggers save. sWorte carries
''' the chosen category from the spelling list to the save handler, and FormClosed clears Prompt and
''' the controls for the next use.
''' </summary>
Public Class NeueWorte
    ''' <summary>
    ''' Category digit written into the saved line. It stays 0 unless a digit key is pressed, and
    ''' only 0, 1, 2, 3, 7 or 9 are ever assigned.
    ''' </summary>
    Private sWorte As Integer = 0
    ''' <summary>
    ''' Kept separately because FormClosed clears Prompt.
    ''' </summary>
    Private AnkommendesWort As String = ""
    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles CmdAbbruch.Click
        ' Only raises the shared stop flag; this handler neither closes the form nor sets a
        ' result.
        RskStoppen = True
    End Sub

    Private Sub CmdSpeichern_Click(sender As Object, e As EventArgs) Handles CmdSpeichern.Click
        Dim word As String = ""
        ' Category 9 asks for the exact spelling, prefilled with the incoming word. An empty
        ' answer, which includes pressing Cancel in InputBox, closes the form without saving.
        If sWorte = 9 Then
            word = InputBox("Wie wird das Wort genau geschrieben?", "Abfrage", AnkommendesWort)
            If word = "" Then
                Me.Close()
                Exit Sub
            End If
            ' The trailing space separates the typed spelling from the category digit that
            ' follows.
            word = word & " "
        End If
        ' Appends one line made of the upper-cased word, a space, the optional spelling, the
        ' digit, then the Rtfs text with no separator. For example, "haus" with category 1 and
        ' Rtfs "x" gives "HAUS 1x" plus LF.
        My.Computer.FileSystem.WriteAllText(NeueWorteDatei, AnkommendesWort.ToUpper() & " " + word + sWorte.ToString() + Rtfs.Text & vbLf, True)
        ' After writing, the data is reloaded and the restart flags are set, and DialogResult OK
        ' then closes the modal dialog.
        RSKLaden()
        RskVonVorne = True
        IchBinsNeuesWortKommt = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub LstJNA_KeyDown(sender As Object, e As KeyEventArgs) Handles LstJNA.KeyDown
        Select Case e.KeyData
            Case Keys.Space
                Select Case LstJNA.SelectedIndex
                    Case 0
                        LstSchreibweise.Focus()
                    Case 1
                        ' Ignored words are kept as one space-separated upper-case string, and the
                        ' whole file is rewritten each time.
                        NichtInsWB = NichtInsWB & AnkommendesWort.ToUpper & " "
                        My.Computer.FileSystem.WriteAllText(nichtDatei, NichtInsWB, False)
                    Case 2
                        Me.Close()
                End Select
        End Select
    End Sub

    Private Sub LstSchreibweise_KeyDown(sender As Object, e As KeyEventArgs) Handles LstSchreibweise.KeyDown
        Select Case e.KeyData
            ' Digits map to list indexes 0–3 for 0–3, 4 for 7 and 5 for 9, matching the order used
            ' in Load. sWorte gets the digit itself, not the index.
            Case Keys.D0, Keys.NumPad0
                Application.DoEvents()
                LstSchreibweise.SelectedIndex = 0
                sWorte = 0
                Rtfs.Focus()
            Case Keys.D1, Keys.NumPad1
                Application.DoEvents()
                LstSchreibweise.SelectedIndex = 1
                sWorte = 1
                Rtfs.Focus()
            Case Keys.D2, Keys.NumPad2
                Application.DoEvents()
                LstSchreibweise.SelectedIndex = 2
                sWorte = 2
                Rtfs.Focus()
            Case Keys.D3, Keys.NumPad3
                Application.DoEvents()
                LstSchreibweise.SelectedIndex = 3
                sWorte = 3
                Rtfs.Focus()
            Case Keys.D7, Keys.NumPad7
                Application.DoEvents()
                LstSchreibweise.SelectedIndex = 4
                sWorte = 7
                Rtfs.Focus()
            Case Keys.D9, Keys.NumPad9
                Application.DoEvents()
                LstSchreibweise.SelectedIndex = 5
                sWorte = 9
                Rtfs.Focus()
            ' Remaining digits are matched so that they do nothing.
            Case Keys.D4
            Case Keys.D5
            Case Keys.D6
            Case Keys.D8
            Case Keys.NumPad4
            Case Keys.NumPad5
            Case Keys.NumPad6
            Case Keys.NumPad8
        End Select
    End Sub

    Private Sub NeueWorte_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Resets the shared and visible state so the next opening starts empty.
        Prompt = ""
        Rtfs.Text = ""
        Me.RtfWort.Text = ""
        Me.LstJNA.Items.Clear()
        Me.LstJNA.Visible = False
        Me.LstSchreibweise.Items.Clear()
        Me.LstSchreibweise.Visible = False
        Me.LblSilben.Text = ""
        Me.LblSilben.Visible = False
    End Sub

    Private Sub NeueWorte_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyData
            ' Accepts the word with "Ja" and lowercase preselected, then hands focus to the
            ' spelling list.
            Case Keys.J, Keys.Enter
                LstJNA.SelectedIndex = 0
                LstSchreibweise.SelectedIndex = 0
                LstSchreibweise.Focus()
            Case Keys.N
                NichtInsWB = NichtInsWB & AnkommendesWort.ToUpper & " "
                My.Computer.FileSystem.WriteAllText(nichtDatei, NichtInsWB, False)
                RskVonVorne = True
                Me.Close()
            Case Keys.Escape
                ' Suppresses the key and returns Cancel with the stop flag raised.
                e.SuppressKeyPress = True
                RskStoppen = True
                Me.DialogResult = DialogResult.Cancel
        End Select
    End Sub

    Private Sub NeueWorte_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Stops the beep timer on Form1 while this dialog is open.
        Form1.TimerWartenBeep.Enabled = False
        AnkommendesWort = Prompt
        Me.LstJNA.Items.Clear()
        Me.LstJNA.Items.Add("Ja, für die RSK speichern.")
        Me.LstJNA.Items.Add("Nein, nicht prüfen und demnächst ignorieren")
        Me.LstJNA.Items.Add("Abbrechen, weil Du das Wort korrigieren möchtest")

        Me.LstSchreibweise.Items.Clear()
        Me.LstSchreibweise.Items.Add("0 = Kleinschreibung")
        Me.LstSchreibweise.Items.Add("1 = Großschreibung")
        Me.LstSchreibweise.Items.Add("2 = komplett groß")
        Me.LstSchreibweise.Items.Add("3 = Verb in Grundform")
        Me.LstSchreibweise.Items.Add("7 = davor kein ichWort und kein Gruppe 1 oder 2 Wort")
        Me.LstSchreibweise.Items.Add("9) Gemischte Groß-Kleinschreibung.")

        LstJNA.SelectedIndex = 0
        Rtfs.Text = ""

        Me.RtfWort.Text = "Unbekanntes Wort: " + AnkommendesWort
        Me.Text = "Neue Worte eintragen  Easys" + ProgId.ToString
    End Sub

    Private Sub NeueWorte_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        xf()
        Me.LstJNA.Visible = True
        Me.LstSchreibweise.Visible = True
        Me.LblSilben.Visible = True
        ' Places the caret after the shown word.
        RtfWort.SelectionStart = RtfWort.Text.Length + 1
        Me.RtfWort.Visible = True
        Me.RtfWort.Focus()
        Me.Refresh()
    End Sub
    Private Sub Rtfs_KeyDown(sender As Object, e As KeyEventArgs) Handles Rtfs.KeyDown
        Select Case e.KeyData
            ' Only editing and navigation keys and digits 2–9 pass through. Letters, 0, 1 and all
            ' other keys are suppressed, and Enter triggers save.
            Case Keys.Back, Keys.Left, Keys.Right, Keys.D2, Keys.D3, Keys.D4, Keys.D5, Keys.D6, Keys.D7, Keys.D8, Keys.D9,
        Keys.NumPad2, Keys.NumPad3, Keys.NumPad4, Keys.NumPad5, Keys.NumPad6, Keys.NumPad7, Keys.NumPad8, Keys.NumPad9, Keys.Delete, Keys.Home, Keys.End
            Case Keys.Enter
                CmdSpeichern.PerformClick()
            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub
End Class
