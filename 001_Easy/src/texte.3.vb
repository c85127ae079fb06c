' Handles the clicked item of cm by matching its text against fixed strings and constants, and
' runs editor actions on the text in rtf. These actions include jumping to a column, line,
' paragraph or mark; saving; searching; an HTML preview; sending to an LPT port; and a text
' statistics report. The branches share fields: EingabeES carries input into and out of
' WortEingabe, Prompt holds message text for mld and also acts as an error signal, and
' AnzahlTreffer receives counts. Two branches use GoTo to reach labelled blocks after the Select,
' and each of those blocks ends the Sub. Pressing Enter on cm only sets IgnorEnter.
Partial Public Class texte
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The branch is chosen by the item's ToString, so every Case string must match the item text
    ''' exactly, including spacing and shortcut suffixes; if an item's text changes, its branch is
    ''' silently skipped.
    ''' </summary>
    Private Sub cm_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cm.ItemClicked
        rtf.AccessibleName = "" : cm.Close()
        Select Case e.ClickedItem.ToString
            Case "Programme / FAQs"
                ' Leaves the Select for the RskEinbinden block below, which ends with Exit Sub.
                GoTo RskEinbinden
            Case ". Speichere Text in beliebiger Dokumentmappe   Strg+Punkt"
                TextStringFürDm = rtf.Text.Trim() : SpeicherInEinerDM.ShowDialog()
            Case "Bearbeitungsoptionen ..."
                CmB.Show() : CmB.Focus() : CmB.Items(0).Select()
            Case "Speichern in meiner Cloud  Strg+Umschalt+S"
                PrüfeObEsAlleDateienGibt()
                ' A non-empty Prompt after the file check counts as failure, so the clipboard and
                ' the upload flag stay untouched.
                If Prompt <> "" Then Exit Sub
                If Dateiliste.Count > 0 Then My.Computer.Clipboard.SetFileDropList(Dateiliste) : DateilisteJetztHochladen = True
                Abbruch()
            Case GehInSpalte
                EingabeES = GehInSpalte & GehInSpalteI.ToString
                WortEingabe.ShowDialog()
                ' Val gives 0 for non-numeric input, and the range check below rejects it.
                GehInSpalteI = Val(EingabeES)
                If GehInSpalteI < 1 Or GehInSpalteI > 80 Then Prompt = "Hier sind nur Werte zwischen 1 und 80 zulässig!" : mld.ShowDialog() : Exit Sub
                Dim Z = RtfOffset
                ' A trailing line feed guarantees that IndexOf(vbLf) finds an end for the last
                ' line too. Assigning Text resets the caret, which is why Z is restored next.
                If Not rtf.Text.EndsWith(vbLf) Then rtf.Text += vbLf
                rtf.SelectionStart = Z
                Dim I As Integer = rtf.Text.Substring(rtf.GetFirstCharIndexOfCurrentLine).IndexOf(vbLf)
                If I + 1 < GehInSpalteI Then rtf.Text = rtf.Text.Insert(rtf.GetFirstCharIndexOfCurrentLine + I, Space(GehInSpalteI - I))
                ' The caret is restored again because the Insert assignment reset it, and
                ' GetFirstCharIndexOfCurrentLine depends on the caret's line.
                rtf.SelectionStart = Z
                rtf.SelectionStart = rtf.GetFirstCharIndexOfCurrentLine + GehInSpalteI - 1
            Case "Gehe in Zeile..."
                EingabeES = "      Zeilennummer? "
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.TrimEnd
                If EingabeES = "" Then Exit Sub
                Dim I As Integer = Val(EingabeES.ToString)
                If I = 0 Then Prompt = uE & " Hier sind nur Zahlen erlaubt!" : mld.ShowDialog() : Exit Sub
                tZ = rtf.Text.Split(vbLf)
                Dim x1 As Integer = 1 : Dim x2 As Integer = 0
                ' The number is turned into a zero-based index only when Schrift differs from
                ' bTextC; otherwise it is used as given.
                If Schrift <> bTextC Then I -= 1
                For k = 0 To tZ.Length - 1
                    If I = k Then rtf.SelectionStart = x2 : rtf.Focus() : Form1.TimerSayAbFokus.Enabled = True : Xk() : Exit Sub
                    ' x2 is the start offset of line k+1, where +1 accounts for the removed vbLf.
                    ' Example: for lines "ab" and "cde", entering 2 gives I=1, so the match is at
                    ' k=1 and the caret goes to offset 3, the "c".
                    x2 += tZ(k).ToString.Length + 1
                Next
                ' The loop ended without a match, so the requested line lies beyond the last one.
                Prompt = "Das Dokument hat weniger als " & (I + 1).ToString & " Zeilen!" : mld.ShowDialog()
            Case "Gehe zu Absatz Nr."
                EingabeES = "      Absatznummer? "
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.TrimEnd
                If EingabeES = "" Then Exit Sub
                Dim I As Integer = Val(EingabeES.ToString) : x = 0
                If I = 0 Then Prompt = uE & " Hier sind nur Zahlen erlaubt!" : mld.ShowDialog() : Exit Sub
                ' Paragraph 1 always starts at offset 0, so no search is needed.
                If I = 1 Then RtfOffset = 0 : GoTo SprungAnfang
                ' RtfOffset starts at 1 because Mid and InStr are one-based.
                RtfOffset = 1
                I -= 1
                Dim x1 As Integer = 0
                Dim y As Integer = I - 1
                For k = 0 To y
                    ' Runs N-1 times for paragraph N. Each hit advances RtfOffset to the one-based
                    ' position of the second vbLf, which equals the zero-based index just after
                    ' it. Example: for "a" vbLf vbLf "b" and N=2, InStr returns 2 and RtfOffset
                    ' becomes 3, the "b". x counts attempts, including the failing one.
                    x1 = InStr(Mid(rtf.Text, RtfOffset), vbLf & vbLf) : x += 1
                    If x1 = 0 Then Exit For Else RtfOffset += x1
                Next

                If x1 = 0 Then
                    Prompt = "Das Dokument hat nur " & x.ToString & " Absätze!" : If x = 1 Then Prompt = "Das Dokument hat nur einen Absatz!"
                    mld.ShowDialog() : Exit Sub
                End If
SprungAnfang:
                rtf.SelectionStart = RtfOffset
                Xk()
            Case "Globale Websuche für Fokuswort oder markierten Text  Strg+G"
                GoogleSuche()
            Case "HTML-Ansicht"
                iSeite = TxtName
                Dim IstTextEin As Boolean
                ' HTML and PHP names are previewed directly; any other text is wrapped in a
                ' minimal HTML 4.01 page, with line feeds turned into <br>, and written to the
                ' name plus ".html", using Prompt as a buffer.
                If TxtName.ToLower.EndsWith(".htm") Or TxtName.ToLower.EndsWith(".html") Or TxtName.ToLower.EndsWith(".php") Then
                Else iSeite &= ".html" : Prompt = "<!DOCTYPE HTML PUBLIC " & Chr(34) & "-//W3C//DTD HTML 4.01 Transitional//EN" & Chr(34) & ">" & vbCrLf &
                "<html>" & vbCrLf & "<head>" & vbCrLf &
                "<meta http-equiv=" & Chr(34) & "Content-Type" & Chr(34) & " content=" & Chr(34) & "text/html; charset=iso-8859-1" & Chr(34) & ">" & vbCrLf &
                "</head>" & vbCrLf & "<Body>" & vbCrLf : Prompt &= rtf.Text.Replace(vbLf, "<br>") & vbCrLf : Prompt &= "</body>" & vbCrLf & "</html>"
                    Dim iDatei As Integer = FreeFile() : FileOpen(iDatei, iSeite, OpenMode.Output) : Print(iDatei, Prompt) : FileClose(iDatei) : IstTextEin = True
                End If
                KommeVomEditor = True : internet.Close() : internet.ShowDialog() : KommeVomEditor = False
                ' Only the generated .html file is deleted; IstTextEin stays False when the
                ' document itself was shown.
                If IstTextEin Then Kill(iSeite)
            Case LängsteZeileC
                LängsteZeileBerechnen()
                rtf.SelectionStart = ZielOffset : rtf.Focus()
            Case MBZ
                ZeigMakroListe()
            Case "Nächsten Abschnitt anspringen   F4"
                NächstenAbschnittAnspringen()
            Case " Prüfung auf guten Schreibstil   Strg+Umschalt+G"
                GuterStilAnalyse(rtf.Text)
            Case "Vorherigen Abschnitt anspringen   Umschalt+F4"
                VorherigenAbschnittAnspringen()
            Case "1. Marke Strg+Umschalt+1 - Setzen mit Strg+1"
                rtf.SelectionStart = Tm(1) : Xk()
            Case "2. Marke Strg+Umschalt+2 - Setzen mit Strg+2"
                rtf.SelectionStart = Tm(2) : Xk()
            Case "3. Marke Strg+Umschalt+3 - Setzen mit Strg+3"
                rtf.SelectionStart = Tm(3) : Xk()
            Case "4. Marke Strg+Umschalt+4 - Setzen mit Strg+4"
                rtf.SelectionStart = Tm(4) : Xk()
            Case "5. Marke Strg+Umschalt+5 - Setzen mit Strg+5"
                rtf.SelectionStart = Tm(5) : Xk()
            Case "6. Marke Strg+Umschalt+6 - Setzen mit Strg+6"
                rtf.SelectionStart = Tm(6) : Xk()
            Case "7. Marke Strg+Umschalt+7 - Setzen mit Strg+7"
                rtf.SelectionStart = Tm(7) : Xk()
            Case "8. Marke Strg+Umschalt+8 - Setzen mit Strg+8"
                rtf.SelectionStart = Tm(8) : Xk()
            Case Speichern
                SichereText()
            Case "Speichern unter    Strg+U"
                ' NurFürStrgPlusU is True only while SichernUnter runs and is reset before saving.
                NeuerNameIstDa = True : NurFürStrgPlusU = True : SichernUnter() : NurFürStrgPlusU = False : SichereText()
            Case SpeicherAbsätzeInDateienC
                AbsatzweiseInEinzelneDateienSpeichern()
            Case SpeichernFürWord
                ' Runs FormatierSubModule1 over the whole text through the shared fields
                ' BlockInhalt, Breite and GanzerTextES, then reads the result back from
                ' GanzerTextES.
                BlockAnfang = 0 : BlockInhalt = rtf.Text : Breite = 32000 : GanzerTextES = rtf.Text : FormatierSubModule1() : rtf.Text = GanzerTextES : rtf.SelectionStart = BlockAnfang
                NeuerNameIstDa = True : WordFormat = True
                SichernUnter()
                SichereText()
            Case "Suche nach       Strg+F "
                ZeilenAnfangssucheIstAktiv = False : SuchLauf()
            Case "Suchen und Ersetzen...    Strg+E"
                ersetzeText()
            Case "Weitersuchen      F3"
                KommeVonF3 = True : SuchLauf()
            Case AbbruchC
                Close()
            Case "Zeilenanfänge durchsuchen"
                ZeilenAnfangssucheIstAktiv = True : SuchLauf()
            Case ZählWortwiederholung
                Wortwiederholungen(rtf.Text)
                If Prompt = "" Then Prompt = "Keine Wortwiederholungen vorhanden."
                mld.ShowDialog()
            Case ZähleZeichenkette
                EingabeES = " Zähle Zeichenkette " : WortEingabe.ShowDialog()
                ' A blank entry is ignored, so no message is shown.
                If EingabeES.Trim <> "" Then AnzahlTrefferinEinemString(rtf.Text, EingabeES) : Prompt = "Das Wort " & EingabeES & " ist " & AnzahlTreffer.ToString & " mal vorhanden." : mld.ShowDialog()
            Case "Mail schreiben   Strg+M"
                MailenAusFE = True : AlsMailVersendenSub()
            Case "Druckvorschau   Strg+Umschalt+P"
                DruckES = rtf.Text : WiSiG()
            Case "Drucken   Strg+P"
                AlsMailVersendenSub()
            Case SendLPT1, SendLPT2, SendLPT3
                ' The port digit is taken from index 18 of the item text, so each SendLPT item
                ' text must keep its digit there. The text goes to tmp.txt under Ppp and is copied
                ' to the device name, such as "lpt1:".
                Prompt = e.ClickedItem.ToString.Substring(18, 1) : Dim iLpt As Integer = FreeFile() : FileOpen(iLpt, Ppp & "tmp.txt", OpenMode.Output) : Print(iLpt, rtf.Text) : FileClose(iLpt) : FileCopy(Ppp & "tmp.txt", "lpt" & Prompt & ":") : Xk()
            Case WahlDerSchrift
                Schriftwahl()
            Case TextAnalyseC
                GoTo Textstatistik
        End Select : Exit Sub
RskEinbinden:
        Dim AktuelleStartposition As Long = rtf.SelectionStart
        ' RskEs receives the text from RtfOffset to the end, as set by HolFokuswort, and a
        ' hyphen-space before a line feed is joined to "-" plus the line feed.
        HolFokuswort(rtf.Text, RtfOffset) : RskEs = rtf.Text.Substring(RtfOffset)

        RskEs = RskEs.Replace("- " & vbLf, "-" & vbLf)

        MyApps.ShowDialog()
        If KommtVonRskZurück Then
            KommtVonRskZurück = False
            ' When the dialog reports a return, everything from the caret onward is replaced by
            ' the returned RskEs, and the caret moves TfEs past the original start.
            rtf.Text = rtf.Text.Substring(0, rtf.SelectionStart) & RskEs
            rtf.SelectionStart = TfEs + AktuelleStartposition : rtf.Focus()
        End If
        If GibMyAppsVarAus Then
            GibMyAppsVarAus = False
            Dim Ausgabeposition As Integer = RtfOffset
            ' Inserts MyAppsVar at RtfOffset and places the caret right after it.
            rtf.Text = rtf.Text.Insert(RtfOffset, MyAppsVar)
            rtf.SelectionStart = Ausgabeposition + MyAppsVar.Length
        End If
        Exit Sub
Textstatistik:
        Dim Dokument As String = rtf.Text
        jZ = Dokument.Split(vbLf)
        Prompt = "Textanalyse zum aktuellen Dokument" & vbCrLf & vbCrLf
        ' Assumes 14.3 characters per second of speech. Example: 930 characters give about 65
        ' seconds, shown as "1:05" with the zero padding.
        Dim Gesekundet As Long = Dokument.Length / 14.3
        Dim Sekunden As Integer = Gesekundet Mod 60
        Dim S As String = ""
        If Sekunden < 10 Then S = "0"
        Prompt &= "Lesezeit mit Sprachausgabe etwa " & (Gesekundet \ 60).ToString & ":" & S & Sekunden.ToString & " Minuten" & vbCrLf
        Prompt &= "Dateiname: " & TxtName & vbCrLf
        Prompt &= "Anzahl Zeichen: " & Dokument.Length.ToString & vbCrLf
        Prompt &= "Anzahl Zeilen: " & jZ.Length.ToString & vbCrLf
        ZähleWorteImString(Dokument)
        Prompt &= "Anzahl Worte: " & AnzahlTreffer.ToString & vbCrLf
        '' hier folgt ab, die Längste und kürzeste Zeile herausholen und im prompt ausgeben
        '' Kontrollvariablen festlegen
        Dim MaxZeile As Integer = 0
        Dim MaxZeichen As Integer = 0
        ' 64000 serves as a starting value that any real line length undercuts. Empty lines are
        ' skipped, so the shortest line reported is the shortest non-empty one.
        Dim MinZeichen As Integer = 64000
        Dim MinZeile As Integer = 64000
        For k = 0 To jZ.Length - 1
            If jZ(k).ToString <> "" Then
                x = jZ(k).ToString.Length
                If x > MaxZeichen Then MaxZeichen = x : MaxZeile = k
                If x < MinZeichen Then MinZeichen = x : MinZeile = k
            End If
        Next
        Prompt &= "Zeile " & (MaxZeile + 1).ToString & " ist die längste mit " & MaxZeichen.ToString & " Zeichen" & vbCrLf
        ' If every line is empty, MaxZeichen stays 0 and no shortest line is reported.
        If MaxZeichen > 0 Then Prompt &= "Zeile " & (MinZeile + 1).ToString & " ist die kürzeste mit " & MinZeichen.ToString & " Zeichen" & vbCrLf
        '' wie viele doppelte Leerzeilen gibt es?
        EingabeES = vbLf & vbLf & vbLf
        ' Three consecutive line feeds mean at least two blank lines in a row. When any are found,
        ' the paragraph table below is skipped.
        AnzahlTrefferinEinemString(rtf.Text, EingabeES)
        Prompt &= "Doppelte und mehr Leerzeilen: " & AnzahlTreffer.ToString & vbCrLf & vbCrLf
        If AnzahlTreffer = 0 Then
            Dim Absätze As New List(Of Integer)
            Dim alleAbsätzeGleichLang As Boolean = True
            Dim Zeilenzähler As Integer = 0
            For k = 0 To jZ.Length - 1
                ' Each empty element closes a paragraph and records its line count. Lines after
                ' the last empty element are counted but never recorded.
                If jZ(k).ToString = "" Then
                    '' ein leerer String am Anfang gibt es nicht, also OK >> kann als Trennung bleiben
                    Absätze.Add(Zeilenzähler)
                    Prompt &= "Absatz " & Absätze.Count.ToString & " - Zeilenanzahl " & Zeilenzähler.ToString & vbCrLf
                    ' Each paragraph is compared only with its predecessor, which is enough,
                    ' because any difference between neighbours clears the flag.
                    If Absätze.Count > 1 Then If Zeilenzähler <> Absätze(Absätze.Count - 2) Then alleAbsätzeGleichLang = False
                    Zeilenzähler = 0
                Else Zeilenzähler += 1
                End If
            Next
            If alleAbsätzeGleichLang Then Prompt &= "Alle Absätze sind gleich groß. der Import in eine DB wird gelingen."
            If Not alleAbsätzeGleichLang Then
                Prompt &= "Hinweis." & vbCrLf
                Prompt &= "Wenn Du diese Liste in eine DB importieren möchtest, musst Du" & vbCrLf
                Prompt &= "zunächst alle Absätze gleich groß machen." & vbCrLf
                Prompt &= "Hilfreich ist hier die Funktion Ktx " & Chr(34) & "Gehe zum Absatz" & Chr(34) & "!"
            End If
            Prompt &= vbCrLf
        Else Prompt &= "Die Absatzanzahl kann wegen der doppelten Leerzeilen nicht ermittelt werden." & vbCrLf
        End If
        mld.ShowDialog()
    End Sub
    Private Sub cm_PreviewKeyDown(ByVal sender As Object,
        ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles cm.PreviewKeyDown
        Select Case e.KeyData
            ' Only Enter is handled; it sets IgnorEnter for code that reads it elsewhere.
            Case Keys.Enter : IgnorEnter = True
        End Select
    End Sub
End Class
