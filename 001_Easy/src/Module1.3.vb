' Holds text utilities that work through shared module state more than through parameters and
' return values. They reflow a block of lines to a target width with syllable hyphenation, and
' they write a report on writing style. A dispatcher decides whether a selected string is a phone
' number, a mail address, a folder, a web address or a file, and opens it. Smaller helpers cover
' network computer lists, folder creation, size strings, text blocks, focus lines and words, a
' saying of the day, a year's date list and a COM call. Formatting runs FormatiertModul1, then
' FormatierSubModule1, then FormatierAuf100, which returns the wrapped text in DruckES for
' splicing back into GanzerTextES. Most routines leave their result in Prompt for mld.ShowDialog,
' and FokusWort set by HolFokuswort is the key HoleTBSAusDatei looks up.
Partial Module Module1

    ''' <summary>
    ''' When the whole text handed to FormatierAuf100 starts with this marker, long lines are cut at
    ''' the last space and no hyphenation lookup is made.
    ''' </summary>
    Public Const bTextStern As String = "*Brailletext*"
    ''' <summary>
    ''' Appended to a path to build the message shown when a file is missing.
    ''' </summary>
    Public Const eN As String = " existiert nicht!"
    ''' <summary>
    ''' Upper-case filler words; GuterStilAnalyse compares each upper-cased word of the text for
    ''' exact equality with these.
    ''' </summary>
    Public Const GuterStilWorte As String = "DANN EASYS KOMISCH NATÜRLICH NOCHMAL NUN SELBSTVERSTÄNDLICH SOWIESO WIESO"
    Public Const iNf As String = "Information"
    ''' <summary>
    ''' Passed as JokerES when Gießkanne opens the file list, so every file matches.
    ''' </summary>
    Public Const JokerAlle As String = "*.*"
    ''' <summary>
    ''' Three spaces, padded onto a cut line so that the text after its last space is never empty.
    ''' </summary>
    Public Const Lzzz As String = "   "
    Public Const MB As String = "Moment bitte"
    ''' <summary>
    ''' Upper-case words that GuterStilAnalyse matches by prefix (StartsWith), so inflected or
    ''' longer forms starting with one of them also count.
    ''' </summary>
    Public Const UnflätigeWorte As String = "ABGEWIXT ARMLEUCHTER ARSCH BEKLOPPT BESCHEUERT BESCHISSEN BLÖDMANN BUMS DRECKSKERL " +
          "DRECKSACK DRISS FICK FLACHGEIST FOTZE GEIL GROßMAUL HURENSOHN IDIOT MÖSE NUTTE MISTKERL PIMMEL " +
          "PISSE SCHEIß SCHLAMPE SPASTI VERARSCH VERDAMMT VERFLUCHT VERPISS VERRÜCKT VOLLIDIOT WARMDUSCHER " +
          "WEICHEI WIXER"

    ''' <summary>
    ''' Line-start markers, each followed by a space. FormatiertModul1 tests "first word + space"
    ''' with Contains, so a line beginning with a space gives an empty first word and matches too.
    ''' </summary>
    Public Const ZeilenStartC As String = "• - 1. 2. 3. 4. 5. 6. 7. 8. 9.  a) b) c) d) e) f) g) h) ) i) j) # ## ### #### ##### ###### "

    ''' <summary>
    ''' Reflows the block BlockInhalt found at BlockAnfang in GanzerTextES. The block is cut out,
    ''' its lines within a paragraph are joined, it is wrapped paragraph-wise to Breite, and the
    ''' result is inserted back.
    ''' </summary>
    Public Sub FormatierSubModule1()
        ' Cleared so the message at the end lists only words collected during this run.
        NichtTrennbareWorte = ""
        ' A block reaching past the text end is cut to the end. Otherwise the block and the
        ' character before it are removed, except when the block starts at position 0; a line break
        ' that ends the block stays, as the formatted block is put in before it.
        If BlockInhalt.Length + BlockAnfang > GanzerTextES.Length Then
            GanzerTextES = GanzerTextES.Remove(BlockAnfang)
        Else
            Dim je As Integer = 1
            If BlockAnfang = 0 Then je = 0 Else BlockInhalt = BlockInhalt.TrimEnd(ChrW(10))
            GanzerTextES = GanzerTextES.Remove(BlockAnfang - je, BlockInhalt.Length + je)
        End If
        ' Strips trailing spaces before line breaks. Each pass removes only one space per break,
        ' so the loop repeats until none remain.
        Do : BlockInhalt = BlockInhalt.Replace(" " + vbLf, vbLf) : Loop Until Not BlockInhalt.Contains(" " + vbLf)
        ' Blank lines mark paragraph ends and are parked as BEL so the next steps, which turn
        ' single breaks into spaces, cannot merge paragraphs. For example "ab\ncd\n\nef" becomes
        ' "ab cd\n\nef".
        BlockInhalt = BlockInhalt.Replace(vbLf + vbLf, vbBell)
        ' A hyphen at a line end is treated as an earlier syllable break, so removing it with the
        ' break rejoins the word: "Haus-\ntür" becomes "Haustür".
        BlockInhalt = BlockInhalt.Replace("-" + vbLf, "")
        BlockInhalt = BlockInhalt.Replace(vbLf, " ")
        ' Replace is repeated because a single pass can leave new occurrences of Lzz behind.
        Do : BlockInhalt = BlockInhalt.Replace(Lzz, " ") : Loop Until Not BlockInhalt.Contains(Lzz)
        BlockInhalt = BlockInhalt.Replace(vbBell, vbLf + vbLf)
        ' Drops the space a joined line may leave at the start of a paragraph.
        BlockInhalt = BlockInhalt.Replace(vbLf + " ", vbLf)
        ' Makes FormatierAuf100 split on blank lines and end each paragraph with an empty line;
        ' FormatierAuf100 resets the flag itself.
        AbsatzWeise = True
        Dim SbTrI As Integer = -1
        ' With SilbTrennI at 0, RskAktiv is held at 0 during wrapping; SbTrI keeps the old value
        ' so the next statement after the call can restore it. Both statements belong to the
        ' single-line If.
        If SilbTrennI = 0 Then SbTrI = RskAktiv : RskAktiv = 0
        FormatierAuf100(BlockInhalt, Breite)
        If SbTrI > -1 Then RskAktiv = SbTrI
        ' The added line break keeps the reflowed block apart from the text that followed it.
        GanzerTextES = GanzerTextES.Insert(BlockAnfang, DruckES.Trim + vbLf)
        ' A single pass turns four breaks into two; this trims the extra blank lines that the
        ' paragraph-wise output plus the kept break can produce at the seam.
        GanzerTextES = GanzerTextES.Replace(vbLf + vbLf + vbLf + vbLf, vbLf + vbLf)
        Do While GanzerTextES.EndsWith(vbLf) : GanzerTextES = GanzerTextES.Remove(GanzerTextES.Length - 1) : Loop
        Application.DoEvents()
        If NichtTrennbareWorte <> "" Then
            Prompt = "Formatierungsprobleme, da folgende Worte nicht in der RSK enthalten sind:" + vbCrLf + NichtTrennbareWorte
            mld.ShowDialog()
        End If
    End Sub 'FormatiereSub

    ''' <summary>
    ''' Wraps rein to fBreite and writes the result to DruckES. A paragraph longer than the width is
    ''' cut repeatedly: at the word crossing the width, a syllable split is tried, otherwise it cuts
    ''' at the last space. The remainder is put back into the same array slot and checked again.
    ''' </summary>
    Public Sub FormatierAuf100(rein As String, fBreite As Integer)
        ' One-shot bypass: the input is copied unchanged and the flag clears itself, so only this
        ' call skips formatting.
        If NichtFormatieren = True Then
            DruckES = rein
            NichtFormatieren = False
            Exit Sub
        End If
        Dim ZeilenZähler As Integer = 0
        Dim Breite As Integer = fBreite
        Do : rein = rein.Replace(" " + vbLf, vbLf) : Loop Until Not rein.Contains(" " + vbLf)
        ' Removes line-end hyphens, with or without a trailing space, so hyphenated words are
        ' rejoined before rewrapping.
        rein = rein.Replace("- " + vbLf, "")
        rein = rein.Replace("-" + vbLf, "")
        Dim Absätze As System.Array
        ' In line mode every line is wrapped on its own. In paragraph mode the lines between blank
        ' lines are joined first, so each paragraph wraps as one stream.
        If AbsatzWeise = False Then
            Absätze = rein.Split(vbLf)
        Else
            rein = rein.Replace(vbLf + vbLf, vbBell)
            rein = rein.Replace(vbLf, " ")
            Absätze = rein.Split(vbBell)
        End If
        Dim Zeile As String = ""
        Dim SilbenZähler As Integer = 0
        DruckES = ""
        Dim RestZeile As String = ""
        Dim A As Integer
        For A = 0 To Absätze.Length - 1 'AnzAbs
AbsatzPrüfen:
            Dim ZeiNr As Integer = 0
            If Absätze.GetValue(A).Length > Breite Then
                RestZeile = Absätze.GetValue(A).ToString + " "
                ' Finds the first space at or after the width; RestZeile always ends with a space,
                ' so one exists. Zeile then runs through the whole word that crosses the width.
                Dim iEnde As Integer = RestZeile.Substring(Breite).IndexOf(" ") + Breite
                Zeile = RestZeile.Remove(iEnde).Trim
                Dim LetzterLeerschlag As Integer = Zeile.LastIndexOf(" ")
                ' LetzterLeerschlag is where the crossing word begins. Without an inner space the
                ' cut falls back to width - 1.
                If LetzterLeerschlag <= 0 Then LetzterLeerschlag = Breite - 1
                ' Padding keeps the Substring below and the later Remove positions inside the
                ' string when nothing follows the last space.
                If Zeile.Length <= LetzterLeerschlag + 1 Then Zeile = Zeile + Lzzz
                Dim FehlWort As String = ""
                Try
                    FehlWort = Zeile.ToString.Substring(LetzterLeerschlag + 1).ToUpper
                Catch ex As Exception
                End Try

                If rein.StartsWith(bTextStern) Then
                    GoTo TextOhneZeilenTrennung
                End If

                FormatierungLäuft = True
                SuchNachAutoText(FehlWort)
                FormatierungLäuft = False
                SilbenZähler = 0
                ' Characters still free on this line for the crossing word. For example, width 20
                ' and a last space at 14 leave 5.
                Dim PlatzFürZeichen As Integer = Breite - LetzterLeerschlag - 1
                ' When the word exactly fills the free room and Silben is "0", the cut is made
                ' without a hyphen, with both counters at 0.
                If FehlWort.Length = PlatzFürZeichen Then
                    If Silben = "0" Then
                        SilbenZähler = 0
                        LetzterLeerschlag = 0
                        GoTo TextOhneZeilenTrennung
                    End If
                End If
                Dim iSilben As Integer = 0
                ' Each digit of Silben is taken as a syllable length. Syllables are added while
                ' the sum stays strictly below the free room, which keeps one place for the
                ' hyphen. Example: room 5 and Silben "232" give 2, then 2+3=5 is not below 5, so
                ' SilbenZähler is 2.
                For T = 0 To Silben.Length - 1
                    iSilben = CInt(Val(Silben.ToString.Substring(T, 1)))
                    If SilbenZähler + iSilben < PlatzFürZeichen Then
                        SilbenZähler = SilbenZähler + iSilben
                    Else
                        ZeiNr = PlatzFürZeichen - SilbenZähler
                        Exit For
                    End If
                Next
                If SilbenZähler > 0 Then
                    ' Keeps everything through the last space plus the fitted syllables and adds
                    ' "-". With a last space at 14 and 2 syllable characters, the first 17
                    ' characters are kept.
                    DruckES = DruckES + Zeile.Remove(LetzterLeerschlag + SilbenZähler + 1) + "-"
                    GoTo MitSilbentrennung
                End If
TextOhneZeilenTrennung:
                Try
                    ' Plain cut after the last space. If that position lies past the end of Zeile,
                    ' the Catch retries one character earlier.
                    DruckES = DruckES + Zeile.Remove(LetzterLeerschlag + SilbenZähler + 1)
                Catch
                    DruckES = DruckES + Zeile.Remove(LetzterLeerschlag + SilbenZähler + 0)
                End Try
MitSilbentrennung: ' Kommme her bei -
                If ProFensterAktiv = True Then DruckES = DruckES + " _"
                ' A line break is added only when something was actually cut off.
                If LetzterLeerschlag + SilbenZähler > 0 Then DruckES = DruckES + vbLf
                ZeilenZähler = ZeilenZähler + 1
                ' The uncut rest replaces the paragraph in its slot, and the jump re-checks the
                ' same index until the rest fits the width.
                Absätze.SetValue(RestZeile.Remove(0, LetzterLeerschlag + SilbenZähler + 1).Trim, A)
                GoTo AbsatzPrüfen
            End If 'LAbs> Breite
            ' The part that fits ends with a line break; in paragraph mode a second break leaves
            ' an empty line between paragraphs.
            DruckES &= Absätze.GetValue(A) & vbLf
            If AbsatzWeise Then DruckES = DruckES + vbLf
            ZeilenZähler = ZeilenZähler + 1
        Next A
        If AbsatzWeise Then DruckES = DruckES.Replace(vbBell, vbLf + vbLf)
        ' Reset so the next caller gets line mode unless it sets the flag again.
        AbsatzWeise = False
    End Sub 'FormatiereAuf100

    ''' <summary>
    ''' Starting at line AbZeileNr, collects the following lines into one block and reflows it to
    ''' BreiteImText. BlockAnfang is not set here, and FormatierSubModule1 uses its current value,
    ''' so it must already hold the character offset of that line in GanzerTextES. Xk runs on both
    ''' paths.
    ''' </summary>
    Public Sub FormatiertModul1(AbZeileNr As Integer)
        ' The appended break gives Split a final empty element, so the collection loop always
        ' stops at the text end.
        GanzerTextES = GanzerTextES + vbLf
        Dim Zeilen As System.Array = GanzerTextES.Split(vbLf)
        Dim bloInhFormatiert As String = ""
TextBlockBauen:
        ' The block ends at an empty line or at the final element.
        If (AbZeileNr + 1 = Zeilen.Length) Or (Zeilen.GetValue(AbZeileNr).ToString = "") Then GoTo VorFormatieren
        Dim Tester As System.Array = Zeilen.GetValue(AbZeileNr).ToString.Split(" ")
        ' A line starting with a list or heading marker starts a new block once the block holds
        ' more than 3 characters. The first line may itself be a marker, so "1. x" followed by "2.
        ' y" splits into two blocks.
        If (ZeilenStartC.Contains(Tester.GetValue(0).ToString + " ")) And (bloInhFormatiert.Length > 3) _
         Then GoTo VorFormatieren
BlockzeileHinzu:
        bloInhFormatiert = bloInhFormatiert + Zeilen.GetValue(AbZeileNr).ToString + vbLf
        AbZeileNr = AbZeileNr + 1 : GoTo TextBlockBauen
VorFormatieren:
        AnzahlTrefferinEinemString(bloInhFormatiert, vbLf)
        ' And binds tighter than Or. A single collected line no longer than BreiteImText is left
        ' unchanged, and so is an empty block.
        If (AnzahlTreffer = 1) And (bloInhFormatiert.Length <= BreiteImText) Or (bloInhFormatiert = "") Then
            GoTo FormatierenEnde
        End If
        ' Drops the block's trailing break before it is handed over as BlockInhalt.
        BlockInhalt = bloInhFormatiert.Substring(0, bloInhFormatiert.Length - 1)
        Breite = BreiteImText
        FormatierSubModule1()
FormatierenEnde:
        Xk()
    End Sub 'FormatiereSub

    ''' <summary>
    ''' Runs "net view" with redirected output and keeps each output line that starts with C2. Any
    ''' exception shows the error text, and the function then returns Nothing instead of a list.
    ''' </summary>
    Public Function GetComputerFromNetwork() As List(Of String)

        Try
            ' start the network view
            Dim comps As New List(Of String)
            Dim networkview As New Process()
            With networkview.StartInfo
                .FileName = "net.exe"
                .Arguments = " view"
                .RedirectStandardOutput = True
                .UseShellExecute = False
            End With
            With networkview
                .Start()
                ' extract the information line by line
                Dim linetext As String = ""
                Do
                    linetext = .StandardOutput.ReadLine
                    If linetext Is Nothing Then Exit Do
                    If linetext.StartsWith(C2) Then comps.Add(linetext.ToString)
                Loop
                ' Output is read to the end before waiting, so a full output pipe cannot keep the
                ' process from exiting.
                .WaitForExit()
            End With
            Return comps
        Catch : MessageBox.Show(Microsoft.VisualBasic.ErrorToString, iNf)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Treats zOrdner as a file path and creates its folder if missing. For example "C:\a\b\x.txt"
    ''' yields "C:\a\b". A path with neither "\" nor "/" makes Remove fail, and the error is shown.
    ''' </summary>
    Public Sub GibtEsDenOrdner(zOrdner As String)
        Prompt = ""
        Try
            zOrdner = zOrdner.Remove(zOrdner.LastIndexOfAny("\/"))
            With My.Computer.FileSystem
                If Not .DirectoryExists(zOrdner) Then
                    .CreateDirectory(zOrdner)
                End If
            End With
        Catch : Call xf() : MessageBox.Show(Microsoft.VisualBasic.ErrorToString, iNf)
        End Try
    End Sub

    ''' <summary>
    ''' Decides what the selected string Los is and opens it. The checks run in order: a phone
    ''' number, a "³" prefix, a mail address, a folder or wildcard, a listed entry ending in
    ''' "(Doppelklick", a web address, a document or program, and finally a text file for the
    ''' editor.
    ''' </summary>
    Public Sub Gießkanne(Los As String)
        '¹die erkennt, um was es sich handelt: Dateiname? URL?, Netzwerkpfad?, etc...
        Application.DoEvents()
        ZahlenJa = True
        For j = 0 To Los.Length - 1 'Überprüfen ob nur Zahlen
            If Not "/*pP#0123456789".Contains(Los.Substring(j, 1)) Then
                ZahlenJa = False
            End If
        Next
        If ZahlenJa Then
            If Los.StartsWith("0") Then WähleDieNummer(Los)
            Exit Sub
        End If 'Überprüfen ob nur Zahlen
        If Los.StartsWith("³") Then Exit Sub
        ' Leading characters found in sZ are stripped until another character appears or Los
        ' starts with C2.
        Do : If (Not sZ.ToString.Contains(Los.ToString.Substring(0, 1))) Or Los.StartsWith(C2) Then Exit Do
            Los = Los.ToString.Substring(1) : Loop
        ' An "@" without "://" is taken as a mail address. The address goes to TuDirektWas, and
        ' the current DruckES becomes the mail body source.
        If Los.Contains("@") And (Not Los.Contains("://")) Then
            ' Close disposes a mail window that was shown; Show then opens a new one.
            mails.Close()
            TuDirektWas = Los
            FETextMitFeldinhalten = DruckES
            mails.Show()
            Exit Sub
        End If
        ' "%" stands for the drive letter of the program folder. With a program folder on D:,
        ' "%:\x" becomes "D:\x"; every "%" is replaced.
        If Los.ToString.StartsWith("%") Then Los = Los.ToString.Replace("%", Application.StartupPath.Substring(0, 1))
        ' A Linux folder path typed with "/" gets the separators the file list reads ("/tmp\a\").
        If Los.StartsWith("/") And Los.EndsWith("/") Then Los = "/" & Los.Substring(1).Replace("/", "\")
        ' A trailing "\" or a "*" opens the file list; a trailing "\" alone restricts it to
        ' folders.
        If Los.EndsWith("\") Or Los.Contains("*") Then
            DirektOrdner = Los
            If DirektOrdner.EndsWith("\") Then NurOrdnerZeigen = True
            Explorer = True : JokerES = JokerAlle
            With DateiEinfügen
                .Show()
            End With
            Exit Sub
        End If
        ' Strips trailing characters found in sZ.
        Do : If Not sZ.ToString.Contains(Los.ToString.Substring(Los.Length - 1, 1)) Then Exit Do
            Los = Los.ToString.Substring(0, Los.Length - 1) : Loop

        If Los.ToString.ToLower.Contains("://") Then
            Dim hI As Integer = Los.ToLower.IndexOf("http")
            Dim fI As Integer = Los.ToLower.IndexOf("ftp")
            If fI > -1 And (hI = -1 Or fI < hI) Then hI = fI
            If hI > 0 Then Los = Los.Substring(hI)
        End If
        If Los.Trim.EndsWith("(Doppelklick") Then
            Los = Los.Replace("(Doppelklick", "")
            Los = Los.Trim
            If (Los.ToLower.StartsWith("http")) Or
                (Los.ToLower.StartsWith("ftp:") Or
                 (Los.ToLower.StartsWith("www."))) Then
                If Los.ToLower.StartsWith("www.") Then Los = "https://" + Los
                ÖffneOderDownload(Los)
            Else
                If System.IO.File.Exists(Los) = False Then
                    Prompt = Los + eN
                    SupressSound = False
                    mld.ShowDialog()
                Else  'datei exists
                    System.Diagnostics.Process.Start("explorer.exe", """" & Los & """")
                End If
            End If
            Exit Sub
        End If

        If (Los.ToString.Contains("://")) Or (Los.ToString.ToLower.StartsWith("www.")) Then
            ÖffneOderDownload(Los)
            ' After ÖffneOderDownload, the routine stops when JaNein returned Yes or Prompt is
            ' "x"; otherwise the address is shown in a browser.
            If JaNein.DialogResult = DialogResult.Yes Or Prompt = "x" Then Exit Sub
            iSeite = Los.ToString
            ' A value of 1 hands the quoted address to explorer.exe; any other value reopens the
            ' internet form with iSeite set.
            If NimmInstallBrowserI = 1 Then
                Try
                    System.Diagnostics.Process.Start("explorer.exe", """" & iSeite & """")
                Catch
                End Try
            Else
                With internet
                    .Close() : .ShowDialog()
                End With
            End If
            Exit Sub
        End If

        ' These three extensions go to the shell's default program; every other name is opened by
        ' the editor itself.
        If (Los.ToLower.EndsWith(".docx")) Or
           Los.ToLower.EndsWith(".exe") Or
           Los.ToLower.EndsWith(".pdf") Then
            System.Diagnostics.Process.Start("explorer.exe", """" & Los & """")
        Else
            SupressSound = True
            Form1.ÖffneDatei(Los.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Writes a truncated size string with decimal units into GrößeEs. For example, 1,500,000 gives
    ''' "1MB", and 999 gives "999B". Since the tests are strict, exactly 1,000,000,000 gives
    ''' "1000MB".
    ''' </summary>
    Sub GrößeUmrechnen(G As Single)
        Select Case G
            Case Is > 1000000000000
                GrößeEs = (Int(G / 1000000000000)).ToString + "TB"
            Case Is > 1000000000
                GrößeEs = (Int(G / 1000000000)).ToString + "GB"
            Case Is > 999999
                GrößeEs = (Int(G / 1000000)).ToString + "MB"
            Case Is > 999
                GrößeEs = (Int(G / 1000)).ToString + "KB"
            Case Else
                GrößeEs = G.ToString + "B"
        End Select
    End Sub

    ''' <summary>
    ''' Builds a style report in Prompt. It counts words, lists repeated words by frequency, grades
    ''' the most frequent one, and counts offensive and filler words. Sorting makes equal words
    ''' adjacent, so every count is a run length.
    ''' </summary>
    Public Sub GuterStilAnalyse(GSA As String)
        Dim FüllW As Integer = 0
        FüllWorte = GuterStilWorte.Split(" ")
        Dim NBw As String = ""
        Dim anzNeben As Integer = 0
        Dim Wiederholer As Integer = 0
        Dim fuelln As String
        Dim WortAngefüllt As Boolean
        Dim WortIsImmer As String = ""
        Dim Anz As Integer = 0
        Dim TB As Integer
        GSA = GSA.Replace(vbLf, " ")
        ' Removes punctuation and path characters so that "Haus," and "Haus" count as the same
        ' word.
        GSA = System.Text.RegularExpressions.Regex.Replace(GSA, "[\\/:?*()!,.{}^""<>|]", "")
        Do : GSA = GSA.Replace(Lzz, " ") : Loop Until Not GSA.Contains(Lzz)
        ' The lower-case "zzz" is a sentinel that differs from every upper-cased word. It sorts
        ' after ordinary words, so the last real group is flushed, and Length - 1 gives the word
        ' count without it.
        GSA = GSA.Trim.ToUpper + " zzz"
        Dim GuterWortschreibstil As System.Array = GSA.Split(" ")
        System.Array.Sort(GuterWortschreibstil)
        Prompt = "Dein Text hat " + (GuterWortschreibstil.Length - 1).ToString + " Worte" + vbBell
        Dim DieVorherigeSilbe = GuterWortschreibstil.GetValue(0).ToString
        Dim Treffer As Integer = 0
        'Prüfung ob Wortwiederholungen im Text.
        For B = 0 To GuterWortschreibstil.Length - 1
            If GuterWortschreibstil.GetValue(B).ToString <> DieVorherigeSilbe Then
                ' At most 1200 repeated-word lines are added to the report.
                If Anz < 1200 Then
                    If Treffer >= 2 Then
                        WortAngefüllt = True
                        fuelln = "00000"
                        ' Pads the count to six digits so that string sorting orders entries by
                        ' count. For example, 12 becomes "000012" and 7 becomes "000007".
                        TB = Treffer.ToString.Length
                        If TB > 5 Then
                            fuelln = ""
                        ElseIf TB > 4 Then
                            fuelln = "0"
                        ElseIf TB > 3 Then
                            fuelln = "00"
                        ElseIf TB > 2 Then
                            fuelln = "000"
                        ElseIf TB > 1 Then
                            fuelln = "0000"
                        End If
                        ' Only words of two or more characters are reported as repeated.
                        If DieVorherigeSilbe.ToString.Length > 1 Then
                            Prompt = Prompt + fuelln + Treffer.ToString + " mal " + DieVorherigeSilbe.ToString + vbBell
                            Anz += 1
                        End If
                    End If
                End If
                DieVorherigeSilbe = GuterWortschreibstil.GetValue(B).ToString
                Treffer = 1
            Else
                Treffer = Treffer + 1
            End If
            ' Runs for every element, including repeats, so each occurrence is counted; one word
            ' matching several prefixes counts once per match.
            BöseWorte = UnflätigeWorte.Split(" ")
            For nX = 0 To BöseWorte.Length - 1
                If DieVorherigeSilbe.Trim.StartsWith(BöseWorte.GetValue(nX).ToString) Then
                    anzNeben = anzNeben + 1
                End If
            Next
            ' Filler words form one run after sorting. When a different word arrives, the run's
            ' word and length are written to NBw and the counter restarts.
            If WortIsImmer <> "" Then
                If WortIsImmer <> DieVorherigeSilbe.Trim Then
                    NBw = NBw + WortIsImmer + Lzz + Wiederholer.ToString + vbCrLf
                    Wiederholer = 0
                    WortIsImmer = ""
                End If
            End If

            For X = 0 To FüllWorte.Length - 1
                If DieVorherigeSilbe.Trim = FüllWorte.GetValue(X).ToString Then
                    FüllW = FüllW + 1
                    Wiederholer = Wiederholer + 1
                    WortIsImmer = DieVorherigeSilbe.Trim
                    Exit For
                End If
            Next X
        Next
        ' Sorting and then reversing puts the highest count first. Digits sort before letters, so
        ' the "Dein Text hat" line lands at index 0 and the most frequent word at index 1. The
        ' empty piece after the last BEL goes to the end.
        Dim Papierkorb As System.Array = Prompt.ToString.Split(vbBell)
        System.Array.Sort(Papierkorb)
        System.Array.Reverse(Papierkorb)
        Prompt = ""
        For X = 0 To Papierkorb.Length - 1
            DieVorherigeSilbe = Papierkorb.GetValue(X).ToString
            ' Strips the padding zeros for display.
            Do : If Not DieVorherigeSilbe.StartsWith("0") Then Exit Do
                DieVorherigeSilbe = DieVorherigeSilbe.Substring(1) : Loop
            Prompt = Prompt + DieVorherigeSilbe + vbCrLf
        Next
        Prompt = Prompt + "Bewertung des verwendeten Stils:" + vbCrLf
        Do : If Not Papierkorb.GetValue(1).ToString.StartsWith("0") Then Exit Do
            Papierkorb.SetValue(Papierkorb.GetValue(1).ToString.Substring(1), 1) : Loop
        If WortAngefüllt And Papierkorb.GetValue(1).ToString <> "" Then
            ' An entry such as "12 mal WORT" splits into count [0] and word [2].
            Dim krbr As System.Array = Papierkorb.GetValue(1).ToString.Split(" ")
            Prompt = Prompt + "Das Wort " + krbr.GetValue(2).ToString + " kommt am Häufigsten vor." _
          + vbCrLf
            ' Words per occurrence of the top word, with 11 words treated as one line. Example:
            ' 120 words and 12 occurrences give 10, and 10 \ 11 + 1 = 1, which is judged too
            ' frequent. With 660 words and 10 occurrences, 66 gives 7, which is "ausgezeichnet".
            Dim Berechnung As Single = (GuterWortschreibstil.Length - 1) _
                                            / Val(krbr.GetValue(0))
            Dim RezitierKehr As Integer = (CLng(Berechnung) \ 11) + 1
            Prompt = Prompt + "Jedes " + Berechnung.ToString + "te Wort lautet: " + krbr.GetValue(2).ToString + vbCrLf
            Prompt = Prompt + "und findet sich durchschnittlich auf jeder " + RezitierKehr.ToString + "ten Zeile." _
         + vbCrLf
            ' Turns " 3te" into " dritte" and removes " 1ten" and " 1te", so the text reads "jeder
            ' Zeile" instead of "jeder 1ten Zeile".
            Prompt = Prompt.Replace(" 3te", " dritte")
            Prompt = Prompt.Replace(" 1ten", "")
            Prompt = Prompt.Replace(" 1te", "")
            If RezitierKehr < 3 Then
                Prompt = Prompt + "Das ist - bezogen auf einen Standardbrief - zu häufig. :-(" + vbCrLf
            Else
                Dim benot As String = ""
                Select Case RezitierKehr
                    Case 3 : benot = "ausreichend"
                    Case 4 : benot = "befriedigend"
                    Case 5 : benot = "gut"
                    Case 6 : benot = "sehr gut"
                    Case Else : benot = "ausgezeichnet"
                End Select
                Prompt = Prompt + "Easys benotet Deinen Wortschatz mit " + benot
            End If
        Else
            Prompt = Prompt + "Es gibt keine Wortwiederholungen. Du hast einen ausgezeichneten Schreibstil!"
            If GuterWortschreibstil.Length - 1 < 20 Then Prompt = Prompt + vbCrLf + "Bei so wenigen Worten ist " + _
         "ein solches Lob schnell erreicht. :-)"
        End If
        If anzNeben = 1 Then
            Prompt = Prompt + vbCrLf + vbCrLf + "Dein Text enthält leider ein unflätiges Wort."
        End If
        If anzNeben > 1 Then
            Prompt = Prompt + vbCrLf + vbCrLf + "Dein Text enthält leider " + anzNeben.ToString
            Prompt = Prompt + " beleidigende bzw. unflätige Worte."
        End If
        If anzNeben = 0 Then
            Prompt = Prompt + vbCrLf + vbCrLf + "Dein Text enthält keine unflätigen oder beleidigenden Worte."
        End If
        If anzNeben > 0 Then
            Prompt = Prompt + vbCrLf + "Solche Worte gehören nicht in einen guten Brief!" + vbCrLf
            Prompt = Prompt + "Die Ausdrücke werden hier nicht angezeigt, da Du sie mit Sicherheit kennst!" + vbCrLf
        End If
        Prompt = Prompt + vbCrLf + vbCrLf + "Anzahl Füllworte in Deinem Text: " + FüllW.ToString
        If FüllW > 0 Then Prompt = Prompt + vbCrLf + NBw
        If FüllW > 3 Then Prompt = Prompt + "Tausche die Worte besser gegen andere Worte aus!"
        mld.ShowDialog()
    End Sub

    ''' <summary>
    ''' Reads Bausteine.txt and collects into Prompt, one line break per line, the lines after the
    ''' line ending with "TBS:" + FokusWort. It stops at the next "TBS:" line or at the file end. A
    ''' line that is exactly "TBS:" ends the read at once. If no header matches, Prompt is empty; if
    ''' the file is missing, Prompt is left unchanged.
    ''' </summary>
    Public Sub HoleTBSAusDatei()
        Dim ins_Mem As String = PpVerschiedenes + "Bausteine.txt"
        Dim TBSGefunden As Boolean
        If (System.IO.File.Exists(ins_Mem)) Then
            Prompt = "" : Dim LiNe As String = ""
            Using sr As New System.IO.StreamReader(ins_Mem)
                Do
                    LiNe = sr.ReadLine
                    If LiNe Is Nothing Then Exit Do
                    If LiNe = "TBS:" Then Exit Do
                    If TBSGefunden Then
                        If LiNe.StartsWith("TBS:") Then Exit Do
                        Prompt = Prompt + LiNe + vbLf
                    End If
                    ' Tested after collecting, so the header line itself is never copied into the
                    ' block.
                    If LiNe.ToString.EndsWith("TBS:" + FokusWort) Then TBSGefunden = True
                Loop
                sr.Close()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Puts into Prompt the line of Eingang that contains position ois, and leaves in O the index
    ''' of the break before it, or -1 for the first line. Example: "ab\ncd\nef" with ois 4 gives O =
    ''' 2 and Prompt "cd". Empty input leaves Prompt unchanged.
    ''' </summary>
    Public Sub HoleFokusZeile(Eingang As String, ois As Integer)
        If Eingang = "" Then Exit Sub
        ' The added break gives the last line a terminator, so the IndexOf search below finds its
        ' end.
        If Not Eingang.ToString.EndsWith(vbLf) Then Eingang = Eingang + vbLf
        O = -1
        O = Eingang.ToString.Substring(0, ois).LastIndexOf(vbLf)
        Dim UnZ As Integer = Eingang.ToString.Substring(O + 1).IndexOf(vbLf)
        If UnZ > -1 Then Prompt = Eingang.ToString.Substring(O + 1, UnZ)
    End Sub

    Public Sub HoleSpruchDesTages()
        Try
            ' Hundredths of seconds since midnight, taken modulo 868 and then raised by 1, give a
            ' line number from 1 to 868.
            Dim Zk As Single = DateAndTime.Timer * 100
            Zk = Fix(Zk) : Dim ZZk As Integer = Zk Mod 868
            Dim c As Integer = 0
            ZZk = ZZk + 1
            Using sr As New System.IO.StreamReader(SpruchDatei)
                ' The first line of the file is read and skipped before counting starts.
                Dim Zeile As String = sr.ReadLine
                Do
                    c = c + 1
                    Prompt = sr.ReadLine
                    If c = ZZk Then Exit Do
                    If Prompt = Nothing Then Exit Do
                Loop

                sr.Close()
            End Using
            ' Within a saying, BEL marks a line break and ACK marks where the text ends.
            Prompt = Prompt.Replace(vbBell, vbCrLf)
            If Prompt.Contains(vbAck) Then
                Prompt = Prompt.Remove(Prompt.IndexOf(vbAck))
            End If
        Catch
            Prompt = Microsoft.VisualBasic.ErrorToString + vbCrLf + "Fehler beim Abruf des Tagesspruchs!"
            mld.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Sets FokusWort to the word containing the character just before position Abwo, bounded by
    ''' spaces or line breaks. The padding spaces guarantee that both scans find a boundary.
    ''' Example: "ab cd" with Abwo 4 gives "cd".
    ''' </summary>
    Public Sub HolFokuswort(Rein As String, Abwo As Integer)
        Dim LiZchn As String = ""
        Dim fLZ As Integer = 0
        DsnES = 0
        FokusWort = ""
        Rein = " " + Rein + " "
        Dim í As Integer = Abwo
        For fLZ = Abwo To 1 Step -1
            LiZchn = Rein.ToString.Substring(fLZ, 1)
            If ((LiZchn = " ") Or (LiZchn = vbLf)) Then Exit For
        Next
        FokusWort = Rein.Substring(fLZ + 1)
        For fLZ = 0 To FokusWort.Length
            LiZchn = FokusWort.ToString.Substring(fLZ, 1)
            If ((LiZchn = " ") Or (LiZchn = vbLf)) Then Exit For
        Next
        FokusWort = FokusWort.Remove(fLZ)
        ' InStr is 1-based. For "liste.daten/12", iPo is 6, so Substring(12) gives DsnES 12 and
        ' Remove(11) leaves "liste.daten". The ".esd/" case below uses the same offsets shortened
        ' by 2.
        Dim iPo As Integer = InStr(FokusWort.ToLower, ".daten/")
        If iPo > 0 Then
            DsnES = Val(FokusWort.Substring(iPo + 6))
            FokusWort = FokusWort.Remove(iPo + 5)
        End If
        iPo = InStr(FokusWort.ToLower, ".esd/")
        If iPo > 0 Then
            DsnES = Val(FokusWort.Substring(iPo + 4))
            FokusWort = FokusWort.Remove(iPo + 3)
        End If
    End Sub

    ''' <summary>
    ''' Asks for a year from 1900 to 2090 and fills EingabeES with one "DD.MM." line per day of that
    ''' year. For example, February 2024 yields 29 lines, because leap years are checked. After a
    ''' cancel or an invalid year, EingabeES is empty.
    ''' </summary>
    Public Sub JahresKalenderBblattErstellen()
        EingabeES = "  für welches Jahr? " + Date.Now.Year.ToString
        WortEingabe.ShowDialog()
        If WortEingabe.DialogResult = DialogResult.Cancel Then
            EingabeES = ""
            Exit Sub
        End If
        If Val(EingabeES) < 1900 Or Val(EingabeES) > 2090 Then
            EingabeES = ""
            Prompt = "Hier sind nur die Jahre 1900 bis 2090 erlaubt!"
            mld.ShowDialog()
            Exit Sub
        End If
        Dim JJJJ As String = EingabeES
        EingabeES = ""
        For MMx As Integer = 1 To 12
            Dim MM As String = MMx.ToString
            If MM.Length = 1 Then MM = "0" + MM
            Dim AnzahlTage As Integer = 30
            ' The padded month number is looked up in the list of 31-day months; every other month
            ' has 30 days, except February.
            If " 01 03 05 07 08 10 12 ".Contains(MM) Then AnzahlTage = 31
            If MM = "02" Then
                AnzahlTage = 28
                If Date.IsLeapYear(CInt(Val(JJJJ))) Then AnzahlTage = 29
            End If
            MM = "." + MM + "."
            ' Declared inside the month loop, so the leading zero comes back for days 1 to 9 of
            ' every month.
            Dim Nulla As String = "0"
            For JJK As Integer = 1 To AnzahlTage
                If JJK > 9 Then Nulla = ""
                EingabeES = EingabeES + Nulla + JJK.ToString + MM + vbCrLf
            Next
        Next
    End Sub

    ''' <summary>
    ''' Creates the COM object late-bound from its ProgID and runs the named function. Any failure,
    ''' such as the object not being registered, is swallowed, so the call then has no effect.
    ''' </summary>
    Public Sub JawsBefehl(Befehl As String)
        Try
            Dim Jaws = CreateObject("FreedomSci.JawsApi")
            Jaws.RunFunction(Befehl)
        Catch
        End Try
    End Sub

End Module
