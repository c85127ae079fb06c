' Provides the keyboard, mouse and focus handling for the mail window's body, Cc and header boxes.
' RtfBody_KeyDown maps exact key combinations to actions: editing, search, archiving, replying,
' inserting dates and times, clipboard work, and setting and jumping to bookmarks.
' RtfBody_KeyPress handles the space bar. It wraps words at BreiteImText, inserts autotext and
' hyphenates by syllables, and all of this works through shared fields such as Prompt, AtBI,
' Passennoch and Silben. KeyDown clears Passennoch and Rr on every key, so the space handling that
' follows never sees a value left over from an earlier keystroke. The other handlers open clicked
' links, announce the Cc field, open the address list and switch between the header, body and
' folder views.
Partial Public Class mails
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' e.KeyData carries the modifier flags, so each Case matches one exact combination, and Select
    ''' Case runs only the first Case that matches.
    ''' </summary>
    Private Sub RtfBody_KeyDown(sender As Object, e As KeyEventArgs) Handles RtfBody.KeyDown
        Passennoch = 0
        Rr = 0
        Select Case e.KeyData
            ' F1 here, and Ctrl+Shift+Alt+6 below, have their own empty Case, so these keys are
            ' caught and nothing runs for them.
            Case Keys.F1
            Case Keys.F Or Keys.Alt, Keys.F Or Keys.Alt Or Keys.Control
                'Text weiter zerlegen.
                e.SuppressKeyPress = True
                ' FormatiertModul1 receives the line number of the caret's line and works on
                ' GanzerTextES, so the text is copied in first and read back afterwards; assigning
                ' Text moves the caret, which is why it is put back at the block start.
                GanzerTextES = RtfBody.Text
                BlockAnfang = RtfBody.GetFirstCharIndexOfCurrentLine()
                FormatiertModul1(RtfBody.GetLineFromCharIndex(BlockAnfang))
                RtfBody.Text = GanzerTextES
                RtfBody.SelectionStart = BlockAnfang
            ' Space (32) Or RButton (2) gives 34, the code of PageDown, so this Case matches
            ' Ctrl+PageDown.
            Case Keys.Control Or Keys.Space Or Keys.RButton
                'Akkoladen-Suchlauf, wie bei Turbo-Pascal je nach Cursor-Lage vorwärts oder rückwärts.
                KommeVonF3 = True
                ' SuchLauf reads EingabeES and SuchWort, so both must be set before the call; two
                ' carriage returns mark an empty line between paragraphs.
                EingabeES = vbCr & vbCr
                SuchWort = vbCr & vbCr
                SuchLauf()
            Case Keys.F4
                'Alt-N-Suchlauf.
                KommeVonF3 = True
                EingabeES = vbCr & "##"
                SuchWort = vbCr & "##"
                SuchLauf()
            Case Keys.F4 Or Keys.Shift
                VorherigenAbschnittAnspringen()
            Case Keys.S Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                ArchiviereMailInDm()
            Case Keys.Control Or Keys.OemPeriod
                e.SuppressKeyPress = True
                ArchiviereMailInEinerDm()
            Case Keys.Oemtilde Or Keys.Control, Keys.Oem1 Or Keys.Control
                'Dateien via Indexer pflegen.
                e.SuppressKeyPress = True
                ' HolFokuswort fills FokusWort with the word at the caret; a selection, if there
                ' is one, takes its place as the name passed on in ÖffneDieDatei.
                HolFokuswort(RtfBody.Text, RtfBody.SelectionStart)
                ÖffneDieDatei = FokusWort
                If RtfBody.SelectionLength > 0 Then
                    ÖffneDieDatei = RtfBody.SelectedText
                End If
                öffnen.ShowDialog()
            Case Keys.G Or Keys.Control
                'Im Browser und in thunderbird suchen.
                e.SuppressKeyPress = True
                GoogleSuche()
                'Ein geschütztes Leerzeichen in den Text einfügen.
            Case Keys.Space Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                ' The target position is computed before Text is reassigned, because the
                ' reassignment resets the caret; ChrW(160) is the non-breaking space.
                Dim PosPlus1 As Integer = RtfBody.SelectionStart + 1
                RtfBody.Text = RtfBody.Text.Insert(RtfBody.SelectionStart, ChrW(160))
                RtfBody.SelectionStart = PosPlus1
            Case Keys.D6 Or Keys.Shift Or Keys.Control Or Keys.Alt
            Case Keys.F8
                e.SuppressKeyPress = True
                makros.Show()
            Case Keys.F8 Or Keys.Shift
                e.SuppressKeyPress = True
                MakroausListeStarten.ShowDialog()
            Case Keys.G Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                GuterStilAnalyse(RtfBody.Text)
            Case Keys.F10 Or Keys.Shift, Keys.Apps
                ' Shift+F10 and the Apps key both open a context menu: CmBody while a mail is
                ' being read, cMBBearbeiten while one is being edited.
                e.SuppressKeyPress = True 'Wichtig, weil ich das Contextmenü anderweitig aufrufe.
                If RtfBody.ReadOnly Then
                    CmBody.Show()
                Else
                    cMBBearbeiten.Show()
                End If
            Case Keys.B Or Keys.Control Or Keys.Shift
                'Antwort an gesamte Empfängerliste.
                If RtfBody.ReadOnly Then
                    ' If the HTML view is showing, the body falls back to plain text from
                    ' HtmlText() first, and DoEvents lets the form repaint before BeantworteMail
                    ' runs.
                    If WebBrowser1.Visible Then
                        WebBrowser1.Visible = False
                        RtfBody.Text = HtmlText()
                        RtfBody.ReadOnly = True
                        Application.DoEvents()
                    End If
                    AllenAntworten = True
                    BeantworteMail()
                End If
            Case Keys.Enter
                ' In read mode, a word at the caret that contains "://" or "@" goes to Gießkanne
                ' and the handler returns, so no spaces are trimmed.
                If RtfBody.ReadOnly Then
                    'true, wenn :// und wenn @.
                    HolFokuswort(RtfBody.Text, RtfBody.SelectionStart)
                    If FokusWort.Contains("://") Or FokusWort.Contains("@") Then Gießkanne(FokusWort) : Exit Sub
                End If

                ' Trailing spaces before the caret are removed one at a time and the key is not
                ' suppressed, so the line break lands after trimmed text; with "abc  " and the
                ' caret at 5, index 4 and then index 3 are removed and the loop stops at "c".
                Dim PositionES As Integer = RtfBody.SelectionStart
                While PositionES > 0
                    If RtfBody.Text.Substring(PositionES - 1, 1) = Space(1) Then
                        RtfBody.Text = RtfBody.Text.Remove(PositionES - 1, 1)
                        RtfBody.SelectionStart = (PositionES - 1)
                    Else
                        Exit While
                    End If
                    PositionES = RtfBody.SelectionStart
                End While
                ' Sends a refresh command string through JawsBefehl after the text has changed.
                JawsBefehl("UIARefresh(true, 200)")
            Case Keys.A Or Keys.Control
                'Block markieren.
                BlockInhalt = RtfBody.Text
                If BESoundI = 1 Then
                    Form1.Snd("Blockende.wav")
                End If
                CmBlock.Show()
            Case Keys.W Or Keys.Control
                'Bitte Weiterleiten.
                BitteWeiterLeiten = True
                ' Ctrl+W sets the forwarding flag and then jumps into the Ctrl+B branch, so
                ' forwarding and replying share the same code below.
                GoTo LabelRechenergebnis
            Case Keys.B Or Keys.Control
