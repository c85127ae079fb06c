' Dispatches the commands of the editor's context menu CmB to text operations on the rich text box
' rtf. Each clicked caption selects one Case, which reads rtf.Text, changes it as one string or as
' lines split at line feeds, and writes the result back. Dialogs and helpers exchange data through
' shared fields rather than parameters: EingabeES carries a caption into WortEingabe and the typed
' answer out, Prompt carries results out of helpers and messages into mld, and tZ and jZ hold
' split lines and columns. Most branches end with Xk(), and two pairs of cases share code through
' GoTo jumps.
Imports System.IO
Imports System.Text

Partial Public Class texte
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' The menu is closed first, then the item's displayed text is matched against the Case values,
  ''' so a caption change must be mirrored in the matching constant or literal.
  ''' </summary>
  Private Sub CmB_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles CmB.ItemClicked
    CmB.Close()
    Select Case e.ClickedItem.ToString

      Case JKBlattC
        ' The caret is saved because assigning rtf.Text resets the selection; the text left in
        ' EingabeES by the helper goes in at the caret, and the caret is put back afterwards.
        RtfOffset = rtf.SelectionStart
        JahresKalenderBblattErstellen()
        rtf.Text = rtf.Text.Insert(rtf.SelectionStart, EingabeES)
        rtf.SelectionStart = RtfOffset
        Xk()

      Case "Monatstage einfügen..."
        RtfOffset = rtf.SelectionStart
        ErstelleMonatsTage()
        rtf.Text = rtf.Text.Insert(rtf.SelectionStart, EingabeES)
        rtf.SelectionStart = RtfOffset
        Xk()

      Case "Formatiert ab Fokuszeile den Absatz   Alt+F / AltGr+F"
        ' FormatiertModul1 works on the shared copy GanzerTextES from the given line number on;
        ' that copy then replaces the text, and the caret returns to the start of the line it was
        ' on.
        GanzerTextES = rtf.Text
        BlockAnfang = rtf.GetFirstCharIndexOfCurrentLine
        FormatiertModul1(rtf.GetLineFromCharIndex(BlockAnfang))
        rtf.Text = GanzerTextES
        rtf.SelectionStart = BlockAnfang

      Case "öffnen mit ...   Strg+Ö"
        ' The word at the caret becomes the file name, but a non-empty selection overrides it;
        ' ÖffneDieDatei is set before the öffnen dialog is shown.
        HolFokuswort(rtf.Text, rtf.SelectionStart)
        ÖffneDieDatei = FokusWort
        If rtf.SelectionLength > 0 Then ÖffneDieDatei = rtf.SelectedText
        öffnen.ShowDialog()

      Case AsciiNachAnsiC

        ' The whole text is copied once, each listed character is replaced by an umlaut in its own
        ' Replace pass, and the result is written back once.
        Dim Temp As String
        Temp = rtf.Text
        Temp = Temp.Replace(ChrW(&H8E), "ä")
        Temp = Temp.Replace(ChrW(&H81), "ü")
        Temp = Temp.Replace(ChrW(&H9A), "ü")
        Temp = Temp.Replace(ChrW(&H84), "ä")
        Temp = Temp.Replace(ChrW(&H8E), "ä")
        Temp = Temp.Replace(ChrW(&H8E), "ä")
        rtf.Text = Temp
        Xk()

      Case "3 Alle Leerzeilen entfernen"
        ' The box is hidden so it is not redrawn on every pass. The first loop strips spaces
        ' before line feeds so that lines holding only spaces become empty, and the second
        ' collapses consecutive line feeds: "a \n \nb" becomes "a\n\nb" and then "a\nb". The loops
        ' repeat because Replace does not rescan its own output, so one pass over "\n\n\n" still
        ' leaves "\n\n".
        rtf.SelectionStart = 0
        rtf.Visible = False
        Do
          rtf.Text = rtf.Text.Replace(" " & vbLf, vbLf)
        Loop While rtf.Text.Contains(" " & vbLf)
        Do
          rtf.Text = rtf.Text.Replace(vbLf & vbLf, vbLf)
        Loop While rtf.Text.Contains(vbLf & vbLf)
        rtf.Visible = True
        Xk()

      Case "Kurzschriftausgabe"
        ' KonvNachBraille takes its input from BrailleString and leaves its result there.
        BrailleString = rtf.Text
        KonvNachBraille()
        rtf.Text = BrailleString
        rtf.Focus()
        Xk()

      Case DeutschUmlautC
        ' imapDeutscheUmlaute works on Prompt, so the text goes in and comes back through that
        ' field.
        Prompt = rtf.Text
        mails.imapDeutscheUmlaute()
        rtf.Text = Prompt
        Xk()

      Case DeutschUmlautäöüC
        äöü()

      Case "Druckersteuerbefehle zeigen   Alt+Plus"
        ZeigDSB()

      Case LöscheZeilenMitZahlenC
        ' Sets the digit mode and a non-empty placeholder so that the shared code at L1 passes its
        ' EingabeES check without asking for a word.
        LöschMitZahlenAktiv = True
        EingabeES = "Nur Platzhalter"

        GoTo L1

      Case LöscheZeilenMitC
        ' WortEingabe shows EingabeES as its caption and leaves the typed word in it; an empty
        ' answer skips the deletion.
        Prompt = ""
        EingabeES = " Lösche alle Zeilen "
        WortEingabe.ShowDialog()
