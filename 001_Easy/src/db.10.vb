' Partial form class whose handlers run the keyboard work of several lists and editors: an account
' list that starts a serial mail run, a place list for printing, a column picker that builds a
' table row, a command/field/variable picker that pastes snippets into the program editor RPro,
' and the export table LsvTab with navigation, copy, delete, print and speech. The lists share
' fields such as LsvAdrIndex and LsvTabellenIndex: the SelectedIndexChanged handlers set them and
' the KeyDown handlers read them. Prompt carries messages for the mld dialog and is also used to
' pass results back from helpers.
Option Explicit On

Imports Easy.Module1
Imports System.IO
Imports Microsoft.VisualBasic
Imports Easy.My


Partial Public Class db
    Inherits System.Windows.Forms.Form

#Region "Variablen"

    ''' <summary>
    ''' Matched in Lsv_KeyDown, where choosing this entry inserts a SelectCase/EndSelect frame
    ''' instead of a single word.
    ''' </summary>
    Private Const SCConst As String = "SelectCase"

    ''' <summary>
    ''' Space-delimited entry list that is searched as " " &amp; entry &amp; " ", so only whole
    ''' entries match. The leading and trailing spaces let the first and last entries match too. A
    ''' matched entry gets only a line feed appended.
    ''' </summary>
    Private Const MindestensZweiWorte As String = _
        " Do CaseElse EinzelschrittBeginn EinzelschrittEnde else End EndIf EndSelect EndSub ExitFor ExitLoop ExitSub " & _
        "FeldinhalteÄndern IgnoriereDieNummernzeichenZeilen Jaws6PunkteCursor Jaws78PunkteCursor JawsSpracheAusschalten JawsSpracheEinschalten " & _
        "Konvert.Alle.Felder.Linksbündig Konvert.Datensatz.Groß Konvert.Datensatz.Klein Loop Next ProgrammierlaufAbbrechen Pause PlayFehlerton " & _
        "PlayKontrollton PrxZeileAusschalten PrxZeileEinschalten PlayWarnton Stop Suche_freie_MGNR Zähler.hochzählen Zähler.runterzählen " & _
        " Pa PaDreiklang Pais Pc PcDreiklang PcDreiklangHoch PcHoch Pcis Pd PdDreiklang Pdis Pe PeDreiklang Pf PfDreiklang Pfis Pg PgDreiklang Pgis Ph PhDreiklang " & _
        "PTusch PTusch1 PTusch2 PTusch3 "

    'Gedreht von der Liste her.
#End Region

#Region "Methoden"


    ''' <summary>
    ''' Escape ends the serial mail mode and returns to the table. Enter or Space loads the selected
    ''' account and starts the mail run with reset counters.
    ''' </summary>
    Private Sub LstKonten_KeyDown(sender As Object, e As KeyEventArgs) Handles LstKonten.KeyDown
        Select Case e.KeyData
            Case Keys.Escape
                SerienMailAktiv = False
                TxtStatus.Visible = True
                LstKonten.Visible = False
                LsvTab.Visible = True
                LsvTab.Focus()
            Case Keys.Enter, Keys.Space
                If LstKonten.SelectedIndex = -1 Then Exit Sub
                ' The first nine characters of each item are a prefix, not part of the account
                ' name, so items need at least nine characters.
                Dim Kontoname As String = LstKonten.SelectedItem.ToString.Substring(9)
                LadeKonto(PpMKonten & Kontoname)
                LstKonten.Items.Clear()
                LstKonten.Visible = False
                cI = 0
                Erfolg = 0
                SchlussMld = ""
                'Wir müssen die Dateiliste noch aufstellen 
                Clipboard.Clear()
                Dateiliste.Clear()
                ' Collects the *.smv files directly in Ppp, sorted by path, and puts them on the
                ' clipboard as a file drop list before BgMailStarten runs.
                For Each FI In My.Computer.FileSystem.GetFiles(Ppp, FileIO.SearchOption.SearchTopLevelOnly, "*.smv").OrderBy(Function(d) d)
                    Dateiliste.Add(FI)
                Next
                My.Computer.Clipboard.SetFileDropList(Dateiliste)
                BgMailStarten()

        End Select
    End Sub

    ''' <summary>
    ''' Ortswahl mit der Leertaste in der Druckausgabe
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub LstOrtsWahl_KeyDown(sender As Object, e As KeyEventArgs) Handles LstOrtsWahl.KeyDown
        ' The chosen place text is stored in DruckES before FügeTextEin runs, so that call sees
        ' the new value.
        Select Case e.KeyData
            Case Keys.Return, Keys.Space
                If LstOrtsWahl.SelectedIndex = -1 Then Exit Sub
                LstOrtsWahl.Visible = False
                RDS.Visible = True
                RDS.Focus()
                DruckES = LstOrtsWahl.SelectedItem.ToString
                FügeTextEin()
                Xk()
        End Select
    End Sub

    Private Sub LstSpalten_KeyDown(sender As Object, e As KeyEventArgs) Handles LstSpalten.KeyDown
        Dim I1 = LstSpalten.SelectedIndex
        Dim ErgebnisS As String
        Select Case e.KeyData
            Case Keys.Enter

                ' If nothing was marked, the message is shown but the row is still built, and
                ' every column then contributes only ".".
                Dim AuswahlOkay As Boolean
                Dim Alle As Int32 = LstSpalten.Items.Count - 1
                For i = 0 To Alle
                    If LstSpaltenstatus(i) > 0 Then AuswahlOkay = True
                Next
                If AuswahlOkay = False Then
                    Prompt = "Du hast keine Spalten mit der Leertaste ausgewählt!"
                    mld.ShowDialog()
                Else
                    'Okay, es ist was ausgewählt worden durch Leertaste
                End If
                'Das ist hier der Ausgabeanteil,
                ' wo die Spalten schrittweise zusammengeschrieben werden

                ErgebnisS = ""
                For I1 = 0 To LstSpalten.Items.Count - 1
                    ErgebnisES = ""
                    ' A status of 1 or 2 counts as marked. The Space case cycles a column through
                    ' 0, 1 and 2.
                    If LstSpaltenstatus(I1) > 0 Then
                        'Wir müssen nur dann reingehen, wenn das Element angekreuzt wurde
                        Call AddiereSpalte(I1)
                        'Wir verlassen die Schleife, wenn Prompt etwas enthält.
                        If Prompt <> "" Then Exit Sub
                    End If
                    If ErgebnisES = "" Then ErgebnisES = "."
                    ErgebnisS = ErgebnisS & ErgebnisES & "  "
                Next
                LstSpalten.Visible = False
                ' Two rows are appended. The second-last becomes the separator line after the
                ' columns are aligned, and the last holds the data row; unsorted, so they stay last.
                LsvTab.Sorting = SortOrder.None
                LsvTab.Items.Add(Chr(255))
                LsvTab.Items.Add(Chr(255))
                LsvTab.Items(LsvTab.Items.Count - 1).Text = ErgebnisS & "."
                TSpaltenAngleichenSub()
                LsvTab.Items(LsvTab.Items.Count - 2).Text = TrennLinie

                LsvTab.Visible = True
                LsvTab.Focus()
            Case Keys.Space
                '2022Juni17 uneinheitlich,sieht aber nach Zeitgewinn aus:
                LstSpaltenstatus(I1) += 1
                ' Wraps the status from 2 back to 0, and the item label is rebuilt from jZ and the
                ' matching Möglich text.
                If LstSpaltenstatus(I1) = 3 Then LstSpaltenstatus(I1) = 0
                LstSpalten.Items(I1) = jZ(I1).ToString & Möglich(LstSpaltenstatus(I1))
            Case Keys.Escape
                LstSpalten.Visible = False
                LsvTab.Visible = True
                LsvTab.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Selects the first item whose text starts with EinZeichen, ignoring case, and stores its
    ''' position in LsvAdrIndex for the Enter/Space insert.
    ''' </summary>
    Private Sub Lsv_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lsv.GotFocus
        Dim LVI As ListViewItem
        For Each LVI In Lsv.Items
            If LVI.Text.ToLower.StartsWith(EinZeichen.ToLower) = True Then
                LVI.Focused = True
                LVI.EnsureVisible()
                LVI.Checked = True
                LsvAdrIndex = LVI.Index
                Exit For
            End If
        Next
    End Sub

    Private Sub Lsv_KeyDown(sender As Object, e As KeyEventArgs) Handles Lsv.KeyDown
        Dim Einrückung As Int32
        Dim LoNext As Boolean
        Select Case e.KeyData
            Case Keys.Right
                Liste += 1
                GoTo SoWars
            Case Keys.Left
                Liste -= 1
SoWars:
                ' Right from list 3 wraps to list 1, but Left from list 1 goes to 0 and is reset
                ' to 1, so Left never reaches list 3.
                If Liste = 4 Or Liste = 0 Then Liste = 1
                If Liste = 1 Then LadeBefehle()
                If Liste = 2 Then LadeFelder()
                If Liste = 3 Then LadeVariablen()
                ' The index was one of the list just replaced; the new list's element is taken as
                ' when the list is shown.
                LsvAdrIndex = 0
                ' The handler is called directly to reselect an item in the freshly loaded list.
                Lsv_GotFocus(Lsv, e)
            Case Keys.Space, Keys.Enter
                Einrückung = 0
                EinZeichen = ""
                EinzuFügen = ""
                If Lsv.Items.Count > 0 Then
                    ' Three spaces are appended so that IndexOf("  ") always finds a gap. "Pause
                    ' Beschreibung" is cut to "Pause", and a bare "Pause" becomes "Pause   " and
                    ' is also cut back to "Pause".
                    EinzuFügen = Lsv.Items.Item(LsvAdrIndex).Text & "   " 'Dieser Space dient als Trenner!
                    EinzuFügen = EinzuFügen.Remove(EinzuFügen.IndexOf("  "))

                    'Eintrag von LsvAdrIndex 
                    If EinzuFügen.StartsWith("For Schleife ") Then LoNext = True
                    If MindestensZweiWorte.Contains(" " & EinzuFügen & " ") Then
                        EinzuFügen &= ControlChars.Lf
                    Else
                        Select Case EinzuFügen
                            Case SCConst
                                ' Einrückung counts back from the end of the insert to place the
                                ' cursor. "SelectCase \n\nEndSelect" is 22 characters, and 22 − 11
                                ' puts the cursor right after "SelectCase ". For "then" and
                                ' "Next", subtracting 6 and 5 puts the cursor on the empty middle
                                ' line.
                                EinzuFügen &= " " & ControlChars.Lf & ControlChars.Lf & "EndSelect"
                                Einrückung = 11
                            Case "then"
                                EinzuFügen &= ControlChars.Lf & ControlChars.Lf & "EndIf"
                                Einrückung = 6
                            Case Else
                                EinzuFügen &= " "
                                If LoNext Then
                                    EinzuFügen &= ControlChars.Lf & ControlChars.Lf & "Next"
                                    Einrückung = 5
                                End If
                        End Select
                    End If
                End If
' Escape jumps here with an empty insert, so the editor comes back unchanged with the cursor at
' OffsetRPro.
EinfügenWirklich:
                Lsv.Visible = False
                ' The snippet goes in at RPro's current caret, while the new caret is computed
                ' from OffsetRPro.
                RPro.Text = RPro.Text.Insert(RPro.SelectionStart, EinzuFügen)
                RPro.Visible = True
                RPro.SelectionStart = OffsetRPro + EinzuFügen.Length - Einrückung
                RPro.Focus()
            Case Keys.Escape
                EinzuFügen = ""
                GoTo EinfügenWirklich

        End Select
    End Sub

    Private Sub Lsv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lsv.SelectedIndexChanged
        Dim LokalLsv As ListView = sender
        If LokalLsv.SelectedIndices.Count > 0 Then LsvAdrIndex = LokalLsv.SelectedIndices.Item(0)
    End Sub


    Private Sub LsvTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LsvTab.Click
        Call ListenElementZeigen()
    End Sub

    ''' <summary>
    ''' Each time the table gets focus, it is written out again as &lt;ppEditor&gt;&lt;database file
    ''' name&gt;.exporttabelle.txt, replacing the earlier file.
    ''' </summary>
    Private Sub LsvTab_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LsvTab.GotFocus
        TabelleInString()
        Dim Tabelle As String = TabellefürDruckUndSpeicherung
        File.WriteAllText(ppEditor & My.Computer.FileSystem.GetFileInfo(dBName).Name & ".exporttabelle.txt", Tabelle)
    End Sub

    Private Sub LsvTab_KeyDown(sender As Object, e As KeyEventArgs) Handles LsvTab.KeyDown
        Select Case e.KeyData
            Case Keys.F1
                ' F1 and F2 move the spoken row within 0 to Count−1 without changing the
                ' selection.
                If LsvTabellenIndex > 0 Then
                    LsvTabellenIndex -= 1
                    QuasselZeilenTeil()
                End If
            Case Keys.F2
                If LsvTabellenIndex + 1 < LsvTab.Items.Count Then
                    LsvTabellenIndex += 1
                    QuasselZeilenTeil()
                End If
            Case Keys.F3
                LeseAbSpalteWertAngeben()
                Exit Sub
            Case Keys.Space Or Keys.Control
                e.SuppressKeyPress = True
                Prompt = "## Datenbanken Tabellen"
                mld.ShowDialog()
                If mld.DialogResult <> DialogResult.None Then mld.Close()

            Case Keys.L Or Keys.Control Or Keys.Shift
                ' Any failure to start the volume program is swallowed.
                Try : Process.Start(LautstärkeProgramm) : Catch : End Try
            Case Keys.F10 Or Keys.Shift, Keys.Apps
                e.SuppressKeyPress = True
                CmLst.Show()
                CmLst.Focus()

            Case Keys.End Or Keys.Control
                ' Sets only the index, so the next F1/F2 step starts from the last row.
                LsvTabellenIndex = LsvTab.Items.Count - 1
                Exit Sub
            Case Keys.A Or Keys.Control
                TabelleInString()
                BlockInhalt = TabellefürDruckUndSpeicherung
                If BESoundI = 1 Then Form1.Snd("Blockende.wav")
            Case Keys.C Or Keys.Control
                e.SuppressKeyPress = True
                ' Only a multi-row selection replaces BlockInhalt. With one or no rows selected,
                ' the text from Ctrl+A or the block markers is copied instead.
                If LsvTab.SelectedItems.Count > 1 Then
                    BlockInhalt = ""
                    Dim SC1 As Int32
                    For SC1 = 0 To LsvTab.SelectedItems.Count - 1
                        BlockInhalt &= LsvTab.Items(LsvTab.SelectedIndices(SC1)).Text & vbCrLf
                    Next
                End If
                If BlockInhalt <> "" Then
                    Clipboard.SetText(BlockInhalt)
                    Xk()
                End If
            Case Keys.F1 Or Keys.Control
                Call BlockAnfanginTabelle()
            Case Keys.F2 Or Keys.Control
                Call BlockEndeInTabelle()
            Case Keys.F5
                notizen.ShowDialog()
            Case Keys.Enter, Keys.L Or Keys.Control
                ListenElementZeigen()
            Case Keys.Delete, Keys.Y Or Keys.Control
                e.SuppressKeyPress = True
                ' Row 0 is the table header and is protected from deletion.
                If LsvTabellenIndex = 0 Then
                    Prompt = "Die Kopfzeile der Exporttabelle kann nicht gelöscht werden!"
                    mld.ShowDialog()
                Else
                    LsvTab.Visible = False
                    FokusZeileEs = LsvTab.Items(LsvTabellenIndex).Text
                    LsvTab.BeginUpdate()
                    LsvTab.Items(LsvTabellenIndex).Remove()
                    LsvTab.EndUpdate()
                    ' Keeps the index in range after deleting the last row. With 5 rows, deleting
                    ' index 4 leaves 4 rows and sets the index to 3.
                    If LsvTabellenIndex = LsvTab.Items.Count Then
                        LsvTabellenIndex = LsvTab.Items.Count - 1
                    End If
                    Xk()
                    LsvTab.Visible = True
                    LsvTab.Items(LsvTabellenIndex).Selected = True
                End If
                Exit Sub
            Case Keys.H Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
            Case Keys.P Or Keys.Control
                TabelleInString()
                DruckES = TabellefürDruckUndSpeicherung
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case Keys.Escape
                ListenElementNichtZeigen()

        End Select
    End Sub

    Private Sub LsvTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LsvTab.SelectedIndexChanged
        Dim LI As ListView = sender
        If LI.SelectedIndices.Count > 0 Then
            LsvTabellenIndex = LI.SelectedIndices.Item(0)
        End If
        ' IstOkay is a one-shot flag that silences the next selection change. Otherwise, reaching
        ' row 0 plays the first-field sound when ErstesElementI is 1.
        If IstOkay Then IstOkay = False Else If LsvTabellenIndex = 0 Then If ErstesElementI = 1 Then Form1.Snd("erstesdatenfeld.wav")

    End Sub


    Private Sub LSVVorname_KeyDown(sender As Object, e As KeyEventArgs) Handles LSVVorname.KeyDown
        Select Case e.KeyData
            Case Keys.Escape
                VornamenRein("")
            Case Keys.Enter, Keys.Space
                ' Uses LsvAdrIndex, which LSVVorname_SelectedIndexChanged below keeps in step with
                ' this list.
                VornamenRein(LSVVorname.Items(LsvAdrIndex).Text)
        End Select

    End Sub
    Private Sub LSVVorname_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LSVVorname.SelectedIndexChanged
        Dim LSVV As ListView = sender
        If LSVV.SelectedIndices.Count > 0 Then
            LsvAdrIndex = LSVV.SelectedIndices.Item(0)
        End If
    End Sub


    Private Sub NeuenDsAnlegen()
        Dim Z As String
        Sicherheit()
        ' Sicherheit runs first. Nothing is created while the worker is busy or after the sna
        ' dialog was cancelled.
        If Me.BackgroundWorker1.IsBusy Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        LblMoment.Text = "Moment bitte"
        LblMoment.Visible = True
        Db(0) = " "
        ' The new record number is one above GrößteDsn.
        Dsn(0) = GrößteDsn + 1
        MerkDirAktuellenFeldIndex = 0
        For I As Int32 = 0 To CInt(FMenge - 1)
            ' One Chr(7) separator is added per field, so every field starts empty. Then the
            ' timestamp and the new number follow. With FMenge = 3, the record is " ", three
            ' Chr(7), the date, Chr(7), and the Dsn.
            Db(0) &= Chr(7)
        Next
        Db(0) &= Date.Now.ToString & Chr(7) & Dsn(0).ToString
        F8Gedrückt = True
        KeineFelderSammeln = True
        LadeVonPlatte = True
        Me.BackgroundWorker1.RunWorkerAsync(0)
        ' The new log line is put before the old file contents, so the statistics file lists the
        ' newest entries first, each ended by Chr(7).
        Z = Date.Now & "  Neuer DS  <leer>  DSN:" & Dsn(0).ToString & Chr(7)
        If File.Exists(DbNameStatistik) Then Z &= File.ReadAllText(DbNameStatistik)
        File.WriteAllText(DbNameStatistik, Z)
        Xk()
    End Sub

    Private Sub NeueZeileBerechnen()
        Dim FüllZeichen As String = ""
        AbstandV += 4
        ' Pads the vertical offset to three digits. 4 becomes 8 and gives "*Y008*", while 96
        ' becomes 100 and gives "*Y100*". Values of 1000 and above get no padding and grow longer.
        If AbstandV < 10 Then FüllZeichen = "00" Else If AbstandV < 100 Then FüllZeichen = "0"
        YString = "*Y" & FüllZeichen & AbstandV.ToString & "*"
    End Sub

    Private Sub PDateiLaden()
        Sicherheit()
        If Me.BackgroundWorker1.IsBusy Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        'Der Code kann also ein Byte grösser sein. 
        'Stellen wir fest, dass er kleiner ist, dann stimmt da was nicht.
        If Not (File.Exists(dBName & ".pro")) OrElse (My.Computer.FileSystem.GetFileInfo(dBName & ".pro").Length < 12) Then
            ' A missing or too-short program file is replaced by a program that holds only the end
            ' marker.
            My.Computer.FileSystem.WriteAllText(dBName & ".pro", vbLf & "*** ENDE ***", False)
        End If
        SFIstSichtbar = False
        Spielen = False
        Call LadeBefehle()
        Dim Text = File.ReadAllText(dBName & ".pro")
        RPro.Text = Text
        ' Both index markers are set to Linie so that the screen and field positions agree after
        ' loading.
        MerkDirBildschirmIndex = Linie
        MerkDirAktuellenFeldIndex = Linie
        RPro.Visible = True
        RPro.Focus()
    End Sub

    Private Sub ProzeileLöschen()
        If RPro.ReadOnly Then Exit Sub
        Dim SS As Int32 = RPro.SelectionStart
        ' LöschDieZeile hands the new text back through Prompt. The old caret offset is then
        ' restored, so it lands on what followed the deleted line.
        LöschDieZeile(RPro.Text, RPro.SelectionStart)
        RPro.Text = Prompt
        RPro.SelectionStart = SS
    End Sub

    Private Sub QuasselZeilenTeil()
        Dim InB As Int32
        ' Speech is switched off while focus moves to the row so that the row is not read twice,
        ' and then only the chosen part is spoken.
        If Jaws Then
            JawsBefehl("SpeechOff")
            LsvTab.Items(LsvTabellenIndex).Focused = True
            JawsBefehl("Pause")
            JawsBefehl("SpeechOn")
            Dim tx As String = LsvTab.Items(LsvTabellenIndex).Text
            'Wenn wir auf eine Spalte springen, müssen wir vorher die Start-SpaltenBlanks löschen.

            If AbSpalteLesen > 1 Then
                Dim SC As Int32 = 1
                Do Until SC = AbSpalteLesen
                    ' InStr is 1-based and Substring is 0-based, so Substring(InB + 1) skips both
                    ' gap spaces. With "Müller  Hans  Bonn" and AbSpalteLesen 3, the first pass
                    ' leaves "Hans  Bonn" and the second leaves "Bonn". If there are fewer
                    ' columns, the text stays as it is.
                    InB = InStr(tx, "  ")
                    If InB > 0 Then
                        tx = tx.Substring(InB + 1)
                    Else
                        'Wir sind schon zu Ende.
                    End If
                    SC += 1
                Loop
            End If
            tx = tx.Replace(" ", Chr(130))
            JawsBefehl("SayString(" & tx & ")")
        Else
            'Keine Sprachausgabe
        End If
    End Sub

    Private Sub RDS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles RDS.GotFocus
    End Sub

#End Region

End Class
