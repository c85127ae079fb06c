' Builds and shows filtered tables of the records in Db, searches the records forward for a word,
' keeps a status line current on a timer and writes the whole record store back to disk, all
' inside the db form. Each record is a string whose fields are split at ChrW(7), with ChrW(8)
' marking an extra part inside a field, and Total bounds the record indices scanned.
' TabelleZusammenstellen fills LsvTab and appends a header row marked by a leading space and
' ChrW(7), which TabelleInString and TSpaltenAngleichenSub strip from the first row. Linie is
' refreshed by Timer1Status_Tick and saved into MerkDirBildschirmIndex before the table and search
' dialogs open. R, Feld and Abfeld are shared by the search, the status line and the save, so a
' search that finds nothing puts them back.
Option Compare Binary
Option Explicit On
#Region "importes"
Imports System.Drawing.Printing
Imports System.Threading
Imports System.IO
Imports System.ComponentModel
Imports CommonMark
Imports S22.Imap
Imports Ionic.Zip
Imports OpenPop.Mime
Imports OpenPop.Mime.Header
#End Region
Partial Public Class db
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Sonstiges"
    ''' <summary>
    ''' Either repairs the table form line and closes the form, or lets the user pick columns in
    ''' Reportlisten and fills LsvTab with the matching records. Rows are produced by
    ''' TabellenZeileZusammenstellen. If nothing matches, the table stays hidden and focus returns
    ''' to RDS.
    ''' </summary>
    Private Sub TabelleZusammenstellen()
        If DbIstKaputt Then
            ' The line ends in a tab, so the split below yields the form part plus one empty
            ' element. For example, with parts "A" and "B" it gives "A" ChrW(8) "B" ChrW(8) and
            ' then "".
            ssFZeile = StdTabFormularC & ChrW(8) & fName(1).ToString & ChrW(8) & vbTab
            SsF = ssFZeile.ToString.Split(CChar(vbTab))
            SsfZeileES = ssFZeile
            If FehlertonI = 1 Then Form1.Snd("janein.wav")
            Prompt = "Die Tabellenformulare sind beschädigt." & vbCrLf & "Sie werden nun repariert und die Datenbank wird geschlossen!"
            mld.ShowDialog()
            Close()
        Else
            MerkDirBildschirmIndex = Linie
            Reportlisten.ShowDialog()
            If Reportlisten.DialogResult = DialogResult.Abort Then
                Timer1Status.Enabled = True ' Damit keine Sichtungsmeldung im Textmodul aufgerufen wird
                Exit Sub
            End If
            ' The chosen columns arrive separated by ChrW(8). In the header they become two spaces
            ' each, which TSpaltenAngleichenSub later turns back into ChrW(7) column breaks.
            SsF = SsfListe.ToString.Split(ChrW(8))
            TabellenKopf = " " & ChrW(7) & SsfListe.ToString.Replace(ChrW(8), "  ") & "DSN"
            LsvTab.Items.Clear()
            ' The row index of an earlier, longer table would point past the new one's last row.
            LsvTabellenIndex = 0
            ' The info log (StatistikZeigen) turns the sorting off; sorted, the header row comes first.
            LsvTab.Sorting = SortOrder.Ascending
            ' ########## Wechsel in die Tabellenansicht
            If MachDSTabelle Then EingabeES = "\" & ChrW(179) ' Volltabelle,Chr179 wäre Muss-Tabelle
            ' Input without "+" gives one element and takes the prefix test below, which uses
            ' EingabeES itself and so keeps its case. With "+", for example "meier+bonn", a record
            ' is kept only if it contains both terms, ignoring case.
            Dim ArrTab() As String = EingabeES.ToString.ToLower.Split(ChrW(43)) ' Nach dem + suchen
            Dim Treffer As Int32 = 0
            Dim Treffer2 As Int32 = 0
            ' Den Wechsel zwischen Such- oder Gesamttabelle durchführen
            ' Obere Listview ist im DS-Modus
            Lsv.Update()             ' Der Bildschirm im DB-Bereich wird aktualisiert falls Spalten im Wechsel angezeigt werden
            ' Record indices start at 1; index 0 is never put into a table.
            For DsIndex As Int32 = 1 To CInt(Total)       ' Die Gesamttabelle zusammenstellen
                If ArrTab.Length = 1 Then
                    If MachDSTabelle Then ' Die Bedingungen für die Tabelle mit mehreren DS können in einer DB gesetzt werden
                        If BehaltR.Count > 0 Then ' Behält-DS werden gesichert
                            ' BehaltR holds record numbers as text, so the index is looked up by
                            ' its string form.
                            Dim i As Int32 = BehaltR.IndexOf(DsIndex.ToString)
                            If i >= 0 Then TabellenZeileZusammenstellen(DsIndex)
                        End If
                    End If
                    If Db(DsIndex).StartsWith(EingabeES) Then TabellenZeileZusammenstellen(DsIndex)
                Else
                    Treffer2 = 0
                    For Treffer = 0 To ArrTab.Length - 1 ' STS - Suchtabelle
                        If Db(DsIndex).ToString.ToLower.Contains(ArrTab.GetValue(Treffer).ToString.ToLower) Then Treffer2 += 1
                    Next Treffer
                    ' Each term adds one, so a record with only "meier" for "meier+bonn" reaches 1
                    ' of 2 and is left out.
                    If Treffer2 = ArrTab.Length Then TabellenZeileZusammenstellen(DsIndex)
                End If
            Next DsIndex
            ' Timer1 is enabled in both branches, but its tick selects a row only while LsvTab is
            ' visible.
            If LsvTab.Items.Count > 0 Then
                LsvTab.Items.Add(TabellenKopf)
                Lsv.EndUpdate()      ' Die Listview wird wieder freigegeben
                RDS.Visible = False
                LsvTab.Visible = True
                LsvTab.Focus()
            Else
                Xf()
                RDS.Focus()
                Timer1.Enabled = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Joins the text of every LsvTab row, each followed by CRLF. An empty table yields an empty
    ''' string.
    ''' </summary>
    Private Sub TabelleInString()
        'Eine Tabelle von der Listview in den String einlesen
        TabellefürDruckUndSpeicherung = ""
        For Zeile As Int32 = 0 To LsvTab.Items.Count - 1
            TabellefürDruckUndSpeicherung &= LsvTab.Items(Zeile).Text & vbCrLf
        Next Zeile
        ' Only the start of the whole string is checked, so the two marker characters are removed
        ' from the first row alone.
        If TabellefürDruckUndSpeicherung.StartsWith(" " & ChrW(7)) Then TabellefürDruckUndSpeicherung = TabellefürDruckUndSpeicherung.Substring(2)
    End Sub

    Private Sub tbs()
        ' The header line is passed on without its first character.
        FeldNamenFürSerienBrief = KopfZeile.Substring(1)
        Bausteine.ShowDialog()
        If Bausteine.DialogResult = DialogResult.OK Then
            DruckES = InsertBlock
            ' Text is inserted only when Bausteine closes with OK; any other result leaves the
            ' text unchanged.
            FügeTextEin()
        End If
    End Sub

    ''' <summary>
    ''' Searches the records after the current one for SuchWort. Each record is tested as a whole
    ''' first, then field by field, and a hit shows that record at the page and line of the matching
    ''' field. When no hit turns up by the last record, one more pass runs over all records from 1.
    ''' </summary>
    Private Sub TextsucheVorwärts()
        Sicherheit()
        If BackgroundWorker1.IsBusy Or sna.DialogResult = DialogResult.Cancel Then Exit Sub ' Weil das Erstellen eines Seriendokuments zum Absturz von Easy führte
        MerkDirBildschirmIndex = Linie
        ' Comparing a string with Nothing in VB treats Nothing as an empty string, so the dialog
        ' is skipped only for F3 with a non-empty search word.
        If KommeVonF3 And SuchWort <> Nothing Then
            ' Das Fenster wird nicht geöffnet wenn man von F3 kommt
        Else
            ' Kept so that a field-bound search (FeldbezogenJa) accepts hits only in the field the
            ' caret was on.
            MerkDirAktuellenFeldIndex = Linie + Abfeld
            MfErweiterungsSuche = True
            MfSuche = True
            MgkSuche = True
            EingabeES = "        Suche nach: " & SuchWort
            WortEingabe.ShowDialog() ' 034
        End If
        xW()
        KommeVonF3 = False
        Dim P As Int32
        If EingabeES.Length > 0 Then
            SuchWort = EingabeES
            ' The word is lowercased once here; the record and field text is lowercased at each
            ' comparison.
            If GroßKleinJa = False Then
                SuchWort = SuchWort.ToLower
                IgnorGroßKlein = True
            Else
                IgnorGroßKlein = False
            End If

            ' Step past the current record first, or a repeated search would find the same record
            ' again. A search without a hit goes back to the record, its fields and its page as
            ' they were before.
            Dim MerkR As Long = R, MerkFeld As Array = Feld, MerkAbfeld As Integer = Abfeld
            ' For example, with Total 12 and R at 12 the scan starts at 1; with R at 5 it starts
            ' at 6.
            If R < Total Then R += 1 Else R = 1   ' für Äktschn1 Dsn von 12 auf 13 14-04-99
            TrefferFeld = -1
            TrefferFeldOffset = -1
Endlose:
            ' R itself is the loop variable, so after a hit it stays on the found record.
            For R = R To Total          ' Alle DS werden durchsucht
                ' And binds tighter than Or in VB, so this reads as the case-free test or the
                ' exact test, chosen by IgnorGroßKlein.
                If IgnorGroßKlein And Db(CInt(R)).ToLower.Contains(SuchWort) Or IgnorGroßKlein = False And Db(CInt(R)).Contains(SuchWort) Then
                    Feld = Db(CInt(R)).Split(ChrW(7))
                    For Abfeld = 0 To Feld.Length - 1
                        Dim SText As String = Feld.GetValue(Abfeld).ToString
                        'Abfeld wird bis zum nächsten chrW(8) ausgewertet
                        P = InStr(SText, ChrW(8))
                        If SText.ToString.Contains(ChrW(8)) Then
                            If FeldErweiterungJa = False Then SText = SText.ToString.Remove(SText.ToString.IndexOf(ChrW(8)))
                        End If
                        If IgnorGroßKlein Then SText = SText.ToLower()
                        ' InStr is 1-based and returns 0 when the word is absent, so any value
                        ' above 0 is a hit.
                        TrefferFeldOffset = InStr(SText, SuchWort)
                        If TrefferFeldOffset > 0 And (FeldbezogenJa = False Or Abfeld = MerkDirAktuellenFeldIndex) Then
                            TrefferFeld = Abfeld
                            Exit For
                        End If
                    Next Abfeld
                    If TrefferFeld <> -1 Then
                        GibtsDieDsn(Dsn(CInt(R)))
                        ' A record whose DSN is not reported as present after GibtsDieDsn is
                        ' passed over, and the scan goes on.
                        If DsnVorhanden = True Then ' Solange im Suchstring noch Treffer vorkommen
                            ' Die Stellen und Felder werden ausgerechnet
                            bs = 1
                            Do While TrefferFeld >= DefBSI
                                TrefferFeld -= DefBSI
                                bs += 1
                            Loop
                            Linie = TrefferFeld
                            ' A hit behind the ChrW(8) is turned into an offset inside the extra
                            ' part. For example, P 5 and hit offset 12 give 7. This can only
                            ' happen when FeldErweiterungJa kept that part in the compared text.
                            If TrefferFeldOffset > P And P <> 0 Then
                                OffsetInFEBeiSuchlauf = TrefferFeldOffset - P
                                TrefferFeldOffset = -1
                            End If
                            ZeigDs(R, bs)

                            Application.DoEvents()
                            Dim Link As String = Feld.GetValue((bs - 1) * DefBSI + TrefferFeld).ToString
                            If IgnorGroßKlein And Link.ToLower.Contains(SuchWort) Or IgnorGroßKlein = False And Link.Contains(SuchWort) Then
                            Else
                                ZeigFeldErweiterung()
                            End If
                            EhrenRunde = False
                            Exit Sub
                        End If
                    End If
                End If
            Next R
            ' The second pass has also found nothing, so the record, field array and field index
            ' saved before the search are put back.
            If EhrenRunde = True Then
                EhrenRunde = False
                R = MerkR : Feld = MerkFeld : Abfeld = MerkAbfeld
                Form1.TimerWartenBeep.Enabled = False
                Xf()
                Exit Sub
            End If
            ' With Total 12 and a start after 8, the first pass covers 9 to 12 and this pass
            ' covers 1 to 12.
            EhrenRunde = True
            R = 1
            GoTo Endlose
        Else
            Form1.TimerWartenBeep.Enabled = False
            Xf()
        End If 'LeerString
    End Sub
#End Region

#Region "Timer"
    ''' <summary>
    ''' A one-shot timer: it switches itself off and then selects the remembered row in the table.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        If LsvTab.Visible = True Then LsvTab.Items.Item(BehalteLstIndex).Selected = True
    End Sub

    ''' <summary>
    ''' Writes the status line for whichever view is visible: the RPro editor, the table, or the
    ''' current record. It then handles a pending EDKVariable jump.
    ''' </summary>
    Private Sub Timer1Status_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1Status.Tick
        Try
            If RPro.Visible = True Then
                TxtStatus.Visible = True
                ' Lines are counted from 0, hence the +1. The column is the caret minus the line
                ' start plus 1; for example, a line starting at char 40 with the caret at 44 gives
                ' column 5.
                TxtStatus.Text = "Zeile " & RPro.GetLineFromCharIndex(RPro.GetFirstCharIndexOfCurrentLine) + 1 &
                     ", Spalte " & CType(CType(RPro.SelectionStart, Int32) - RPro.GetFirstCharIndexOfCurrentLine() + 1, Int32)
                Exit Sub
            End If

            If LsvTab.Visible = True Then
                ' The header row is one of the items, so it is subtracted from the count.
                TxtStatus.Text = "Element " & LsvTabellenIndex.ToString & " von " & (LsvTab.Items.Count - 1).ToString
                TxtStatus.Visible = True
                TxtStatus.Refresh()
                Exit Sub
            End If

            ' Linie and Spalte are updated on every tick; other methods save Linie before they
            ' open dialogs.
            Linie = RDS.GetLineFromCharIndex(RDS.GetFirstCharIndexOfCurrentLine)
            Spalte = CInt(CType(RDS.SelectionStart, Int32) - RDS.GetFirstCharIndexOfCurrentLine() + 1)

            TxtStatus.Text = "DSN " & Dsn.Item(CInt(R)).ToString


            TxtStatus.Text &= ", Feld " & (Linie + 1).ToString

            TxtStatus.Text &= ", Seite " & bs.ToString & " von " & bSTotal.ToString & ", "
            TxtStatus.Text &= fName(fName.Length - 2).ToString & Feld(fName.Length - 3).ToString
            TxtStatus.Text &= ", Total " & Total.ToString & "  "

            TxtStatus.Visible = True
            If EDKVariable <> "" Then
                FokusWort = EDKVariable
                EDKVariable = ""
                ' Only the search is lowercased. For "kunden.daten/15", P is 7, so Substring(13)
                ' gives DSN 15 and Remove(12) keeps "kunden.daten".
                Dim P As Int32 = InStr(FokusWort.ToLower, ".daten/", CompareMethod.Binary)
                If P > 0 Then
                    DsnES = CInt(Val(FokusWort.Substring(P + 6)))
                    FokusWort = FokusWort.Remove(P + 5)
                End If
                ' The same split for ".esd/": the number after the slash becomes DsnES, and the
                ' text up to "esd" stays in FokusWort.
                P = InStr(FokusWort.ToLower, ".esd/", CompareMethod.Binary)
                If P > 0 Then
                    DsnES = CInt(Val(FokusWort.Substring(P + 4)))
                    FokusWort = FokusWort.Remove(P + 3)
                End If


                EDKAuslösen()
                JawsBefehl("BrailleRefresh")
            End If

        Catch ex As Exception
            Prompt = ErrorToString()
            System.Windows.Forms.MessageBox.Show(ErrorToString() + ":Timer1Status - Sub Timer1Status", "Information")
            ' Only an error text containing "der index" ends the whole application. Any other
            ' error is just shown, and the timer keeps ticking.
            If ErrorToString.ToLower.Contains("der index") Then
                MsgBox("Vermutlich hast Du eine CSV Datei importiert, deren Import misslungen ist.Aufgrund dieses schweren Fehlers muss Easys beendet werden!")
                End
            End If
        End Try
    End Sub

    Private Sub TimerSpielProgrammierung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerSpielProgrammierung.Tick
    End Sub

#End Region


#Region "leftover"

    ''' <summary>
    ''' Aligns the table columns in two passes. The first pass turns each row into ChrW(7)-separated
    ''' cells and records the widest cell per column. The second pass pads each cell to that width
    ''' and builds TrennLinie from the first row.
    ''' </summary>
    Private Sub TSpaltenAngleichenSub()
        ' Spaltenabstand ausgleichen
        Dim AF As Int32 = 1
        Dim Z As String = "" ' Sorgt für ausrichten links oder rechts
        ' Indices 0 to 20 give room for 21 columns.
        Dim AbstandLänge(20) As Int32
        TrennLinie = ""
        For Zeile As Int32 = 0 To LsvTab.Items.Count - 1
            Z = LsvTab.Items.Item(Zeile).Text
            If Zeile = 0 Then If Z.StartsWith(" " & ChrW(7)) Then Z = Z.Substring(2)
            ' Any run of two or more spaces shrinks to exactly two; for example, five spaces
            ' become four, then three, then two. The next line turns those two into one cell
            ' break, while single spaces stay inside a cell.
            Do
                Z = Z.Replace("   ", "  ")
            Loop While Z.Contains("   ")
            Z = Z.Replace("  ", ChrW(7))
            LsvTab.Items.Item(Zeile).Text = Z
            jZ = Z.Split(ChrW(7))
            For FeldNr As Int32 = 0 To jZ.Length - 1
                If AbstandLänge(FeldNr) < jZ.GetValue(FeldNr).ToString.Length Then AbstandLänge(FeldNr) = jZ.GetValue(FeldNr).ToString.Length
            Next FeldNr
        Next Zeile
        For Zeile As Int32 = 0 To LsvTab.Items.Count - 1
            Z = LsvTab.Items.Item(Zeile).Text
            jZ = Z.Split(ChrW(7))
            Z = ""
            Dim ABC As String
            For FeldNr As Int32 = 0 To jZ.Length - 1
                ' Status 2 right-aligns the column. A status above 2 leaves AF as it was for the
                ' previous column.
                If LstSpaltenstatus(FeldNr) < 2 Then AF = 1
                If LstSpaltenstatus(FeldNr) = 2 Then AF = 2
                If AF = 1 Then
                    ' For example, width 6 turns "Bonn" into "Bonn" plus four spaces when
                    ' left-aligned, or two spaces plus "Bonn" plus two spaces when right-aligned.
                    ABC = jZ.GetValue(FeldNr).ToString.PadRight(AbstandLänge(FeldNr)) & "  "
                Else
                    ABC = jZ.GetValue(FeldNr).ToString.PadLeft(AbstandLänge(FeldNr)) & "  "
                End If
                ' Each column adds its padded width in spaces plus two ChrW(7); the spaces become
                ' dashes at the end.
                If Zeile = 0 Then TrennLinie &= Space(ABC.Length - 2) & ChrW(7) & ChrW(7)
                Z &= ABC
            Next FeldNr
            LsvTab.Items.Item(Zeile).Text = Z
        Next Zeile
        TrennLinie = TrennLinie.Replace(" ", "-")
    End Sub
    ''' <summary>
    ''' Sets Erfüllt to True when V1 O V2 holds but never sets it to False, so the caller must clear
    ''' it first. Dots are removed as thousands separators: "1.250" &gt; "980" compares 1250 with
    ''' 980, and the numeric test is used only when V2 is also a number.
    ''' </summary>
    Private Sub VergleicheZweiVariablen(ByVal V1 As String, ByVal O As String, ByVal V2 As String)
        ' Hier wird verglichen
        Dim V1Digit As Double = 0
        Dim V2Digit As Double = 0
        SindEsZahlen(V1.ToString)
        If ZahlenJa Then
            V1 = V1.ToString.Replace(".", "")
            V1Digit = CDbl(V1)
            SindEsZahlen(V2.ToString)
            If ZahlenJa Then
                V2 = V2.ToString.Replace(".", "")
                V2Digit = CDbl(V2)
            End If
        End If

        Select Case O
            Case "="
                If ZahlenJa Then
                    If V1Digit = V2Digit Then Erfüllt = True
                Else
                    If V1 = V2 Then Erfüllt = True
                End If
                ' A V2 made only of "?" matches any V1 of the same length; for example, "???"
                ' matches "abc".
                If V2.Contains("?") Then ' Mit einem ? ist ein beliebiges Zeichen gemeint
                    AnzahlTrefferinEinemString(V2, "?")
                    If AnzahlTreffer = V2.Length Then
                        If AnzahlTreffer = V1.Length Then Erfüllt = True ' LR=F Xtt10=???
                    End If
                End If

            Case ">"
                If ZahlenJa Then
                    If V1Digit > V2Digit Then Erfüllt = True
                Else
                    ' Under Option Compare Binary, string order follows character codes, so "Z"
                    ' sorts before "a".
                    If V1 > V2 Then Erfüllt = True
                End If
            Case "<"
                If ZahlenJa Then
                    If V1Digit < V2Digit Then Erfüllt = True
                Else
                    If V1 < V2 Then Erfüllt = True
                End If
            Case "<>"
                If ZahlenJa Then
                    If V1Digit <> V2Digit Then Erfüllt = True
                Else
                    If V1 <> V2 Then Erfüllt = True
                End If
            Case ">="
                If ZahlenJa Then
                    If V1Digit >= V2Digit Then Erfüllt = True
                Else
                    If V1 >= V2 Then Erfüllt = True
                End If
            Case "<="
                If ZahlenJa Then
                    If V1Digit <= V2Digit Then Erfüllt = True
                Else
                    If V1 <= V2 Then Erfüllt = True
                End If
            ' Clearing ZahlenJa here is visible to the caller as well.
            Case "*"
                ZahlenJa = False
                If V1.ToString.Contains(V2.ToString) Then Erfüllt = True
            Case "EndetMit"
                If V1.ToString.EndsWith(V2.ToString) Then Erfüllt = True
            Case "StartetMit"
                If V1.ToString.StartsWith(V2.ToString) Then Erfüllt = True
        End Select
    End Sub
    ''' <summary>
    ''' vRein carries a first name, two spaces, and a text whose ending " Herrn" picks "Herrn",
    ''' otherwise "Frau". Each affected RDS line keeps its first 20 characters and gets the new
    ''' value after them, so those lines must be at least 20 long.
    ''' </summary>
    Private Sub VornamenRein(ByVal vRein As String)
        ' Den Namen immer Passend zur Anrede einsetzen
        Xa()
        If vRein.ToString.Contains("  ") Then

            Dim BsZeilen As Array = RDS.Text.Split(ChrW(10))
            If AnredeFeld <> -1 Then
                If vRein.ToString.EndsWith(" Herrn") Then ' Das bedeutet, daß das Feld Anrede im Datensatz immer die "Anrede" ist
                    ' Manchmal ist die Namens-Unterscheidung eine Abteilung
                    BsZeilen.SetValue(BsZeilen.GetValue(AnredeFeld).ToString.Substring(0, 20) & "Herrn", AnredeFeld) ' Diese Konstruktion läßt es zu, daß es keine "Anrede" gibt, sondern daß es irgendetwas ist
                Else
                    BsZeilen.SetValue(BsZeilen.GetValue(AnredeFeld).ToString.Substring(0, 20) & "Frau", AnredeFeld)
                End If
            End If
            Dim fE As String = ""
            For I As Int32 = 0 To BsZeilen.Length - 1
                ' For example, "Anna  Frau" puts "Anna" after the first 20 characters of the
                ' first-name line.
                If I = VornameFeld Then BsZeilen.SetValue(BsZeilen.GetValue(I).ToString.Substring(0, 20) & vRein.ToString.Substring(0, vRein.IndexOf("  ")), I)
                fE &= BsZeilen.GetValue(I).ToString & ChrW(10)
            Next
            OffsetimDS = RDS.SelectionStart
            RDS.Text = fE.ToString
            ' The caret moves forward from its old place by the length of the inserted name.
            RDS.SelectionStart = CType(OffsetimDS + vRein.ToString.Substring(0, vRein.IndexOf("  ")).Length, Int32)
        End If
        CmdAbbruch.Visible = False
        CmdOK.Visible = False
        LSVVorname.Visible = False
        RDS.Visible = True
        RDS.Focus()
    End Sub
    Private Sub VRückwärts()
        ' Verlauf holds visited record numbers and VCount points into it; each step shows the
        ' entry on page 1.
        If VCount > 0 Then
            NichtVCountHochzählen = True
            VCount -= 1
            LadeVonPlatte = True
            bs = 1
            ZeigDs(CLng(Verlauf.Item(VCount)), bs)
        Else
            Xf()
        End If ' VCount > 0
    End Sub
    Private Sub VVorwärts()
        ' With 5 entries and VCount 4 there is no next entry, so nothing moves.
        If VCount + 1 < Verlauf.Count Then
            NichtVCountHochzählen = True
            VCount += 1
            LadeVonPlatte = True
            bs = 1
            ZeigDs(CLng(Verlauf.Item(VCount)), bs)
        Else
            Xf()
        End If ' VCount+1 <>Verlauf.Count
    End Sub

    ''' <summary>
    ''' DateAndTime.Timer counts seconds since midnight. The loop spins on the calling thread until
    ''' one second has passed.
    ''' </summary>
    Private Sub WarteEineSekunde()
        Dim TimerWert As Single = CSng(DateAndTime.Timer + 1)
        Do While TimerWert > DateAndTime.Timer
        Loop
    End Sub
    ''' <summary>
    ''' Shows the table already in LsvTab without rebuilding it; Timer1 then reselects the
    ''' remembered row.
    ''' </summary>
    Private Sub Wechseln()
        MerkDirBildschirmIndex = Linie
        If LsvTab.Items.Count > 0 Then
            Timer1.Enabled = True
            RDS.Visible = False
            LsvTab.Show()
            LsvTab.Focus()
        Else
            Prompt = "Es wurde noch keine Tabelle mit " & Chr(34) & "F1" & Chr(34) & " erstellt!"
            mld.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the whole file: the header line with fHilfeBlock, then ssFZeile, then a line with
    ''' the current DSN, DefBSI and DbAutoCheck joined by ChrW(7), then each record. Files whose
    ''' name starts with pppSecurity, ignoring case, are never written.
    ''' </summary>
    Private Sub WegSchreiben()
        If dBName.ToLower.StartsWith(pppSecurity.ToLower) Then Exit Sub
        Using SWDB As StreamWriter = New StreamWriter(dBName) ' Die DB muß komplett auf die Platte geschrieben werden
            SWDB.Write(KopfZeile & fHilfeBlock)
            SWDB.WriteLine()
            SWDB.Write(ssFZeile)
            SWDB.WriteLine()
            SWDB.Write(Dsn.Item(CInt(R)).ToString & ChrW(7) & DefBSI.ToString & ChrW(7) & DbAutoCheck.ToString)
            SWDB.WriteLine()
            ' Indices 0 to 256000 are read, so Db needs at least 256001 slots. Empty and Nothing
            ' entries are both skipped, because a string equals Nothing when it is empty.
            For Zeile As Int64 = 0 To 256000
                If Db(CInt(Zeile)) <> Nothing Then
                    SWDB.Write(Db(CInt(Zeile)))
                    SWDB.WriteLine()
                End If
            Next Zeile

            SWDB.Close()
        End Using
        If DbDatumZeit <> "" Then
            ' This runs after the writer is disposed, so the write does not change the restored
            ' time again. DbDatumZeit is then cleared so the next save keeps the real time.
            My.Computer.FileSystem.GetFileInfo(dBName).LastWriteTime = CDate(DbDatumZeit)
            DbDatumZeit = ""
        End If
    End Sub

#End Region

End Class
