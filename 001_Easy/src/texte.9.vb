' Runs the text editor window. When the window is first shown it loads the file, sets the title,
' tidies the text and places the caret. It then hands control to a status timer that keeps
' reporting line, column and page for the caret. The other routines work directly on the text box
' rtf, usually by assigning its whole Text: jumping back to the previous section heading, deleting
' a word column, inserting a character by code, undoing, running the check in warten, and turning
' a Markdown table in BlockString into HTML. Text moves into and out of the dialogs WortEingabe,
' warten and mld through shared values such as EingabeES, Prompt and DruckES.
Imports System.Threading
Imports System.Text
Partial Public Class texte
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order matters here: Laden has to run before the title is chosen and before the text
    ''' clean-up. Geändert is cleared only at the very end, after the soft hyphens and tabs have
    ''' already been rewritten in rtf.Text.
    ''' </summary>
    Private Sub texte_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        GeändertES = False
        Laden()
        If fEAktiv Then
            Text = "Felderweiterung" 'Muss hier stehen, nachdem Laden schon gelaufen ist
        ElseIf fHAktiv Then
            Text = "Feldhilfe"
        Else
            Text = "Editor: " & My.Computer.FileSystem.GetFileInfo(TxtName).Name
        End If
        Text = Text & "  Easys " & ProgId.ToString
        AccessibleName = Text
        ' The per-line and per-page calculation is skipped for text that starts with the
        ' *Brailletext* marker.
        If rtf.Text.StartsWith("*Brailletext*") = False Then ZumEmenüZeichenproZeileUndSeiteBerechnen()
        rtf.Text = rtf.Text.Replace(ChrW(173), "") 'Weiches Trennzeichen löschen
        rtf.Text = rtf.Text.Replace(vbTab, "  ") 'Tab in zwei Leerzeichen umwandeln
        If fEAktiv = True Then 'Zu Suchstelle in Fe gehen
            ' A value of -1 means no search position was handed over, and it becomes 1 so the
            ' caret lands at offset 0. The one-based offset is turned into the zero-based
            ' SelectionStart and then set back to -1, so a later opening does not reuse it.
            If OffsetInFEBeiSuchlauf = -1 Then OffsetInFEBeiSuchlauf = 1
            rtf.SelectionStart = OffsetInFEBeiSuchlauf - 1
            OffsetInFEBeiSuchlauf = -1
        End If
        rtf.Visible = True
        rtf.Focus()
        If BootMarkI = 1 Then 'Datei an letzter Stelle weitergeben, bei email.eas
            rtf.SelectionStart = Tm(9)
            ' Tm(9) also becomes undo slot 0, so undoing all the way back returns the caret to
            ' that place.
            UndoOffset(0) = Tm(9)
        End If
        If FalschesDateiFormat = True Then
            ' ShowDialog fails on a form that is already visible, so any open mld is closed first.
            ' After that the editor closes itself, and the status timer is never started.
            If mld.Visible = True Then mld.Close()
            mld.ShowDialog()
            Close()
        Else
            Form1.Visible = False
            TimerStatus.Enabled = True
        End If
        Geändert = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Rebuilds the status line from scratch on each tick by splitting all text before the caret
    ''' again. Pages are counted from two sources. A *NeueSeite* line starts a new page and resets
    ''' the line counter. Overflow also starts a new page: the running line count is folded back by
    ''' zS each time it exceeds zS.
    ''' </summary>
    Private Sub TimerStatus_Tick(sender As System.Object, e As System.EventArgs) Handles TimerStatus.Tick
        If RtfAktiv = False Then
            Dim ObenBraille As Integer = 0
            Dim Seitenzeile As Integer = 0
            TimerSeite = 1 'Wenn kein Seitenumbruchsymbol dann einwandfrei setzen
            Dim kz As Array = rtf.Text.Substring(0, rtf.SelectionStart).Split(vbLf)
            ' A first line starting with *Brailletext* or *Linker counts as a header, so one is
            ' subtracted from the text line and page line shown.
            If kz(0).ToString.StartsWith("*Brailletext*") Or kz(0).ToString.StartsWith("*Linker") Then ObenBraille = 1
            For i = 0 To kz.Length - 1
                Do While Seitenzeile > zS
                    TimerSeite += 1 : Seitenzeile -= zS
                Loop
                If kz(i).ToString.StartsWith("*NeueSeite*") Then
                    TimerSeite += 1
                    Seitenzeile = 0
                End If
                Seitenzeile += 1
            Next
            If SeitenAnsageI = 1 Then 'Seitenwechsel
                ' This reads as (TimerSeite0 = TimerSeite) = False, so a sound plays only when the
                ' page differs from the previous tick. Page numbers below 10 are zero-padded in
                ' the file name: page 3 plays sei03.wav and page 12 plays sei12.wav.
                If TimerSeite0 = TimerSeite = False Then
                    If TimerSeite < 10 Then Form1.Snd("sei0" & TimerSeite.ToString & ".wav")
                    If TimerSeite > 9 Then Form1.Snd("sei" & TimerSeite.ToString & ".wav")
                End If
                TimerSeite0 = TimerSeite
            End If
            ' The column is the caret's distance from the start of its line plus one, so a caret
            ' at the start of a line is column 1.
            TxtStatus.Text = "TextZeile " & (rtf.GetLineFromCharIndex(rtf.GetFirstCharIndexOfCurrentLine()) + 1 - ObenBraille).ToString & ", Spalte " & (rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine() + 1).ToString & ", Seite " & TimerSeite.ToString & ", Zeile " & (Seitenzeile - ObenBraille).ToString & " von " & zS.ToString & ", " & Schrift
        Else
            ' With RtfAktiv set, no page or header counting is done.
            TxtStatus.Text = "textzeile " & (rtf.GetLineFromCharIndex(rtf.GetFirstCharIndexOfCurrentLine()) + 1) & ", Spalte " & (rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine() + 1) & ", " & Schrift
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Moves the caret back to the previous section heading, meaning a line that starts with ##, or
    ''' with # in Markdown mode.
    ''' </summary>
    Private Sub VorherigenAbschnittAnspringen()
        Dim ForeverI As Integer
        Dim TextEnde As Boolean = False
        Dim Identifier As String = "##"
        If MdAktiv = True Then Identifier = "#"
        If rtf.Text.Contains(vbLf & Identifier) Then
            Do
                ' The search runs in reverse from the caret for a line feed followed by the
                ' marker. A heading on the very first line has no line feed before it, so it is
                ' only caught by the StartsWith check below.
                ForeverI = Finde(rtf, vbLf & Identifier, 0, rtf.SelectionStart, RichTextBoxFinds.Reverse) 'Position zum Abschnittsbeginn
                If ForeverI = -1 Then
                    rtf.ScrollToCaret() : rtf.SelectionStart = 0
                    TextEnde = True 'Textanfang erreicht
                    ' If the text itself starts with the marker, the jump skips the focus
                    ' announcement and Xk, and only the first-field sound can play.
                    If rtf.Text.StartsWith(Identifier) Then GoTo Textanfang
                Else
                    Exit Do
                End If
            Loop
            ' A hit is the position of the line feed, so one step forward puts the caret on the
            ' marker itself.
            rtf.ScrollToCaret() : rtf.SelectionStart += 1 'Erstes Datenfeld ist erreicht- eins weitergehen!
            Form1.TimerSayAbFokus.Enabled = True
            Xk()
Textanfang:
            ' Both statements after Then belong to the If, so the sound is considered only after
            ' the start of the text was reached.
            If TextEnde = True Then TextEnde = False : If ErstesElementI = 1 Then Form1.Snd("erstesdatenfeld.wav")
        Else 'Abschnitt "##" oder  "#" ist nicht vorhanden
            Prompt = "Das Texttrennzeichen " & Chr(34) & "##" & Chr(34) & " ist nicht vorhanden!"
            mld.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the word at column LstWorte.SelectedIndex from every line. Words are found by
    ''' splitting on single spaces, so spacing is normalised first. Example: with column 1, the line
    ''' "a  b c" becomes "a b c" and is rebuilt as "a c ". Each rebuilt line keeps a trailing space
    ''' and gets a line feed.
    ''' </summary>
    Private Sub WortVertikalLöschen()
        WortNummer = LstWorte.SelectedIndex 'Spalte
        Do
            ' One Replace pass only halves longer runs (four spaces become two), so it repeats
            ' until no double space is left.
            rtf.Text = rtf.Text.Replace("  ", " ")
        Loop While rtf.Text.Contains("  ")
        rtf.Text = rtf.Text.Replace(" " & vbLf, vbLf) 'Leerzeichen vor CrLf löschen
        tZ = rtf.Text.Split(vbLf & "")
        rtf.Text = ""
        ' x is subtracted from the last word index in the loop below; a value of 1 keeps every
        ' word.
        x = 1
        If WortNummer = 6 Then WortNummer = -1 : x = 2 '6 bei der schlusszusammenfassung zu viel
        For i = 0 To tZ.Length - 1
            jZ = tZ(i).ToString.Split(" ")
            Dim Y As String = ""
            ' With x = 2 the last word of each line is dropped.
            For j = 0 To jZ.Length - x
                If j <> WortNummer Then Y += jZ(j).ToString & " "
            Next
            tZ(i) = Y
            rtf.Text += tZ(i).ToString & vbLf
        Next
        AuswahlAbbruch()
        Xk()
    End Sub

    Private Sub TimerWarten_Tick(sender As System.Object, e As System.EventArgs) Handles TimerWarten.Tick
    End Sub

    ''' <summary>
    ''' The caret offset is read before the input dialog opens and is used for the insert.
    ''' Afterwards the caret sits just past the inserted text. A Nothing result leaves the text
    ''' unchanged.
    ''' </summary>
    Private Sub UniCodeEingabe()
        If NaviMdAktiv = True Then Exit Sub
        Dim SelStart As Integer = rtf.SelectionStart
        EingabeES = "    Unicodezeichen? "
        WortEingabe.ShowDialog()
        ' Val reads the leading number of the input, so "65" inserts "A". Input without a leading
        ' number gives 0. Values above 65535 are inserted as a surrogate pair.
        Dim Zeichen As String = ZeichenZumCode(EingabeES)
        If Zeichen Is Nothing Then Exit Sub
        rtf.Text = rtf.Text.Insert(SelStart, Zeichen)
        rtf.SelectionStart = SelStart + Zeichen.Length
        Xk()
    End Sub
    ''' <summary>
    ''' Builds a print preview of the current record and shows it in mld. Field names come from
    ''' FeldNamenFürSerienBrief, minus its first character, split at Chr(7). Values are the lines of
    ''' DsBlock, matched by position. With fewer than two lines in DsBlock, only an explanation is
    ''' shown.
    ''' </summary>
    Public Sub WiSiG()
        Dim Datenfeld As Array = (FeldNamenFürSerienBrief.ToString.Substring(1).Split(Chr(7)))
        Dim InhaltDatenfeld As Array = (DsBlock.Split(vbLf))
        If InhaltDatenfeld.Length < 2 Then
            Prompt = "Die Feldnamen können nicht ausgetauscht werden, da Du nicht" & vbCrLf &
                "in der Felderweiterung stehst. Lade bitte die passende DB und den gewünschten" & vbCrLf &
                "DS. Wähle dann im Kontextmenü " & Chr(34) & "Druckvorschau" & Chr(34) & ". Zur Erstellung der" & vbCrLf &
                "Druckvorschau wird hier die Datei verwendet." & vbCrLf &
                "Hier die Datei muss mit " & Chr(34) & "Strg+S" & Chr(34) & " zuvor gespeichert werden!"
            mld.ShowDialog()
            Exit Sub
        End If
        ' The last DsBlock line is never used. Example: names Name and Ort with DsBlock "Meier",
        ' "Bonn", "" turn "*Name* in *Ort*" into "Meier in Bonn".
        For i = 0 To InhaltDatenfeld.Length - 2
            DruckES = DruckES.Replace("*" & Datenfeld(i).ToString & "*", InhaltDatenfeld(i).ToString)
        Next
        ' TauscheEasysDruckbefehle runs first. Any codes still left afterwards are deleted, the X
        ' codes become one, two or three spaces, and line feeds become CRLF for mld.
        TauscheEasysDruckbefehle()
        DruckES = DruckES.Replace("*08*", "")
        DruckES = DruckES.Replace("*09*", "")
        DruckES = DruckES.Replace("*10*", "")
        DruckES = DruckES.Replace("*11*", "")
        DruckES = DruckES.Replace("*12*", "")
        DruckES = DruckES.Replace("*13*", "")
        DruckES = DruckES.Replace("*14*", "")
        DruckES = DruckES.Replace("*15*", "")
        DruckES = DruckES.Replace("*16*", "")
        DruckES = DruckES.Replace("*17*", "")
        DruckES = DruckES.Replace("*18*", "")
        DruckES = DruckES.Replace("*19*", "")
        DruckES = DruckES.Replace("*20*", "")
        DruckES = DruckES.Replace("*DA*", "")
        DruckES = DruckES.Replace("*D$*", "")
        DruckES = DruckES.Replace("*FA*", "")
        DruckES = DruckES.Replace("*FE*", "")
        DruckES = DruckES.Replace("*KA*", "")
        DruckES = DruckES.Replace("*KE*", "")
        DruckES = DruckES.Replace("*UA*", "")
        DruckES = DruckES.Replace("*UE*", "")
        DruckES = DruckES.Replace("*X010*", " ")
        DruckES = DruckES.Replace("*X020*", "  ")
        DruckES = DruckES.Replace("*X030*", "   ")
        DruckES = DruckES.Replace(vbLf, vbCrLf)
        Prompt = DruckES
        mld.ShowDialog()
    End Sub

    ''' <summary>
    ''' Replaces the text box with the list Lsv after DSBLaden and adds the field names to it. This
    ''' does nothing for the macro file, which ZeigMakroListe handles, or when the caret follows a
    ''' dot or a backslash.
    ''' </summary>
    Private Sub ZeigDSB()
        If GeladeneDatei.StartsWith(ppVMakros.ToLower) = True Then Exit Sub
        Dim lzeichen As String = " " 'Vorzeichen prüfen, falls Role 20
        ' At offset 0 the preceding character is taken as a space, which passes the check.
        If rtf.SelectionStart > 0 Then lzeichen = rtf.Text.Substring(rtf.SelectionStart - 1, 1)
        If ".\".Contains(lzeichen) Then Exit Sub
        DSBLaden()
        Dim Datenfeld As Array = (FeldNamenFürSerienBrief.ToString.Substring(1).Split(Chr(7)))
        ' The last two Chr(7)-separated parts and any empty names are left out.
        For i = 0 To Datenfeld.Length - 3
            If Datenfeld(i).ToString <> "" Then
                Lsv.Items.Add(Datenfeld(i).ToString & " = Feldname")
            End If
        Next
        rtf.Visible = False
        Lsv.Visible = True
        Lsv.Focus()
    End Sub
    ''' <summary>
    ''' Counterpart of ZeigDSB that runs only when GeladeneDatei starts with ppVMakros in lower
    ''' case, and it adds no field names.
    ''' </summary>
    Private Sub ZeigMakroListe()
        If GeladeneDatei.StartsWith(ppVMakros.ToLower) = False Then Exit Sub
        DSBLaden()
        rtf.Visible = False
        Lsv.Visible = True
        Lsv.Focus()
        Xk()
    End Sub

    ''' <summary>
    ''' UndoCount is decremented first and then used as the index, so text and caret both come back
    ''' from the same slot. Once the count reaches 0, xf is called instead.
    ''' </summary>
    Private Sub Zurücknehmen()
        If UndoCount > 0 Then
            UndoCount -= 1
            rtf.Text = Undo(UndoCount)
            rtf.SelectionStart = UndoOffset(UndoCount)
            Xk()
        Else
            UndoCount = 0
            xf()
        End If
    End Sub
    ''' <summary>
    ''' The text goes to warten in EingabeES while ÄÖÜAktiv is set, and the result is read back from
    ''' EingabeES after the modal dialog returns.
    ''' </summary>
    Public Sub äöü()
        ÄÖÜAktiv = True
        ' Each line break gets a space on both sides, so the first and last word of every line are
        ' bounded by spaces. The padding, and the space the check puts after the last word, are
        ' taken out again in the text that is written back.
        EingabeES = rtf.Text.Replace(vbLf, " " & vbLf & " ")
        warten.ShowDialog()
        ÄÖÜAktiv = False
        rtf.SelectionStart = 0
        rtf.Text = EingabeES.Replace(" " & vbLf & " ", vbLf).TrimEnd(" "c)
    End Sub

    ''' <summary>
    ''' Turns a Markdown table in BlockString into an HTML table and writes it back to BlockString.
    ''' Only lines that start with a pipe after trimming are used. The first such line becomes the
    ''' header row, and any later line containing --- is skipped. Example: "| a | b |" splits into
    ''' "", " a ", " b ", "", which gives the cells a and b.
    ''' </summary>
    Private Sub Md2HtmlTabellenErkennen()
        Dim Text As String = BlockString
        ' Splits on vbLf, the separator BlockString is joined with. Blank lines are dropped.
        Dim Lines As String() = Text.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim sb As New StringBuilder()
        sb.AppendLine("<table border='1'>")

        Dim FirstRowProcessed As Boolean = False
        For Each Line In Lines
            If Line.Trim().StartsWith("|") Then
                Dim Columns As String() = Line.Trim().Split("|"c)
                Dim Cells As New List(Of String)()
                For c As Integer = 1 To Columns.Length - 1
                    Dim Trimmed As String = Columns(c).Trim()
                    ' Only the parts outside the outer pipes are dropped, so "| a | | c |" yields
                    ' three cells, the middle one empty.
                    If c < Columns.Length - 1 Or Not String.IsNullOrEmpty(Trimmed) Then
                        Cells.Add(Trimmed)
                    End If
                Next
                If Not FirstRowProcessed Then
                    sb.AppendLine("<tr>")
                    For Each Header In Cells
                        sb.AppendLine($"<th>{Header}</th>")
                    Next
                    sb.AppendLine("</tr>")
                    FirstRowProcessed = True
                Else
                    If Line.Contains("---") Then Continue For
                    sb.AppendLine("<tr>")
                    For Each Content In Cells
                        sb.AppendLine($"<td>{Content}</td>")
                    Next
                    sb.AppendLine("</tr>")
                End If
            End If
        Next
        sb.AppendLine("</table>")
        BlockString = sb.ToString()
    End Sub

    Private Sub WindowsKopierDialog()
        Dim SourceDir As String = "C:\es\anwenderdaten"
        Dim TargetDir As String = "c:\salami"
    End Sub
End Class
