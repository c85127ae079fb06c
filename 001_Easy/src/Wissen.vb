' Offers offline reference works in one Windows Forms window, which has a main list of
' dictionaries and directories, a record list and a text box for results. A choice from the main
' list, by click, Enter or shortcut key, goes through Verteile either to a search routine or to
' loading a record file into Vogel and lsvVögel. Each search asks for a term through the
' WortEingabe dialog via the shared EingabeES and codes special letters with AnsiNachStream. It
' then scans the .nsw file line by line, decodes the hits in Sid with StreamNachAnsi and shows
' them in Rtf. The shared fields Bereich and x remember the last search, so Escape, Ctrl+N and
' Ctrl+S can repeat it through Zurück.
Option Compare Binary
Option Explicit On
Option Infer Off
Partial Public Class Wissen

    ''' <summary>
    ''' Appended after the hit list of the German–English search in WBDESuchen; the Esperanto notice
    ''' below is appended only for SuchInAndererDatei numbers 9 and 10.
    ''' </summary>
    Private Const CopyrightHinweis As String = vbCrLf + "Copyrighthinweis: " + vbCrLf +
                                                     "Das alleinige Copyright (c) ist bei Herrn Max Mustermann der " + vbCrLf +
                                                     "Technischen Universität zu Chemnitz, der uns freundlicherweise" + vbCrLf +
                                                     "die Nutzung und Weiterverarbeitung der Wörterbücher gestattet hat."
    Private Const CopyrightEsperanto As String = vbCrLf + "Copyrighthinweis: " + vbCrLf +
                                                     "Die Wörterbücher wurden uns freundlicherweise von Herrn" + vbCrLf +
                                                     "Erik Beispiel zur Verfügung gestellt, wofür wir herzlich danken!" + vbCrLf
    ''' <summary>
    ''' Appended to the end of every result text built by SuchInAndererDatei and SuchinWB; its
    ''' leading line break separates it from the last entry or, with no hits, from the count line.
    ''' </summary>
    Private Const ede As String = vbCrLf + "Ende der gefundenen Einträge"
    Private Const GewusstWie As String = " FAQs zu Easys"
    ''' <summary>
    ''' Help label texts: HTextLst is shown when the form appears and HTextRtf when the result box
    ''' gets focus, both only while SprechblasenI is 1.
    ''' </summary>
    Private Const HTextLst As String = "Drücke die Pfeiltasten und dann Enter oder direkt den ersten Buchstaben"
    Private Const HTextRtf As String = "Strg+P=Drucken - Strg+N=neuen Begriff suchen - ESCAPE=zurück in Liste"
    ''' <summary>
    ''' Each menu text is both an entry added to LstNw in Nachschlagewerke_Load and a Case label in
    ''' Verteile, so changing a text here changes what Verteile matches; where a text starts with a
    ''' letter or digit and a space, that character is the shortcut handled in LstNw_KeyDown.
    ''' </summary>
    Private Const DLex As String = "Deutsches Lexikon"
    Private Const VStimmen As String = "M Vogelstimmenlexikon als Datenbank"
    Private Const DNachE As String = "E Deutsch nach Englisch"
    Private Const DNachF As String = "F Deutsch nach Französisch"
    Private Const DNachP As String = "P Deutsch nach Polnisch"
    Private Const DNachT As String = "T Deutsch nach Türkisch"
    Private Const DNachEsper As String = "R Deutsch nach Esperanto"
    Private Const ENachD As String = "1 Englisch nach Deutsch"
    Private Const FNachD As String = "2 Französisch nach Deutsch"
    Private Const PNachD As String = "3 Polnisch nach Deutsch"
    Private Const TNachD As String = "4 Türkisch nach Deutsch"
    Private Const EspeNachD As String = "5 Esperanto nach Deutsch"
    Private Const GInstitute As String = "Geldinstitute, BLZ) oder SWIFT"
    Private Const BLandZumOrt As String = "Bundesland zum Ort (BRD)"
    Private Const iTBegriffe As String = "I T - Begriffe leicht erklärt"
    Private Const LKürzelSuche As String = "Länderkürzel suchen"
    Private Const LKreisSucheUSA As String = "C Landkreissuche in den USA"
    ''' <summary>
    ''' Context menu captions; Cm_ItemClicked compares the clicked item's text with these, so the
    ''' texts added to Cm in Nachschlagewerke_Load must stay identical.
    ''' </summary>
    Private Const NBegriffC As String = "Neuen Begriff nachschlagen   Strg+N"
    Private Const VUndOrte As String = "Vorwahlen und Orte (BRD)"
    Private Const OUndPLZ As String = "Orte und ihre PLZ (BRD)"
    Private Const Austria As String = "Austria Orte und PLZ"
    Private Const Schweiz As String = "Schweiz Orte und PLZ"
    Private Const Wa As String = "Weltatlas"
    Private Const YEtymolLex As String = "Y Etymologisches Wörterbuch"
    Private Const zC As String = "Zurück   ESCAPE"
    Private AltNE As Integer = 0    ' Für das Englische Wörterbuch: "0" = unendschieden, "1" = Deutsch, "2" = Englisch.
    ''' <summary>
    ''' Count of hits collected by SuchInAndererDatei and SuchinWB, shown in the count line and in
    ''' the overflow notice.
    ''' </summary>
    Private Anzahl As Integer = 0
    ''' <summary>
    ''' Kind of the current result: 1 SuchInAndererDatei, 2 English dictionary, 3 SuchinWB, 4 bird
    ''' records from vl.nsw, 5 records from it.nsw or wa.nsw; Zurück and Ctrl+S branch on it.
    ''' </summary>
    Private Bereich As Integer = 0
    ''' <summary>
    ''' German and English halves of the dictionary; WBDELaden fills slot i of both from line i of
    ''' d.nsw and e.nsw, so one index pairs an entry with its translation.
    ''' </summary>
    Private ReadOnly DArray(0 To 155000) As String
    Private DatTmp As Integer = 0
    Private ReadOnly EArray(0 To 155000) As String
    Private Einlesen As Boolean
    Private Element As Long = 0
    Private GefundenerString As String = ""
    Private i As Long = 0
    Private iI As Long = 0
    Private LabelEingabe As String = ""
    ''' <summary>
    ''' Index of the selected record list item, kept by lsvVögel_SelectedIndexChanged for the Enter
    ''' handler and reset to 0 when a record file is loaded.
    ''' </summary>
    Private LsvVögelIndex As Integer = 0
    Private KeyAscii As Integer = 0
    ''' <summary>
    ''' Set by F3 so Textsuche reuses SuchImText instead of asking; Textsuche clears it again.
    ''' </summary>
    Private KommeVonF3 As Boolean
    ''' <summary>
    ''' Result text built by the searches; StreamNachAnsi decodes it in place, and Rtf_GotFocus
    ''' writes it to dwwsuchstrings.txt.
    ''' </summary>
    Private Sid As String = ""
    Private SuchImText As String = ""
    ''' <summary>
    ''' Set to 1 on a hit and to 2 when SuchInAndererDatei stops at the size limit; only the value 2
    ''' changes the output.
    ''' </summary>
    Private Suchen As Integer = 0
    ''' <summary>
    ''' Chooses which not-found message ZumNächstenAbschnittOderHochDrei shows; that method resets
    ''' it after each jump.
    ''' </summary>
    Private SuchHochDrei As Boolean
    Private tf As Long = 0
    Private Tmp As String = ""
    ''' <summary>
    ''' Raw records of the file loaded by Verteile; VTotal is the index of the last record, -1
    ''' before any load.
    ''' </summary>
    Private Vogel(0 To 1000) As String
    Private VogelKopf As String = ""
    Private VTotal As Integer = -1
    Private WBD As String = ""
    ''' <summary>
    ''' Number passed to the last SuchInAndererDatei or SuchinWB call, so Zurück can repeat that
    ''' same search; mdE and MED set it to 0.
    ''' </summary>
    Private x As Integer = 0
    Private Zeile As String = ""
    Private Zeile0 As String = ""

    ''' <summary>
    ''' Turns umlauts, ß and some accented letters into three-character backslash codes so the input
    ''' matches the coded text of the .nsw files, e.g. "Bär" becomes "B\01r". The result goes to the
    ''' shared EingabeES, not back through the ByVal parameter; StreamNachAnsi applies the same
    ''' table in reverse to Sid.
    ''' </summary>
    Private Sub AnsiNachStream(ByVal eWort As String)
        eWort = eWort.Replace("ä", "\01")
        eWort = eWort.Replace("ö", "\02")
        eWort = eWort.Replace("ü", "\03")
        eWort = eWort.Replace("Ä", "\04")
        eWort = eWort.Replace("Ö", "\05")
        eWort = eWort.Replace("Ü", "\06")
        eWort = eWort.Replace("ß", "\07")
        eWort = eWort.Replace("§", "\08")
        eWort = eWort.Replace("ç", "\09")
        eWort = eWort.Replace("à", "\20")
        eWort = eWort.Replace("À", "\21")
        eWort = eWort.Replace("é", "\22")
        eWort = eWort.Replace("è", "\23")
        eWort = eWort.Replace("ê", "\24")
        eWort = eWort.Replace("æ", "\30")
        eWort = eWort.Replace("ó", "\31")
        eWort = eWort.Replace("³", "\32")
        eWort = eWort.Replace("œ", "\33")
        eWort = eWort.Replace("¹", "\34")
        eWort = eWort.Replace("ñ", "\35")
        eWort = eWort.Replace("ú", "\36")
        EingabeES = eWort

    End Sub

    ''' <summary>
    ''' Prints the visible result in this order: the text is copied to DruckES and wrapped to 80
    ''' columns by FormatierAuf100, the print commands are swapped by TauscheEasysDruckbefehle, then
    ''' Form1.Druck runs.
    ''' </summary>
    Private Sub Ausdrucken()
        DruckES = Rtf.Text
        FormatierAuf100(DruckES, 80)
        TauscheEasysDruckbefehle()
        Form1.Druck()

    End Sub

    ''' <summary>
    ''' Closes the menu first, then acts on the caption text; both "new term" and "back" call
    ''' Zurück, which reopens the input for the current Bereich.
    ''' </summary>
    Private Sub Cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles Cm.ItemClicked
        Cm.Close()
        Dim ItemClicked As String = e.ClickedItem.ToString
        Select Case ItemClicked
            Case zC, NBegriffC
                Zurück()
                Return

            ' This caption is a literal that must match the one added in Nachschlagewerke_Load.
            Case "Drucken   Strg+P"
                Ausdrucken()

        End Select

    End Sub

    ''' <summary>
    ''' e.KeyData must equal the key with no modifier, so Shift+A is not caught here and the list
    ''' handles it itself; the listed letters and digits are those Verteile accepts as shortcuts.
    ''' </summary>
    Private Sub LstNw_KeyDown(sender As Object, e As KeyEventArgs) Handles LstNw.KeyDown
        Select Case e.KeyData
            Case Keys.A,
                 Keys.B,
                 Keys.C,
                 Keys.D,
                 Keys.E,
                 Keys.F,
                 Keys.G,
                 Keys.I,
                 Keys.L,
                 Keys.M,
                 Keys.O,
                 Keys.P,
                 Keys.R,
                 Keys.S,
                 Keys.T,
                 Keys.V,
                 Keys.W,
                 Keys.Y,
                 Keys.D1,
                 Keys.D2,
                 Keys.D3,
                 Keys.D4,
                 Keys.D5
                e.SuppressKeyPress = True
                ' Chr of the key code gives the upper-case letter or digit, e.g. Keys.D1 with code
                ' 49 gives "1", which Verteile maps to English to German; suppressing the key
                ' press stops the list's own letter jump.
                Verteile(Chr(e.KeyCode))

            Case Keys.Enter,
                 Keys.Space
                ' SelectedItem is the full menu text, which Verteile matches in the same Case as
                ' the shortcut character.
                Verteile(LstNw.SelectedItem)

            Case Keys.Control + Keys.Shift + Keys.H
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)

            Case Keys.Escape
                Me.Close()

        End Select

    End Sub

    Private Sub LstNw_MouseClick(sender As Object, e As MouseEventArgs) Handles LstNw.MouseClick
        Verteile(LstNw.SelectedItem)

    End Sub

    Private Sub LstNw_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles LstNw.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Enter
                ' Sets the shared IgnorEnter flag when Enter is about to reach the list, before
                ' KeyDown starts a search.
                IgnorEnter = True

        End Select

    End Sub

    ''' <summary>
    ''' Escape returns from the record list to the main list; Enter shows the first Vogel record
    ''' whose raw line starts with the selected item's text.
    ''' </summary>
    Private Sub lsvVögel_KeyDown(sender As Object, e As KeyEventArgs) Handles lsvVögel.KeyDown
        Select Case e.KeyData
            Case Keys.Escape
                lsvVögel.Visible = False
                LstNw.Visible = True
                LstNw.Focus()

            Case Keys.Enter
                For i As Integer = 0 To VTotal
                    If Vogel(i).StartsWith(lsvVögel.Items.Item(LsvVögelIndex).Text) Then
                        ' Bereich 5 records use Chr(7) as line separator and end in a Chr(6) mark;
                        ' everything from the last Chr(6) on is cut.
                        If Bereich = 5 Then
                            DruckES = Vogel(i).ToString.Replace(Chr(7), vbLf)
                            DruckES = DruckES.Substring(0, DruckES.LastIndexOf(Chr(6)))

                        Else
                            ' Bird records are laid out by the Chr(7)-separated header line:
                            ' header field iI+1 labels record field iI, and field 11 is replaced
                            ' by the hint on how to play the sound. Each of fields 0 to 16 loses
                            ' its last character and has Chr(8) turned into line breaks.
                            Dim s As Array = VogelKopf.Split(Chr(7))
                            s(11) = "drücke Strg+Umschalt+Enter zum Anhören"
                            Sid = Vogel(i).ToString
                            Dim ZeilenArray As Array = Sid.Split(Chr(7))
                            Sid = ""
                            For iI As Integer = 0 To 16
                                ZeilenArray(iI) = ZeilenArray(iI).ToString.Substring(0, ZeilenArray(iI).Length - 1)
                                ZeilenArray(iI) = ZeilenArray(iI).ToString.Replace(Chr(8), vbCrLf)
                                Sid += s(iI + 1).ToString + "  " + ZeilenArray(iI).ToString + vbCrLf

                            Next

                            ' The text that is displayed is then read from DruckES, as on the
                            ' Bereich 5 path.
                            FormatierAuf100(Sid, 80)
                        End If

                        lsvVögel.Visible = False
                        ' AccessibleName gets the text only when it is under 1000 characters; a
                        ' longer text leaves the previous name in place.
                        If DruckES.Length < 1000 Then
                            Rtf.AccessibleName = DruckES
                        End If
                        Rtf.Text = DruckES
                        Rtf.Visible = True
                        Rtf.SelectionStart = 0
                        Rtf.Focus()
                        Xk()
                        Exit For

                    End If

                Next

        End Select

    End Sub

    ''' <summary>
    ''' The event also fires when the selection is cleared; the count is then 0 and the last index
    ''' stays.
    ''' </summary>
    Private Sub lsvVögel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsvVögel.SelectedIndexChanged
        Dim lsv As ListView = DirectCast(sender, ListView)
        If lsv.SelectedIndices.Count > 0 Then
            LsvVögelIndex = lsv.SelectedIndices(0)
            lsvVögel.Items.Item(LsvVögelIndex).EnsureVisible()

        End If

    End Sub

    ''' <summary>
    ''' Starts the German to English search: loads both dictionary files anew, sets direction 1 and
    ''' runs WBDESuchen.
    ''' </summary>
    Private Sub mdE()
        ' This work has no number of its own; the x of a work used before (2) kept its result hidden.
        x = 0 : WBDELaden()
        LabelEingabe = "Deutsch Englisch    "
        AltNE = 1
        WBDESuchen()

    End Sub

    ''' <summary>
    ''' Same as mdE with direction 2, so matching runs on the English half.
    ''' </summary>
    Private Sub MED()
        x = 0 : WBDELaden()
        LabelEingabe = "Englisch Deutsch    "
        AltNE = 2
        WBDESuchen()

    End Sub

    Private Sub MSInfoDruck()
        Ausdrucken()

    End Sub

    Private Sub Nachschlagewerke_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any error in this handler jumps to L0, which reports a read-only medium and closes the
        ' form; the test write of wb.tmp into the Ppp folder comes first so that case is caught
        ' before anything is shown.
        On Error GoTo L0

        Using sWriter As New IO.StreamWriter(Ppp + "wb.tmp")
            sWriter.WriteLine("x")
            sWriter.Close()

        End Using

        ' Items are added only when the lists are empty, so loading the form again does not
        ' duplicate them; the order here is the order of the main list.
        If LstNw.Items.Count = 0 Then
            LstNw.Items.Add(DLex)
            LstNw.Items.Add(YEtymolLex)
            LstNw.Items.Add(iTBegriffe)
            LstNw.Items.Add(VStimmen)
            LstNw.Items.Add(Wa)
            LstNw.Items.Add(DNachE)
            LstNw.Items.Add(DNachF)
            LstNw.Items.Add(DNachP)
            LstNw.Items.Add(DNachT)
            LstNw.Items.Add(DNachEsper)
            LstNw.Items.Add(ENachD)
            LstNw.Items.Add(FNachD)
            LstNw.Items.Add(PNachD)
            LstNw.Items.Add(TNachD)
            LstNw.Items.Add(EspeNachD)
            LstNw.Items.Add(GInstitute)
            LstNw.Items.Add(BLandZumOrt)
            LstNw.Items.Add(LKürzelSuche)
            LstNw.Items.Add(LKreisSucheUSA)
            LstNw.Items.Add(VUndOrte)
            LstNw.Items.Add(OUndPLZ)
            LstNw.Items.Add(Austria)
            LstNw.Items.Add(Schweiz)

        End If

        If Cm.Items.Count = 0 Then
            Cm.Items.Add("Drucken   Strg+P")
            Cm.Items.Add(NBegriffC)
            Cm.Items.Add(zC)

        End If

        LstNw.SelectedIndex = 0
        LstNw.Focus()
        ' Return skips the error label on success.
        Return

