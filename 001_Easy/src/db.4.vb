' Handles the clicks and shortcut keys of four context menus: the block menu over the table list
' LsvTab, the block menu over the editor RPro, the list menu and the editor menu. Each handler
' compares the clicked item's text with string literals or shared captions, so a renamed menu
' entry is no longer matched. Shared state passes data between the steps. BlockInhalt holds the
' selected block, Prompt carries text into the mld and JaNein dialogs, and DruckES is filled
' before TauscheEasysDruckbefehle and Form1.Druck print it. The table actions rewrite LsvTab row
' texts in place and leave row 0 as the column header row.
Imports System.ComponentModel

Imports System.Drawing.Printing

Imports S22.Imap
Imports OpenPop.Mime.Header
Imports System.Drawing.Text

Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar

Partial Public Class db
    Inherits System.Windows.Forms.Form


    Private Sub CmBlockLsv_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmBlockLsv.ItemClicked

        'Kontextmenü im linken Feld

        CmBlockLsv.Close()
        ' ToolStripItem.ToString returns the item's Text, so every Case below must match a caption
        ' exactly.
        Select Case e.ClickedItem.ToString
            Case BlockAlle
                Möglich(0) = " nicht aktiviert"
                Möglich(1) = " aktiviert linksbündig"
                Möglich(2) = " aktiviert rechtsbündig"
                ' Only continues when row 0 still begins with a space followed by ChrW(7).
                ' Otherwise it shows the message and stops.
                If Not LsvTab.Items.Item(0).Text.StartsWith(" " & ChrW(&H7)) Then
                    'Spaltenbreite wurde noch nicht geändert
                    Prompt = "Die Spalten sind schon addiert!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                ' Drops the two marker characters, turns each double space into ChrW(7) and splits
                ' there. Example: "Name  Ort  " becomes "Name" & ChrW(7) & "Ort" & ChrW(7) and
                ' splits into "Name", "Ort" and an empty tail.
                Tmp = LsvTab.Items.Item(0).Text.Substring(2)
                Tmp = Tmp.Replace("  ", ChrW(&H7))
                jZ = Tmp.ToString.Split(ChrW(&H7))
                LstSpalten.Items.Clear()
                ' The loop stops at Length-2, so the last split piece (the empty tail in the
                ' example) is not listed. Each column starts as " nicht aktiviert", and LstSpalten
                ' replaces the table view.
                For g = 0 To jZ.Length - 2
                    LstSpalten.Items.Add(jZ(g).ToString & Möglich(0))
                Next
                LsvTab.Visible = False
                LstSpalten.SelectedIndex = 0
                LstSpalten.Visible = True
                LstSpalten.Focus()
            Case "C Kopieren"
                Clipboard.SetText(BlockInhalt)
            Case OrdneTabelleC
                ' All 30 column states are set to 2 before the columns are aligned. The plain
                ' alignment item below uses 0 instead.
                For jj = 0 To 29
                    LstSpaltenstatus(jj) = 2
                Next
                TSpaltenAngleichenSub()

                ' Rows from 1 on are split into two groups. Texts whose trimmed start is "-" go
                ' into Ż and all others into P, and each row is blanked while it is read. Row 0 is
                ' left untouched. Each group can hold at most 32001 rows.
                Dim v As Integer = 0
                Dim Ż(32000) As String
                Dim jAnf As Integer = -1
                ReDim P(32000)
                Dim pAnf As Integer = -1
                For v = 1 To LsvTab.Items.Count - 1
                    If LsvTab.Items.Item(v).Text.Trim.StartsWith("-") Then
                        jAnf += 1
                        Ż(jAnf) = LsvTab.Items.Item(v).Text
                    Else
                        pAnf += 1
                        P(pAnf) = LsvTab.Items.Item(v).Text
                    End If
                    LsvTab.Items.Item(v).Text = ""
                Next
                ' Unused slots are Nothing, and Nothing sorts before any string. After the sort
                ' the filled P entries sit at the top indices. After Sort plus Reverse the filled
                ' Ż entries come first, in descending text order rather than numeric order.
                Array.Sort(P)
                Array.Sort(Ż)
                Array.Reverse(Ż)
                ' jAnf becomes the count of "-" rows, which are written into rows 1..count.
                jAnf = jAnf + 1
                For j = 1 To jAnf
                    LsvTab.Items.Item(j).Text = Ż(j - 1).ToString
                Next
                jAnf = jAnf + 1
                ' The offset maps row jAnf to the first filled P slot, 32000-pAnf. Example: 2 "-"
                ' rows and 3 others give pAnf=2 and jAnf=3, so the offset is 31995 and rows 3..5
                ' read P(31998)..P(32000).
                Dim pVersatz As Integer = 31999 - pAnf - jAnf + 1
                For v = jAnf To LsvTab.Items.Count - 1
                    LsvTab.Items.Item(v).Text = P(pVersatz + v).ToString
                Next
            Case "Speichere Block"
                texte.SichernUnter()
                SuffixundOrdnerDran()
                ' The result is reset to None, so when no overwrite question is asked the None
                ' below counts as consent.
                JaNein.DialogResult = DialogResult.None
                'Sonst Absturz bei Abbruch der Abfrage:
                If IO.File.Exists(TxtName) Then
                    Prompt = " Datei existiert schon! Überschreiben?"
                    JaNein.ShowDialog()
                End If
                If JaNein.DialogResult = DialogResult.Yes Or JaNein.DialogResult = DialogResult.None Then
                    ' For RTF, the block is put into RPro temporarily so that RichTextBox.SaveFile
                    ' writes it. The editor's previous text is restored afterwards.
                    If TxtName.ToLower.EndsWith(".rtf") Then
                        Dim SaveInhalt As String = RPro.Text
                        RPro.Text = BlockInhalt
                        RPro.Visible = True
                        RPro.SaveFile(TxtName)
                        RPro.Visible = False
                        RPro.Text = SaveInhalt
                    Else
                        ' Line endings are normalised by removing every CR and then turning each
                        ' LF into CRLF. For example "a" & vbCrLf & "b" & vbLf & "c" ends with CRLF
                        ' after both a and b. The file is overwritten in the system default
                        ' encoding.
                        BlockInhalt = BlockInhalt.Replace(vbCr, "")
                        BlockInhalt = BlockInhalt.Replace(vbLf, vbCrLf)
                        My.Computer.FileSystem.WriteAllText(TxtName, BlockInhalt, False, System.Text.Encoding.Default)
                    End If
                    Xk()
                End If
            Case "Drucken   Strg+P"
                DruckES = BlockInhalt
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case TabellenSpaltenAngleichen
                For jj = 0 To 29
                    LstSpaltenstatus(jj) = 0
                Next
                TSpaltenAngleichenSub()
        End Select
    End Sub

    Private Sub CmBlockLsv_KeyDown(sender As Object, e As KeyEventArgs) Handles CmBlockLsv.KeyDown
        'Strg+P zum Block aus db drucken
        Select Case e.KeyData
            ' Ctrl+P while the menu is open prints the block just like the menu entry does.
            ' SuppressKeyPress keeps the key from reaching the control.
            Case Keys.P Or Keys.Control
                CmBlockLsv.Close()
                e.SuppressKeyPress = True
                DruckES = BlockInhalt
                TauscheEasysDruckbefehle()
                Form1.Druck()
        End Select
    End Sub
    Private Sub CmBlockRPro_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmBlockRPro.ItemClicked
        'Kontextmenü für Block in RPro
        CmBlockRPro.Close()
        Select Case e.ClickedItem.ToString
            Case "C Kopieren"
                Clipboard.SetText(BlockInhalt)
                ' Collapses the selection so the copied block is no longer highlighted.
                RPro.SelectionLength = 0
            Case "Speichere Block"
                texte.SichernUnter()
                SuffixundOrdnerDran()
                JaNein.DialogResult = DialogResult.None
                'Sonst Absturz bei Abbruch der Abfrage:
                If IO.File.Exists(TxtName) Then
                    Prompt = " Datei existiert schon! Überschreiben?"
                    JaNein.ShowDialog()
                End If

                If JaNein.DialogResult = DialogResult.Yes Or JaNein.DialogResult = DialogResult.None Then
                    If TxtName.ToLower.EndsWith(".rtf") Then
                        Dim SaveInhalt As String = RPro.Text
                        RPro.Text = BlockInhalt
                        RPro.SaveFile(TxtName)
                        RPro.Text = SaveInhalt
                    Else
                        BlockInhalt = BlockInhalt.Replace(vbCr, "")
                        BlockInhalt = BlockInhalt.Replace(vbLf, vbCrLf)
                        My.Computer.FileSystem.WriteAllText(TxtName, BlockInhalt, False, System.Text.Encoding.Default)
                    End If

                    Xk()
                    RPro.SelectionLength = 0
                End If
            Case "X Ausschneiden"
                Clipboard.SetText(BlockInhalt)
                ' Removes BlockInhalt.Length characters from the caret position. This relies on
                ' the selection starting there and matching BlockInhalt, otherwise Remove can cut
                ' the wrong text or throw. Assigning Text moves the caret, so it is put back
                ' afterwards.
                Dim StartFromBlock As Integer = RPro.SelectionStart
                RPro.Text = RPro.Text.Remove(StartFromBlock, BlockInhalt.Length)
                RPro.SelectionStart = StartFromBlock
            Case "Y Löschen   Entf."
                Dim StartFromBlock As Integer = RPro.SelectionStart
                RPro.Text = RPro.Text.Remove(StartFromBlock, BlockInhalt.Length)
                RPro.SelectionStart = StartFromBlock
            Case "Drucken   Strg+P"
                DruckES = BlockInhalt
                TauscheEasysDruckbefehle()
                Form1.Druck()

        End Select
    End Sub


    Private Sub CmBlockRPro_KeyDown(sender As Object, e As KeyEventArgs) Handles CmBlockRPro.KeyDown
        Select Case e.KeyData
            ' The Delete key removes the block the same way the "Y Löschen" entry does.
            Case Keys.Delete
                e.SuppressKeyPress = True
                CmBlockRPro.Close()
                Dim StartFromBlock As Integer = RPro.SelectionStart
                RPro.Text = RPro.Text.Remove(StartFromBlock, BlockInhalt.Length)
                RPro.SelectionStart = StartFromBlock
            Case Keys.P Or Keys.Control
                CmBlockRPro.Close()
                e.SuppressKeyPress = True
                DruckES = BlockInhalt
                TauscheEasysDruckbefehle()
                Form1.Druck()
        End Select
    End Sub
    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles CmdAbbruch.Click
        ' Cancel passes an empty first name, while OK passes the LSVVorname entry at LsvAdrIndex.
        VornamenRein("")
    End Sub
    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles CmdOK.Click
        VornamenRein(LSVVorname.Items(LsvAdrIndex).Text)
    End Sub
    Private Sub CmLst_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmLst.ItemClicked
        CmLst.Close()
        Select Case e.ClickedItem.ToString
            Case "Abbrechen   <ESCAPE>"
                ListenElementNichtZeigen()
            Case "Drucken   Strg+P"
                ' TabelleInString runs before TabellefürDruckUndSpeicherung is read for printing.
                TabelleInString()
                DruckES = TabellefürDruckUndSpeicherung
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case LeseAbC
                LeseAbSpalteWertAngeben()
            Case PlatzSparendC
                Prompt = ""
                Tmp = ""
                ' Builds a compact listing. Each row is cut at "DSN" (InStr is 1-based, so
                ' DsnPos-1 is the 0-based cut point), "  .  " becomes one space, ". " is removed
                ' and a trailing " ." is dropped. Example: "Meier  .  Hans DSN:3" becomes "Meier
                ' Hans".
                For z = 0 To LsvTab.Items.Count - 1
                    Tmp = LsvTab.Items.Item(z).Text
                    Dim DsnPos As Integer = InStr(LsvTab.Items.Item(z).Text, "DSN")
                    If DsnPos > 0 Then Tmp = Tmp.Remove(DsnPos - 1).Trim
                    Tmp = Tmp.Replace("  .  ", " ")
                    Tmp = Tmp.Replace(". ", "")
                    If Tmp.EndsWith(" .") Then Tmp = Tmp.Remove(Tmp.Length - 2)
                    Prompt = Prompt & Tmp.Trim & vbCrLf
                Next
                ' Each replacement runs once, so runs longer than three spaces can keep more than
                ' one space.
                Prompt = Prompt.Replace("   ", " ")
                Prompt = Prompt.Replace("  ", " ")
                mld.ShowDialog()
            Case "Notizen  F5"
                notizen.ShowDialog()
            Case DBAusListeErstellen
                Dim NrVorhanden = 6
                ' Overwrites exp.daten in PpDaten with the header, the field line and the
                ' Dsn(R)/DefBSI line, then writes the records listed in the table.
                Using w As New IO.StreamWriter(PpDaten & "exp.daten")
                    w.Write(KopfZeile & fHilfeBlock)
                    w.WriteLine()
                    w.Write(ssFZeile)
                    w.WriteLine()
                    w.Write(Dsn(R).ToString & ChrW(7) & DefBSI.ToString)
                    w.WriteLine()
                    For hInc = 1 To LsvTab.Items.Count - 1
                        ' The record number is the Val of the text after the last ":". Every Db
                        ' entry ending in ChrW(7) plus that number is written. Because ChrW(7) is
                        ' part of the match, 12 does not match a record ending in 112.
                        Dim i As Integer = LsvTab.Items.Item(hInc).Text.LastIndexOf(":")
                        NrVorhanden = CInt(Val(LsvTab.Items.Item(hInc).Text.Substring(i + 1)))
                        For i = 1 To Total
                            If Db(i).ToString.EndsWith(ChrW(7) & NrVorhanden.ToString) Then
                                w.Write(Db(i))
                                w.WriteLine()
                            End If
                        Next
                    Next
                    w.Close()
                End Using

                Prompt = "Aus der vorliegenden Exporttabelle wurde die DB namens:" & vbCrLf & PpDaten & "exp.daten erstellt."
                mld.ShowDialog()
            Case LöscheAlleGezDS
                ' At least two records must exist. The matching entries are blanked in Db, then
                ' the background worker runs with LadeVonPlatte set while the list is cleared and
                ' hidden.
                If Total > 1 Then
                    Dim Nrvorhanden As Integer = 0
                    Prompt = "Alle gezeigten Datensätze löschen?"
                    JaNein.DialogResult = DialogResult.None
                    JaNein.ShowDialog()
                    If JaNein.DialogResult <> DialogResult.Yes Then
                        Exit Sub
                    End If
                    For hInc = 1 To LsvTab.Items.Count - 1
                        Dim i As Integer = LsvTab.Items.Item(hInc).Text.LastIndexOf(":")
                        Nrvorhanden = CInt(Val(LsvTab.Items.Item(hInc).Text.Substring(i + 1)))
                        For i = 1 To Total
                            If Db(i).ToString.EndsWith(ChrW(7) & Nrvorhanden.ToString) Then
                                Db(i) = ""
                            End If
                        Next
                    Next
                    LblMoment.Text = "Moment bitte"
                    LblMoment.AccessibleName = "Moment bitte"
                    LblMoment.Visible = True
                    LadeVonPlatte = True
                    BackgroundWorker1.RunWorkerAsync(0)
                    LsvTab.Items.Clear()
                    ListenElementNichtZeigen()
                    Xk()
                Else
                    Prompt = "Der einzige DS Deiner DB kann nicht gelöscht werden!"
                    mld.ShowDialog()
                End If
            Case VerdoppleElement
                ' Appends a copy of the row at LsvTabellenIndex to the end of the list, then
                ' scrolls to the top and focuses row 1.
                Dim Eintrag As String = LsvTab.Items.Item(LsvTabellenIndex).Text
                LsvTab.BeginUpdate()
                LsvTab.Items.Add(Eintrag)
                LsvTab.EndUpdate()
                LsvTab.Items(0).EnsureVisible()
                LsvTab.Items(1).Focused = True
            Case EtikettenC
                ' Labels need all six address fields, which nEFelder counts, and the run stops if
                ' the label dialog returns Abort.
                If nEFelder <> 6 Then
                    Prompt = " Mindestens eins der folgenden Felder fehlt in Deiner DB:" & vbCrLf & " Zuname" & " C.O" &
                              " Vorname" & " Anrede" & " Straße" & " Ort " & vbCrLf & " Der Etikettendruck ist deshalb nicht möglich!"
                    mld.ShowDialog()
                    Exit Sub
                End If

                etikett.ShowDialog()

                If etikett.DialogResult = DialogResult.Abort Then
                    Exit Sub
                End If

                AbstandH = lRandStr
                AbstandV = 0

                ' Einzelwert(0) picks the label height and Einzelwert(2) gives the start position.
                ' A position past the first column moves to the next column and is reduced in
                ' place. Example: type 2 with position 19 is above 16, so it goes to SpalteR with
                ' 3, giving AbstandV=36*3=108.
                Select Case Einzelwert(0)
                    Case 0
                        EtikettenHöhe = 58
                        If Einzelwert(2) > 5 Then
                            AbstandH = SpalteM
                            Einzelwert(2) -= 5
                        End If
                    Case 1
                        EtikettenHöhe = 41
                        If Einzelwert(2) > 7 Then
                            AbstandH = SpalteM
                            Einzelwert(2) -= 7
                        End If
                    Case 2
                        EtikettenHöhe = 36
                        If Einzelwert(2) > 16 Then
                            AbstandH = SpalteR
                            Einzelwert(2) -= 16
                        Else
                            If Einzelwert(2) > 8 Then
                                AbstandH = SpalteL
                                Einzelwert(2) -= 8
                            End If
                        End If
                End Select

                AbstandV = (EtikettenHöhe * Einzelwert(2)) + 0
                EtikettenDruckIstAktiv = True
                SerienMailsZusammenstellen()

            Case SerienBriefeC
                SerienBriefIstAktiv = True
                SerienMailsZusammenstellen()
            Case SerienMail
                EditorOrdner = ""
                ' The prompt shows how many files lie directly in the attachment folder. Yes, or
                ' closing without an answer (None), goes on to build the mails.
                Prompt = My.Computer.FileSystem.GetFiles(PpAAnlagenFürSerienmails, FileIO.SearchOption.SearchTopLevelOnly, "*.*").Count.ToString
                Prompt = "Mailanlagen: " & Prompt & " - fortsetzen?"
                JaNein.DialogResult = DialogResult.None
                JaNein.ShowDialog()
                If JaNein.DialogResult = DialogResult.Yes Or JaNein.DialogResult = DialogResult.None Then
                    SerienMailsZusammenstellen()
                Else
                    Exit Sub
                End If

            Case WechselInTabelle
                ListenElementZeigen()
        End Select
    End Sub


    Private Sub CmLst_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles CmLst.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Return
                ' Pressing Return inside the menu sets IgnorEnter.
                IgnorEnter = True
        End Select
    End Sub

    Private Sub CmRPro_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmRPro.ItemClicked
        ' The search entries differ only in the flags set before SuchInRPro, which are
        ' ZeilenAnfangssucheIstAktiv for searching line starts and KommeVonF3 for continuing a
        ' search.
        CmRPro.Visible = False
        Select Case e.ClickedItem.ToString

            Case "Suchen und Ersetzen...    Strg+E"
                ersetzeText()
            Case GZNLabel
                LabelAnspringen()
            Case GZNSub
                SubAnspringen()
            Case "Hilfe  Strg+Umschalt+H"
                Process.Start(Ppp & "index.htm")
            Case "Memos abrufen/erstellen   Strg+Umschalt+M"
                memo.ShowDialog()
            Case "Notizen  F5"
                notizen.ShowDialog()
            Case "Speichern   Strg+S"
                Kompilieren()
            Case "Suche nach       Strg+F "
                ZeilenAnfangssucheIstAktiv = False
                SuchInRPro()
            Case "Zeilenanfänge durchsuchen"
                ZeilenAnfangssucheIstAktiv = True
                SuchInRPro()
            Case "Weitersuchen      F3"
                KommeVonF3 = True
                SuchInRPro()
            Case "Textbausteine   F2"
                tbs()
            Case ZeigLogDatei
                ' The current editor text is kept in RPro0, and the log is shown read-only in its
                ' place.
                If IO.File.Exists(dBName & ".log.txt") Then
                    RPro0 = RPro.Text
                    RPro.Text = IO.File.ReadAllText(dBName & ".log.txt")
                    RPro.ReadOnly = True
                    Xk()
                Else
                    Prompt = "Es existiert noch keine Log-Datei zur DB!"
                    mld.ShowDialog()
                End If
            Case "Gehe in Zeile..."
                EingabeES = "      Zeilennummer? "
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.TrimEnd
                If EingabeES = "" Then
                    Exit Sub
                End If

                ' Val yields 0 for non-numeric input, which is rejected. Numbers above the line
                ' count only get a message, and the loop below then finds no line, so the caret
                ' stays where it is.
                Dim ZieLN As Integer = CInt(Val(EingabeES.ToString))
                If ZieLN = 0 Then
                    Prompt = uE & vbCrLf & "Hier sind nur Zahlen größer 0 erlaubt!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                RTeile = RPro.Text.Split(vbLf)
                If ZieLN > RTeile.Length Then
                    Prompt = "Die Programmierung hat nur " & RTeile.Length.ToString & " Zeilen!"
                    mld.ShowDialog()
                End If
                Dim Zeile As Integer = 1
                Dim zeichen As Integer = 0
                ZieLN = ZieLN - 1
                ' Adds up each line's length plus one for its LF until the target index is
                ' reached. Example: "ab", "cde", "f" with target 3 puts the caret at 3+4=7, the
                ' start of "f".
                For n = 0 To RTeile.Length - 1
                    If ZieLN = n Then
                        RPro.SelectionStart = zeichen
                        RPro.Focus()
                        Xk()
                        Exit Sub
                    Else
                        zeichen = zeichen + RTeile(n).ToString.Length + 1 '1 Für 1 Zeilenumbruch
                    End If
                Next
        End Select
    End Sub
    Private Sub CmRPro_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles CmRPro.PreviewKeyDown
        Select Case e.KeyData
            ' As in the list menu, Return inside this menu sets IgnorEnter.
            Case Keys.Return
                IgnorEnter = True
        End Select
    End Sub


End Class
