' Handles the block menu, list pickers and whole-text edits for the editor form's rich text box
' rtf. Most edits rebuild rtf.Text as a string and then put the caret back. Block commands read
' the block bounds BlockAnfang, BlockEnde and BlockInhalt set elsewhere. Data passes through
' shared fields such as Prompt, DruckES, EingabeES and BrailleString instead of arguments and
' return values. Dialog forms are shown modally and their DialogResult is read after they close,
' while Laden loads a file into rtf, picks the text encoding and resets the undo buffer.
Imports System.IO

Partial Public Class texte
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' PreviewKeyDown runs before KeyDown, so IgnorEnter is already set when the later key handlers
    ''' for this Enter press run.
    ''' </summary>
    Private Sub CmB_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles CmB.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Enter
                IgnorEnter = True
        End Select
    End Sub



    ''' <summary>
    ''' The clicked item's text picks the action, so renaming a menu entry means changing its Case
    ''' string too. l is the block length from the shared bounds; cut and delete remove l characters
    ''' from the caret, which assumes the caret sits at the block start.
    ''' </summary>
    Private Sub CmBlock_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmBlock.ItemClicked
        CmBlock.Close()
        Dim l As Integer = BlockEnde - BlockAnfang
        Select Case e.ClickedItem.ToString
            Case "C Kopieren"
                Clipboard.SetText(BlockInhalt)
                ' Moves the caret to the end of the copied selection and clears it, so copying
                ' leaves the caret after the block.
                rtf.SelectionStart = rtf.SelectionStart + rtf.SelectedText.Length
                rtf.SelectionLength = 0
            Case "Drucken   Strg+P"
                DruckES = rtf.SelectedText
                TauscheEasysDruckbefehle()
                Grafiktest()
                ' Grafiktest sets Prompt whenever DruckES contains an image tag, so printing
                ' happens only if Prompt is still empty afterwards.
                If Prompt = "" Then Form1.Druck()
            Case "Formatieren"
' Re-ask target: an out-of-range answer sets Prompt and jumps back here until a width from 10 to
' 120 is given or the dialog is cancelled; Val yields 0 for non-numeric input, which also fails
' the check.
Breite:
                EingabeES = " Auf welche Breite? "
                WortEingabe.ShowDialog()
                If WortEingabe.DialogResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub Else Breite = Val(EingabeES)
                If Breite < 10 Or Breite > 120 Then Prompt = "Zulässige Werte liegen zwischen 10 und 120 Zeichen pro Zeile!" : GoTo Breite
                ' The formatter works on the whole text through GanzerTextES, not just the block,
                ' and its result replaces rtf.Text before the caret returns to the block start.
                GanzerTextES = rtf.Text
                FormatierSubModule1()
                rtf.Text = GanzerTextES
                rtf.SelectionStart = BlockAnfang
                Xk()
            Case "Kurzschriftausgabe"
                BrailleString = BlockInhalt
                KonvNachBraille()
                ' Text before BlockAnfang and from BlockEnde on is kept and the converted string
                ' is spliced between them, so a result of a different length still fits.
                rtf.Text = rtf.Text.Substring(0, BlockAnfang) & BrailleString & rtf.Text.Substring(BlockEnde)
                rtf.SelectionStart = BlockAnfang
                rtf.Focus()
                Xk()
            Case "Rückübersetzung von Kurzschrift"
                ZurückNachVollschrift(BlockInhalt)
                ' ZurückNachVollschrift returns its result in Prompt, whose last character is
                ' dropped before splicing; this expects Prompt to hold at least one character.
                Prompt = Prompt.Substring(0, Prompt.Length - 1)
                rtf.Text = rtf.Text.Substring(0, BlockAnfang) & Prompt & rtf.Text.Substring(BlockEnde)
                rtf.SelectionStart = BlockAnfang
                rtf.Focus()
                Xk()
            Case "Speichere Block"
                ' The block file's name is asked in TxtName; the editor keeps its own file.
                Dim EditorDatei As String = TxtName
                ' Both calls are expected to leave the chosen block file path in TxtName, which
                ' the existence check and the writes below use.
                SichernUnter()
                SuffixundOrdnerDran()
                ' Reset so an old result cannot decide; when the file does not exist JaNein is
                ' never shown and None lets the save go ahead like Yes.
                JaNein.DialogResult = System.Windows.Forms.DialogResult.None
                If IO.File.Exists(TxtName) Then Prompt = " Datei existiert schon! Überschreiben?" : JaNein.ShowDialog()
                If JaNein.DialogResult = System.Windows.Forms.DialogResult.Yes Or JaNein.DialogResult = System.Windows.Forms.DialogResult.None Then
                    ' For RTF the editor content is swapped for the block text, saved with
                    ' SaveFile and then restored from the markup kept in H, so the block is
                    ' written without its formatting.
                    If TxtName.ToLower.EndsWith(".rtf") Then
                        Dim H As String = rtf.Rtf
                        rtf.Text = BlockInhalt
                        rtf.SaveFile(TxtName)
                        rtf.Rtf = H
                    Else
                        ' Removing every CR and then turning each LF into CR+LF gives Windows line
                        ' breaks from any mix, e.g. a vbCrLf b vbLf c becomes a vbCrLf b vbCrLf c;
                        ' False makes WriteAllText overwrite.
                        BlockInhalt = BlockInhalt.Replace(vbCr, "")
                        BlockInhalt = BlockInhalt.Replace(vbLf, vbNewLine)
                        My.Computer.FileSystem.WriteAllText(TxtName, BlockInhalt, False)
                    End If


                    Xk()
                    rtf.SelectionLength = 0
                End If
                TxtName = EditorDatei

            Case "Konvertiere Text nach Unicode Braille"
                ' The block is cut out by its length, and the called routine is expected to
                ' convert BlockInhalt, since that field is what gets reinserted at BlockAnfang.
                rtf.Text = rtf.Text.Remove(BlockAnfang, BlockInhalt.Length)
                KonVAsciiNachUnicode()
                rtf.Text = rtf.Text.Insert(BlockAnfang, BlockInhalt)
                Xk()
            Case "Konvertiere Text von Unicode nach Ascii"
                rtf.Text = rtf.Text.Remove(BlockAnfang, BlockInhalt.Length)
                KonvUnicodeNachAscii()
                rtf.Text = rtf.Text.Insert(BlockAnfang, BlockInhalt)
                Xk()
            Case "Textstart auf Position..."
wenigerals81:
                EingabeES = "Textstart in Spalte "
                WortEingabe.ShowDialog()
                ' The user enters a 1-based column and Breite stores the number of spaces to
                ' prepend, so 5 gives 4 spaces; accepted entries are 1 to 81.
                If WortEingabe.DialogResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub Else Breite = Val(EingabeES) - 1
                If Breite < 0 Or Breite > 80 Then Prompt = "Die Maximalbreite für den textstart beträgt 80!" : mld.ShowDialog() : GoTo wenigerals81
                ' The block is removed at the caret rather than at BlockAnfang, which assumes the
                ' selection begins at the block start.
                Dim offset As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Remove(offset, BlockInhalt.Length)
                BlockInhalt = BlockInhalt.Trim
                BlockInhalt = BlockInhalt.Replace(vbCr, "")
                ' Each Replace pass removes only one space after every LF, so the loop repeats
                ' until no line starts with a space, removing indentation of any depth.
                Do
                    BlockInhalt = BlockInhalt.Replace(vbLf & " ", vbLf)
                Loop Until Not BlockInhalt.Contains(vbLf & " ")
                ' Every line, the first included, gets Breite leading spaces, e.g. Breite 3 turns
                ' a vbLf b into three spaces, a, vbLf, three spaces, b.
                BlockInhalt = Space(Breite).ToString & BlockInhalt.Replace(vbLf, vbLf & Space(Breite).ToString)
                rtf.Text = rtf.Text.Insert(offset, BlockInhalt)
                rtf.SelectionStart = offset
                Xk()
            Case "X Ausschneiden"
                Clipboard.SetText(BlockInhalt)
                ' The caret is set back to the removal point because replacing rtf.Text changes
                ' the selection.
                Dim offset As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Remove(offset, l)
                rtf.SelectionStart = offset
            Case "Y Löschen   Entf."
                Dim offset As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Remove(offset, l)
                rtf.SelectionStart = offset
        End Select
    End Sub

    ''' <summary>
    ''' Delete and Ctrl+P repeat the matching menu actions while the block menu is open, and
    ''' SuppressKeyPress stops further handling of the key.
    ''' </summary>
    Private Sub CmBlock_KeyDown(sender As Object, e As KeyEventArgs) Handles CmBlock.KeyDown
        Select Case e.KeyData
            Case (Keys.Delete)
                CmBlock.Close()
                e.SuppressKeyPress = True
                Dim offset As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Remove(offset, BlockEnde - BlockAnfang)
                rtf.SelectionStart = offset

            Case (Keys.Control Or Keys.P)
                CmBlock.Close()
                e.SuppressKeyPress = True
                DruckES = rtf.SelectedText
                TauscheEasysDruckbefehle()
                Grafiktest()
                If Prompt = "" Then Form1.Druck()
        End Select

    End Sub

    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles CmdAbbruch.Click
        AuswahlAbbruch()
    End Sub


    ''' <summary>
    ''' One OK button serves three modes: with the word list visible it deletes a word column;
    ''' otherwise AddiereSpalte picks adding a column, which also clears the flag, or deleting one.
    ''' </summary>
    Private Sub CmdOKAY_Click(sender As Object, e As EventArgs) Handles CmdOKAY.Click
        If LstWorte.Visible = True Then WortVertikalLöschen() : Exit Sub
        If AddiereSpalte = True Then BestimmteSpalteAddieren() : AddiereSpalte = False Else BestimmteSpaltelöschen()
    End Sub

    Private Sub DateiÖffnenMit()
        Dim yX As String = PpVerschiedenes & "öffnenmit.txt"
        Dim ZeileX As String = ""
        LstÖffnenMit.Items.Clear()
        If File.Exists(yX) Then
            Using sW As StreamReader = New StreamReader(yX)
                Do
                    ZeileX = sW.ReadLine()
                    ' ReadLine returns Nothing at end of file and Nothing equals "" in VB, so the
                    ' loop ends at end of file or at the first blank line.
                    If ZeileX = "" Then Exit Do
                    ' Each line is expected as a label, a space and a program; it is split at the
                    ' first space and padded with spaces plus a braille blank that
                    ' LstÖffnenMit_KeyDown searches for, e.g. Abc prog.exe keeps Abc plus the
                    ' space, then padding and the separator, then prog.exe. Lines without a space
                    ' are skipped.
                    Dim LeerPos As Integer = InStr(ZeileX, " ")
                    If LeerPos > 0 Then
                        ZeileX = ZeileX.Substring(0, LeerPos) & "                                         ⠀" & ZeileX.Substring(LeerPos)
                        LstÖffnenMit.Items.Add(ZeileX.ToString())
                    End If
                Loop
                sW.Close()
            End Using
            ' With entries the list opens focused on the first one; otherwise a message says the
            ' file lists no programs. A missing file does nothing.
            If LstÖffnenMit.Items.Count > 0 Then TxtStatus.Text = "" : LstÖffnenMit.SelectedIndex = 0 : LstÖffnenMit.Visible = True : LstÖffnenMit.Focus() Else Prompt = "Du hast noch keine Programme in der Datei öffnenmit.txt vermerkt!" : mld.ShowDialog()
        Else
        End If
    End Sub

    Private Sub DoppelleerzeilenEntfernen()
        rtf.SelectionStart = 0
        rtf.Visible = False
        ' Each pass removes only one space before each LF, so it loops until no line ends in a
        ' space.
        Do
            rtf.Text = rtf.Text.Replace(" " & vbLf, vbLf)
        Loop Until Not rtf.Text.Contains(" " & vbLf)

        ' Runs of three or more LFs shrink to two, leaving at most one empty line between
        ' paragraphs; four LFs become three, then two.
        Do
            rtf.Text = rtf.Text.Replace(vbLf & vbLf & vbLf, vbLf & vbLf)
        Loop Until Not rtf.Text.Contains(vbLf & vbLf & vbLf)

        rtf.Visible = True
        Xk()
    End Sub

    ''' <summary>
    ''' Fills Lsv from DSBDatei, or from MakoDatei when the loaded file is in the macro folder; both
    ''' sides are lowercased because GeladeneDatei is stored lowercased. Reading stops at end of
    ''' file or the first empty line, and for RTF documents lines containing a double space are left
    ''' out.
    ''' </summary>
    Private Sub DSBLaden()
        Dim pafad As String = DSBDatei
        If GeladeneDatei.StartsWith(ppVMakros.ToLower) Then pafad = MakoDatei
        Lsv.Clear()
        Dim Zeile As String = ""
        Using sW As StreamReader = New StreamReader(pafad)
            Do
                Zeile = sW.ReadLine()
                If Zeile = vbNullString Then Exit Do
                If RtfAktiv Then
                    If Not Zeile.ToString.Contains("  ") Then Lsv.Items.Add(Zeile)
                Else
                    Lsv.Items.Add(Zeile)
                End If
            Loop
            sW.Close()
        End Using
    End Sub

    Private Sub ersetzeText()
        ' Without a preset search string the word at the caret is used.
        If WortEins = "" Then HolFokuswort(rtf.Text, rtf.SelectionStart) : WortEins = FokusWort

        ersetzZeichenkette.Close()
        ersetzZeichenkette.ShowDialog()
        If ersetzZeichenkette.DialogResult = DialogResult.OK Then
            ' Hits are counted before Replace changes the text, so the message reports how many
            ' occurrences were replaced, and Geändert is set only if there was at least one.
            AnzahlTrefferinEinemString(rtf.Text, WortEins)
            GeheNichtÜberRtfGotfokus = True
            rtf.Text = rtf.Text.Replace(WortEins, WortZwei)
            Prompt = "Anzahl ausgetauschter Zeichenketten " & AnzahlTreffer.ToString
            mld.ShowDialog()
            If AnzahlTreffer > 0 Then Geändert = True
        End If
    End Sub

    Private Sub FügeTbsDirektEin()
        RtfOffset = rtf.SelectionStart
        HolFokuswort(rtf.Text, RtfOffset)
        ' RtfOffset moves back by the word length, so the word is treated as ending at the caret,
        ' e.g. caret 10 and word abc give 7; an empty word, or an empty lookup result in Prompt,
        ' goes to Abbruch.
        If Not FokusWort = "" Then RtfOffset -= FokusWort.Length Else GoTo Abbruch
        HoleTBSAusDatei()
        If Not Prompt = "" Then
            rtf.Text = rtf.Text.Remove(RtfOffset, FokusWort.Length)
            rtf.Text = rtf.Text.Insert(RtfOffset, Prompt)
            rtf.SelectionStart = RtfOffset + Prompt.Length
            Xk()
        Else
Abbruch:
            xf()
        End If
    End Sub

    Private Sub springZumNächstenAbsatz()
        OffsetimDS = rtf.SelectionStart
        Dim xO As String = vbLf & vbLf
        ' Finds the next blank line from the caret and puts the caret just after it, e.g. caret 0
        ' in ab vbLf vbLf cd finds a match at 2 and moves to 4.
        Dim Trefferposition As Integer = rtf.Text.Substring(OffsetimDS).IndexOf(xO)
        If Not Trefferposition = -1 Then
            rtf.SelectionStart = OffsetimDS + Trefferposition + 2
            Form1.TimerSayAbFokus.Enabled = True
        Else
            xf()
        End If
    End Sub

    Private Sub springZumVorherigenAbsatz()
        ' Searching from two characters before the caret keeps the break just before the caret
        ' from being found again; at caret 0 or 1 the method returns without moving.
        OffsetimDS = rtf.SelectionStart - 2
        If OffsetimDS < 0 Then Exit Sub
        Dim xO As String = vbLf & vbLf
        ' Remove keeps only the text before the search point, so LastIndexOf finds the nearest
        ' earlier break, e.g. caret 4 in ab vbLf vbLf cd leaves ab, finds nothing and goes to 0.
        Dim Trefferposition As Integer = rtf.Text.Remove(OffsetimDS).LastIndexOf(xO)
        If Not Trefferposition = -1 Then
            rtf.SelectionStart = Trefferposition + 2
        Else
            rtf.SelectionStart = 0 : xf()
        End If
        Form1.TimerSayAbFokus.Enabled = True
    End Sub

    Private Sub Grafiktest()
        Dim PafeX As String = ""
        Prompt = ""
        ' InStr is 1-based, so Mid's start off+10 is the first character after the opening quote,
        ' while Substring(off+10) starts one later; that is why the name length is pos+1. E.g. the
        ' tag <img src="a.png"> at the start gives off 1, pos 4 and the name a.png.
        Dim off As Integer = InStr(DruckES, "<img src=")
        If off > 0 Then
            Dim pos As Integer = DruckES.Substring(off + 10).IndexOf(""""c)
            If Not pos = -1 Then
                PafeX = Mid(DruckES, off + 10, pos + 1)
                If PafeX.Contains(":\") Then Prompt = "Im Namen der eingebetteten Datei sind Laufwerks- und Ordnerangaben unzulässig!" : mld.ShowDialog() : Exit Sub
                ' A bare file name is resolved against the folder of TxtName.
                PafeX = TxtName.Substring(0, TxtName.LastIndexOf("\") + 1) & PafeX
                If Not File.Exists(PafeX) Then Prompt = PafeX & " existiert nicht!" : mld.ShowDialog() : Exit Sub
            End If
            ' Once a tag is found, Prompt ends up non-empty on every path, which stops printing in
            ' both callers.
            Prompt = GrafikVorhandenC
            mld.ShowDialog()
        Else

        End If
    End Sub

    Private Sub GoogleSuche()
        HolFokuswort(rtf.Text, rtf.SelectionStart)
        GeöffneteDatei = TxtName
        If rtf.SelectionLength > 0 Then FokusWort = rtf.SelectedText
        ' The selection, or else the word at the caret, is appended to the search address built
        ' from SuchMaschinenHP and handed to Gießkanne.
        FokusWort = SuchMaschinenHP & "search?q=" & FokusWort
        Gießkanne(FokusWort)
    End Sub

    Private Sub Laden()
        ZumEmenüZeichenproZeileUndSeiteBerechnen()
        ' When fEAktiv or fHAktiv is set the text comes from DruckES instead of a file.
        ' GeladeneDatei holds the lowercased name, so the extension checks ignore case.
        If fEAktiv = False And fHAktiv = False Then
            xW()
            GeladeneDatei = TxtName.ToLower
            MdAktiv = False
            NaviMdAktiv = False
            If GeladeneDatei.EndsWith(".mdd") Then
                Prompt = "Seit Version 25.3.1 ist der Dateityp einer Markdown-Datei" & vbNewLine &
                        "nicht mehr ""mdd"", sondern ""md"". Bitte den Dateinamen ändern," & vbNewLine &
                        "wenn Du eine Markdown-Datei erstellen oder bearbeiten möchtest!"

                mld.ShowDialog()
            End If

            If GeladeneDatei.EndsWith(".md") Then MdAktiv = True

            ' For RTF only the print font settings are taken from rtf, and the early exit skips
            ' the undo reset and the Geändert reset below.
            If GeladeneDatei.EndsWith(".rtf") Then
                RtfAktiv = True
                DruckFontI = 0
                Schrift = rtf.SelectionFont.Name.ToString
                If Schrift = "Courier" Or Schrift = "Courier New" Then DruckFontI = 1
                DruckGrößeI = CInt(rtf.SelectionFont.Size)
                ZumEmenüZeichenproZeileUndSeiteBerechnen()
                Exit Sub
            End If

            Dim xU As String = ""
            ' The file is read first as code page 1252; if any of the seven listed character pairs
            ' appears, which happens when UTF-8 text is decoded as 1252, it is read again as
            ' UTF-8.
            xU = My.Computer.FileSystem.ReadAllText(TxtName, System.Text.Encoding.GetEncoding(1252))
            If xU.Contains("Ã¼") Or xU.Contains("Ã–") Or xU.Contains("Ã¤") Or xU.Contains("ÃŸ") Or xU.Contains("Ã¶") Or xU.Contains("Ãœ") Or xU.Contains("Ã„") Then
                xU = My.Computer.FileSystem.ReadAllText(TxtName, System.Text.Encoding.UTF8)
            End If
            ' Asc2Windowds returns its result in Prompt, and two remaining sequences are then
            ' mapped to quote characters.
            Asc2Windowds(xU)
            If Prompt <> "" Then Prompt = Prompt.Replace("â€" & ChrW(8220), ChrW(8220)) : Prompt = Prompt.Replace("â€ž", """")
            xU = Prompt
            If xU.Contains(vbFormFeed) Then
                ' Each form feed becomes a *NeueSeite* marker on its own line, and
                ' FormFeedKonvertNötig records that this was done.
                xU = xU.Replace(vbFormFeed, vbLf & "*NeueSeite*" & vbLf)
                FormFeedKonvertNötig = True
            End If
            ' Trailing whitespace is cut and CR+LF reduced to LF, matching the LF-only line breaks
            ' the other methods here search for.
            rtf.Text = RTrim(xU).Replace(vbCrLf, vbLf)
            If TxtName = Abbild Then DoppelleerzeilenEntfernen()

        Else
            If DruckES.Contains(vbFormFeed) Then DruckES = DruckES.Replace(vbFormFeed, "*NeueSeite*") : FormFeedKonvertNötig = True
            rtf.Text = DruckES.TrimEnd
        End If
        ' Schrift becomes the font name plus the size, e.g. DruckFontI 1 and DruckGrößeI 12 give
        ' Courier New 12; a text starting with *Brailletext* overrides this with bTextC.
        If DruckFontI = 0 Then Schrift = "Arial" Else Schrift = "Courier New"
        Schrift += " " & DruckGrößeI.ToString
        If rtf.Text.StartsWith("*Brailletext*") Then
            Schrift = bTextC
            zS = BrlSeiteI
            zZ = BrlZeileI
        End If
        UndoCount = 0
        ' The freshly loaded text becomes the only undo entry.
        Undo(0) = rtf.Text
        If Not Jaws Then Xk()
        ' zZMitRand is half of zZ plus ten percent, e.g. 60 gives 33.
        zZMitRand = zZ * 0.5
        zZMitRand *= 1.1
        If GeladeneDatei.EndsWith(DateienOhneRsk) Then KeineRsk = True
        Geändert = False
        Form1.TimerWartenBeep.Enabled = False
    End Sub

    Private Sub LängsteZeileBerechnen()
        Dim xu As String = rtf.Text
        AktZ = 0
        IiL = 0
        xu = xu.Replace(vbFormFeed, vbLf)
        ' AktZ gets the longest line's length, IiL its 1-based number and ZielOffset its start
        ' offset, with one added per removed LF; lines ab and abcd give 4, 2 and 3. Because the
        ' check is strictly greater, the first of equally long lines wins.
        tZ = xu.Split(vbLf)
        Dim z As Integer = 0
        For i = 0 To tZ.Length - 1
            If tZ(i).ToString.Length > AktZ Then AktZ = tZ(i).ToString.Length : IiL = i + 1 : ZielOffset = z
            z += tZ(i).ToString.Length + 1
        Next
    End Sub

    Private Sub LstÖffnenMit_KeyDown(sender As Object, e As KeyEventArgs) Handles LstÖffnenMit.KeyDown
        Select Case e.KeyData
            Case Keys.Enter, Keys.Space
                HolFokuswort(rtf.Text, rtf.SelectionStart)
                ' Does nothing when there is neither a selection nor a word at the caret.
                If FokusWort = "" And rtf.SelectionLength = 0 Then Exit Sub
                Dim StR As String = ""
                StR = LstÖffnenMit.SelectedItem.ToString
                ' The program is everything after the braille blank added in DateiÖffnenMit;
                ' InStr's 1-based result used as a 0-based index skips the separator itself.
                Dim TrennPos As Integer = InStr(StR, "⠀")
                StR = StR.Substring(TrennPos)
                LstÖffnenMit.Visible = False
                If rtf.SelectionLength > 0 Then FokusWort = rtf.SelectedText
                ' Except for two listed programs, each space is wrapped in quotes, so under
                ' Windows command-line parsing the text stays one argument, e.g. a b becomes a"
                ' "b.
                If Not StR.ToLower.Contains("acrobat reader dc") And Not StR.ToLower.Contains("mp3directcut") Then FokusWort = FokusWort.Replace(" ", """ """)
                FokusWort = FokusWort.Trim
                Process.Start(StR, FokusWort)
            Case Keys.Escape
                LstÖffnenMit.Visible = False
                rtf.Focus()
        End Select
    End Sub

    Private Sub LstSpalteNr_KeyDown(sender As Object, e As KeyEventArgs) Handles LstSpalteNr.KeyDown
        Select Case e.KeyData
            Case Keys.Enter
                If AddiereSpalte = False Then BestimmteSpaltelöschen()
            Case Keys.Space
                ' Space toggles the chosen entry's leading marker between nG and g while columns
                ' are being picked for adding; Enter deletes only in delete mode.
                If AddiereSpalte = True Then
                    Dim i As Integer = LstSpalteNr.SelectedIndex
                    If LstSpalteNr.Items(i).ToString.StartsWith(nG) Then
                        LstSpalteNr.Items(i) = LstSpalteNr.Items(i).ToString.Replace(nG, g)
                    Else
                        LstSpalteNr.Items(i) = LstSpalteNr.Items(i).ToString.Replace(g, nG)
                    End If
                End If
            Case Keys.Escape : AuswahlAbbruch()
        End Select
    End Sub
    Private Sub Lsv_KeyDown(sender As Object, e As KeyEventArgs) Handles Lsv.KeyDown
        Select Case e.KeyData
            Case Keys.Tab, Keys.Enter, Keys.Space
                Dim offset As Integer = rtf.SelectionStart
                Dim Fz As Integer = 0
                Dim ttZ As String = ""
                If Lsv.Items.Count > 0 Then
                    ' LsvAdrIndex comes from Lsv_SelectedIndexChanged. In the macro folder the
                    ' text after the first double space plus an LF is inserted; otherwise the part
                    ' before the first space is wrapped in asterisks, e.g. abc def gives *abc*.
                    ' With an empty list an empty string is inserted.
                    ttZ = "*" & Lsv.Items.Item(LsvAdrIndex).Text
                    If GeladeneDatei.StartsWith(ppVMakros.ToLower) Then
                        ttZ = ttZ.Substring(ttZ.IndexOf("  ") + 2) & vbLf
                    Else
                        ttZ = ttZ.Remove(ttZ.IndexOf(" ")) & "*"
                    End If
                End If
                Lsv.Visible = False
                GeheNichtÜberRtfGotfokus = True
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, ttZ)
                rtf.Visible = True
                rtf.SelectionStart = offset + ttZ.Length
                rtf.Focus()
                Geändert = True
                Xk()
            Case Keys.Escape
                Lsv.Visible = False
                rtf.Visible = True
                rtf.Focus()

        End Select
    End Sub

    Private Sub Lsv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Lsv.SelectedIndexChanged
        Dim tx As ListView = sender
        ' Stores the first selected index for Lsv_KeyDown and keeps the focus on the list.
        If tx.SelectedIndices.Count > 0 Then LsvAdrIndex = tx.SelectedIndices.Item(0) : tx.Focus()
    End Sub

    Private Sub LstWorte_KeyDown(sender As Object, e As KeyEventArgs) Handles LstWorte.KeyDown
        Select Case e.KeyData
            Case Keys.Enter, Keys.Space
                CmdAbbruch.Visible = False
                CmdOKAY.Visible = False
                LstWorte.Visible = False
                LblMoment.Visible = True
                LblMoment.Focus()
                Try
                    Dim TextanfangÜbrig As Long = 0
                    Dim ErzeugtDurch As String
                    Dim tLZ As Array
                    Dim num As Long
                    WortNummer = LstWorte.SelectedIndex
                    ' Repeated spaces are collapsed and spaces before LF removed so each line
                    ' splits into words on single spaces.
                    Do
                        rtf.Text = rtf.Text.Replace("  ", " ")
                    Loop Until Not rtf.Text.Contains("  ")
                    rtf.Text = rtf.Text.Replace(" " & vbLf, vbLf)
                    Xk()
                    tZ = rtf.Text.Split(vbLf)
                    rtf.Text = ""
                    TextanfangÜbrig = 1
                    ' Entry 6 means the last word: WortNummer -1 matches no index and
                    ' TextanfangÜbrig 2 ends the inner loop one word early, so a b c becomes a b
                    ' with a trailing space. For other entries every word is kept except the one
                    ' at WortNummer.
                    If WortNummer = 6 Then WortNummer = -1 : TextanfangÜbrig = 2
                    ErzeugtDurch = Ppp & "tmp.tmp"
                    ' Any earlier temp file is deleted first because WriteAllText below appends
                    ' each rebuilt line, and the file is read back into rtf at the end.
                    If File.Exists(ErzeugtDurch) Then Kill(ErzeugtDurch)
                    Dim z As Long = 0
                    For num = 0 To tZ.Length - 1
                        tLZ = tZ(num).ToString.Split(" ")
                        Dim neuerZeileninhalt As String = ""
                        z += 1
                        If z = 1500 Then Xk() : z = 0
                        For iNum = 0 To tLZ.Length - TextanfangÜbrig
                            If Not iNum = WortNummer Then neuerZeileninhalt &= tLZ(iNum).ToString & " "
                        Next
                        tZ(num) = neuerZeileninhalt
                        My.Computer.FileSystem.WriteAllText(ErzeugtDurch, tZ(num).ToString & vbLf, True)
                    Next
                    LblMoment.Visible = False
                    rtf.Text = My.Computer.FileSystem.ReadAllText(ErzeugtDurch)
                    rtf.SelectionStart = 0
                    rtf.Visible = True
                    rtf.Focus()
                    Geändert = True
                    Xk()
                Catch
                    xf()
                    MessageBox.Show(ErrorToString(), "Information")
                End Try
            Case Keys.Escape
                LstWorte.Visible = False
                CmdAbbruch.Visible = False : CmdOKAY.Visible = False
                rtf.Enabled = True
                rtf.Focus()
        End Select
    End Sub

End Class