L0:
        MsgBox("Das Nachschlagewerk kann von einem schreibgeschützten Datenträger" & vbCrLf & "nicht gestartet werden.")
        Me.Close()

    End Sub

    ''' <summary>
    ''' Each time the result box gets focus, the current Sid is written to dwwsuchstrings.txt,
    ''' replacing its content; FileClose with no argument closes every file opened with FileOpen.
    ''' </summary>
    Private Sub Rtf_GotFocus(sender As Object, e As EventArgs) Handles Rtf.GotFocus
        If SprechblasenI = 1 Then
            lblHilfe.Text = HTextRtf

        End If

        Try
            Dim g As Integer = FreeFile()
            FileOpen(g, Ppp + "dwwsuchstrings.txt", OpenMode.Output)
            Print(g, CObj(Sid))
            FileClose()
        Catch
            xf()
            MessageBox.Show("Das Schreiben der Datei dwwsuchstrings.txt" + IstNichtMöglich, "Information")
        End Try

    End Sub

    ''' <summary>
    ''' Ctrl+N and Escape reopen the input for the current Bereich through Zurück; Ctrl+S does the
    ''' same for Bereich 1 to 4 but does nothing for Bereich 5.
    ''' </summary>
    Private Sub Rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles Rtf.KeyDown
        Select Case e.KeyData
            Case Keys.Control + Keys.F
                Textsuche()

            Case Keys.F3
                KommeVonF3 = True
                Textsuche()

            Case Keys.Control + Keys.F11
                e.SuppressKeyPress = True
                Form1.AufnahmeStart()

            Case Keys.Control + Keys.F12
                e.SuppressKeyPress = True
                Form1.AufnahmeEnde()

            Case Keys.Shift + Keys.F10, Keys.Apps
                e.SuppressKeyPress = True
                Cm.Show()
                Cm.Focus()

            Case Keys.Tab
                e.SuppressKeyPress = True
                SuchHochDrei = True
                ZumNächstenAbschnittOderHochDrei("³")

            Case Keys.F4
                SuchHochDrei = False
                ZumNächstenAbschnittOderHochDrei(vbLf + "##")


            Case Keys.F5
                notizen.ShowDialog()
                Rtf.Visible = True
                Rtf.Focus()

            Case Keys.Control + Keys.N
                Zurück()

            Case Keys.Control + Keys.P
                Ausdrucken()
                Rtf.Visible = True
                Rtf.Focus()

            Case Keys.Control + Keys.S
                Select Case Bereich

                    Case 1
                        SuchInAndererDatei(x)

                    Case 2
                        WBDESuchen()

                    Case 3
                        SuchinWB(x)

                    Case 4
                        Rtf.Visible = False
                        lsvVögel.Visible = True
                        lsvVögel.Focus()

                End Select

            Case Keys.Control + Keys.T
                Termin.ShowDialog()
                Rtf.Visible = True
                Rtf.Focus()

            ' In the bird records the word around the first ".mp3" in the text is taken and the
            ' bird folder is put in front; elsewhere the word at the caret is taken. FokusWort is
            ' read after HolFokuswort.
            Case Keys.Control + Keys.Shift + Keys.Enter
                If Bereich = 4 Then
                    GeöffneteDatei = PPPvogelVerz + "irgendwas"
                    Dim i As Integer = Rtf.Text.IndexOf(".mp3")
                    If i <> -1 Then
                        HolFokuswort(Rtf.Text, i)
                        FokusWort = PPPvogelVerz + FokusWort

                    Else
                        Prompt = "Kein Hörbeispiel verfügbar!"
                        mld.ShowDialog()
                        LstNw.Visible = False
                        Rtf.Visible = True
                        Rtf.Focus()
                        Return

                    End If

                Else
                    HolFokuswort(Rtf.Text, Rtf.SelectionStart)

                End If

                ' A word starting with ³ is a link to another record: the mark is dropped and the
                ' first Vogel record starting with the rest is shown in the Bereich 5 layout; only
                ' when none matches does the word go to Gießkanne.
                If FokusWort.StartsWith("³") Then
                    FokusWort = FokusWort.Substring(1)
                    For i As Integer = 0 To VTotal
                        If Vogel(i).StartsWith(FokusWort) Then
                            DruckES = Vogel(i).ToString.Replace(Chr(7), vbLf)
                            DruckES = DruckES.Substring(0, DruckES.LastIndexOf(Chr(6)))
                            If DruckES.Length < 1000 Then
                                Rtf.AccessibleName = DruckES
                            End If
                            Rtf.Text = DruckES
                            Rtf.SelectionStart = 0
                            Rtf.Focus()
                            Xk()
                            Exit Sub
                        End If
                    Next
                End If
                Gießkanne(FokusWort)
                LstNw.Visible = False
                Rtf.Visible = True
                Rtf.Focus()

            Case Keys.Escape
                Zurück()

        End Select

    End Sub

    ''' <summary>
    ''' Reverses AnsiNachStream on Sid after a search, so hits appear with the real letters.
    ''' </summary>
    Private Sub StreamNachAnsi()
        Sid = Replace(Sid, "\01", "ä")
        Sid = Replace(Sid, "\02", "ö")
        Sid = Replace(Sid, "\03", "ü")
        Sid = Replace(Sid, "\04", "Ä")
        Sid = Replace(Sid, "\05", "Ö")
        Sid = Replace(Sid, "\06", "Ü")
        Sid = Replace(Sid, "\07", "ß")
        Sid = Replace(Sid, "\08", "§")
        Sid = Replace(Sid, "\09", "ç")
        Sid = Replace(Sid, "\20", "à")
        Sid = Replace(Sid, "\21", "À")
        Sid = Replace(Sid, "\22", "é")
        Sid = Replace(Sid, "\23", "è")
        Sid = Replace(Sid, "\24", "ê")
        Sid = Replace(Sid, "\30", "æ")
        Sid = Replace(Sid, "\31", "ó")
        Sid = Replace(Sid, "\32", "³")
        Sid = Replace(Sid, "\33", "œ")
        Sid = Replace(Sid, "\34", "¹")
        Sid = Replace(Sid, "\35", "ñ")
        Sid = Replace(Sid, "\36", "ú")

    End Sub

    ''' <summary>
    ''' Searches one of the line-based .nsw files: SdNr 1 to 11 picks the file and prompt, the input
    ''' is coded and lowered, and every matching line is collected into Sid, followed by a blank
    ''' line. The result is shown through FormatierAuf100 and DruckES.
    ''' </summary>
    Private Sub SuchInAndererDatei(ByVal SdNr As Object)
        Bereich = 1
        Sid = ""
        Select Case SdNr
            Case 1
                Tmp = "lx"
                LabelEingabe = "Deutsches Lexikon   "

            Case 2
                Tmp = "lk"
                LabelEingabe = "Länderkürzel suchen "

            Case 3
                Tmp = "vo"
                LabelEingabe = "Vorwahl zum BRD Ort "

            Case 4
                Tmp = "op"
                LabelEingabe = "Deutscher Ort > PLZ "

            Case 5
                Tmp = "bo"
                LabelEingabe = "Bundesland BRD Ort  "

            Case 6
                Tmp = "lu"
                LabelEingabe = "Landkreissuche USA  "

            Case 7
                Tmp = "öp"
                LabelEingabe = "Österreich Ort PLZ  "

            Case 8
                Tmp = "sp"
                LabelEingabe = "Schweiz Ort und PLZ "

            Case 9
                Tmp = "dä"
                LabelEingabe = "Deutsch > Esperanto "

            Case 10
                Tmp = "äd"
                LabelEingabe = "Esperanto > Deutsch "

            Case 11
                Tmp = "gi"
                LabelEingabe = "Geldinst. BLZ SWIFT "

        End Select
        ' x keeps the number so Zurück and Ctrl+S can rerun this search.
        x = CInt(SdNr)
        LstNw.Visible = False
        WBD = Ppp + Tmp + ".nsw"
        EingabeES = LabelEingabe
        WortEingabe.ShowDialog()
        ' An empty input returns to the main list without searching; the input is not trimmed, so
        ' a leading space survives and limits matches to word starts.
        If EingabeES = "" Then
            Me.DialogResult() = System.Windows.Forms.DialogResult.OK
            LstNw.Visible = True
            LstNw.Focus()
            Exit Sub

        End If

        AnsiNachStream(EingabeES)
        EingabeES = EingabeES.ToLower
        Anzahl = 0
        GefundenerString = ""
        Suchen = 0
        tf = 0
        Dim idx As Integer = 0
        Using sr As New System.IO.StreamReader(WBD)
            Do
                Do
                    Zeile = sr.ReadLine
                    ' PLZ lines get a trailing space, so an input ending in a space can also match
                    ' at the line end.
                    If SdNr = 4 And Zeile <> "" Then
                        Zeile += " "

                    End If

                    ' A space is put before the lowered line so an input starting with a space
                    ' matches at the line start as well as after any space. Example: line
                    ' "Haus;domo", input " haus": InStr(" haus;domo", " haus") = 1.
                    iI = InStr(" " + LCase(Zeile), EingabeES)
                    ' For the Esperanto files an input with a leading space only counts at
                    ' position 1, the line start; a later hit makes the inner loop read the next
                    ' line at once.
                    If SdNr = 9 Or SdNr = 10 Then
                        If iI > 1 And EingabeES.StartsWith(" ") Then
                            Continue Do

                        End If

                    End If

                    Exit Do

                Loop
                ' tf is the 1-based position of the first = in the line, 0 if there is none.
                tf = InStr(Zeile, "=")
                If iI > 0 Then
                    If GefundenerString = "" Then
                        GefundenerString = Zeile
                    End If
                    ' When a line would push Sid past 64000 characters the scan stops, and Suchen
                    ' 2 replaces the text with a notice below; Anzahl then holds the count so far.
                    If Len(Sid) + Len(Zeile) > 64000 Then
                        Suchen = 2
                        Exit Do

                    End If

                    ' The lexicon counts a hit only when it lies before the =, in the headword.
                    ' Example: line "Apfel=Frucht": input "apfel" gives iI 2 < tf 6 and is kept;
                    ' "frucht" gives iI 8 and the line is dropped; a line without = has tf 0 and
                    ' is always dropped.
                    If SdNr = 1 Then
                        If iI < tf Then
                            Suchen = 1

                        Else
                            Zeile = ""

                        End If

                    End If

                    If Zeile <> "" Then
                        Anzahl += 1
                        If SdNr = 6 Then
                            ' Remove(76) keeps only the first 76 characters of the line.
                            Zeile = Zeile.Remove(76)
                        End If
                        If SdNr = 11 Then
                            ' The character at index 8 becomes a space: "ABCDEFGH;rest" gives
                            ' "ABCDEFGH rest".
                            Zeile = Zeile.Remove(8) + " " + Zeile.Remove(0, 9)
                        End If
                        Sid += Zeile & vbCrLf & vbCrLf


                    End If

                    If SdNr > 1 Then
                        Suchen = 1

                    End If

                End If

            Loop Until Zeile Is Nothing
            sr.Close()

        End Using

        If Suchen = 2 Then
            Sid = "Es wurden zu viele Einträge gefunden." + vbCrLf +
                  "Der Suchlauf wurde daher abgebrochen." + vbCrLf +
                  "Bisher wurden schon" & CStr(Anzahl) &
                  " Zeilen gefunden," + vbCrLf +
                  "die nicht dargestellt werden können." + vbCrLf +
                  "Bitte wähle ein anderes Filterkriterium."

        End If

        StreamNachAnsi()
        ' The count line goes in front after decoding; for Esperanto each ; becomes "= " so word
        ' and translation read as a pair.
        Sid = "Anzahl gefundener Einträge " + Anzahl.ToString + vbCrLf + Sid
        If SdNr = 9 Or SdNr = 10 Then
            Sid = Replace(Sid, ";", "= ")
            Sid += CopyrightEsperanto
        End If
        Sid += ede
        FormatierAuf100(Sid, 80)
        ' The text shown is DruckES as it stands after FormatierAuf100 on Sid.
        If DruckES.Length < 1000 Then
            Rtf.AccessibleName = DruckES
        End If
        Rtf.Text = DruckES
        Rtf.Visible = True
        Rtf.SelectionStart = 0
        Rtf.Focus()
        If Anzahl <> 0 Then
            Xk()
        Else
            xf()

        End If

    End Sub

    ''' <summary>
    ''' Searches a block-structured dictionary: a matching line starts an entry, and the lines after
    ''' it are copied up to the next empty line. WBNr 1 to 3 only match at the line start, 4 to 9
    ''' anywhere in the line; matching ignores case because input and line are both lowered.
    ''' </summary>
    Private Sub SuchinWB(ByVal WBNr As Object)
        Dim FindNr As Integer = 0
        Bereich = 3
        Tmp = ""
        x = CInt(WBNr)
        Select Case WBNr

            Case 1
                WBD = "df"
                LabelEingabe = "Deutsch Französisch "

            Case 2
                WBD = "dp"
                LabelEingabe = "Deutsch Polnisch    "

            Case 3
                WBD = "dt"
                LabelEingabe = "Deutsch Türkisch    "

            Case 4
                WBD = "fd"
                LabelEingabe = "Französisch Deutsch "
                FindNr = 1

            Case 5
                WBD = "pd"
                LabelEingabe = "Polnisch Deutsch    "
                FindNr = 1

            Case 6
                WBD = "td"
                LabelEingabe = "Türkisch Deutsch    "
                FindNr = 1

            Case 7
                WBD = "ew"
                LabelEingabe = "Etymol. Wörterbuch  "
                FindNr = 1

            Case 8
                WBD = "äd"
                LabelEingabe = "Esperanto Deutsch   "
                FindNr = 1

            Case 9
                WBD = "dä"
                LabelEingabe = "Deutsch Esperanto    "
                FindNr = 1

        End Select
        ' WBD becomes the full path: Ppp, the two-letter code, then ".nsw".
        WBD = Ppp + WBD + ".nsw"
        LstNw.Visible = False
        EingabeES = LabelEingabe
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        ' Empty or all-blank input compares equal to Nothing and returns to the main list.
        If EingabeES.Trim = Nothing Then
            Me.DialogResult() = System.Windows.Forms.DialogResult.OK
            LstNw.Visible = True
            LstNw.Focus()
            Exit Sub

        End If

        AnsiNachStream(EingabeES)
        Anzahl = 0
        EingabeES = EingabeES.ToLower
        Einlesen = False
        i = EingabeES.Length
        Sid = ""
        tf = 0
        Zeile0 = ""
        Using sr As New System.IO.StreamReader(WBD)
            Do
                Zeile = sr.ReadLine
                ' Each line is first appended while an entry is being read in, and an empty line
                ' ends the entry; the same line is then tested as a new hit.
                If Einlesen Then
                    If Zeile <> "" Then
                        Sid += Zeile & vbCrLf

                    Else
                        Einlesen = False

                    End If

                End If

                tf = InStr(LCase(Zeile), EingabeES)
                ' The empty Then branch marks a hit, and control falls through to append it. At
                ' the end of the file Zeile is Nothing, LCase gives an empty string, tf is 0, and
                ' Continue Do reaches the Until test that ends the loop.
                If tf = 1 And WBNr < 7 Then

                ElseIf tf > 0 Then
                    If WBNr > 3 Then

                    Else
                        Continue Do

                    End If

                Else
                    Continue Do

                End If

                Sid += vbCrLf + Zeile + vbCrLf
                Anzahl += 1
                Einlesen = True

            Loop Until Zeile Is Nothing
            sr.Close()

        End Using

        StreamNachAnsi()
        Tmp = "Anzahl gefundener Einträge " & CStr(Anzahl)
        ' The count line is replaced only when exactly 50 entries were found.
        If Anzahl = 50 Then
            Tmp = "Zu viele Treffer. Die ersten 50 werden gezeigt!"
        End If
        ' With no hits Sid is only the count line and ede, whose leading line break separates
        ' them.
        Sid = Tmp & Sid + ede
        If Sid.Length < 1000 Then
            Rtf.AccessibleName = Sid
        End If
        Rtf.Text = Sid
        Rtf.Visible = True
        Rtf.SelectionStart = 0
        Rtf.Focus()
        If Anzahl <> 0 Then
            If Jaws = False Then
                Xk()

            End If

        Else
            xf()

        End If

    End Sub

    ''' <summary>
    ''' Finds the next occurrence of a term in the result text, ignoring case, and selects it.
    ''' Ctrl+F asks for the term and F3 reuses the last one; the box is hidden while the dialog is
    ''' open and shown again at the end.
    ''' </summary>
    Private Sub Textsuche()
        If Rtf.Visible Then
            Rtf.Visible = False
            LabelEingabe = "        Suche nach: "
            If KommeVonF3 = False Then
                EingabeES = LabelEingabe
                WortEingabe.ShowDialog()

            Else
                EingabeES = SuchImText

            End If

            KommeVonF3 = False
            SuchImText = EingabeES
            ' InStr is 1-based and starts at SelectionStart plus the term length, so after a hit
            ' at 0-based s the search resumes at 0-based s+len-1 and skips that hit. Example: "ab"
            ' selected at 5; the next search starts at 1-based 7, which is 0-based 6.
            Dim i As Integer = InStr(Rtf.SelectionStart + Len(SuchImText), LCase(Rtf.Text), LCase(SuchImText))
            If i > 0 Then
                Rtf.SelectionStart = i - 1
                Rtf.SelectionLength = Len(SuchImText)

            Else
                xf()

            End If

            Rtf.Visible = True
            Rtf.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Maps a full menu text or its shortcut character to an action: most cases start a search at
    ''' once, while I, M and W load a record file into Vogel and fill lsvVögel instead.
    ''' </summary>
    Private Sub Verteile(eZ As String)
        Dim d As String = ""
        Select Case eZ
            Case iTBegriffe, "I"
                Bereich = 5
                d = "it.nsw"

            Case VStimmen, "M"
                Bereich = 4
                d = "vl.nsw"

            Case Wa, "W"
                Bereich = 5
                d = "wa.nsw"

            Case DLex, "D"
                SuchInAndererDatei(1)

            Case GInstitute, "G"
                SuchInAndererDatei(11)

            Case YEtymolLex, "Y"
                SuchinWB(7)

            Case DNachE, "E"
                mdE()

            Case DNachF, "F"
                SuchinWB(1)

            Case DNachP, "P"
                SuchinWB(2)

            Case DNachT, "T"
                SuchinWB(3)

            Case DNachEsper, "R"
                SuchInAndererDatei(9)

            Case ENachD, "1"
                MED()

            Case FNachD, "2"
                SuchinWB(4)

            Case PNachD, "3"
                SuchinWB(5)

            Case TNachD, "4"
                SuchinWB(6)

            Case EspeNachD, "5"
                SuchInAndererDatei(10)

            Case BLandZumOrt, "B"
                SuchInAndererDatei(5)

            Case LKürzelSuche, "L"
                SuchInAndererDatei(2)

            Case LKreisSucheUSA, "C"
                SuchInAndererDatei(6)

            Case VUndOrte, "V"
                SuchInAndererDatei(3)

            Case OUndPLZ, "O"
                SuchInAndererDatei(4)

            Case Austria, "A"
                SuchInAndererDatei(7)

            Case Schweiz, "S"
                SuchInAndererDatei(8)

        End Select
        ' Record file layout: one header line, which holds the labels for bird records, two
        ' skipped lines, then one record per line. The list item is the record text up to the
        ' first Chr(8) for birds or the first Chr(7) otherwise.
        If d <> "" Then
            lsvVögel.Clear()
            LsvVögelIndex = 0
            ' ReDim drops the old records; at most 1001 records fit.
            ReDim Vogel(1000)
            Using sr As New IO.StreamReader(Ppp + d)
                VogelKopf = sr.ReadLine
                Tmp = sr.ReadLine
                Tmp = sr.ReadLine
                VTotal = -1
                Do
                    VTotal += 1
                    Vogel(VTotal) = sr.ReadLine
                    ' Comparing with Nothing is true for an empty line as well as at the end of
                    ' the file, so an empty line ends the list. VTotal then points at that slot
                    ' and is lowered by one to the last record: three records leave VTotal at 3,
                    ' then 2.
                    If Vogel(VTotal) = Nothing Then
                        Exit Do

                    End If
                    If Bereich = 4 Then
                        lsvVögel.Items.Add(Vogel(VTotal).ToString.Substring(0, Vogel(VTotal).IndexOf(Chr(8))))

                    Else
                        lsvVögel.Items.Add(Vogel(VTotal).ToString.Substring(0, Vogel(VTotal).IndexOf(Chr(7))))

                    End If

                Loop
                sr.Close()
                VTotal -= 1

            End Using

            LstNw.Visible = False
            lsvVögel.Visible = True
            lsvVögel.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Reads d.nsw and e.nsw in step, line i of each into slot i; the loop ends once i passes
    ''' 155000. Past the end of a file ReadLine gives Nothing, which InStr in WBDESuchen treats as
    ''' no hit.
    ''' </summary>
    Private Sub WBDELaden()
        i = 0
        Using DStream As New System.IO.StreamReader(Ppp + "d.nsw")
            Using EStream As New System.IO.StreamReader(Ppp + "e.nsw")
                Do
                    DArray(i) = DStream.ReadLine
                    EArray(i) = EStream.ReadLine
                    i += 1
                    If i > 155000 Then
                        Exit Do

                    End If

                Loop Until DStream Is Nothing
                EStream.Close()

            End Using

            DStream.Close()

        End Using

    End Sub

    ''' <summary>
    ''' Scans all 155001 slots of the chosen half, DArray for AltNE 1 and EArray otherwise, for the
    ''' coded input with case-sensitive matching under Option Compare Binary. Each hit is listed
    ''' with its partner as "hit = translation".
    ''' </summary>
    Private Sub WBDESuchen()
        Bereich = 2
        LstNw.Visible = False
        EingabeES = LabelEingabe
        WortEingabe.ShowDialog()
        If EingabeES.Trim = Nothing Then
            LstNw.Visible = True
            LstNw.Focus()
            Exit Sub

        End If

        AnsiNachStream(EingabeES)
        Dim e As Long = 0
        Sid = ""
        ' A leading space switches to prefix matching: the space is dropped and e is set to 1. And
        ' binds tighter than Or below, so a hit needs tf > 0 without the space, or tf = 1 with it:
        ' " cat" matches "cat food" but not "bobcat".
        If Asc(EingabeES) = 32 Then
            EingabeES = EingabeES.Remove(0, 1)
            e = 1

        End If

        Element = 0
        i = 0
        Do
            If AltNE = 1 Then
                tf = InStr(DArray(i), EingabeES)

            Else
                tf = InStr(EArray(i), EingabeES)

            End If

            If tf > 0 And e = 0 Or tf = 1 And e = 1 Then
                If AltNE = 1 Then
                    Sid += DArray(i) & " = " + EArray(i) & vbCrLf & vbCrLf

                Else
                    Sid += EArray(i) & " = " + DArray(i) & vbCrLf & vbCrLf

                End If

                Element += 1

            End If

            ' On the 2001st hit the search is abandoned and the main list returns, with nothing
            ' shown.
            If Element > 2000 Then
                MsgBox("Mehr als 2000 Treffer im WB!")
                LstNw.Visible = True
                LstNw.Focus()
                Exit Sub

            End If

            i += 1

        Loop Until i > 155000
        StreamNachAnsi()
        ' Display happens only when x is not 2; mdE and MED set x to 0 before calling.
        If x <> 2 Then
            Sid = "Anzahl gefundener Einträge " & CStr(Element) + vbCrLf + Sid + CopyrightHinweis
            If Sid.Length < 1000 Then
                Rtf.AccessibleName = Sid
            End If
            Rtf.Text = Sid.ToString
            Rtf.Visible = True
            Rtf.SelectionStart = 0
            Rtf.Focus()
            If Element > 0 Then
                If FehlertonI = 1 Then
                    Form1.Snd("Kontrollton.wav")

                End If

            Else
                xf()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Each showing resets the main list to its first entry and focuses it; the title includes
    ''' ProgId.
    ''' </summary>
    Private Sub Wissen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Text = "Wissensbasis ohne Internet  Easys " & ProgId.ToString
        If SprechblasenI = 1 Then
            lblHilfe.Text = HTextLst
            lblHilfe.Visible = True

        End If

        LstNw.Visible = True
        LstNw.SelectedIndex = 0
        LstNw.Focus()

    End Sub

    ''' <summary>
    ''' Repeats the last kind of search, reopening its input dialog with the same file number x; for
    ''' the record lists it returns to lsvVögel.
    ''' </summary>
    Private Sub Zurück()
        Select Case Bereich
            Case 1
                SuchInAndererDatei(x)

            Case 2
                WBDESuchen()

            Case 3
                SuchinWB(x)

            Case 4, 5
                Rtf.Visible = False
                lsvVögel.Visible = True
                lsvVögel.Focus()

        End Select

    End Sub

    ''' <summary>
    ''' Moves the caret past the next occurrence of sZeichen after the caret, wrapping to the start
    ''' once when none follows. The caret lands one past the marker's first character. Example: text
    ''' "ab³cd³", caret 0: p 2, caret 3; from 3 the rest "cd³" gives p 2, caret 6; from 6 nothing
    ''' follows, so the offset becomes 0 and the caret returns to 3.
    ''' </summary>
    Private Sub ZumNächstenAbschnittOderHochDrei(sZeichen As String)
        OffsetimDS = Rtf.SelectionStart
Nochmal:
        Dim p As Integer = Rtf.Text.Substring(CInt(OffsetimDS)).IndexOf(sZeichen)
        If p <> -1 Then
            Rtf.SelectionStart = CInt(OffsetimDS + p + 1)
            Xk()
            ' The first-field sound plays when p equals the absolute index of the first marker, as
            ' after the wrap in the example, when the offset is 0.
            If ErstesElementI = 1 Then
                If p = Rtf.Text.IndexOf(sZeichen) Then
                    Form1.Snd("erstesdatenfeld.wav")

                End If

            End If

        Else
            ' The wrap happens only if the marker exists somewhere in the text, so GoTo Nochmal
            ' runs at most once per call.
            If Rtf.Text.Contains(sZeichen) Then
                OffsetimDS = 0
                GoTo Nochmal

            End If

            ' With no marker at all, the message names "##" or, for Tab, the ³ mark.
            Prompt = "Das Texttrennzeichen """ + "##" + """ ist nicht vorhanden!"
            If SuchHochDrei Then
                Prompt = "Das Lexikonzeichen ³ existiert nicht!"
            End If
            mld.ShowDialog()

        End If

        SuchHochDrei = False

    End Sub

End Class
