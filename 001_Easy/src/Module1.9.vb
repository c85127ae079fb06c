' Gives the editor word-level help as the user types. SuchNachAutoText takes the text up to the
' cursor, isolates the last word and looks it up first in the autotext table ATB and then in the
' word list Rsk (with the parallel RskZahlen and RskGenau) to build a replacement. SuchSatzanfang
' proposes an uppercase letter after a sentence end. The other routines complete file names, strip
' HTML tags, expand print placeholders into margin codes, swap folder shorthand prefixes, dump a
' WAV header and play sounds. The text routines hand their result back through the module-level
' Prompt (plus AtBI, Silben or SollWortInRsk) rather than a return value, so callers must read
' those fields straight after the call.
Imports System.IO

Partial Module Module1

    ''' <summary>
    ''' Leaves Prompt empty when there is no suggestion, so the caller replaces nothing. Silben and
    ''' SollWortInRsk are reset so stale values from an earlier word never leak into this call.
    ''' </summary>
    Sub SuchNachAutoText(SNA As String)
        Prompt = ""
        Silben = ""
        SollWortInRsk = False
        ' Chr(7) characters are dropped before the checks. A trailing space means the word was
        ' already finished, so nothing is proposed.
        SNA = SNA.Replace(Chr(7), "")
        If SNA.EndsWith(" ") Then Exit Sub
        If SNA.Trim = "" Then Exit Sub
        ' Runs when AutoTextI is 0 or 1 or the word list is active, so it is skipped only for
        ' another AutoTextI value with RskAktiv not 1.
        If AutoTextI = 1 Or RskAktiv = 1 Or AutoTextI = 0 Then

            SNA = SNA.Trim
            Dim RSPAnfang As String = ""
            Dim RSPUnterstrich As String = ""
            Dim RSPTeile As Array
            Dim RSPVerfolger As String = ""
            ' The last space-separated piece is the word being typed, e.g. "Hallo wel" gives
            ' "wel". RSPTeile is kept so the word before it can be checked later.
            RSPTeile = SNA.ToString.Split(" ")
            RSPAnfang = RSPTeile(RSPTeile.Length - 1).ToString
            ' Collapses a leading run of dashes to one, e.g. "---x" becomes "-x".
            Do While RSPAnfang.StartsWith("--")
                RSPAnfang = RSPAnfang.Substring(1)
            Loop
            Dim RspOriginal As String = RSPAnfang
            SonderzeichenVorWort = ""
            If RSPAnfang = "-" Then Prompt = RSPAnfang : AtBI = 1 : Exit Sub
            ' Peels leading characters found in sZ into SonderzeichenVorWort. AtBI ends as the
            ' length of the word after that stripping, which the wildcard test below uses.
            Do
                AtBI = RSPAnfang.Length
                If AtBI = 0 Or RSPAnfang.Trim = "" Then Exit Sub
                If sZ.Contains(RSPAnfang.ToString.Substring(0, 1)) Then
                    SonderzeichenVorWort += RSPAnfang.ToString.Substring(0, 1)
                    RSPAnfang = RSPAnfang.Substring(1)
                Else
                    Exit Do
                End If
            Loop
            ' Moves trailing sZ characters, dashes or apostrophes into RSPVerfolger in their
            ' original order, so they can be re-appended to any suggestion. It stops on words
            ' listed in NichtGroß, on abbreviations with a non-breaking space ending in ".", and
            ' on a word ending in "-", which keeps its dash.
            Do
                If NichtGroß.Contains(" " & RSPAnfang.ToLower & " ") Then Exit Do
                If RSPAnfang.Contains(ChrW(160)) And RSPAnfang.EndsWith(".") Then Exit Do
                If RSPAnfang = "" Then Exit Sub
                If RSPAnfang.EndsWith("-") Then Exit Do
                If (sZ & "-'").Contains(RSPAnfang.ToString.Substring(RSPAnfang.ToString.Length - 1, 1)) Then
                    RSPVerfolger = RSPAnfang.ToString.Substring(RSPAnfang.ToString.Length - 1, 1) & RSPVerfolger
                    RSPAnfang = RSPAnfang.ToString.Remove(RSPAnfang.Length - 1)
                Else
                    Exit Do
                End If
            Loop
            If RSPAnfang.Length < 2 Then Exit Sub
            RSPAnfang = RSPAnfang & " " ' damit nur := das Wort nicht im Text geändert wird; danach entfernen
            ' A "*" form of the word, matched against ATB wildcard keys such as "*abc".
            RSPUnterstrich = "*" & RSPAnfang
            If AutoTextI = 1 Then
                ' Each ATB entry is "key replacement…". The word carries a trailing space, so only
                ' a whole key followed by a space matches, and Prompt becomes everything after the
                ' first space. The loop stops at Length-2, so the last ATB element is never
                ' examined.
                For x As Integer = 0 To ATB.Length - 2
                    If ATB(x).ToString.StartsWith(RSPAnfang.ToString) Then
                        Prompt = ATB(x).ToString.Substring(ATB(x).IndexOf(" ")).Trim & RSPVerfolger
                        Xa()
                        Exit Sub
                    Else
                        ' Wildcard keys: Fs is the key length including "*", and it must not
                        ' exceed the word length plus one. Example: entry "*abc xyz" and word
                        ' "abcdef" give Fs=4 and AtBI=6; "*abc" is a prefix of "*abcdef ", so
                        ' Prompt becomes "xyz" & "def".
                        Dim Fs As Integer = ATB(x).ToString.IndexOf(" ")
                        If Not Fs = -1 And Fs <= AtBI + 1 Then
                            If Not RSPUnterstrich.Length < Fs Then
                                If ATB(x).ToString.Substring(0, Fs).StartsWith(RSPUnterstrich.Substring(0, Fs)) Then
                                    Prompt = ATB(x).ToString.Substring(ATB(x).IndexOf(" ")).Trim & RSPUnterstrich.ToString.Substring(Fs).Trim & RSPVerfolger
                                    Xa()
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            If RskAktiv = 1 Or KommtVonRskZurück Or SilbTrennI = 1 Then
                Prompt = ""
                Dim RSPAnfang2 As String = RSPAnfang.Trim

                RSPAnfang = RSPAnfang.ToString.ToUpper
                ' Removes the characters \ / : . ? * ^ " < > | before asking SindEsZahlen whether
                ' the word is a number. The answer is read from ZahlenJa below.
                Dim RSPAnfangZahlen As String = System.Text.RegularExpressions.Regex.Replace(RSPAnfang, "[\\/:.?*^""<>|]", "")
                SindEsZahlen(RSPAnfangZahlen.TrimEnd)

                ' Web addresses, FTP or HTTP prefixes, paths, mail addresses, single characters,
                ' words in EasysKeineRSK and numbers come back unchanged as RspOriginal. The
                ' trailing characters stay attached, with only leading dashes collapsed.
                If RSPAnfang.ToString.StartsWith("WWW.") Or RSPAnfang.ToString.StartsWith("FTP:") Or RSPAnfang.ToString.StartsWith("HTTP") Or RSPAnfang.ToString.Contains("\") Or RSPAnfang.ToString.Contains("@") _
                            Or RSPAnfang.ToString.TrimEnd.Length = 1 Or EasysKeineRSK.Contains(" " & RSPAnfang) Or ZahlenJa Then
                    Prompt = RspOriginal
                    Exit Sub
                End If
                ' A word starting with "DE" followed by a digit is returned uppercased and
                ' bypasses the list.
                If RSPAnfang.Length > 2 Then
                    If RSPAnfang.StartsWith("DE") Then
                        If "0123456789".Contains(RSPAnfang.Substring(2, 1)) Then Prompt = RSPAnfang : Exit Sub
                    End If
                End If

                If RSPAnfang2.Length > 3 Then ' abfangen bei KönücheinenCMD und Einstellungen; dann darf es nicht sein, dass CCC musik bei FF in RSK gesucht wird
                    Dim RSPNeu As String = ""
                    ' A word containing any character from code 33 to 255 four times in a row,
                    ' e.g. "CCCC", gets no suggestion at all.
                    For i As Integer = 33 To 255
                        RSPNeu = Chr(i) & Chr(i) & Chr(i) & Chr(i)
                        If RSPAnfang2.Contains(RSPNeu) Then Exit Sub
                    Next
                End If

                RSPAnfang = RSPAnfang.Trim
                If RSPAnfang.StartsWith("#") Then Exit Sub
                If RSPAnfang.EndsWith("%") Then Exit Sub
                ' Exact, uppercase lookup in Rsk. Ercod then indexes RskZahlen and RskGenau in
                ' parallel.
                Dim Ercod = Rsk.IndexOf(RSPAnfang)
                If Ercod >= 0 Then
                    Prompt = RSPAnfang2
                    ' The first digit of the RskZahlen entry selects the case below and the rest
                    ' becomes Silben. Example: "912" gives case 9 and Silben "12". "7" gives case
                    ' 7 and Silben "0". An empty entry gives case 0 and Silben "0".
                    Silben = RskZahlen(Ercod).ToString
                    If Silben.Length = 0 Then Silben = "0"
                    Dim IntSilben As Integer = Val(Silben.Substring(0, 1))
                    If Silben.Length = 1 Then Silben = Silben & "0"
                    Silben = Silben.Substring(1)
                    ' During formatting only Prompt and Silben are wanted, so capitalisation,
                    ' sounds and the change to TA are skipped.
                    If FormatierungLäuft Then Exit Sub
                    Dim GutToneingespielt As Boolean
                    ' Plays the style sound when the word starts with any listed word or exactly
                    ' matches a GuterStilEinzelworte entry. GutToneingespielt then suppresses the
                    ' autocorrect sound at the end.
                    If GuterStilI = 1 And RskLäuftGerade = False Then
                        BöseWorte = "DANN EASYS KOMISCH NATÜRLICH NOCHMAL NUN SELBSTVERSTÄNDLICH SOWIESO WIESO ABGEWIXT ARMLEUCHTER ARSCH BEKLOPPT BESCHEUERT BESCHISSEN BLÖDMANN BUMS DRECKSKERL DRECKSACK DRISS FICK FLACHGEIST FOTZE GEIL GROßMAUL HURENSOHN IDIOT MÖSE NUTTE MISTKERL PIMMEL PISSE SCHEIß SCHLAMPE SPASTI VERARSCH VERDAMMT VERFLUCHT VERPISS VERRÜCKT VOLLIDIOT WARMDUSCHER WEICHEI WIXER".Split(" ")
                        For x As Integer = 0 To BöseWorte.Length - 1
                            If RSPAnfang.ToString.StartsWith(BöseWorte(x).ToString) Then
                                Form1.Snd("guterstil.wav")
                                GutToneingespielt = True
                                Exit For
                            End If
                        Next
                        If GutToneingespielt = False Then
                            If GuterStilEinzelworte.Contains(" " & RSPAnfang.ToString & " ") Then
                                Form1.Snd("guterstil.wav")
                                GutToneingespielt = True
                            End If
                        End If
                    End If

                    If RskLäuftGerade = False Then
                        ' Cuts the shared TA back to its last space. With no space, or only blanks
                        ' before the word, the word is at the start of the text and is forced to
                        ' case 1, which capitalises it.
                        Dim LetzteLücke As Integer = TA.LastIndexOf(" ")
                        If Not LetzteLücke = -1 Then
                            TA = TA.Substring(0, LetzteLücke)
                        Else
                            IntSilben = 1
                        End If
                        If TA.Trim = "" Then IntSilben = 1
                    End If

                    ' This setting makes every word fall into case 0, which keeps the word as
                    ' typed.
                    If RspOhneGroßschreibungI = 1 Then IntSilben = 0
                    ' Case 9 gives the exact spelling from RskGenau. Cases 8 and 0 keep the word
                    ' as typed. Case 2 gives the list entry, which equals the uppercased word
                    ' since the lookup matched it.
                    Select Case IntSilben
                        Case = 9
                            Prompt = RskGenau(Ercod).ToString
                        Case = 8
                        Case = 7
                            ' Case 7 capitalises unless the previous word is in IchWorte or ends
                            ' with a comma. It also stays unchanged when the previous word is in
                            ' the list, is not a personal pronoun, and has code 1, 2 or 9. For
                            ' words in SiebenSpezial, code 3 also blocks, and code 7 blocks when
                            ' the previous word was typed with capitals.
                            If RSPTeile.Length > 1 Then
                                Dim VW As String = RSPTeile(RSPTeile.Length - 2).ToString
                                Dim vwKlein As String = VW.ToLower
                                If IchWorte.ToString.Contains(" " & vwKlein & " ") Or VW.EndsWith(",") Then Exit Select
                                Dim ErcodVorher As Integer = Rsk.IndexOf(vwKlein.ToUpper)
                                If ErcodVorher >= 0 And Not PersFürworte.Contains(" " & vwKlein & " ") Then
                                    ' Appending "0" gives an empty code the value 0 instead of
                                    ' failing on Substring.
                                    Dim bmx As Integer = Val((RskZahlen(ErcodVorher).ToString & "0").Substring(0, 1))
                                    If SiebenSpezial.Contains(" " & RSPAnfang & " ") Then
                                        If bmx = 3 Then Exit Select
                                        If bmx = 7 Then
                                            If vwKlein <> VW Then Exit Select
                                        End If
                                    End If
                                    If bmx = 1 Or bmx = 2 Or bmx = 9 Then Exit Select
                                End If
                            End If
                            Prompt = Rsk(Ercod).ToString.Substring(0, 1) & RSPAnfang2.ToString.Substring(1)
                        Case = 3
                            If RSPTeile.Length > 1 Then
                                ' Case 3 capitalises only after a word in Präpos, compared in
                                ' uppercase; otherwise Prompt stays as typed.
                                If Präpos.ToString.Contains(" " & RSPTeile(RSPTeile.Length - 2).ToString.ToUpper & " ") Then
                                    Prompt = Rsk(Ercod).ToString.Substring(0, 1) & RSPAnfang2.Substring(1)
                                End If
                            End If
                        Case = 2
                            Prompt = Rsk(Ercod).ToString
                        Case = 1
                            ' Takes the list's first letter, which is uppercase, and keeps the
                            ' rest as typed. In hyphenated words each part after a dash is
                            ' capitalised unless it is a listed particle, e.g. "nord-ost" becomes
                            ' "Nord-Ost". A word ending in its first dash is left alone.
                            Prompt = Rsk(Ercod).ToString.Substring(0, 1) & RSPAnfang2.ToString.Substring(1)
                            Dim PromptTeile As Array
                            Dim NichtInBindestrichwort As String = " auf de dem den der op van von "
                            PromptTeile = Prompt.Split("-")
                            If PromptTeile.Length > 1 Then
                                If PromptTeile(1) <> "" Then
                                    Prompt = PromptTeile(0).ToString & "-"
                                    For z As Integer = 1 To PromptTeile.Length - 1
                                        If Not NichtInBindestrichwort.Contains(" " & PromptTeile(z).ToString.ToLower & " ") Then
                                            PromptTeile(z) = PromptTeile(z).ToString.Substring(0, 1).ToUpper & PromptTeile(z).ToString.Substring(1)
                                        End If
                                        Prompt = Prompt & PromptTeile(z).ToString & "-"
                                    Next
                                    Prompt = Prompt.ToString.Substring(0, Prompt.Length - 1)
                                End If
                            End If
                        Case = 0
                    End Select
                    ' The sound plays only when the suggestion differs from the typed word and no
                    ' style sound already played.
                    If AutoKTWSoundI = 1 And Prompt <> RSPAnfang2 And Not GutToneingespielt And Not RskLäuftGerade Then Form1.Snd("autokorrekturtextwortanfänge.wav")
                    Prompt = Prompt & RSPVerfolger
                    Exit Sub
                End If
                ' During formatting, unknown words are collected in NichtTrennbareWorte, one per
                ' line, instead of prompting.
                If FormatierungLäuft = True Then
                    Prompt = ""
                    NichtTrennbareWorte = NichtTrennbareWorte & RSPAnfang2 & vbNewLine
                    Exit Sub
                End If
                ' Words the user once declined are not asked about again, and Prompt stays empty.
                If NichtInsWB.Contains(" " & RSPAnfang.ToString & " ") Then Exit Sub
                Prompt = RSPAnfang2
                If IchBins = True Then
                    NeueWorte.ShowDialog()
                    SollWortInRsk = True
                Else
                    If RskAktiv = 0 Then Exit Sub
                    xf()
                    SollWortInRsk = True
                    ' Yes appends "WORD word 9" to NeueWorteDatei and reloads the list. No records
                    ' the word in NichtInsWB and rewrites nichtDatei. Cancel sets RskStoppen.
                    Dim ergebnis As DialogResult = MessageBox.Show("Das Wort " & RSPAnfang2 & " der RSP zufügen?", AbFrage,
                        MessageBoxButtons.YesNoCancel,
                        MessageBoxIcon.None,
                        MessageBoxDefaultButton.Button1)
                    If ergebnis = DialogResult.Yes Then
                        My.Computer.FileSystem.WriteAllText(NeueWorteDatei, RSPAnfang2.ToUpper & " " & RSPAnfang2 & " 9" & vbLf, True)
                        RSKLaden()
                    ElseIf ergebnis = DialogResult.No Then
                        NichtInsWB = NichtInsWB & RSPAnfang2.ToUpper.Trim & " "
                        My.Computer.FileSystem.WriteAllText(nichtDatei, NichtInsWB, False)
                    Else
                        RskStoppen = True
                    End If
                End If
                ' Cleared so that asking about an unknown word never changes the text.
                Prompt = ""
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the last sentence end and, if it lies within the last 20 characters and is followed by
    ''' a lowercase letter, puts that letter uppercased in Prompt. EinsDazu is the offset from the
    ''' mark to the letter: 2 after ". " or "." plus line feed, and 3 after a blank line or ". "
    ''' plus line feed.
    ''' </summary>
    Sub SuchSatzanfang(Prüf As String)
        Prompt = ""
        EinsDazu = 2
        Dim ez As Boolean
        If SatzAnfangI = 1 Then
            AtBI = -1
            ' Nothing is proposed when Prüf ends with Lzz, and AtBI then stays -1.
            If Prüf.EndsWith(Lzz) Then Exit Sub
            AtBI = Prüf.ToString.LastIndexOf(". ")
            If Prüf.ToString.LastIndexOf("! ") > AtBI Then AtBI = Prüf.ToString.LastIndexOf("! ")
            If Prüf.ToString.LastIndexOf("? ") > AtBI Then AtBI = Prüf.ToString.LastIndexOf("? ")
            Dim AtBI2 As Integer = Prüf.ToString.LastIndexOf("." & vbLf)
            If Prüf.ToString.LastIndexOf("!" & vbLf) > AtBI2 Then AtBI2 = Prüf.ToString.LastIndexOf("!" & vbLf)
            If Prüf.ToString.LastIndexOf("?" & vbLf) > AtBI2 Then AtBI2 = Prüf.ToString.LastIndexOf("?" & vbLf)
            Dim AtBI3 As Integer = Prüf.ToString.LastIndexOf("." & vbLf & vbLf)
            If Prüf.ToString.LastIndexOf("!" & vbLf & vbLf) > AtBI3 Then AtBI3 = Prüf.ToString.LastIndexOf("!" & vbLf & vbLf)
            If Prüf.ToString.LastIndexOf("?" & vbLf & vbLf) > AtBI3 Then AtBI3 = Prüf.ToString.LastIndexOf("?" & vbLf & vbLf)

            If Prüf.ToString.LastIndexOf(". " & vbLf) > AtBI3 Then AtBI3 = Prüf.ToString.LastIndexOf(". " & vbLf)
            If Prüf.ToString.LastIndexOf("! " & vbLf) > AtBI3 Then AtBI3 = Prüf.ToString.LastIndexOf("! " & vbLf)
            If Prüf.ToString.LastIndexOf("? " & vbLf) > AtBI3 Then AtBI3 = Prüf.ToString.LastIndexOf("? " & vbLf)

            If AtBI2 > AtBI Then AtBI = AtBI2 : ez = True
            ' The >= matters because "." plus two line feeds also matches "." plus one at the same
            ' position; the tie must go to the three-character form. Example: "Ende. das" gives
            ' AtBI=4 and EinsDazu=2, so Prompt becomes "D".
            If AtBI3 >= AtBI Then AtBI = AtBI3 : EinsDazu = 3 : ez = True
            If AtBI + 20 > Prüf.Length Then
                Prompt = ""
                If Not AtBI = -1 Then
                    If AtBI + 2 < Prüf.Length Then
                        ' For the blank-line form, the character at AtBI+2 is the second line
                        ' feed. It is not a space and equals its lowercase, so the check passes
                        ' and EinsDazu=3 reaches the letter.
                        If Not Prüf.ToString.Substring(AtBI + 2, 1) = " " Then
                            If Prüf.ToString.Substring(AtBI + 2, 1) = Prüf.ToString.Substring(AtBI + 2, 1).ToLower Then
                                ' HolFokuswort fills FokusWort. After ". ", a number such as "3."
                                ' does not start a sentence, while after a line break it does.
                                ' Words ending in "..", words in NichtGroß and words with a
                                ' non-breaking space are skipped.
                                HolFokuswort(Prüf, AtBI)
                                SindEsZahlen(FokusWort.Replace(".", ""))
                                If ZahlenJa = True And Not ez = True Then Exit Sub
                                If FokusWort.EndsWith("..") Then Exit Sub
                                If Not NichtGroß.Contains(" " & FokusWort & " ") And Not FokusWort.Contains(ChrW(160)) Then
                                    If Prüf.Length > AtBI + EinsDazu Then
                                        Prompt = Prüf.ToString.Substring(AtBI + EinsDazu, 1).ToUpper
                                        ' When uppercasing changes nothing, e.g. a digit or a
                                        ' letter already in capitals, no suggestion is made.
                                        If Prompt = Prüf.ToString.Substring(AtBI + EinsDazu, 1) Then Prompt = "" : Exit Sub
                                        SupressSound = False : Xa()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' tt becomes " .ext " or " name " so the list test matches whole extensions only. Names
    ''' without a known extension get the one chosen by SuffixI, e.g. "brief" becomes "brief.rtf"
    ''' with SuffixI 1, while "notiz.txt" is left as it is.
    ''' </summary>
    Sub SuffixundOrdnerDran()
        Dim tt As String = TxtName.ToLower
        If tt.Contains(".") Then tt = " " & tt.Substring(tt.LastIndexOf(".")) & " " Else tt = " " & tt & " "
        If (" " & ".htm" & " " & ".html" & " " & ".php" & " " & " " & ".apv" & " " & ".asc" & " " & ".bas" & " " & ".bat" & " " & ".brl" & " " & ".cfg" & " " & ".config" & " " & ".css" & " " & ".dwe" & " " & ".dwm" & " " & " " & ".enc" &
              " " & ".eml" & " " & ".emlu" & " " & ".err" & " " & ".frm" & " " & ".ini" & " " & ".konto" & " " & ".md" & " " & ".mld" & " " & ".prx" & " " & ".regeln" & " " & ".rtf" & " " & ".tmp" & " " & ".txt" & " ").Contains(tt) Then
        Else
            If SuffixI = 1 Then If Not TxtName.ToLower.EndsWith(".rtf") Then TxtName = TxtName & ".rtf"
            If SuffixI = 2 Then If Not TxtName.ToLower.EndsWith(".txt") Then TxtName = TxtName & ".txt"
            If SuffixI = 3 Then If Not TxtName.ToLower.EndsWith(".md") Then TxtName = TxtName & ".md"
        End If
        ' Names without a drive or root and not starting with C (a C2 share, or the root that stands
        ' for the drive "/" on Linux) are placed under ppEditor, and on Windows the whole path is then lowercased.
        If Not TxtName.Contains(":\") And Not TxtName.StartsWith(C) And Not TxtName.StartsWith("/") Then TxtName = ppEditor & TxtName
        If IO.Path.DirectorySeparatorChar = C Then TxtName = TxtName.ToLower
    End Sub


    ''' <summary>
    ''' Drops everything before the first "&lt;body&gt;" (found case-insensitively). Links and
    ''' paragraphs become line feeds and quotes become spaces, then every character from "&lt;"
    ''' through "&gt;" is removed, e.g. "&lt;b&gt;Hi&lt;/b&gt;" gives "Hi".
    ''' </summary>
    Sub TagsRaus(tags As String)
        Prompt = ""
        Dim neuA As String = ""
        Dim neuZ As String = ""
        Dim nA As Boolean
        Dim iPosition As Integer = tags.ToLower.IndexOf("<body>")
        If Not iPosition = -1 Then tags = tags.Substring(iPosition)
        Prompt = tags
        tags = tags.Replace("<a href=", vbLf)
        ' Also handles links whose "href=" was wrapped onto the next line.
        tags = tags.Replace("<a " & vbLf & "href=", vbLf)
        tags = tags.Replace("<p>", vbLf)
        tags = tags.Replace(Chr(34), " ")
        For i As Integer = 0 To tags.Length - 1
            neuA = tags.Substring(i, 1)
            If neuA = "<" Then neuA = "" : nA = True
            If neuA = ">" Then neuA = "" : nA = False
            If nA = False Then neuZ = neuZ & neuA
        Next
        Prompt = neuZ.ToString
    End Sub

    ''' <summary>
    ''' Rewrites DruckES for printing: carriage returns and spaces before line feeds are removed,
    ''' date and blank-line placeholders are filled in, and margin markers become per-line codes and
    ''' leading line feeds.
    ''' </summary>
    Sub TauscheEasysDruckbefehle()
        DruckES = DruckES.Replace(vbCr, "")
        DruckES = DruckES.Replace(" " & vbLf, vbLf)

        DruckES = DruckES.Replace("*DATUM*", Date.Today.ToShortDateString)
        DruckES = DruckES.Replace("*DruckeZehnLeerzeilen*", vbLf & vbLf & vbLf & vbLf & vbLf & vbLf & vbLf & vbLf & vbLf & vbLf)
        DruckES = DruckES.Replace("*j*", Date.Now.Year)
        DruckES = DruckES.Replace("*m*", Format(Now, "MMMM"))

        If SerienMailAktiv = True And SerienBriefIstAktiv = False Then
            ' For serial mail, any left-margin marker is removed: Substring(2) drops "*L", then
            ' everything up to the closing "*" goes, and then a following line feed.
            If DruckES.StartsWith("*LinkerR") Then
                DruckES = DruckES.Substring(2)
                DruckES = DruckES.Substring(DruckES.IndexOf("*") + 1)
                If DruckES.StartsWith(vbLf) Then DruckES = DruckES.Substring(1)
            End If
        Else
            ' Without a left-margin marker the normal one is assumed. The marker plus its line
            ' feed is 18 or 19 characters, which Substring skips. Every line is then prefixed with
            ' the margin code, and the code is taken back off empty lines.
            If Not DruckES.ToString.StartsWith("*LinkerRand") Then DruckES = "*LinkerRandNormal*" & vbLf & DruckES
            If DruckES.ToString.StartsWith("*LinkerRandBreit*") Then       ' Bekomme @breit am Zeilenanfang
                DruckES = DruckES.Substring(18)
                DruckES = "*X030*" & DruckES.Replace(vbLf, vbLf & "*X030*")
                DruckES = DruckES.Replace("*X030*" & vbLf, vbLf)
            End If
            If DruckES.StartsWith("*LinkerRandNormal*") Then
                DruckES = DruckES.Substring(19)
                DruckES = "*X020*" & DruckES.Replace(vbLf, vbLf & "*X020*")
                DruckES = DruckES.Replace("*X020*" & vbLf, vbLf)
            End If
            If DruckES.StartsWith("*LinkerRandSchmal*") Then
                DruckES = DruckES.Substring(19)
                DruckES = "*X010*" & DruckES.Replace(vbLf, vbLf & "*X010*")
                DruckES = DruckES.Replace("*X010*" & vbLf, vbLf)
            End If
        End If
        If DruckES.Length > 24 Then
            ' After the margin code is added, a top-margin marker begins at index 5, directly
            ' after the code's last "*". Dropping the 6-character code puts the marker at the
            ' start for the checks below. The length test keeps Substring(5, 12) in range.
            If DruckES.Substring(5, 12) = "**ObererRand" Then DruckES = DruckES.Substring(6)
        End If


        ' Top-margin markers plus their line feed become 6, 3 or 1 leading line feeds.
        If DruckES.ToString.StartsWith("*ObererRandBreit*") Then DruckES = vbLf & vbLf & vbLf & vbLf & vbLf & vbLf & DruckES.Substring(18)
        If DruckES.StartsWith("*ObererRandNormal*") Then DruckES = vbLf & vbLf & vbLf & DruckES.Substring(19)
        If DruckES.StartsWith("*ObererRandSchmal*") Then DruckES = vbLf & DruckES.Substring(19)
    End Sub

    ''' <summary>
    ''' Splits Prompt into the folder part tKopf and its last name. A leading shorthand character is
    ''' replaced by its configured OKA text, and an empty setting is first defaulted to the
    ''' character itself. In those cases the folder part is not put back; only other names keep
    ''' tKopf.
    ''' </summary>
    Sub TauscheOrdnerKurzangaben()
        Dim tKopf As String = ""
        If Prompt.Length > 0 Then
            If Prompt.Contains("\") Then
                tKopf = Prompt.Substring(0, Prompt.LastIndexOf("\") + 1)
                Prompt = Prompt.Substring(Prompt.LastIndexOf("\") + 1)
            End If
            ' A path ending in "\" leaves an empty name, which is turned into "\" and then handled
            ' by Case Else.
            If Prompt = "" Then Prompt = "\"
            Dim PI As String = Prompt.Substring(0, 1)
            Select Case PI
                Case "_"
                    If OkaUnterStrich = "" Then OkaUnterStrich = "_"
                    Prompt = OkaUnterStrich & Prompt.Substring(1)
                Case ","
                    If OKAKomma = "" Then OKAKomma = ","
                    Prompt = OKAKomma & Prompt.Substring(1)
                Case ";"
                    If OKASemikolon = "" Then OKASemikolon = ";"
                    Prompt = OKASemikolon & Prompt.Substring(1)
                Case "."
                    If OKAPunkt = "" Then OKAPunkt = "."
                    Prompt = OKAPunkt & Prompt.Substring(1)
                Case "-"
                    If OkaBindestrich = "" Then OkaBindestrich = "-"
                    Prompt = OkaBindestrich & Prompt.Substring(1)
                Case "("
                    If OkaKlammerAuf = "" Then OkaKlammerAuf = "("
                    Prompt = OkaKlammerAuf & Prompt.Substring(1)
                Case ")"
                    If OkaKlammerZu = "" Then OkaKlammerZu = ")"
                    Prompt = OkaKlammerZu & Prompt.Substring(1)
                Case Else
                    Prompt = tKopf & Prompt
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Toggles TöneAktiv. The off sound plays before the flag is cleared and the on sound after it
    ''' is set.
    ''' </summary>
    Sub TöneAnAus()
        If TöneAktiv Then
            Form1.Snd(RskAusDatei)
            TöneAktiv = False
        Else
            TöneAktiv = True
            Form1.Snd(RskEinDatei)
        End If
    End Sub
    ''' <summary>
    ''' Reads the fields at the fixed offsets of the 44-byte RIFF/WAVE header and writes them as
    ''' text into Prompt, also storing BitPerSample for other code. FileShare.ReadWrite lets the
    ''' file be read while another handle writes it. A file shorter than the header throws from the
    ''' reader after Finally closes both streams.
    ''' </summary>
    Sub WaveHeaderAuslesen(WDN As String)
        Dim fs As New FileStream(WDN, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Dim reader As New BinaryReader(fs)
        Try
        Dim HeaderTeile As Array = reader.ReadBytes(44)

        ' Seeking to offset 4 skips the "RIFF" tag. What follows is the RIFF size (file size minus
        ' 8), the "WAVE" and "fmt " tags, the format fields, then the "data" tag and its length.
        ' These match the file's chunks only when the data chunk directly follows a 16-byte fmt
        ' chunk.
        fs.Seek(4, SeekOrigin.Begin)
        Dim dateigröße As Long = reader.ReadInt32()
        Dim dateityp1 As String = reader.ReadChar()
        Dim dateityp2 As String = reader.ReadChar()
        Dim dateityp3 As String = reader.ReadChar()
        Dim dateityp4 As String = reader.ReadChar()
        Dim format1 As String = reader.ReadChar()
        Dim format2 As String = reader.ReadChar()
        Dim format3 As String = reader.ReadChar()
        Dim format4 As String = reader.ReadChar()
        Dim Headerlänge As Long = reader.ReadInt32()
        Dim Headerformat As Short = reader.ReadInt16()
        Dim anzahlkanäle As Short = reader.ReadInt16()
        Dim khzsamplingrateproSekunde As Long = reader.ReadInt32()
        Dim bitrateproSekunde As Long = reader.ReadInt32()
        Dim blockgröße As Short = reader.ReadInt16()
        BitPerSample = reader.ReadInt16()
        Dim PCMID1 As String = reader.ReadChar()
        Dim PCMID2 As String = reader.ReadChar()
        Dim PCMID3 As String = reader.ReadChar()
        Dim PCMID4 As String = reader.ReadChar()
        Dim DateiLängeReze As Long = reader.ReadInt32()
        Prompt = "Dateigröße: " & dateigröße.ToString & vbNewLine
        Prompt = Prompt & "Dateityp: " & dateityp1.ToString & dateityp2.ToString & dateityp3.ToString & dateityp4.ToString & vbNewLine
        Prompt = Prompt & "Format: " & format1.ToString & format2.ToString & format3.ToString & format4.ToString & vbNewLine
        Prompt = Prompt & "Headerlänge: " & Headerlänge.ToString & vbNewLine
        Prompt = Prompt & "Headerformat: " & Headerformat.ToString & vbNewLine
        Prompt = Prompt & "Kanäle (1=Mono 2=Stereo: " & anzahlkanäle.ToString & vbNewLine
        Prompt = Prompt & "Khz Samplingrate pro Sekunde: " & khzsamplingrateproSekunde.ToString & vbNewLine
        Prompt = Prompt & "Bitrate pro Sekunde: " & bitrateproSekunde.ToString & vbNewLine
        Prompt = Prompt & "Blockgröße: " & blockgröße.ToString & vbNewLine
        Prompt = Prompt & "Bit per Sample: " & BitPerSample.ToString & vbNewLine
        Prompt = Prompt & "PCM-ID: " & PCMID1.ToString & PCMID2.ToString & PCMID3.ToString & PCMID4.ToString & vbNewLine
        Prompt = Prompt & "Datenlänge ohne Header: " & DateiLängeReze.ToString & vbNewLine
        Finally
            reader.Close()
            fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Plays one sound per character, with "*" mapped to "s", e.g. "0*1" plays tw0.wav, tws.wav and
    ''' tw1.wav from Ppp.
    ''' </summary>
    Sub WähleDieNummer(TelNr As String)
        If TelNr = "" Then Exit Sub
        Dim AktuelleZahl As String = ""
        TelNr = TelNr.Replace("*", "s")
        For PruefeZ As Integer = 0 To TelNr.Length - 1
            AktuelleZahl = TelNr.Substring(PruefeZ, 1)
            Form1.Snd(Ppp & "tw" & AktuelleZahl & ".wav")
        Next
    End Sub

    ''' <summary>
    ''' Xa and the helpers below each play their sound only when their own setting is 1, clearing
    ''' SupressSound first.
    ''' </summary>
    Sub Xa()
        If AutoKTWSoundI = 1 Then SupressSound = False : Form1.Snd("autokorrekturtextwortanfänge.wav")
    End Sub
    Sub XBA()
        If BASoundI = 1 Then SupressSound = False : Form1.Snd(BATon)
    End Sub
    Sub XBE()
        If BESoundI = 1 Then SupressSound = False : Form1.Snd(BETon)
    End Sub
    Sub xf()
        If FehlertonI = 1 Then SupressSound = False : Form1.Snd(FTon)
    End Sub
    Sub Xk()
        If KontrolltonI = 1 Then SupressSound = False : Form1.Snd(KTon)
    End Sub
    Sub xM()
        If DateiMarkierungI = 1 Then SupressSound = False : Form1.Snd(DatMarkTon)
    End Sub
    ''' <summary>
    ''' Plays the waiting sound synchronously, blocking until it ends, then starts the beep timer.
    ''' Nothing happens while sounds are switched off.
    ''' </summary>
    Public Sub xW()
        If Not TöneAktiv Then Exit Sub
        If WartetonI = 1 Then
            My.Computer.Audio.Play(Ppp & "warten.wav", AudioPlayMode.WaitToComplete)
            Form1.TimerWartenBeep.Enabled = True
        End If
    End Sub
    Sub xWarn()
        If WarnTonI = 1 Then SupressSound = False : Form1.Snd(Alarm)
    End Sub


End Module