LabelRechenergebnis:
                'Antworten
                'Taschenrechnerergebnis einfügen.
                If WebBrowser1.Visible Then
                    WebBrowser1.Visible = False
                    RtfBody.Text = HtmlText()
                    RtfBody.ReadOnly = True
                    Application.DoEvents()
                End If

                ' Read mode means a received mail, so Ctrl+B answers it; in edit mode the same
                ' keys insert RechenErgebnis through DruckES, the variable that FügeTextEin
                ' inserts from.
                If RtfBody.ReadOnly Then
                    BeantworteMail()
                    'Weil ja dann der Antwortbefehl in eine Neue Route geht und erst einmal .create und antworten-feld ausführt bevor er wieder hier reinkommt.
                Else
                    DruckES = RechenErgebnis.ToString
                    FügeTextEin()
                End If
            Case Keys.C Or Keys.Control
                'Block in die Zwischenablage kopieren oder Inhalt markieren und in die Zwischenablage kopieren.
                e.SuppressKeyPress = True
                ' A current selection replaces the stored block. If neither exists, nothing is
                ' copied, because Clipboard.SetText rejects empty text.
                If RtfBody.SelectionLength > 0 Then
                    BlockInhalt = RtfBody.SelectedText
                End If
                If BlockInhalt <> "" Then
                    Clipboard.SetText(BlockInhalt)
                    Xk()
                End If

            Case Keys.D Or Keys.Control
                'Datum einsetzen.
                DruckES = Date.Now.ToShortDateString
                FügeTextEin()
            Case Keys.D Or Keys.Control Or Keys.Shift
                'ISO-Datum einsetzen.
                AmiDatumVonHeute()
                FügeTextEin()
            Case Keys.I Or Keys.Control
                'Lokalzeit einsetzen.
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                DruckES = LokalZeit
                FügeTextEin()
            Case Keys.I Or Keys.Control Or Keys.Shift
                'Weltzeit einsetzen.
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                DruckES = WeltZeit
                FügeTextEin()
            Case Keys.F1 Or Keys.Control
                'Blockanfang markieren.
                BlockanfangMarkieren()
            Case Keys.F2 Or Keys.Control
                'Blockende markieren.
                BlockEndeMarkieren()
            Case Keys.F2
                'Tastenkombi für den Block einsetzen..
                e.SuppressKeyPress = True
                ' The caret offset is saved before Tbs() runs; afterwards the caret moves past the
                ' inserted block, so offset 10 with InsertBlockLänge 5 leaves it at 15.
                TbsOffset = RtfBody.SelectionStart
                Tbs()
                RtfBody.Text = RtfBody.Text.Insert(TbsOffset, InsertBlock)
                RtfBody.SelectionStart = TbsOffset + InsertBlockLänge
            Case Keys.F2 Or Keys.Shift
                e.SuppressKeyPress = True
                FügeTbsDirektEin()
            Case Keys.Escape, Keys.F4 Or Keys.Alt
                e.SuppressKeyPress = True
                ZurückInMailListe()
            Case Keys.S Or Keys.Control
                e.SuppressKeyPress = True
                'Entwurf speichern.
                DirektAlsEntwurfSpeichern = True
                ZurückInMailListe()
            Case Keys.F3
                'Suchlauf
                KommeVonF3 = True
                SuchLauf()
            Case Keys.P Or Keys.Control
                'Drucken
                AusDruck()
            Case Keys.F Or Keys.Control
                'Almighty F.
                SuchLauf()
            Case Keys.U Or Keys.Control
                'Eine newslist-sticky-mail abspeichern.
                SpeicherdieMailUnter()
            Case Keys.V Or Keys.Control
                'Anlagen an die Mail anhängen.
                If Clipboard.ContainsFileDropList Then
                    e.SuppressKeyPress = True
                End If
                AnlagenAusZWZufügen()
            Case Keys.Y Or Keys.Control
                If RtfBody.ReadOnly = True Then Exit Sub
                ' LöschDieZeile returns the text without the caret's line in Prompt, and that text
                ' replaces the body.
                e.SuppressKeyPress = True
                LöschDieZeile(RtfBody.Text, RtfBody.SelectionStart)
                RtfBody.Text = Prompt
                RtfBody.SelectionStart = O + 1
                Form1.TimerSayAbFokus.Enabled = True

            Case Keys.Control Or Keys.OemBackslash
                If RtfBody.ReadOnly = True Then Exit Sub
                ' FokusZeileEs is inserted at the caret, and the caret is put back where it was,
                ' in front of the inserted text.
                Dim Pos As Integer = RtfBody.SelectionStart
                RtfBody.Text = RtfBody.Text.Insert(Pos, FokusZeileEs)
                RtfBody.SelectionStart = Pos
                Xk()
            Case Keys.H Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
            ' Back (8) Or LButton (1) Or MButton (4) gives 13, the code of Enter, so this Case
            ' matches Ctrl+Shift+Enter.
            Case Keys.Back Or Keys.Control Or Keys.Shift Or Keys.LButton Or Keys.MButton
                e.SuppressKeyPress = True
                HolFokuswort(RtfBody.Text, RtfBody.SelectionStart)
                ' The current-mail fields are first reset to empty and -1. They are filled only in
                ' read mode when the word at the caret holds "@". In edit mode the handler returns
                ' without calling Gießkanne.
                AktuellerMailBetreff = ""
                AktuellermailLsvIndex = -1
                AktuellerMailOffset = -1
                AktuellerMailOrdner = ""
                If RtfBody.ReadOnly = True Then
                    If FokusWort.Contains("@") Then
                        AktuellerMailBetreff = betreff
                        AktuellermailLsvIndex = LsvMailIndex
                        AktuellerMailOffset = RtfBody.SelectionStart
                        ' The folder is stored relative to PpM: with AktPfad "C:\Mail\Inbox" and
                        ' PpM "C:\Mail\", the result is "Inbox".
                        AktuellerMailOrdner = AktPfad.Substring(PpM.Length)
                    End If
                Else
                    Exit Sub
                End If
                Gießkanne(FokusWort)
                GeöffneteDatei = TxtName
            Case Keys.M Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                HolFokuswort(RtfBody.Text, RtfBody.SelectionStart)
                memo.ShowDialog()
            ' The range covers Ctrl+1 through Ctrl+8. KeyCode.ToString gives "D3", Substring(1)
            ' gives "3", and Val turns it into 3, so Tm(3) stores the caret position.
            Case (Keys.Control Or Keys.D1) To (Keys.Control Or Keys.D8)
                'Textmarke setzen.
                If RtfBody.ReadOnly = True Then Exit Select
                Dim j As Integer = Val(e.KeyCode.ToString.Substring(1))
                e.SuppressKeyPress = True
                Tm(j) = RtfBody.SelectionStart
                Xk()
            ' Ctrl+Shift+1 through Ctrl+Shift+8 move the caret back to the position stored by the
            ' matching Ctrl+digit; in read mode both ranges do nothing.
            Case (Keys.Control Or Keys.Shift Or Keys.D1) To (Keys.Control Or Keys.Shift Or Keys.D8)
                'Zur Textmarke springen.
                If RtfBody.ReadOnly = True Then Exit Select
                Dim j As Integer = Val(e.KeyCode.ToString.Substring(1))
                RtfBody.SelectionStart = Tm(j)
                Xk()

        End Select
    End Sub

    ''' <summary>
    ''' Only the space character is handled; every other character goes through to the box
    ''' unchanged.
    ''' </summary>
    Private Sub RtfBody_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles RtfBody.KeyPress
        Select Case e.KeyChar
            Case " "c
                'Logik: Bei Jaws War die Taste Leertaste.
                Dim PositionES As Integer = 0
                ' Rr is the caret's column within its line, counted from 0.
                Rr = RtfBody.SelectionStart - RtfBody.GetFirstCharIndexOfCurrentLine
                Dim AktEingabe As String
                Dim Versatz As Integer
                TA = RtfBody.Text.Substring(0, RtfBody.SelectionStart).Replace(vbLf, " ")
                ' At or beyond the width, Passennoch is the room left after the last space on the
                ' line: with width 70 and the last space at column 60, 70-60-1 gives 9. With no
                ' space, LastIndexOf returns -1 and Passennoch equals the width.
                If Rr >= BreiteImText Then
                    PositionES = RtfBody.SelectionStart
                    ' Vorwortanfang ermitteln:
                    Dim iA As Integer = RtfBody.GetFirstCharIndexOfCurrentLine
                    Passennoch = BreiteImText - RtfBody.Text.Substring(iA, PositionES - iA).LastIndexOf(Space(1)) - 1
                    ' 4711 is a marker value for a caret exactly at the width; further down it
                    ' makes the inserted text end with a line feed instead of a space.
                    If Rr = BreiteImText Then Passennoch = 4711
                End If
                PositionES = RtfBody.SelectionStart
                Rr = RtfBody.SelectionStart - RtfBody.GetFirstCharIndexOfCurrentLine
                AktEingabe = RtfBody.Text
                ' AktEingabe is the body with a space inserted at the caret; it is used only on
                ' the RskStoppen/RskVonVorne path.
                AktEingabe = AktEingabe.Insert(PositionES, Space(1))

                'Abfragen, ob nun ein Trennstrich an der letzten Stelle vorhanden ist:
                If RtfBody.GetFirstCharIndexOfCurrentLine > 1 Then
                    If RtfBody.Text.Substring(RtfBody.GetFirstCharIndexOfCurrentLine - 2, 2) = "-" & vbLf And Not RtfBody.Text.Substring(RtfBody.GetFirstCharIndexOfCurrentLine, Rr).Contains(Space(1)) Then
                        Exit Sub
                    End If
                End If

                ' The current line up to the caret (PositionES - Rr is the line start) is passed
                ' to SuchNachAutoText. When hyphenation is on, the caret is inside the width and
                ' no autotext matched, Prompt is cleared so nothing gets replaced.
                SuchNachAutoText(RtfBody.Text.Substring(PositionES - Rr, Rr))
                If SilbTrennI = 1 And Rr < BreiteImText And AutoTextI = False Then
                    Prompt = ""
                End If
                Versatz = 0
                If Prompt = "" Or RskAktiv = False Then
                    'Kann am RSK nicht aktiv sein oder Prompt ist nichts.
                    If RskStoppen Or RskVonVorne Then
                        RtfBody.Text = AktEingabe
                        RtfBody.SelectionStart = PositionES + 1
                        RskStoppen = False
                        RskVonVorne = False
                        e.KeyChar = ChrW(0)
                        Exit Sub
                    End If
                    ' Past the width, with no Prompt and hyphenation off, the code jumps into the
                    ' line-feed branch below with Versatz = AtBI.
                    If RskAktiv = False And Rr > BreiteImText And SilbTrennI = False Then
                        'Rsk ist eigefahren, Prompt ist leer, SilbTrennI ist deaktiv.
                        Versatz = AtBI
                        GoTo LabelLeerTasteVorlesen
                    End If
                End If
                If Prompt <> "" Then
                    Versatz = 0
                    ' KeyChar 0 swallows the typed space, because Prompt brings its own trailing
                    ' space or, after 4711, a line feed.
                    e.KeyChar = Chr(0)
                    If SilbTrennI = False And Rr > BreiteImText Then
                        Passennoch = 0
                    Else
                        If Passennoch = 4711 Then
                            'Weil dann eine Rückgabe drin ist.
                            Passennoch = 0
                            Prompt &= vbLf
                            GoTo LabelPromptIstKeinSpace
                        End If
                    End If
                    Prompt &= Space(1)
