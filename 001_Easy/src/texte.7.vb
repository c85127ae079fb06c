' Handles each key press in the rtf editor box of the texte form through one Select Case on
' e.KeyData, where each branch matches a key with its exact modifiers. Most branches set
' e.SuppressKeyPress so the RichTextBox never sees the key, then hand off to helpers and dialogs.
' Inputs and results pass through shared fields such as Prompt, EingabeES, FokusWort and
' BlockInhalt. A markdown navigation mode, switched by Ctrl+N while MdAktiv is set, makes the box
' read-only, turns the digit, H and L keys into jumps, and makes many editing commands return
' early. Branches that rewrite rtf.Text save the caret first, because assigning Text moves it, and
' several branches share code by GoTo into the labels Navi, strgShiftF4 and Back.
Imports System.IO

Partial Public Class texte
    Inherits Form

    ''' <summary>
    ''' Every keystroke clears PassenNoch before dispatch, whatever branch follows.
    ''' </summary>
    Private Sub rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles rtf.KeyDown
        PassenNoch = 0
        Select Case e.KeyData

            ' Digits 1 to 5 pick a heading marker of that many '#' characters. Outside navigation
            ' mode the key is not suppressed, so the digit is typed normally.
            Case Keys.D1
                NaviSW = "# "
' Shared jump code, reached by falling in from D1 or by GoTo Navi from the other navigation keys.
' After it, hGedrück, LGedrück and RückwärtsAktiv are reset even when navigation mode is off, so
' each press starts clean.
Navi:
                If NaviMdAktiv Then
                    e.SuppressKeyPress = True
                    Dim Markiert = rtf.SelectionLength
                    Dim Fundstelle As Integer
                    If Not RückwärtsAktiv Then
                        ' The marker is prefixed with vbLf, so only matches at a line start count,
                        ' and a heading on the very first line has no line feed before it. Starting after
                        ' the current selection skips the hit that the last press selected.
                        Fundstelle = Finde(rtf, vbLf & NaviSW, rtf.SelectionStart + Markiert, rtf.Text.Length, RichTextBoxFinds.MatchCase)
                    Else
                        ' Backward search runs from the text start up to SelectionStart minus the
                        ' selection length, with the Reverse option instead of MatchCase.
                        Fundstelle = Finde(rtf, vbLf & NaviSW, 0, rtf.SelectionStart - Markiert, RichTextBoxFinds.Reverse)
                    End If
                    ' -1 means no further marker in that direction; xWarn() is called instead of
                    ' moving or announcing anything.
                    If Not Fundstelle = -1 Then
                        rtf.ScrollToCaret()
                        ' Takes up to ten characters from the hit, clipped at the text end, and
                        ' counts the '#' in them to name the level. For example, a hit at vbLf &
                        ' "### Titel" counts 3 and "EbeneDrei" is spoken. Any '#' inside the
                        ' heading text within those ten characters also adds to the count.
                        Prompt = rtf.Text.Substring(Fundstelle, Math.Min(10, rtf.Text.Length - Fundstelle))
                        AnzahlTrefferinEinemString(Prompt, "#")
                        Select Case AnzahlTreffer
                            Case 1
                                jQuassel = "Eins"
                            Case 2
                                jQuassel = "Zwei"
                                ' Only for the H search (marker "#"), the caret moves one further
                                ' per extra '#', e.g. by 2 for "###". A count of 0 or above 6
                                ' leaves jQuassel with its previous word.
                                If hGedrück Then rtf.SelectionStart += 1
                            Case 3
                                jQuassel = "Drei"
                                If hGedrück Then rtf.SelectionStart += 2
                            Case 4
                                jQuassel = "Vier"
                                If hGedrück Then rtf.SelectionStart += 3
                            Case 5
                                jQuassel = "Fünf"
                                If hGedrück Then rtf.SelectionStart += 4
                            Case 6
                                jQuassel = "Sechs"
                                If hGedrück Then rtf.SelectionStart += 5
                        End Select
                        ' Starts Form1's TimerSayAbFokus, then speaks the level through JawsBefehl
                        ' as a Say call. For L, the word "erstens" replaces the level name.
                        Form1.TimerSayAbFokus.Enabled = True
                        jQuassel = "Ebene" & jQuassel
                        If LGedrück Then jQuassel = "erstens"
                        JawsBefehl("Say(" & jQuassel & ",0,0)")
                    Else
                        xWarn()
                    End If
                End If
                hGedrück = False
                LGedrück = False
                RückwärtsAktiv = False

            Case Keys.D2
                NaviSW = "## "
                GoTo Navi

            Case Keys.D3
                NaviSW = "### "
                GoTo Navi

            Case Keys.D4
                NaviSW = "#### "
                GoTo Navi

            Case Keys.D5
                NaviSW = "##### "
                GoTo Navi

            ' H matches any line starting with '#', whatever its level; L matches lines starting
            ' with "1. ".
            Case Keys.H
                hGedrück = True
                NaviSW = "#"
                GoTo Navi

            Case Keys.L
                LGedrück = True
                NaviSW = "1. "
                GoTo Navi

            ' Shift with a digit or H sets RückwärtsAktiv so the same marker is searched
            ' backwards.
            Case Keys.Shift Or Keys.D1
                RückwärtsAktiv = True
                NaviSW = "# "
                GoTo Navi

            Case Keys.Shift Or Keys.D2
                RückwärtsAktiv = True
                NaviSW = "## "
                GoTo Navi

            Case Keys.Shift Or Keys.D3
                RückwärtsAktiv = True
                NaviSW = "### "
                GoTo Navi

            Case Keys.Shift Or Keys.D4
                RückwärtsAktiv = True
                NaviSW = "#### "
                GoTo Navi

            Case Keys.Shift Or Keys.D5
                RückwärtsAktiv = True
                NaviSW = "##### "
                GoTo Navi

            Case Keys.Shift Or Keys.H
                hGedrück = True
                RückwärtsAktiv = True
                NaviSW = "#"
                GoTo Navi

            ' Shift+L sets only LGedrück, so it searches forward just as L does.
            Case Keys.Shift Or Keys.L
                LGedrück = True
                NaviSW = "1. "
                GoTo Navi

            ' Toggles navigation mode, but only while MdAktiv is set. Entering makes rtf read-only
            ' and plays hoch.wav; leaving restores editing with runter.wav. Escape and Alt+F4 jump
            ' here while navigation mode is on.
            Case Keys.Control Or Keys.N
strgShiftF4:
                SupressSound = False
                If MdAktiv Then
                    If NaviMdAktiv Then
                        e.SuppressKeyPress = True
                        NaviMdAktiv = False
                        Form1.Snd("runter.wav")
                        rtf.ReadOnly = False
                    Else
                        NaviMdAktiv = True
                        Form1.Snd("hoch.wav")
                        rtf.ReadOnly = True
                    End If
                End If

            Case Keys.Alt Or Keys.Z
                e.SuppressKeyPress = True
                ZWLeeren()

            Case Keys.Control Or Keys.Alt Or Keys.U
                e.SuppressKeyPress = True
                If NaviMdAktiv = False Then äöü()

            ' Only when IchBins is set: replaces each ä, Ä, ö, Ö, ü, Ü and ß in the whole text
            ' with "?", then writes the result back in one assignment.
            Case Keys.Control Or Keys.Shift Or Keys.Alt Or Keys.F1
                e.SuppressKeyPress = True
                If IchBins Then
                    Prompt = rtf.Text
                    Prompt = Prompt.Replace("ä", "?")
                    Prompt = Prompt.Replace("Ä", "?")
                    Prompt = Prompt.Replace("ö", "?")
                    Prompt = Prompt.Replace("Ö", "?")
                    Prompt = Prompt.Replace("ü", "?")
                    Prompt = Prompt.Replace("Ü", "?")
                    Prompt = Prompt.Replace("ß", "?")
                    rtf.Text = Prompt
                End If

            Case Keys.Control Or Keys.Shift Or Keys.S
                e.SuppressKeyPress = True
                ' In navigation mode this and most editing commands swallow the key and return. A
                ' few, such as Ctrl+G, Ctrl+F, F3, F4 and Ctrl+T, run regardless.
                If NaviMdAktiv Then Exit Sub
                ' Runs only with a non-empty pW and when TxtName equals BackupDateiFürCloud,
                ' ignoring case. And evaluates both sides, so both names are read even when pW is
                ' empty.
                If Not pW = "" And TxtName.ToLower = BackupDateiFürCloud.ToLower Then
                    PrüfeObEsAlleDateienGibt()
                    ' A non-empty Prompt left by PrüfeObEsAlleDateienGibt stops the command before
                    ' anything reaches the clipboard.
                    If Not Prompt = "" Then Exit Sub
                    ' A non-empty file list goes to the clipboard as a file drop list and
                    ' DateilisteJetztHochladen is set. Abbruch() runs whether or not the list had
                    ' entries.
                    If Dateiliste.Count > 0 Then
                        My.Computer.Clipboard.SetFileDropList(Dateiliste)
                        DateilisteJetztHochladen = True
                    End If
                    Abbruch()
                End If

            ' F12 is swallowed and does nothing else.
            Case Keys.F12
                e.SuppressKeyPress = True

            Case Keys.J Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                JawsBefehl("BrailleMarkingOnOff()")
                Xk()

            ' RButton (2) Or Space (32) gives 34, the PageDown key value, so this branch is
            ' Ctrl+PageDown. The next branch, with LButton (1), gives 33, PageUp.
            Case Keys.RButton Or Keys.Control Or Keys.Space
                e.SuppressKeyPress = True
                springZumNächstenAbsatz()

            Case Keys.LButton Or Keys.Control Or Keys.Space
                e.SuppressKeyPress = True
                springZumVorherigenAbsatz()

            Case Keys.Control Or Keys.OemPeriod
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' SpeicherInEinerDM receives the text, trimmed of surrounding whitespace, through
                ' TextStringFürDm.
                TextStringFürDm = rtf.Text.Trim
                SpeicherInEinerDM.ShowDialog()

            Case Keys.Control Or Keys.Oemtilde, Keys.Control Or Keys.Oem1
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' A selection, if there is one, overrides the word at the caret as the name handed
                ' to öffnen.
                HolFokuswort(rtf.Text, rtf.SelectionStart)
                ÖffneDieDatei = FokusWort
                If rtf.SelectionLength > 0 Then ÖffneDieDatei = rtf.SelectedText
                öffnen.ShowDialog()

            Case Keys.Control Or Keys.G
                e.SuppressKeyPress = True
                GoogleSuche()

            Case Keys.Alt Or Keys.F, Keys.Control Or Keys.Alt Or Keys.F
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' FormatiertModul1 gets the caret's line number and works on GanzerTextES, which
                ' is then copied back into rtf. The caret is put back at the start of that line.
                GanzerTextES = rtf.Text
                BlockAnfang = rtf.GetFirstCharIndexOfCurrentLine
                FormatiertModul1(rtf.GetLineFromCharIndex(BlockAnfang))
                rtf.Text = GanzerTextES
                rtf.SelectionStart = BlockAnfang

            Case Keys.Control Or Keys.F11
                e.SuppressKeyPress = True
                Form1.AufnahmeStart()

            Case Keys.Control Or Keys.F12
                e.SuppressKeyPress = True
                Form1.AufnahmeEnde()

            Case Keys.Control Or Keys.Z
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                Zurücknehmen()

            Case Keys.F1
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ZeigMakroListe()


            ' F8 opens makros without blocking; Shift+F8 shows MakroausListeStarten as a modal
            ' dialog.
            Case Keys.F8 : e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                makros.Show()

            Case Keys.Shift Or Keys.F8
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                MakroausListeStarten.ShowDialog()

            Case Keys.Shift Or Keys.Control Or Keys.G
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                GuterStilAnalyse(rtf.Text)

            Case Keys.Shift Or Keys.Control Or Keys.R
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                RskSwitsch()

            Case Keys.Shift Or Keys.Control Or Keys.U
                e.SuppressKeyPress = True
                ZeitAnsageSwitch()

            ' Context help: each later check overrides the earlier ones, so MdAktiv wins over a
            ' macro, NWO or backup file, and those win over fHAktiv or fEAktiv. For example, a
            ' markdown file with fHAktiv shows "## Markdown". mld is closed before and after the
            ' modal show, and a Backspace keystroke is then sent through SendKeys.
            Case Keys.Control Or Keys.Space
                e.SuppressKeyPress = True
                mld.Close()
                Prompt = "## Editor"
                If fHAktiv Then Prompt = "## Feldhilfe"
                If fEAktiv Then Prompt = "## Felderweiterung"
                If GeladeneDatei.StartsWith(ppVMakros.ToLower) Then Prompt = "## Makro erstellen und editieren"
                If GeladeneDatei.ToLower.EndsWith("\nwo.txt") Then Prompt = "## NWO"
                If GeladeneDatei.ToLower = BackupDateiFürCloud.ToLower Then
                    Prompt = "## Backup Deiner Daten komfortabel erstellen"
                End If
                If MdAktiv Then Prompt = "## Markdown"
                mld.ShowDialog()
                If Not mld.DialogResult = DialogResult.None Then mld.Close()
                SendKeys.Send("{BKSP}")

            ' Ctrl+Shift+L starts the program named in LautstärkeProgramm.
            Case Keys.L Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                Process.Start(LautstärkeProgramm)

            ' Control is 131072 and D1 to D8 are 49 to 56, so this range is Ctrl+1 to Ctrl+8. The
            ' KeyCode text "D3" minus its first character gives 3, and the caret position is
            ' stored in Tm(3).
            Case 131121 To 131128
                Dim Nummer As Integer = Val(e.KeyCode.ToString.Substring(1))
                e.SuppressKeyPress = True
                Tm(Nummer) = rtf.SelectionStart
                Xk()

            ' 196608 is Control Or Shift, so Ctrl+Shift+1 to 8 move the caret back to the position
            ' stored in Tm under that digit.
            Case 196657 To 196664
                Dim Nummer As Integer = Val(e.KeyCode.ToString.Substring(1))
                rtf.SelectionStart = Tm(Nummer)
                Xk()

            Case Keys.F4
                e.SuppressKeyPress = True
                NächstenAbschnittAnspringen()

            Case Keys.F4 Or Keys.Shift
                e.SuppressKeyPress = True
                VorherigenAbschnittAnspringen()

            Case Keys.F5
                e.SuppressKeyPress = True
                ' The caret position is saved around the notes dialog and restored afterwards.
                Dim P = rtf.SelectionStart
                notizen.ShowDialog()
                rtf.SelectionStart = P

            Case Keys.Control Or Keys.Shift Or Keys.Return
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' An empty focus word calls xf(). Otherwise SindEsZahlen runs on it, and in fE or
                ' fH mode EDK is set and control jumps to Back for Abbruch(). In any other mode
                ' the form closes, TxtName goes to GeöffneteDatei and the word is opened with
                ' Gießkanne.
                HolFokuswort(rtf.Text, rtf.SelectionStart)
                If Not FokusWort = "" Then
                    SindEsZahlen(FokusWort)
                    If fEAktiv Or fHAktiv Then
                        EDK = True
                        GoTo Back
                    Else
                        Me.Close()
                        GeöffneteDatei = TxtName
                        Gießkanne(FokusWort)
                    End If
                Else
                    xf()
                End If

            Case Keys.M Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                ' HolFokuswort fills FokusWort before the memo dialog opens.
                HolFokuswort(rtf.Text, rtf.SelectionStart)
                memo.ShowDialog()

            Case Keys.F1 Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                If IchBins Then
                    xWarn()
                    ' Splits on LF, appends "##" to each line starting with "##", and rejoins with
                    ' an LF after every line, so the text gains a trailing LF per run. For
                    ' example, the lines "## A" and "B" come back as "## A##", "B" and a final
                    ' line feed.
                    tZ = rtf.Text.Split(Chr(10))
                    Prompt = ""
                    For w As Integer = 0 To tZ.Length - 1
                        If tZ(w).ToString.StartsWith("##") Then tZ(w) &= "##"
                        Prompt &= tZ(w) & vbLf
                    Next
                    rtf.Text = Prompt
                    rtf.Focus()
                    Xk()
                    Geändert = True
                End If

            Case Keys.F2 Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                If IchBins Then
                    ' EingabeES carries the prompt into WortEingabe and the answer back; an empty
                    ' answer cancels.
                    EingabeES = "Lösche Wort aus RSK?"
                    WortEingabe.ShowDialog()
                    If EingabeES = "" Then Exit Sub
                    ' The word is uppercased, trimmed and given a trailing space so only a whole
                    ' first word matches. A line "HAUS X" is dropped, but "HAUSTÜR X" is kept.
                    EingabeES = EingabeES.ToUpper.Trim & " "
                    IstOkay = False
                    ' rsk.exe under Ppp is rewritten from RCheck, with each run of spaces in a
                    ' line first collapsed to one. Only lines not starting with the word are
                    ' written, and RSKLaden then reloads the file.
                    Using Datei = New IO.StreamWriter(Ppp & "rsk.exe")
                        For Each Zeile In RCheck
                            Do
                                Zeile = Zeile.Replace("  ", " ")
                            Loop Until Not Zeile.Contains("  ")
                            If Not Zeile.ToString.StartsWith(EingabeES) Then
                                Datei.Write(Zeile.ToString())
                                Datei.WriteLine()
                            End If
                        Next

                        Datei.Close()
                    End Using
                    RSKLaden()
                    Form1.Snd("hoch.wav")
                End If

            Case Keys.Shift Or Keys.Control Or Keys.Oemcomma
                e.SuppressKeyPress = True
                If IchBins Then
                    ' Runs only when UserWorte is above 0 and the user answers Yes. RCheck is
                    ' written back with spaces collapsed, NeueWorteDatei is deleted if present,
                    ' and the count shown comes from Rsk.
                    If UserWorte > 0 Then
                        Dim re = MessageBox.Show(UserWorte.ToString() + " können einsortiert werden. Okay?", "Abfrage",
                                         MessageBoxButtons.YesNo,
                                         MessageBoxIcon.None,
                                         MessageBoxDefaultButton.Button1)
                        If re = DialogResult.Yes Then
                            Using Datei = New IO.StreamWriter(Ppp & "rsk.exe")
                                For Each Zeile In RCheck
                                    Do
                                        Zeile = Zeile.Replace("  ", " ")
                                    Loop Until Not Zeile.Contains("  ")
                                    Datei.Write(Zeile.ToString())
                                    Datei.WriteLine()
                                Next

                                Datei.Close()
                            End Using
                            If File.Exists(NeueWorteDatei) Then Kill(NeueWorteDatei)
                            MessageBox.Show("Erledigt. Anzahl Worte in der RSK:" + Rsk.Count.ToString())
                        End If
                    End If
                End If

            Case Keys.Shift Or Keys.Control Or Keys.Alt Or Keys.Space
                e.SuppressKeyPress = True
                If IchBins Then
                    EingabeES = "Schreibweise RSK:   "
                    WortEingabe.ShowDialog()
                    EingabeES = EingabeES.ToUpper
                    ' Exact lookup of the uppercased input in Rsk. RskZahlen is read at the same
                    ' index, so the two lists run in parallel.
                    Dim I = Rsk.IndexOf(EingabeES)
                    If I = -1 Then
                        xWarn()
                        Exit Sub
                    End If
                    Prompt = "Gefunden: " & Rsk(I).ToString & "  " & RskZahlen(I).ToString
                    mld.ShowDialog()
                End If

            Case Keys.Shift Or Keys.Control Or Keys.OemMinus, Keys.Shift Or Keys.Control Or Keys.OemQuestion
                e.SuppressKeyPress = True
                If IchBins Then
                    MsgBox("Doppeleinträge werden gelöscht und RSK.exe neu gespeichert!")
                    Dim Z = 0
                    Dim RueckgabeE = ""
                    Dim Last = ""
' Only adjacent equal entries are caught. On a match the entry is removed and the scan restarts
' from the top via GoTo, so RCheck is never enumerated further after it changes. For A, A, B, B
' the first pass removes an A, the second a B, and Z ends at 2.
Pruefe:             For Each Zeile In RCheck
                        If Last = Zeile.ToString Then
                            Z += 1
                            RueckgabeE += Zeile.ToString & vbCrLf
                            RCheck.Remove(Zeile)
                            Application.DoEvents()
                            Last = ""
                            GoTo Pruefe
                        End If
                        Last = Zeile.ToString()
                    Next
                    Application.DoEvents()
                    Using Datei = New IO.StreamWriter(Ppp & "rsk.exe")
                        For Each Zeile In RCheck
                            Datei.Write(Zeile.ToString())
                            Datei.WriteLine()
                        Next

                        Datei.Close()
                    End Using
                    ' Reports the number of removals followed by each removed value on its own
                    ' line.
                    Prompt = Z.ToString & " Einträge gefunden" & vbCrLf & RueckgabeE
                    mld.ShowDialog()
                End If

            Case Keys.Alt Or Keys.Oemplus, Keys.Alt Or Keys.OemCloseBrackets
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ZeigDSB()

            Case Keys.Shift Or Keys.Control Or Keys.Space
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' Inserts a no-break space (U+00A0) at the caret and puts the caret after it. P is
                ' taken before Text is reassigned, because reassigning moves the caret.
                Dim P = rtf.SelectionStart + 1
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, ChrW(160))
                rtf.SelectionStart = P

            Case Keys.Shift Or Keys.Control Or Keys.Alt Or Keys.D6
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                Dim P = rtf.SelectionStart + 1
                ' Same insertion pattern for character code 6, and below for 7 and 8. janein.wav
                ' plays only when WarnTonI is 1.
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, ChrW(6))
                rtf.SelectionStart = P
                If WarnTonI = 1 Then Form1.Snd("janein.wav")

            Case Keys.Shift Or Keys.Control Or Keys.Alt Or Keys.D7
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                Dim P = rtf.SelectionStart + 1
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, ChrW(7))
                rtf.SelectionStart = P
                If WarnTonI = 1 Then Form1.Snd("janein.wav")

            Case Keys.Shift Or Keys.Control Or Keys.Alt Or Keys.D8
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                Dim P = rtf.SelectionStart + 1
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, ChrW(8))
                rtf.SelectionStart = P
                If WarnTonI = 1 Then Form1.Snd("janein.wav")

            Case Keys.Apps, Keys.Shift Or Keys.F10
                e.SuppressKeyPress = True
                ' Text and caret are stored in RtfWegenRtf and RtfOffset before the context menu
                ' cm opens with its first item selected.
                RtfWegenRtf = rtf.Text
                RtfOffset = rtf.SelectionStart
                cm.Show()
                cm.Focus()
                cm.Items(0).Select()

            Case Keys.Down
                ' At the very end of the text the key goes through with a sound. When no LF
                ' follows the caret (the last line), the key is swallowed with the same sound.
                ' Either sound plays only when TextBegrenzungI is 1.
                If rtf.SelectionStart >= rtf.Text.Length Then
                    If TextBegrenzungI = 1 Then Form1.Snd("textbegrenzung.wav")
                    Exit Sub
                End If
                Dim n = rtf.Text.Substring(rtf.SelectionStart).IndexOf(vbLf)
                If n = -1 Then
                    e.SuppressKeyPress = True
                    If TextBegrenzungI = 1 Then Form1.Snd("textbegrenzung.wav")
                End If

            Case Keys.Up
                ' On the first line, Up only plays the sound; the key still reaches the box.
                Dim A = rtf.GetLineFromCharIndex(rtf.GetFirstCharIndexOfCurrentLine)
                If A = 0 Then
                    If TextBegrenzungI = 1 Then Form1.Snd("textbegrenzung.wav")
                End If

            Case Keys.Control Or Keys.A
                ' The block is the whole text; the braille conversions put their result between BlockAnfang and BlockEnde.
                BlockInhalt = rtf.Text : BlockAnfang = 0 : BlockEnde = rtf.TextLength
                ' Empty text shows a message instead of opening the block menu CmBlock.
                If BlockInhalt = "" Then
                    Prompt = "Kein Block markiert." & vbCrLf &
                    "Der Blockanfang und das Blockende sind identisch!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                If BESoundI = 1 Then Form1.Snd("Blockende.wav")
                CmBlock.Show()
                CmBlock.Items(0).Select()

            Case Keys.Control Or Keys.B
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' RechenErgebnis is inserted at the caret, and the caret is placed after it using
                ' its string length.
                Dim P = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, RechenErgebnis)
                rtf.SelectionStart = P + RechenErgebnis.ToString.Length
                Xa()

            Case Keys.Control Or Keys.C
                ' A selection replaces BlockInhalt. Without one, the block kept from Ctrl+A or the
                ' block markers is copied. With neither, the key is not suppressed and the box
                ' handles Ctrl+C itself.
                If rtf.SelectionLength > 0 Then BlockInhalt = rtf.SelectedText
                If Not BlockInhalt = "" Then
                    e.SuppressKeyPress = True
                    Clipboard.SetText(BlockInhalt)
                    Xk()
                End If

            Case Keys.Control Or Keys.D
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                Dim P = rtf.SelectionStart
                ' The caret moves a fixed 10 characters, not the inserted string's length.
                ' Ctrl+Shift+D does the same with DruckES, and the time inserts below move it a
                ' fixed 5.
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, Date.Now.ToShortDateString)
                rtf.SelectionStart = P + 10
                Xa()

            Case Keys.Control Or Keys.Shift Or Keys.D
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' AmiDatumVonHeute is called before each of these inserts reads DruckES, LokalZeit
                ' or WeltZeit.
                AmiDatumVonHeute()
                Dim P = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, DruckES)
                rtf.SelectionStart = P + 10
                Xa()

            Case Keys.Control Or Keys.I
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                AmiDatumVonHeute()
                Dim P = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, LokalZeit)
                rtf.SelectionStart = P + 5
                Xa()

            Case Keys.Control Or Keys.Shift Or Keys.I
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                AmiDatumVonHeute()
                Dim P = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, WeltZeit)
                rtf.SelectionStart = P + 5
                Xa()

            Case Keys.Control Or Keys.E
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ersetzeText()

            Case Keys.Control Or Keys.F
                e.SuppressKeyPress = True
                ' Ctrl+F clears ZeilenAnfangssucheIstAktiv and F3 sets KommeVonF3 before each
                ' calls SuchLauf.
                ZeilenAnfangssucheIstAktiv = False
                SuchLauf()

            Case Keys.Control Or Keys.L
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' The title is swapped for "Lesemodus" while the reading dialog runs, and the text
                ' travels in EingabeES. The old title is restored afterwards, but AccessibleName
                ' only when the title is under 1000 characters.
                Dim z = Text
                Text = "Lesemodus"
                AccessibleName = Text
                EingabeES = rtf.Text
                Lesemodus.Close()
                Lesemodus.ShowDialog()
                Text = z
                If z.Length < 1000 Then AccessibleName = Text

            Case Keys.Control Or Keys.M
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' Geändert is saved and restored around AlsMailVersendenSub, so the modified flag
                ' ends as it was. Ctrl+M also sets MailenAusFE first.
                Dim z = Geändert
                MailenAusFE = True
                AlsMailVersendenSub()
                Geändert = z

            Case Keys.Control Or Keys.P
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                Dim z = Geändert
                AlsMailVersendenSub()
                Geändert = z

            Case Keys.Control Or Keys.Shift Or Keys.P
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                DruckES = rtf.Text
                WiSiG()

            Case Keys.Control Or Keys.Q
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                quickies.Close()
                quickies.ShowDialog()

            Case Keys.Control Or Keys.S
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                RtfWegenRtf = rtf.Text
                RtfOffset = rtf.SelectionStart
                SichereText()


            Case Keys.Control Or Keys.Shift Or Keys.F
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                Dim P = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, SuchWort)
                rtf.SelectionStart = P + SuchWort.ToString.Length
                Xa()

            Case Keys.Control Or Keys.T
                e.SuppressKeyPress = True
                Termin.ShowDialog()

            Case Keys.Control Or Keys.U
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' NurFürStrgPlusU is true only during SichernUnter; SichereText then saves the
                ' text.
                NeuerNameIstDa = True
                NurFürStrgPlusU = True
                SichernUnter()
                NurFürStrgPlusU = False
                SichereText()

            Case Keys.Control Or Keys.V
                ' Not suppressed, so the box's own paste handling still applies. A UIA refresh is
                ' sent through JawsBefehl, then BereinigeTextInZWA runs.
                If NaviMdAktiv Then Exit Sub
                JawsBefehl("UIARefresh(true, 200)")
                BereinigeTextInZWA()
                Xk()

            Case Keys.Control Or Keys.Shift Or Keys.W
                e.SuppressKeyPress = True
                Wissen.Show()

            Case Keys.Control Or Keys.Y
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' LöschDieZeile returns the new text in Prompt and a position in O; the caret goes
                ' to O + 1.
                LöschDieZeile(rtf.Text, rtf.SelectionStart)
                rtf.Text = Prompt
                rtf.SelectionStart = O + 1
                Form1.TimerSayAbFokus.Enabled = True

            Case Keys.Control Or Keys.OemBackslash
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                ' FokusZeileEs is inserted at the caret, and the caret stays in front of it.
                Dim K = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(K, FokusZeileEs)
                rtf.SelectionStart = K
                Xk()

            Case Keys.Control Or Keys.F1
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                BlockanfangMarkieren()

            Case Keys.Control Or Keys.F2
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                BlockEndeMarkieren()

            Case Keys.Control Or Keys.Shift Or Keys.H
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)

            Case Keys.F2
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                Tbs()

            Case Keys.F2 Or Keys.Shift
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                FügeTbsDirektEin()

            Case Keys.F3
                e.SuppressKeyPress = True
                KommeVonF3 = True
                SuchLauf()

            ' In navigation mode, Escape or Alt+F4 only leaves that mode via strgShiftF4. If music
            ' is playing, it stops the music and the beep timer and returns. Otherwise it falls
            ' through to Back and Abbruch(), which Ctrl+Shift+Return also jumps to.
            Case Keys.Escape, Keys.Alt Or Keys.F4
                e.SuppressKeyPress = True
                If NaviMdAktiv Then GoTo strgShiftF4
                If MusikLäuft Then
                    Form1.mp3Stop(FokusWort)
                    Form1.TimerWartenBeep.Enabled = False
                    MusikLäuft = False
                    Exit Sub
                End If
Back:           Abbruch()


            Case Keys.Return
                If NaviMdAktiv Then Exit Sub
                JawsBefehl("UIARefresh(False, False)")
                ' Before Enter goes through, spaces directly before the caret are removed one at a
                ' time, stopping at position 0. For example, "abc  " with the caret at the end
                ' becomes "abc" before the line break is typed.
                Do While rtf.SelectionStart > 0
                    Dim P = rtf.SelectionStart
                    If Not rtf.Text.Substring(P - 1, 1) = " " Then Exit Do
                    rtf.Text = rtf.Text.Remove(P - 1, 1)
                    rtf.SelectionStart = P - 1
                Loop

            Case Keys.Alt Or Keys.U
                e.SuppressKeyPress = True
                If NaviMdAktiv Then Exit Sub
                UniCodeEingabe()
        End Select

    End Sub

End Class
