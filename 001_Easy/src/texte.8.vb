' Handles the editor form: typing-time autotext, line wrapping and hyphenation on the space key,
' link, caret and focus events, saving, searching, text blocks, closing and menu setup. The space
' branch of rtf_KeyPress reads and writes shared state: Prompt carries replacement text out of
' SuchNachAutoText and SuchSatzanfang, and AtBI, PassenNoch and Silben steer where a line break or
' hyphen goes. SichereText may call SichernUnter before writing, and it restores AlterName when an
' overwrite is refused. texte_Load sets up the undo buffers and menus, and texte_FormClosed stores
' the caret in the text marks that the next load reads back.
Imports System.IO
Partial Public Class texte
    Inherits Form

    Private Sub rtf_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtf.KeyPress
        ' No key is handled while NaviMdAktiv is set, so the character goes into the text
        ' unchanged.
        If NaviMdAktiv Then Exit Sub
        Select Case e.KeyChar
            Case "1"
                If IchBins Then
                    ' Keys 1 and 2 act only when the file name starts with ppEditor plus "brücke",
                    ' ignoring case; in every other file they are typed normally.
                    If TxtName.ToLower.StartsWith(ppEditor.ToLower & "brücke") Then
                        ' The key is swallowed because the whole text is replaced by Prompt on the
                        ' next lines.
                        e.KeyChar = ChrW(0)
                        LöschDieZeile(rtf.Text, rtf.SelectionStart)
                        rtf.Text = Prompt
                        rtf.SelectionStart = O + 1
                        Form1.TimerSayAbFokus.Enabled = True
                    End If
                End If
            Case "2"
                If IchBins Then
                    If TxtName.ToLower.StartsWith(ppEditor.ToLower & "brücke") Then
                        Dim i As Integer = 0
                        Prompt = ""
                        ' Each line, split on LF, becomes one line of the form w(i) = "line") with
                        ' its 0-based index, so a three-line text yields w(0) to w(2).
                        tZ = rtf.Text.Split(vbLf)
                        For i = 0 To tZ.Length - 1
                            TmpES = "w(" & i.ToString & ") = """ & tZ(i).ToString & """)" & vbLf
                            Prompt = Prompt & TmpES
                        Next
                        rtf.Text = Prompt
                    End If
                End If

            Case " " ' Leerr am Ende eines Wortes handeln
                Dim WortII As Integer = 0 ' Anfang des Wortes zur Autotextsuche
                Dim ZeilenPos As Integer
                Dim AltText As String
                Dim j, stL As Integer
                ' When the buffer is full, each snapshot moves down one slot and the one at index
                ' 0 is dropped; the count then drops by one, so the new snapshot takes the top
                ' slot.
                If UndoCount = UndoMax Then
                    For i As Integer = 0 To 49
                        Undo(i) = Undo(i + 1)
                        UndoOffset(i) = UndoOffset(i + 1)
                    Next
                    UndoCount -= 1
                End If
                UndoCount += 1
                ' The snapshot is taken before the space is inserted or any replacement is made,
                ' so undo returns to the text as it was before this key.
                Undo(UndoCount) = rtf.Text
                UndoOffset(UndoCount) = rtf.SelectionStart
                ' With KeineRsk set, only the undo snapshot is taken and the space is inserted
                ' normally.
                If KeineRsk Then Exit Select

                ' ZeilenPos is the caret column within the current line, counted from 0.
                ZeilenPos = rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine
                TA = rtf.Text.Substring(0, rtf.SelectionStart).ToString.Replace(vbLf, " ")
                If ZeilenPos >= BreiteImText Then
                    WortII = rtf.SelectionStart
                    stL = rtf.GetFirstCharIndexOfCurrentLine
                    ' PassenNoch is how many characters of the new word still fit on the line.
                    ' Example: BreiteImText 40, line start 100, caret 142; the last space in those
                    ' 42 characters is at 35, so PassenNoch = 40 - 35 - 1 = 4.
                    PassenNoch = BreiteImText - rtf.Text.Substring(stL, WortII - stL).LastIndexOf(" ") - 1

                    ' The marker value is checked further down, where a line feed is appended to
                    ' the replacement instead of a space.
                    If ZeilenPos = BreiteImText Then PassenNoch = 4711 ' dann muss noch die Closebox umgebrochen werden
                End If

                WortII = rtf.SelectionStart
                ZeilenPos = rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine
                AltText = rtf.Text
                ' AltText is the text with the space inserted at the caret; it is put back if the
                ' check stops or restarts.
                AltText = AltText.Insert(WortII, " ")

                If (Not (rtf.GetFirstCharIndexOfCurrentLine() <= 1)) Then
                    ' If the previous line ends in a hyphen plus LF and the current line has no
                    ' space before the caret, the word is the second half of a split word, so it
                    ' is left alone and the space goes in normally.
                    If rtf.Text.Substring(rtf.GetFirstCharIndexOfCurrentLine() - 2, 2) = "-" & vbLf _
                    And Not (rtf.Text.Substring(rtf.GetFirstCharIndexOfCurrentLine, ZeilenPos).Contains(" ")) Then
                        Exit Sub
                    End If
                End If
SchonWied:
                ' The lookup gets the current line from its start up to the caret. It runs again
                ' while it sets IchBinsNeuesWortKommt, and the flag is cleared before each repeat.
                SuchNachAutoText(rtf.Text.Substring(WortII - ZeilenPos, ZeilenPos))
                If IchBinsNeuesWortKommt Then
                    IchBinsNeuesWortKommt = False
                    GoTo SchonWied
                End If

                ' With syllable division on, a word inside the width and no autotext hit, any
                ' replacement is dropped.
                If SilbTrennI = 1 And ZeilenPos < BreiteImText And AutoTextI = 0 Then Prompt = ""
                j = 0
                If Prompt = "" Or RskAktiv = 0 Then
                    If RskStoppen Or RskVonVorne Then
                        ' Stopping or restarting the check puts back the text with the space,
                        ' places the caret after it and swallows the key.
                        rtf.Text = AltText
                        rtf.SelectionStart = WortII + 1
                        RskStoppen = False
                        RskVonVorne = False
                        e.KeyChar = ChrW(0)
                        Exit Select
                    ElseIf RskAktiv = 0 And ZeilenPos > BreiteImText And SilbTrennI = 0 Then
                        ' Hier wird noch untersucht, ob ein Wort, das das Fass zum Überlaufen bringt ein Bindestrich hat
                        j = AtBI
                        GoTo 1
                    End If
                End If


                ' With nothing to insert, only the sentence-start handling at label 4 runs.
                If Prompt = "" Then GoTo 4
                j = 0

                ' The key is swallowed because the replacement brings its own trailing space or
                ' line feed.
                e.KeyChar = ChrW(0)

                If SilbTrennI = 0 And ZeilenPos > BreiteImText Then

                    ' Past the width, the special characters before the word join the replacement,
                    ' and AtBI grows by their length so the removal below covers them too;
                    ' PassenNoch 0 forces a full line break.
                    AtBI = AtBI + Len(SonderzeichenVorWort)
                    Prompt = SonderzeichenVorWort & Prompt
                    PassenNoch = 0
                Else

                    If PassenNoch = 4711 Then
                        PassenNoch = 0
                        ' At the exact width the replacement ends in a line feed instead of a
                        ' space, and the space is skipped.
                        Prompt = Prompt & vbLf
                        GoTo 0
                    End If

                End If
                Prompt = Prompt & " "
0:
                ' The AtBI characters ending at WortII are replaced by Prompt.
                rtf.Text = rtf.Text.Remove(WortII - AtBI, AtBI)
                rtf.Text = rtf.Text.Insert(WortII - AtBI, Prompt)
                If PassenNoch = 0 Then
                    If ZeilenPos > BreiteImText Then
1:
                        ' The line feed goes in front of the word, moving it whole to the next
                        ' line; j counts it in the caret position.
                        rtf.Text = rtf.Text.Insert(WortII - AtBI, vbLf)
                        Xk()
                        j = j + 1
                    ElseIf WortII = BreiteImText Then
                        ' A caret exactly at the width needs no break: the state is cleared and
                        ' the caret moves past the word.
                        Prompt = ""
                        AtBI = 0
                        rtf.SelectionStart = WortII + 1
                        Exit Sub
                    End If
                ElseIf PassenNoch > 0 Then
                    Dim tmpP As Integer ' temporine Passt noch
                    Dim tmpB As Integer ' tBuchstaben
                    Dim ii As Integer = 0
                    tmpP = 0
                    tmpB = 0
                    ' Silben holds one digit per syllable length. Whole syllables are added while
                    ' they fit. Example: Silben "323" and PassenNoch 6 give 3, then 5, then 8 > 6
                    ' stops, so tmpB = 5.
                    For ii = 0 To Silben.Length - 1
                        tmpP = Val(Silben.ToString.Substring(ii, 1))
                        If tmpB + tmpP <= PassenNoch Then
                            tmpB = tmpB + tmpP
                        Else
                            Exit For
                        End If
                    Next
                    If tmpB > 0 Then
                        rtf.Text = rtf.Text.Remove(WortII - AtBI, AtBI)
                        ' The first tmpB characters stay on the line, followed by a hyphen and LF,
                        ' and the rest goes to the next line; j = 2 counts the hyphen and the LF.
                        rtf.Text = rtf.Text.Insert(WortII - AtBI, Prompt.Substring(0, tmpB) & "-" & vbLf & Prompt.Substring(tmpB))
                        j = 2
                    Else
                        ' If not even the first syllable fits, the whole word moves to the next
                        ' line.
                        GoTo 1

                    End If
                End If

                ' The caret lands after the inserted replacement plus the j extra characters added
                ' for hyphen or line feed.
                rtf.SelectionStart = WortII - AtBI + Prompt.Length + j

4:
                ' The sentence-start check gets the text up to the caret. If it leaves Prompt set,
                ' the single character at AtBI + EinsDazu is replaced by Prompt, and WortII moves
                ' one further when the checker or syllable division is active.
                SuchSatzanfang(rtf.Text.Substring(0, rtf.SelectionStart))
                If Prompt <> "" Then
                    If RskAktiv = 1 Or SilbTrennI = 1 Then
                        WortII = WortII + 1
                    End If
                    rtf.Text = rtf.Text.Remove(AtBI + EinsDazu, 1)
                    rtf.Text = rtf.Text.Insert(AtBI + EinsDazu, Prompt)
                    rtf.SelectionStart = WortII
                End If

        End Select
    End Sub


    Private Sub rtf_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles rtf.LinkClicked
        ' The clicked link text is kept in iSeite. With NimmInstallBrowserI = 1 the shell opens it
        ' and any failure is ignored; otherwise the internet form is shown.
        iSeite = e.LinkText
        If NimmInstallBrowserI = 1 Then
            Try
                Process.Start(iSeite)
            Catch

            End Try
        Else
            internet.Show()
        End If
    End Sub

    Private Sub rtf_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtf.LostFocus
        ' Leaving the box with unsaved changes sets GeändertAufTruSetzen.
        If Geändert Then GeändertAufTruSetzen = True
    End Sub


    Private Sub rtf_SelectionChanged(sender As Object, e As EventArgs) Handles rtf.SelectionChanged
        ' stC is the 1-based caret column.
        Dim stC As Integer = rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine + 1
        If Schrift = bTextC Then
            ' Braille text sounds the margin tone at column BrlZeileI; other text sounds it at
            ' RandTonI * 5, so RandTonI 14 means column 70.
            If stC = BrlZeileI Then Form1.Snd("randton.wav")
        Else
            If stC = RandTonI * 5 Then Form1.Snd("randton.wav")
        End If
    End Sub

    Private Sub rtf_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtf.TextChanged
        Geändert = True
    End Sub

    Private Sub Schriftwahl()
        FontDialog1.ShowColor = True
        FontDialog1.Font = rtf.SelectionFont
        FontDialog1.Color = rtf.ForeColor
        ' Anything but Cancel applies the chosen font and colour to the whole box, not just the
        ' selection.
        If FontDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            rtf.Font = FontDialog1.Font
            rtf.ForeColor = FontDialog1.Color
        End If
    End Sub

    Private Sub SichereText()
        Dim SicherUnter, FM As String
        ' In field extension or field help mode, changed text is not saved here: the message tells
        ' the user to save after Escape, and TxtName is blanked.
        If fEAktiv Or fHAktiv Then
            If Geändert Then
                GeändertSoLassen = True
                TxtName = ""
                Prompt = "Drücke zum Speichern der Felderweiterung oder Feldhilfe Escape, gefolgt von" & vbCrLf &
                    "Strg+S, nachdem Du hier die Meldung geschlossen hast!"
                mld.ShowDialog()
                Exit Sub
            End If
        End If

        If TxtName.ToLower = BackupDateiFürCloud.ToLower Then
            ' For the cloud backup file, a Prompt left set by the check stops the save.
            PrüfeObEsAlleDateienGibt()
            If Prompt <> "" Then Exit Sub
        End If

        ' A text starting with *Brailletext* uses the braille font; any other text gets Arial or
        ' Courier New with the print size appended.
        If rtf.Text.StartsWith("*Brailletext*") Then
            Schrift = bTextC
        Else
            If DruckFontI = 0 Then
                Schrift = "Arial"
            Else
                Schrift = "Courier New"
            End If
            Schrift &= " " & DruckGrößeI.ToString
        End If

        SicherUnter = TxtName
        ' An untitled file first asks for a name. Cancelling empties TxtName, and the check below
        ' then restores the old name and ends without saving.
        If TxtName = AktPfad & "Unbenannt" Or TxtName = AktPfad & "Unbenannt.md" Or TxtName = AktPfad & "Unbenannt.rtf" Or TxtName = AktPfad & "Unbenannt.txt" Then
            SicherUnter = TxtName
            NeuerNameIstDa = True
            SichernUnter()
            If EingabeES = "" Then TxtName = ""
        End If
        rtf.Focus()
        If TxtName = "" Then
            TxtName = SicherUnter
            NeuerNameIstDa = False
            Exit Sub
        End If

        SuffixundOrdnerDran()

        ' Resetting to None lets the save go ahead when no overwrite question was asked.
        JaNein.DialogResult = DialogResult.None
        ' The overwrite question comes only when another existing file would be replaced, not when
        ' saving over the loaded file itself.
        If File.Exists(TxtName) And TxtName.ToLower <> GeladeneDatei.ToLower Then
            Prompt = " Datei existiert schon! Überschreiben?"
            JaNein.ShowDialog()
        End If
        If JaNein.DialogResult = DialogResult.Yes Or JaNein.DialogResult = DialogResult.None Then
            GibtEsDenOrdner(TxtName)
            ' A Prompt left set by the folder check cancels the save.
            If Prompt <> "" Then Exit Sub

            GeladeneDatei = TxtName.ToLower


            Dim RtfText As String = rtf.Text

            AktualisiereDasDatumImText(RtfText)

            If FormFeedKonvertNötig Then
                ' From here on the text to write is read from Prompt, not RtfText; page markers on
                ' their own line become form feeds.
                Prompt = Prompt.Replace(vbLf & "*NeueSeite*" & vbLf, Chr(12))
            End If

            If TxtName.ToLower.EndsWith(".rtf") Then
                ' RTF files go through the box and its SaveFile, keeping formatting; the caret is
                ' set to RtfOffset first.
                RtfWegenRtf = Prompt
                rtf.Text = RtfWegenRtf
                rtf.SelectionStart = RtfOffset
                rtf.SaveFile(TxtName)
            Else

                Dim SaveI As Integer = rtf.SelectionStart
                ' The box gets the final text with the caret kept. Setting rtf.Text raises
                ' TextChanged, which is why Geändert is cleared only at the end.
                rtf.Text = Prompt
                rtf.SelectionStart = SaveI

                RtfText = Prompt.Replace(vbCr, "")

                If LZAmZeilenEndeI = 1 Then
                    ' The loop repeats because one Replace pass leaves one space of a run; for
                    ' example "a  " plus LF becomes "a " plus LF after the first pass.
                    Do
                        RtfText = RtfText.Replace(" " & vbLf, vbLf)
                    Loop While RtfText.Contains(" " & vbLf)
                End If

                ' Line feeds become CRLF only after the carriage returns were stripped, so no CR
                ' is doubled.
                RtfText = RtfText.Replace(vbLf, vbCrLf)

                FM = TxtName.ToLower
                If FM.Contains(".") Then
                    ' The extension is padded with spaces so that it matches only a whole entry in
                    ' the list; for example "brief.txt" gives " .txt ".
                    FM = " " & FM.Substring(FM.LastIndexOf(".")) & " "
                End If
                If " .asc .bat .brl .htm .html .php .txt ".Contains(FM) Then
                    ' The listed types are written in Windows-1252; all others go out as UTF-8.
                    File.WriteAllText(TxtName, RtfText, System.Text.Encoding.GetEncoding(1252))
                Else
                    File.WriteAllText(TxtName, RtfText, System.Text.Encoding.UTF8)
                    ' Markdown files set MdAktiv before MdSpeichern runs; MdSpeichern runs after
                    ' every UTF-8 save.
                    If TxtName.ToLower.EndsWith(".md") Then MdAktiv = True
                    MdSpeichern()
                End If
                If Schrift = bTextC Then
                    ' After a braille save the longest line is measured, and a line wider than
                    ' BrlZeileI is reported by number and excess using AktZ and IiL.
                    LängsteZeileBerechnen()
                    If AktZ > BrlZeileI Then
                        Prompt = "Zeile " & (IiL - 1).ToString & " ist " & (AktZ - BrlZeileI).ToString & " Zeichen zu breit!" & vbCrLf & "Nutze die Funktion ""KTX L"", um die fragliche Zeile anzuspringen!"
                        mld.ShowDialog()
                    End If
                End If

            End If
            If TxtName.ToLower = QSD.ToLower Then
                ' Saving the quick-text file reloads it; any other file becomes the print preview
                ' file.
                LadeQuickis()
            Else
                DruckVorschauDatei = TxtName
            End If

            ' Once a named file is written, both untitled scratch files are deleted.
            If File.Exists(AktPfad & "Unbenannt.rtf") Then Kill(AktPfad & "Unbenannt.rtf")
            If File.Exists(AktPfad & "Unbenannt.txt") Then Kill(AktPfad & "Unbenannt.txt")
        Else
            ' A refused overwrite keeps the old name and the changed state.
            TxtName = AlterName
            Exit Sub
        End If
        If x = 7 Then TxtName = GeladeneDatei
        ' The title shows just the file name, with no folder.
        Text = "Editor: " & My.Computer.FileSystem.GetFileInfo(TxtName).Name & "  Easys " & ProgId.ToString
        Application.DoEvents()
        Xk()
        ' Cleared last so the TextChanged events raised while saving do not leave the text marked
        ' as changed.
        Geändert = False
    End Sub


    Public Sub SichernUnter()
        Dim FolderSt As String = AktPfad
        Dim DefaultName As String = ""
        ' AlterName keeps the current name so that SichereText can restore it when an overwrite is
        ' refused.
        If NurFürStrgPlusU Then DefaultName = TxtName
        AlterName = TxtName
        ' EingabeES carries the dialog text in, and the typed answer comes back in it.
        EingabeES = "   Neuer Dateiname? " & TxtName
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        If EingabeES = "" Then Exit Sub ' Dann wurde abgebrochen!
        If WordFormat Then
            ' The Word flag applies to one save only and forces an .rtf extension.
            WordFormat = False
            If Not EingabeES.ToLower.EndsWith(".rtf") Then EingabeES &= ".rtf"
        End If

        Prompt = EingabeES
        ' The short-form conversion works on Prompt, and the result becomes the new TxtName.
        TauscheOrdnerKurzangaben()
        TxtName = Prompt
    End Sub


    Private Sub SuchLauf()
        Dim i As Integer = 0
        ' F3 repeats the last search without a dialog. Otherwise the field is filled from the
        ' selection or, when that is empty, the word at the caret.
        If KommeVonF3 And SuchWort <> "" Then
            If UniCodeSuchWort <> "" Then SuchWort = UniCodeSuchWort
            EingabeES = SuchWort
        Else
            If rtf.SelectionLength > 0 Then SuchWort = rtf.SelectedText
            If SuchWort = "" Then
                HolFokuswort(rtf.Text, rtf.SelectionStart)
                SuchWort = FokusWort
            End If
            EingabeES = "        Suche nach: " & SuchWort
            WortEingabe.ShowDialog()
        End If
        KommeVonF3 = False
        If EingabeES.Length > 0 Then
            ersetzZeichenkette.Konvert(EingabeES)
            ' Konvert returns in FertigerString, which becomes both the stored word and the search
            ' text.
            SuchWort = FertigerString
            EingabeES = FertigerString
            If UniCodeSuchWort <> "" Then
                ' In Unicode search, one character is searched normally. With several, the caret
                ' jumps to the next character that is any one of them; if none is left, xf runs.
                If FertigerString.Length = 1 Then
                    EingabeES = FertigerString
                    GoTo SucheAbFokus
                Else
                    RtfOffset = rtf.SelectionStart + 1
                    For j As Integer = RtfOffset To rtf.Text.Length - 1
                        If FertigerString.Contains(rtf.Text.Substring(j, 1)) Then
                            rtf.SelectionStart = j
                            Form1.TimerSayAbFokus.Enabled = True
                            Xk()
                            Exit Sub
                        End If

                    Next
                    xf()
                    Exit Sub
                End If
            End If
            If ZeilenAnfangssucheIstAktiv Then
                ' A leading LF limits matches to line starts.
                If Not EingabeES.StartsWith(vbLf) Then EingabeES = vbLf & EingabeES
            End If
            ' A search word with no capitals uses IndexOf from the caret and ignores case; any
            ' capital switches to Find with MatchCase.
            If SuchWort.ToLower = SuchWort Then
                If rtf.SelectionStart >= rtf.Text.Length Then
                    rtf.ScrollToCaret()
                    ' A caret at the very end is moved to the last character first, so the start
                    ' offset below stays within the text.
                    rtf.SelectionStart = rtf.Text.Length - 1
                End If
SucheAbFokus:
                ' The search starts one past the caret, so repeated searches move on past the
                ' current hit.
                Dim Offset As Integer = rtf.SelectionStart + 1
                i = rtf.Text.IndexOf(EingabeES, Offset, StringComparison.CurrentCultureIgnoreCase)
                If i <> -1 Then rtf.SelectionStart = i
            Else
                i = Finde(rtf, EingabeES, rtf.SelectionStart + 1, rtf.Text.Length, RichTextBoxFinds.MatchCase)
                rtf.ScrollToCaret()
            End If
            If i = -1 Then
                SupressSound = False
                xf()
            Else
                Form1.TimerSayAbFokus.Enabled = True
                Xk()
            End If
        End If
    End Sub

    Private Sub Tbs()
        Dim Sel As Integer = rtf.SelectionStart
        ' An untitled RTF file has to be saved before text blocks can be used; the text and caret
        ' taken before the message are put back afterwards.
        If TxtName = AktPfad & "Unbenannt.rtf" Then
            Dim VReturn As String = rtf.Text
            Prompt = "In der Einstellungsverwaltung hast Du den Dateityp RTF voreingestellt." & vbCrLf & "Deshalb musst Du Deinen bisherigen neuen Text zunächst mit Strg+S speichern," & vbCrLf & "bevor Du die TBS nutzen kannst. Ist die Datei angelegt, erscheint" & vbCrLf & "dieser Hinweis nicht!"
            mld.ShowDialog()
            rtf.Text = VReturn
            rtf.SelectionStart = Sel
        Else
            Bausteine.ShowDialog()

            If Bausteine.DialogResult = Windows.Forms.DialogResult.OK Then
                GeheNichtÜberRtfGotfokus = True
                ' On OK the chosen block goes in at the caret saved before the dialog, and the
                ' caret moves past it by InsertBlockLänge.
                rtf.Text = rtf.Text.Insert(Sel, InsertBlock)
                rtf.SelectionStart = Sel + InsertBlockLänge
            End If
        End If
    End Sub

    Private Sub texte_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        FormFeedKonvertNötig = False
        If Not AnlagenAnsichtIstAktiv Then

            If fEAktiv Or fHAktiv Then
                TxtName = ""
                ' In field mode the text goes to DruckES for printing, and blanking TxtName skips
                ' the mark saving and explorer below.
                DruckES = rtf.Text.TrimEnd 'oft hört ein Brailleausdruck in einer Leerzeile auf und dann kommt noch eine 10. Das wollen wir uns sparen.
                If DruckES.EndsWith(vbLf) Then DruckES = DruckES.Substring(0, DruckES.LastIndexOf(vbLf))
            End If
            If TxtName <> "" Then
                ' Slot 9 of the text marks holds the caret, so the next load can return to it.
                Tm(9) = rtf.SelectionStart
                SpeicherTextMarken(TxtName)
                EditorOrdner = My.Computer.FileSystem.GetFileInfo(TxtName).DirectoryName & "\"

                ' If the file is in the Ppp folder, the marks are already saved, but the explorer
                ' opens on NichtDieAbbildDatei and its folder.
                If EditorOrdner = Ppp Then
                    TxtName = NichtDieAbbildDatei
                    EditorOrdner = My.Computer.FileSystem.GetFileInfo(TxtName).DirectoryName & "\"
                End If


                Puste = My.Computer.FileSystem.GetFileInfo(TxtName).Name
                DirektOrdner = EditorOrdner
                Explorer = True
                JokerES = "*.*"
                ' The file explorer opens in the editor file's folder, showing all files, with
                ' Puste set to the file name.
                DateiEinfügen.Show()
                DruckES = ""
            End If
        End If


    End Sub

    Private Sub texte_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Index 0 to 50 gives 51 undo slots, matching the shift loop in rtf_KeyPress that copies
        ' up to index 50.
        ReDim Undo(50)
        ReDim UndoOffset(50)
        RtfAktiv = False : RtfGeladen = False
        ZuletztBesuchteDatei = TxtName
        GeladeneDatei = TxtName.ToLower
        ' The main menu is rebuilt on every load because its cloud and macro entries depend on the
        ' current file.
        cm.Items.Clear()

        cm.Items.Add("Programme / FAQs")
        cm.Items.Add("Bearbeitungsoptionen ...")
        ' The cloud entry appears only with pW set and the cloud backup file open.
        If pW <> "" And TxtName.ToLower = BackupDateiFürCloud.ToLower Then cm.Items.Add("Speichern in meiner Cloud  Strg+Umschalt+S")
        cm.Items.Add(Speichern)
        If GeladeneDatei.StartsWith(ppVMakros.ToLower) Then cm.Items.Add(MBZ)
        cm.Items.Add(". Speichere Text in beliebiger Dokumentmappe   Strg+Punkt")
        cm.Items.Add(SpeicherAbsätzeInDateienC)
        cm.Items.Add(SpeichernFürWord)
        cm.Items.Add("Speichern unter    Strg+U")
        cm.Items.Add(TextAnalyseC)
        cm.Items.Add("Mail schreiben   Strg+M")
        cm.Items.Add("HTML-Ansicht")
        cm.Items.Add(" Prüfung auf guten Schreibstil   Strg+Umschalt+G")
        cm.Items.Add(GehInSpalte)
        cm.Items.Add("Gehe in Zeile...")
        cm.Items.Add("Gehe zu Absatz Nr.")
        cm.Items.Add(LängsteZeileC)

        cm.Items.Add("Nächsten Abschnitt anspringen   F4")
        cm.Items.Add("Vorherigen Abschnitt anspringen   Umschalt+F4")
        cm.Items.Add("1. Marke Strg+Umschalt+1 - Setzen mit Strg+1")
        cm.Items.Add("2. Marke Strg+Umschalt+2 - Setzen mit Strg+2")
        cm.Items.Add("3. Marke Strg+Umschalt+3 - Setzen mit Strg+3")
        cm.Items.Add("4. Marke Strg+Umschalt+4 - Setzen mit Strg+4")
        cm.Items.Add("5. Marke Strg+Umschalt+5 - Setzen mit Strg+5")
        cm.Items.Add("6. Marke Strg+Umschalt+6 - Setzen mit Strg+6")
        cm.Items.Add("7. Marke Strg+Umschalt+7 - Setzen mit Strg+7")
        cm.Items.Add("8. Marke Strg+Umschalt+8 - Setzen mit Strg+8")

        cm.Items.Add("Suche nach       Strg+F ")
        cm.Items.Add("Suchen und Ersetzen...    Strg+E")
        cm.Items.Add("Zeilenanfänge durchsuchen")
        cm.Items.Add("Weitersuchen      F3")
        cm.Items.Add("Globale Websuche für Fokuswort oder markierten Text  Strg+G")
        cm.Items.Add(ZählWortwiederholung)
        cm.Items.Add(ZähleZeichenkette)
        cm.Items.Add("Druckvorschau   Strg+Umschalt+P")
        cm.Items.Add("Drucken   Strg+P")
        cm.Items.Add(SendLPT1)
        cm.Items.Add(SendLPT2)
        cm.Items.Add(SendLPT3)
        cm.Items.Add(WahlDerSchrift)
        cm.Items.Add(AbbruchC)

        ' The other menus and the word list are filled only while empty, so they are built once
        ' for the form.
        If CmB.Items.Count = 0 Then
            CmB.Items.Add(Dateizufügen)
            CmB.Items.Add("Druckersteuerbefehle zeigen   Alt+Plus")
            CmB.Items.Add("öffnen mit ...   Strg+Ö")
            CmB.Items.Add(UniCodeC)
            CmB.Items.Add(LeseModusC)
            CmB.Items.Add(FokusZeileZentrierenC)
            CmB.Items.Add(JKBlattC)

            CmB.Items.Add("Monatstage einfügen...")
            CmB.Items.Add(Nummeriere)
            CmB.Items.Add("Formatiert ab Fokuszeile den Absatz   Alt+F / AltGr+F")
            CmB.Items.Add(OrdneText)
            CmB.Items.Add(chronSortC)
            CmB.Items.Add(AsciiNachAnsiC)
            CmB.Items.Add(DeutschUmlautC)
            CmB.Items.Add(DeutschUmlautäöüC)
            CmB.Items.Add(LöscheZeilenMitC)
            CmB.Items.Add(LöscheZeilenMitZahlenC)
            CmB.Items.Add(LöscheZeilenOhneC)

            CmB.Items.Add(LöscheZeichenAmZeilenanfangC)


            CmB.Items.Add("Textbaustein Direktaufruf   Umschalt+F2")
            CmB.Items.Add("Kurzschriftausgabe")
            CmB.Items.Add("Rückübersetzung von Kurzschrift")
            CmB.Items.Add("Addiere die Werte der Spalte...")

            CmB.Items.Add(SpalteLöschen)
            CmB.Items.Add(TabelleBlockweiseC)
            CmB.Items.Add(TabellenBlockMitFeldnameC)
            CmB.Items.Add(TIEDZ)
            CmB.Items.Add(VonBisLöschen)
            CmB.Items.Add(WorteEinerSpalteLöschen)

            CmB.Items.Add("Zurücknehmen   Strg+Z")

            CmB.Items.Add(DoppelZeilenWeg)
            CmB.Items.Add(lzlzRaus)
            CmB.Items.Add(DoppelLeerzeilenWeg)
            CmB.Items.Add("3 Alle Leerzeilen entfernen")
            CmB.Items.Add(TextLinksbündig)
            CmB.Items.Add(KleinSchriftc)
            CmB.Items.Add(GroßSchriftc)
            CmB.Items.Add(NachExcelC)
            CmB.Items.Add(StandardexportC)
        End If
        If CmBlock.Items.Count = 0 Then
            CmBlock.Items.Add("C Kopieren")
            CmBlock.Items.Add("Drucken   Strg+P")
            CmBlock.Items.Add("Formatieren")
            CmBlock.Items.Add("Konvertiere Text nach Unicode Braille")
            CmBlock.Items.Add("Konvertiere Text von Unicode nach Ascii")
            CmBlock.Items.Add("Kurzschriftausgabe")
            CmBlock.Items.Add("Rückübersetzung von Kurzschrift")
            CmBlock.Items.Add("Speichere Block")
            CmBlock.Items.Add("Textstart auf Position...")
            CmBlock.Items.Add("X Ausschneiden")
            CmBlock.Items.Add("Y Löschen   Entf.")
        End If
        If LstWorte.Items.Count = 0 Then
            LstWorte.Items.Add("Das erste Wort")
            LstWorte.Items.Add("Das zweite Wort")
            LstWorte.Items.Add("Das dritte Wort")
            LstWorte.Items.Add("Das vierte Wort")
            LstWorte.Items.Add("Das fünfte Wort")
            LstWorte.Items.Add("Das sechste Wort")
            LstWorte.Items.Add("Das letzte Wort")
        End If
        ' Restores the text marks saved for this file, including the caret stored in slot 9 on
        ' close.
        LadeTextMarkenZurDatei(TxtName)

    End Sub
End Class