LabelPromptIstKeinSpace:
                    ' The AtBI characters before the caret are swapped for Prompt: with the caret
                    ' at 20 and AtBI 3, indexes 17 to 19 are removed and Prompt is inserted at 17.
                    RtfBody.Text = RtfBody.Text.Remove(PositionES - AtBI, AtBI)
                    RtfBody.Text = RtfBody.Text.Insert(PositionES - AtBI, Prompt)
                    If Passennoch = 0 Then
                        If Rr > BreiteImText Then
LabelLeerTasteVorlesen:
                            ' A line feed goes in at the start of the replaced word, so the word
                            ' moves to the next line, and Versatz grows by one so the caret ends
                            ' up past the line feed.
                            RtfBody.Text = RtfBody.Text.Insert(PositionES - AtBI, vbLf)
                            Xk()
                            Versatz += 1
                        Else
                            If PositionES = BreiteImText Then
                                Prompt = ""
                                AtBI = 0
                                RtfBody.SelectionStart = PositionES + 1
                                Exit Sub
                            End If
                        End If
                    Else
                        If Passennoch > 0 Then
                            Dim Ergebnis As Integer = 0
                            Dim Erg As String = ""
                            Dim SilbenSumme As Integer = 0
                            ' Silben must hold one digit per syllable length. Whole syllables are
                            ' added while they fit in Passennoch: "232" with Passennoch 5 adds 2,
                            ' then 3 (total 5), then stops at 2, so SilbenSumme is 5.
                            For i As Integer = 0 To Silben.Length - 1
                                Ergebnis = Silben.Substring(i, 1)
                                If SilbenSumme + Ergebnis <= Passennoch Then
                                    SilbenSumme += Ergebnis
                                Else
                                    Exit For
                                End If
                            Next
                            If SilbenSumme > 0 Then
                                Dim P As String
                                RtfBody.Text = RtfBody.Text.Remove(PositionES - AtBI, AtBI)
                                ' Prompt is split after SilbenSumme characters with "-" and a line
                                ' feed; Versatz 2 counts those two added characters when the caret
                                ' is placed.
                                P = Prompt.Substring(0, SilbenSumme) & "-" & vbLf & Prompt.Substring(SilbenSumme)
                                RtfBody.Text = RtfBody.Text.Insert(PositionES - AtBI, P)
                                Versatz = 2
                                GoTo LabelEinsDazu
                            Else
                                ' If not even the first syllable fits, the whole word moves to the
                                ' next line through the line-feed branch.
                                GoTo LabelLeerTasteVorlesen
                            End If
                        End If
                    End If