L1:
        If EingabeES <> "" Then
          Dim Zähler As Integer = 0
          Dim EntfernteZeilen As Integer = 0
          Dim NurZahlenZeile As Integer = 0
          Prompt = ""
          Dim TxtArr() As Object
          Dim SrcText As String
          SrcText = rtf.Text
          ' Every kept line is appended with a line feed, so the result gains a trailing line feed
          ' even when the original text had none.
          TxtArr = SrcText.Split(vbLf)
          For i = 0 To TxtArr.Length - 1
            Zähler += 1
            ' Xk() is called after every 2500 lines, and then the counter restarts.
            If Zähler = 2500 Then
              Xk()
              Zähler = 0
            End If
            If LöschMitZahlenAktiv Then
              ' Character codes 48 to 57 are the digits 0 to 9, so a line containing any digit is
              ' removed: "Tel 5" goes, while "Tel" stays.
              For k As Integer = 48 To 57
                If TxtArr(i).ToString.Contains(Chr(k).ToString) Then
                  NurZahlenZeile += 1
                End If
              Next
              If NurZahlenZeile = 0 Then
                Prompt = Prompt & TxtArr(i).ToString & vbLf
              Else
                EntfernteZeilen += 1
              End If
              NurZahlenZeile = 0
            Else
              ' The match is a case-sensitive substring test, so with the word "ab" the line
              ' "xaby" is removed but "xABy" is kept.
              If Not TxtArr(i).ToString.Contains(EingabeES) Then
                Prompt = Prompt & TxtArr(i).ToString & vbLf
              Else
                EntfernteZeilen += 1
              End If
            End If
          Next
          ' The flag is reset here so that the next plain deletion by word uses the word match
          ' again.
          LöschMitZahlenAktiv = False
          rtf.Text = Prompt
          rtf.SelectionStart = 0
          rtf.Focus()
          Prompt = EntfernteZeilen.ToString & " Zeilen wurden entfernt."
          mld.ShowDialog()
        End If

      Case LöscheZeilenOhneC
        Prompt = ""
        EingabeES = " Lösche alle Zeilen "
        WortEingabe.ShowDialog()

        If EingabeES <> "" Then
          Dim Zähler As Integer = 0
          Dim EntfernteZeilen As Integer = 0
          Prompt = ""
          Dim TxtArr() As Object
          Dim SrcText As String
          SrcText = rtf.Text
          TxtArr = SrcText.Split(vbLf)
          For i = 0 To TxtArr.Length - 1
            Zähler += 1
            If Zähler = 2500 Then
              Xk()
              Zähler = 0
            End If
            ' This is the inverse of the previous case: only lines containing the word survive,
            ' with the same counting and trailing line feed.
            If TxtArr(i).ToString.Contains(EingabeES) Then
              Prompt = Prompt & TxtArr(i).ToString & vbLf
            Else
              EntfernteZeilen += 1
            End If
          Next
          rtf.Text = Prompt
          rtf.SelectionStart = 0
          rtf.Focus()
          Prompt = EntfernteZeilen.ToString & " Zeilen wurden entfernt."
          mld.ShowDialog()
        End If

      Case LöscheZeichenAmZeilenanfangC
        Prompt = ""
        EingabeES = "Zu löschende Zeichen"
        WortEingabe.ShowDialog()
        If EingabeES <> "" Then
          Dim NeuerText As String
          NeuerText = rtf.Text
          ' Prompt is set only when no line starts with the input, and that message is shown after
          ' the text has been written. The first line is never changed because the pattern needs a
          ' preceding line feed. The loop removes repeated prefixes, so "--" taken from "\n----x"
          ' gives "\nx".
          If Not NeuerText.Contains(vbLf & EingabeES) Then
            Prompt = "Suchwort nicht gefunden!"
          End If
          Do
            NeuerText = NeuerText.Replace(vbLf & EingabeES, vbLf)
          Loop While NeuerText.Contains(vbLf & EingabeES)
          rtf.SelectionStart = 0
          rtf.Text = NeuerText
          Xk()
          ' Prompt > "" compares strings and is true for any non-empty message.
          If Prompt > "" Then mld.ShowDialog()
        End If

      Case "Rückübersetzung von Kurzschrift"
        ' The converted text is taken from Prompt after the call.
        ZurückNachVollschrift(rtf.Text)
        rtf.SelectionStart = 0
        rtf.Text = Prompt
        rtf.Focus()


      Case "Textbaustein Direktaufruf   Umschalt+F2"
        FügeTbsDirektEin()

      Case Dateizufügen
        ' The caret is saved before the dialog so the file is inserted where the user was.
        Dim RtfB As Integer = rtf.SelectionStart
        DateiEinfügen.Close()
        DirektOrdner = ""
        Explorer = True
        JokerES = "*.*"
        ' MMailZufügen is true only while DateiEinfügen is open.
        MMailZufügen = True
        DateiEinfügen.ShowDialog()
        MMailZufügen = False
        DateiEinfügen.Close()
        Dateiliste.Clear() : Clipboard.Clear()
        If EDatei <> "" Then
          ' The chosen file EDatei is read with code page 1252. If the Unicode replacement
          ' character appears in the result, the file is read again as UTF-7.
          Dim s As String = File.ReadAllText(EDatei, System.Text.Encoding.GetEncoding(1252))
          If s.Contains("�") Then s = My.Computer.FileSystem.ReadAllText(EDatei, System.Text.Encoding.UTF7)
          GeheNichtÜberRtfGotfokus = True
          rtf.Text = rtf.Text.Insert(RtfB, s)
          Geändert = True
          Xk()
        End If
        rtf.SelectionStart = RtfB
        rtf.Focus()
        Form1.Visible = False

      Case DoppelLeerzeilenWeg
        DoppelleerzeilenEntfernen()

      Case DoppelZeilenWeg
        ' Only adjacent repeated lines are removed, so "a\na\nb\na" becomes "a\nb\na". Lines are
        ' rejoined with line feeds, with no trailing one added.
        tZ = rtf.Text.Split(vbLf)
        Dim PreviousLine As String = ""
        Prompt = ""
        For i As Integer = 0 To tZ.Length - 1
          If i = 0 OrElse PreviousLine <> tZ(i).ToString Then
            Prompt = Prompt + If(i = 0, "", vbLf) & tZ(i)
          End If
          PreviousLine = tZ(i)
        Next
        rtf.SelectionStart = 0
        rtf.Text = Prompt
        rtf.Focus()
        Xk()

      Case FokusZeileZentrierenC
        HoleFokusZeile(rtf.Text, rtf.SelectionStart)
        ' HoleFokusZeile leaves the focus line in Prompt. The padding is half the difference
        ' between zZ and the trimmed length, so with zZ 80 and a 20-character line it is (80-20)\2
        ' = 30 spaces; a negative result becomes 0. The old line is removed at the start of the
        ' current line by its untrimmed length, and the padded line is inserted in its place.
        Dim d As Integer = rtf.GetFirstCharIndexOfCurrentLine
        Dim b As Integer = Int((zZ - Prompt.Trim.Length) \ 2)
        If b < 1 Then
          b = 0
        End If
        FokusZeileEs = Space(b) & Prompt.Trim
        rtf.Text = rtf.Text.Remove(d, Prompt.Length)
        rtf.Text = rtf.Text.Insert(d, FokusZeileEs)
        rtf.SelectionStart = d
        Xk()

      Case GroßSchriftc
        rtf.Text = rtf.Text.ToUpper
        Xk()

      Case KleinSchriftc
        rtf.Text = rtf.Text.ToLower
        Xk()

      Case lzlzRaus
        ' Runs of spaces collapse to one. The loop is needed because four spaces become two after
        ' a single pass.
        rtf.SelectionStart = 0
        rtf.Visible = False
        Do
          rtf.Text = rtf.Text.Replace("  ", " ")
        Loop While rtf.Text.Contains("  ")
        rtf.Visible = True
        Xk()

      Case LeseModusC
        Dim AltTitel As String
        ' The title is swapped to Lesemodus while the dialog is open and restored afterwards.
        ' AccessibleName is restored only for titles shorter than 1000 characters.
        AltTitel = Me.Text
        Me.Text = "Lesemodus"
        Me.AccessibleName = Me.Text
        EingabeES = Me.rtf.Text
        Lesemodus.ShowDialog()
        Me.Text = AltTitel
        If AltTitel.Length < 1000 Then Me.AccessibleName = Me.Text

      Case Nummeriere
        LblMoment.Visible = True
        LblMoment.Focus()
        rtf.Visible = False
        ' Each line is prefixed with its 1-based number and two spaces, so "abc" on the third line
        ' becomes "3  abc". Every piece gets a number and a line feed, so a text ending in a line
        ' feed gains a numbered empty last line.
        tZ = rtf.Text.Split(vbLf)
        rtf.Text = ""
        For i As Integer = 0 To tZ.Length - 1
          tZ(i) = (i + 1).ToString & "  " &
                  tZ(i).ToString & vbLf
          rtf.Text += tZ(i).ToString
        Next
        rtf.Visible = True
        LblMoment.Visible = False
        rtf.Focus()
        Xk()
        Geändert = True


      Case chronSortC
        Dim LineNr As Integer = 0
        xW()
        LblMoment.Text = "Moment bitte"
        LblMoment.Visible = True
        Try
          Dim NrVor As Integer = 0
          KopfZeile = ""
          ' A text starting with Chr(7) has a header line, which is cut off before sorting and put
          ' first again afterwards.
          If rtf.Text.StartsWith(Chr(7)) Then
            KopfZeile = rtf.Text.Substring(0, rtf.Text.IndexOf(vbLf) + 1)
            rtf.Text = rtf.Text.Substring(rtf.Text.IndexOf(vbLf) + 1)
          End If
          tZ = rtf.Text.Split(vbLf)
          For LineNr = 0 To tZ.Length - 1
            If tZ(LineNr).ToString <> "" Then
              ' Each non-empty line must hold the day at characters 0-1, the month at 3-4 and the
              ' year at 6-9. The date becomes its OLE Automation day number and is prefixed to the
              ' line, so "01.02.2020 Termin" gets 43862. These numbers have five digits for dates
              ' from 1927 to 2173, so the prefixes have equal width, a text sort orders the lines
              ' by date, and Substring(5) strips the prefix again. Any line that fails parsing
              ' jumps to Catch.
              NrVor = CType(CType(tZ(LineNr).ToString.Substring(6, 4) & "," &
                      tZ(LineNr).ToString.Substring(3, 2) & "," &
                      tZ(LineNr).ToString.Substring(0, 2), DateTime).ToOADate, Integer)
              tZ(LineNr) = NrVor.ToString & tZ(LineNr).ToString
            End If
          Next
          rtf.Text = KopfZeile
          ' Empty lines sort first and are dropped on output.
          Array.Sort(tZ)
          For i As Integer = 0 To tZ.Length - 1
            If tZ(i).ToString <> "" Then
              rtf.Text += tZ(i).ToString.Substring(5) & vbLf
            End If
          Next
        Catch
          ' The header was cut off before parsing and goes back on top of the unsorted text.
          rtf.Text = KopfZeile & rtf.Text
          LblMoment.Visible = False
          Form1.TimerWartenBeep.Enabled = False
          Prompt = "Die Chronologische Sortierung ist nicht möglich." & vbNewLine &
                   "Das Problem liegt in Zeile " & LineNr.ToString & " und lautet:" & vbNewLine &
                   tZ(LineNr).ToString & "!"
          mld.ShowDialog()
        End Try
        Geändert = True
        LblMoment.Visible = False
        Form1.TimerWartenBeep.Enabled = False
        Xk()
        rtf.Focus()

      Case OrdneText
        tZ = rtf.Text.Split(vbLf)
        ' Lines are sorted as strings with the default comparer and rejoined, each followed by a
        ' line feed.
        Array.Sort(tZ)
        Prompt = ""
        For i As Integer = 0 To tZ.Length - 1
          Prompt = Prompt & tZ(i) & vbLf
        Next
        rtf.Text = Prompt
        rtf.Focus()
        Xk()
        Geändert = True

      Case "Addiere die Werte der Spalte...", SpalteLöschen
        Dim Modus As String = "Lösche"
        AddiereSpalte = False
        ' One list serves both adding and deleting a column: Modus prefixes each entry and
        ' AddiereSpalte records the mode. Column titles come from the first line split at double
        ' spaces, so "  Name  Ort" gives "Name" and "Ort". This case only fills and shows
        ' LstSpalteNr and the buttons, and rtf stays disabled meanwhile.
        If e.ClickedItem.ToString = "Addiere die Werte der Spalte..." Then
          Modus = "Nicht gewählt Addiere"
          AddiereSpalte = True
        End If
        tZ = rtf.Text.Split(vbLf)
        Dim KopfZeile As String = tZ(0).ToString.Replace("  ", Chr(7))
        If KopfZeile.StartsWith(Chr(7)) Then KopfZeile = KopfZeile.Substring(1)
        jZ = KopfZeile.Split(Chr(7))
        If jZ.Length = 1 Then
          Prompt = "Im vorliegenden Text gibt es keine Spalten!"
          mld.ShowDialog()
          Exit Sub
        End If
        rtf.Enabled = False
        LstSpalteNr.Items.Clear()
        For i As Integer = 0 To jZ.Length - 1
          LstSpalteNr.Items.Add(Modus & " Spalte " & jZ(i).ToString)
        Next
        CmdAbbruch.Visible = True
        CmdOKAY.Visible = True
        LstSpalteNr.SelectedIndex = 0
        LstSpalteNr.Visible = True
        LstSpalteNr.Focus()

      Case StandardexportC
        BitteNachExcel = False