LabelEinsDazu:
                    ' Caret example: PositionES 20, AtBI 3, Prompt length 8 and Versatz 1 give 26,
                    ' just past the inserted text.
                    RtfBody.SelectionStart = PositionES - AtBI + Prompt.Length + Versatz
                End If
                ' SuchSatzanfang receives the text up to the new caret. If Prompt is still set
                ' afterwards, the single character at index AtBI + EinsDazu is replaced with
                ' Prompt.
                SuchSatzanfang(RtfBody.Text.Substring(0, RtfBody.SelectionStart))
                If Prompt <> "" Then
                    If RskAktiv = False Then
                        PositionES = PositionES - 1 'Einen Plusminus-Logikfehler ausbügeln.
                    End If
                    RtfBody.Text = RtfBody.Text.Remove(AtBI + EinsDazu, 1)
                    RtfBody.Text = RtfBody.Text.Insert(AtBI + EinsDazu, Prompt)
                    RtfBody.SelectionStart = PositionES + 1
                End If
        End Select
    End Sub

    Private Sub RtfBody_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles RtfBody.LinkClicked
        Dim Ip As String = e.LinkText
        ' A link that ends in "<br" was cut off at an HTML break. The address is rebuilt from the
        ' body at the caret: it is cut at the first space, "<br>" plus line feed is removed, and
        ' it is cut again at the first line feed. The c > 0 checks leave the text unchanged when
        ' the space or line feed is at position 0.
        If Ip.EndsWith("<br") Then
            Dim iFeld As String = RtfBody.Text.Substring(RtfBody.SelectionStart)
            Dim c As Integer = iFeld.ToString.IndexOf(" ")
            If c > 0 Then
                iFeld = iFeld.Remove(c)
            End If
            iFeld = iFeld.Replace("<br>" & vbLf, "")
            c = iFeld.ToString.IndexOf(vbLf)
            If c > 0 Then
                iFeld = iFeld.Remove(c)
            End If
            Ip = iFeld

        End If
        iSeite = Ip
        If NimmInstallBrowserI = 1 Then
            Dim Ziel As Uri = Nothing
            ' Only absolute URIs that are neither file nor UNC paths are started through the
            ' shell. A failing start is caught and ignored, so the click then does nothing.
            If Not Uri.TryCreate(iSeite, UriKind.Absolute, Ziel) OrElse Ziel.IsFile OrElse Ziel.IsUnc Then
                Exit Sub
            End If
            Try
                System.Diagnostics.Process.Start(iSeite)
            Catch
            End Try
        Else
            ' Closing the default form instance and showing it again makes Visual Basic create a
            ' new instance, so its startup code runs again after iSeite has been set.
            internet.Close()
            internet.Show()
        End If
    End Sub

    Private Sub RtfBody_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles RtfBody.PreviewKeyDown
        ' Before any key is processed in read mode, a blank or whitespace-only body is replaced by
        ' the KeinMailTextC text.
        If RtfBody.ReadOnly Then
            If RtfBody.Text.Trim = "" Then
                RtfBody.Text = KeinMailTextC
            End If
        End If
    End Sub

    Private Sub RtfBody_SelectionChanged(sender As Object, e As EventArgs) Handles RtfBody.SelectionChanged
        ' The sound plays when the 1-based caret column equals RandTonI times 5, for example
        ' column 70 for RandTonI 14; a RandTonI of 0 never matches, because the column is at least
        ' 1.
        If RtfBody.SelectionStart - RtfBody.GetFirstCharIndexOfCurrentLine + 1 = RandTonI * 5 Then
            Form1.Snd("randton.wav")
        End If
    End Sub

    Private Sub RtfBody_TextChanged(sender As Object, e As EventArgs) Handles RtfBody.TextChanged
        ' The flag is set once the 1-based column passes 75, that is, with the caret at index 75
        ' or later in its line.
        If (RtfBody.SelectionStart - RtfBody.GetFirstCharIndexOfCurrentLine) + 1 > 75 Then
            WartenAufLeertastendruck = True
        Else
            WartenAufLeertastendruck = False
        End If
    End Sub

    Private Sub RtfCc_Enter(sender As Object, e As EventArgs) Handles RtfCc.Enter
        jQuassel = "cc"
        Form1.TimerSay.Enabled = True
        If Not RtfCc.Text = "" Then
            ' Quotation marks are stripped from the Cc text, and the whole announcement is wrapped
            ' in quotes; without Cc text, jQuassel stays "cc".
            jQuassel = """Cc " & RtfCc.Text.Replace("""", "") & """"
            Form1.TimerSay.Enabled = True
        End If
    End Sub

    Private Sub RtfCc_KeyDown(sender As Object, e As KeyEventArgs) Handles RtfCc.KeyDown
        Select Case e.KeyData
            Case Keys.Escape
                'Mailliste.
                ZurückInMailListe()
            Case Keys.Space
                ' An empty address list ends the handler, and the space is typed as usual.
                ' Otherwise AktFeld 2 and the current Cc text in Bisher are set before focus moves
                ' to Lsv.
                KeineAdressenWahl = False
                If Lsv.Items.Count = 0 Then Exit Sub
                'Von Cc geht es in die auswahlliste der Adressen.
                AktFeld = 2
                Bisher = RtfCc.Text.Trim
                Lsv.Visible = True
                Lsv.Focus()
            Case Keys.M Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                HolFokuswort(RtfCc.Text, RtfCc.SelectionStart)
                memo.ShowDialog()
            Case Keys.F2
                'Tastenkombi für den Block einsetzen..
                TbsOffset = RtfCc.SelectionStart
                Tbs()
                RtfCc.Text = RtfCc.Text.Insert(TbsOffset, InsertBlock)
                RtfCc.SelectionStart = TbsOffset + InsertBlockLänge
        End Select
    End Sub

    Private Sub RtfHeader_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RtfHeader.KeyPress
        ' The character codes are 32 for space, 13 for Enter and 27 for Escape.
        Select Case Asc(e.KeyChar)
            Case 32
                ' With the header hidden by setting, space leaves the mail for the folder view.
                ' ThemenWahl is cleared while OrdnerAnsicht runs and then set from MailAnsichtI,
                ' true only above 1.
                If ZeigKopfdaten = False Then
                    'Kopfdaten verstecken.
                    RtfHeader.Text = ""
                    RtfHeader.Visible = False
                    RtfBody.Visible = False
                    WebBrowser1.Visible = False
                    ThemenWahl = False
                    OrdnerAnsicht()
                    If MailAnsichtI > 1 Then ThemenWahl = True Else ThemenWahl = False
                Else
                    RtfHeader.Visible = False
                    RtfBody.Visible = True
                    RtfBody.Focus()
                End If
            Case 13, 27
                'Es geht zum Body.
                If ZeigKopfdaten = True Then
                    RtfHeader.Visible = False
                    RtfBody.Visible = True
                    RtfBody.Focus()
                End If

        End Select
    End Sub
End Class