L2:
        Dim Tx As String
        Tx = rtf.Text
        ' A text without double spaces is rejected. For Excel, existing semicolons are dropped and
        ' each double space becomes a semicolon.
        If Not rtf.Text.Contains("  ") Then
          Prompt = "Dies ist keine mit Easys erzeugte Exporttabelle!"
          mld.ShowDialog()
          Exit Sub
        End If
        If BitteNachExcel Then
          Tx = Tx.ToString.Replace(";", "")
          Tx = Tx.ToString.Replace("  ", ";")
          Prompt = "Konvertierung erledigt." & vbNewLine &
                   "Dateiname: " & TxtName & ".csv" & vbNewLine &
                   "Sie kann mit MS Excel sofort geöffnet werden."
        Else
          ' "a  b\n\nc  d\n" becomes "\"a\",\"b\"\n\"c\",\"d\"": blank lines and the last line feed
          ' hold no record.
          Do While Tx.Contains(vbLf & vbLf) : Tx = Tx.Replace(vbLf & vbLf, vbLf) : Loop
          Tx = Tx.Trim(CChar(vbLf))
          Tx = Tx.ToString.Replace("  ", """,""")
          Tx = Tx.ToString.Replace(vbLf, """" & vbLf & """")
          Tx = """" & Tx & """"
          Prompt = "Der Standardexport ist erledigt." & vbNewLine &
                   "Dateiname: " & TxtName & ".csv" & vbNewLine &
                   "Alle Felder sind in Anführungszeichen eingeschlossen." & vbNewLine &
                   "Die Felder sind durch ein Komma voneinander getrennt." & vbNewLine &
                   "Jeder DS steht auf einer eigenen Zeile."
        End If
        ' The result is written to TxtName with ".csv" added, and the file is overwritten because
        ' append is False.
        My.Computer.FileSystem.WriteAllText(TxtName & ".csv", Tx, False)
        mld.ShowDialog()

      Case NachExcelC
        BitteNachExcel = True
        ' Jumps back to L2 inside the standard-export case with the Excel flag set.
        GoTo L2

      Case TextLinksbündig
        rtf.SelectionStart = 0
        rtf.Visible = False
        Do
          ' The loop removes any number of leading spaces after each line feed, and TrimStart
          ' covers the first line, which has no line feed before it.
          rtf.Text = rtf.Text.Replace(vbLf & " ", vbLf)
        Loop While rtf.Text.Contains(vbLf & " ")
        rtf.Text = rtf.Text.TrimStart()
        rtf.Visible = True
        Geändert = True
        Xk()

      Case TabelleBlockweiseC, TabellenBlockMitFeldnameC
        Dim OhneFeldname As Boolean
        ' OhneFeldname is true for the TabellenBlockMitFeldnameC entry, which takes the L3 branch
        ' that prefixes each value with the matching header word.
        If e.ClickedItem.ToString = TabellenBlockMitFeldnameC Then
          OhneFeldname = True
        End If
        If rtf.Text.Contains("  ") Then
          tZ = rtf.Text.Split(vbLf)
          ' The header is split at single spaces after its double spaces are reduced, so header
          ' words themselves must contain no spaces.
          tZ(0) = tZ(0).ToString.Replace("  ", " ")
          Dim KopfZeile() As String = tZ(0).ToString.Split(" ")
          Dim TabelleNeu As String = ""
          For i As Integer = 1 To tZ.Length - 1
            If tZ(i).ToString.Trim <> "" Then
              ' When a line contains "  DSN", the field after its last double space is dropped.
              If tZ(i).ToString.Contains("  DSN") Then
                tZ(i) = tZ(i).ToString.Substring(0, tZ(i).ToString.LastIndexOf("  "))
              End If
              If OhneFeldname = False Then
                ' In this mode fields holding a single dot are removed. The Nächster loop then
                ' strips dot fields at the line's start and end, and each remaining double space
                ' becomes a line break.
                tZ(i) = tZ(i).ToString.Replace("  .  ", "  ")
              End If
Nächster:
              tZ(i) = tZ(i).ToString.Trim
              If OhneFeldname = True Then
                GoTo L3
              End If
              If tZ(i).ToString.StartsWith(".  ") Then
                tZ(i) = tZ(i).Substring(3)
                GoTo Nächster
              Else
                If tZ(i).ToString.EndsWith("  .") Then
                  tZ(i) = tZ(i).ToString.Remove(tZ(i).ToString.LastIndexOf("  "))
                  GoTo Nächster
                End If
              End If
              tZ(i) = tZ(i).ToString.Replace("  ", vbLf)
              GoTo L4
L3:
              Dim n As Integer = 0
              Dim s As String = ""
              Do While tZ(i).ToString.Contains("  ")
                ' The line is consumed field by field, pairing each field with the next header
                ' word, so "Anna  Bonn" with the header "Name Ort" gives "Name Anna\nOrt Bonn".
                s = s + KopfZeile(n).ToString & " " & tZ(i).ToString.Substring(0, tZ(i).ToString.IndexOf("  ")) & vbLf
                tZ(i) = tZ(i).ToString.Substring(tZ(i).ToString.IndexOf("  ")).Trim()
                n += 1
              Loop
              tZ(i) = s & KopfZeile(n).ToString & " " & tZ(i).ToString
L4:
              ' Each record becomes a block followed by an empty line, and a line reduced to a
              ' single dot is skipped.
              If tZ(i) <> "." Then TabelleNeu += tZ(i).ToString & vbLf & vbLf
            End If
          Next
          rtf.Text = TabelleNeu
          Geändert = True
          Xk()
        Else
          Prompt = "In der Tabelle fehlt das Trennzeichen mit den zwei Leerräumen"""
          mld.ShowDialog()
        End If

      Case TIEDZ
        EingabeES = "      Trennzeichen? "
        WortEingabe.ShowDialog()
        If EingabeES.Length <> 1 Then
          Prompt = uE & " Hier darf nur ein Zeichen angegeben werden!"
          mld.ShowDialog()
          Exit Sub
        End If
        ' The text is split at the one-character separator, and each piece is written as i.txt in
        ' the target folder, counting from 0 and overwriting existing files.
        jZ = rtf.Text.Split(EingabeES)
        If jZ.Length = 0 Then
          Prompt = "Das Trennzeichen ist im Text nicht vorhanden!"
          mld.ShowDialog()
          Exit Sub
        End If
        IgnorEnter = True
        EingabeES = "Zielordner angeben  "
        WortEingabe.ShowDialog()
        If My.Computer.FileSystem.DirectoryExists(EingabeES) Then
          xW()
          LblMoment.Text = "Moment bitte"
          LblMoment.AccessibleName = "Moment bitte"
          LblMoment.Visible = True
          LblMoment.Focus()
          If Not EingabeES.EndsWith("\") Then EingabeES = EingabeES & "\"
          For i As Integer = 0 To jZ.Length - 1
            My.Computer.FileSystem.WriteAllText(EingabeES & i.ToString & ".txt", jZ(i).ToString, False)
          Next
          Form1.TimerWartenBeep.Enabled = False
          LblMoment.Visible = False
          Prompt = "Der Text wurde in " & jZ.Length.ToString & " Einzeldateien zerlegt." & vbNewLine &
          "Die erste Datei hat den Namen 0.txt"
          mld.ShowDialog()
        Else
          Prompt = "Das Zielverzeichnis  existiert nicht!"
          mld.ShowDialog()
        End If

      Case VonBisLöschen
        SpalteLöschenIstAktiv = True
        ersetzZeichenkette.Close()
        ersetzZeichenkette.ShowDialog()
        If ersetzZeichenkette.DialogResult = DialogResult.OK Then
          ' Val turns the two inputs into 1-based inclusive positions, and a start of zero or an
          ' end before the start is rejected. After conversion to 0-based, a line longer than bis
          ' loses exactly that range, a shorter line that reaches von is cut from von on, and any
          ' other line stays. With 3 and 5, "abcdefg" becomes "abfg" and "abcd" becomes "ab".
          Dim von As Integer = Val(WortEins)
          Dim bis As Integer = Val(WortZwei)
          If von = 0 Or bis < von Then
            Prompt = uE & " Hier sind nur Zahlen erlaubt!"
            mld.ShowDialog()
            Exit Sub
          End If
          LblMoment.Visible = True
          If LblMoment.Text.Length < 1000 Then LblMoment.AccessibleName = LblMoment.Text
          LblMoment.Focus()
          von = von - 1
          bis = bis - 1
          Dim Länge As Integer = bis - von + 1
          rtf.Visible = False
          tZ = rtf.Text.Split(vbLf)
          rtf.Text = ""
          For i As Integer = 0 To tZ.Length - 1
            If tZ(i).ToString.Length > bis Then
              rtf.Text += tZ(i).ToString.Remove(von, Länge)
            Else
              If von < tZ(i).ToString.Length Then
                rtf.Text += tZ(i).ToString.Remove(von)
              Else
                rtf.Text += tZ(i).ToString
              End If
            End If
            ' Every line gets a line feed, so the text gains a trailing one.
            rtf.Text += vbLf
          Next
          rtf.Visible = True
          LblMoment.Visible = False
          rtf.Focus()
          Geändert = True
          Xk()
        End If

      Case WorteEinerSpalteLöschen
        ' This case only shows LstWorte and the two buttons, with the first entry selected.
        CmdAbbruch.Visible = True
        CmdOKAY.Visible = True
        LstWorte.SelectedIndex = 0
        LstWorte.Visible = True
        LstWorte.Focus()

      Case UniCodeC
        UniCodeEingabe()

      Case "Zurücknehmen   Strg+Z"
        Zurücknehmen()


    End Select

  End Sub

End Class
