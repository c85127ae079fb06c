' Shows and edits one DM file. The file starts with a header line of three Chr(6)-separated
' fields; each further line is one document, with its line breaks stored as vbBell and its number
' after a final Chr(6). DmLaden reads the file into dm and the parallel Dsn list. ZeigDs turns one
' entry into the screen text of Rtf and records the visit in Verlauf. Sichern turns the screen
' text back into dm(R) and starts BackgroundWorker1, whose completion calls DmLaden again, so the
' view is rebuilt from the written file at LetzteBesuchteR. Navigation and search commands call
' SicherHeit first, and the keys in Rtf_KeyDown and the menus built in Dokumente_Load, matched by
' caption text, lead to the same methods.
Imports System.ComponentModel

Public Class Dokumente
    ''' <summary>
    ''' Captions of the menu items. Dokumente_Load adds them and the ItemClicked handlers compare
    ''' e.ClickedItem.ToString with the same constants, so the text shown and the text matched
    ''' change together here. Captions written as literals in both places must be kept equal by
    ''' hand.
    ''' </summary>
    Const AlphabetVorwärts As String = " Alphabetisch vorwärts   F12"
    Const Alphabetrückwärts As String = " Alphabetisch rückwärts   F11"
    Const AlleDMLZAnfangWeg As String = "Entferne alle Leerzeilen aller Dokumentanfänge"
    Const AlleDmLinks As String = "Alle Zeilen aller Dokumente linksbündig ausrichten"
    Const AlleDmSuE As String = "Suchen und Ersetzen..."
    Const AnfangDerDM As String = "Anfang der Dokumentmappe   Strg+Umschalt+A"
    Const ÄltestesDokument As String = "Ältestes Dokument   Strg+Ä"
    Const BearbeiteAlleDM As String = "Bearbeitungsoptionen für alle Dokumente ..."
    Const BlockAlsTextSpeichern As String = "Speichern als Text"
    Const ChronolVorwärts As String = "Chronologisch vorwärts   F10"
    Const ChronolRückwärts As String = "Chronologisch rückwärts   F9"
    Const DateiGruppeEinfügen As String = "Dateigruppe in die Dokumentmappe einfügen..."
    Const DmDazuC As String = "Dokumentmappe einfügen..."
    ''' <summary>
    ''' Written between a document's first line and its number in every table row. CmExtra and
    ''' TxtTabelle_KeyDown read the number back as the text after the last colon, so the colon must
    ''' stay at the end of this text.
    ''' </summary>
    Const DsnC As String = "  DSN:"
    Const DokumentLfdJahr As String = "Dokument des laufenden Jahres zeigen   Alt+L"
    Const DsnNeu As String = "Dokumentnummern neu vergeben"
    Const EndeDerDM As String = "Ende der Dokumentmappe   Strg+Umschalt+E"
    Const IdentKillC As String = "Identische Zeilen löschen"
    Const JüngstesDokument As String = "Jüngstes Dokument   strg+J"
    Const LöscheAlleGezDS As String = "Lösche alle gezeigten Dokumente"
    Const LöscheBildschirm As String = "Y Bildschirm leeren  Umschalt+Entf."
    Const LöscheDokument As String = "Lösche Dokument   Strg+Umschalt+Entf."
    Const MailZeichenC As String = "abcdefghijklmnopqrstuvwxyz.-_@1234567890"
    Const NeuesDokumentAnlegen As String = "Neues Dokument anlegen   Strg+N"
    Const SpeicherDokumentFürExportTabelleC As String = "Markiere Dokument für ExportTabelle   Strg+Umschalt+S"
    Const SpeicherDokumentInBelDM As String = ". Speichere Dokument in beliebiger DM   Strg+Punkt"
    Const SpeicherDokumentInExportierteDM As String = "Speichere Dokument in der Dokumentmappe Exportiert  (Leertaste)"
    Const SpeicherTxtC As String = "Speichere Dokumentmappe in Textdatei"
    Const TabelleImEditorLadenC As String = "Tabelle in den Editor laden"
    Const WechselInTabelle As String = "- Wechsel zwischen Tabelle und Dokumentmappe   Strg+L"
    Const WortWWLöschen As String = "Wortwiederholungen löschen"
    Const ZeigDieDsn As String = "Dokumentnummer eingeben F6"

    ''' <summary>
    ''' Highest undo slot. UndoDm and UndoOffsetDm are declared with this bound, so they hold 51
    ''' entries, slots 0 to 50.
    ''' </summary>
    Const UndoMaxDM As Integer = 50
    Private blSuccess As Boolean
    Private AmerikaDatum As String = ""
    Private b As String = ""

    Private BehalteLstIndex As Integer = 0
    Private BehaltMax As Integer = -1
    ''' <summary>
    ''' Holds dm indexes (values of R), not document numbers, as strings. BgTabellenAufbau_DoWork
    ''' looks them up with its loop index's ToString, so both sides use the same plain decimal text.
    ''' </summary>
    Private BehaltR As New ArrayList
    Private BlockEnde As Integer = 0

    ''' <summary>
    ''' Set by DmLaden when the first document starts with a valid yyyy.mm.dd date. ZeigDs, Sichern,
    ''' DatumRichtig and the import code then convert the date prefix between the stored yyyy.mm.dd
    ''' and the shown dd.mm.yyyy.
    ''' </summary>
    Private Chronologisch As Boolean
    Private DmDatumZeit As String = ""
    ''' <summary>
    ''' Document numbers parallel to dm: Dsn(i) is the number after the last Chr(6) of dm(i).
    ''' DmLaden puts a 0 at index 0 so that the indexes line up with dm, and GibtsDieDsn never
    ''' returns that slot.
    ''' </summary>
    Private Dsn As New List(Of Integer)
    Private DsnVorhanden As Boolean
    Private EDKAktiv As Boolean
    Private Feld As Array
    ''' <summary>
    ''' Set by NeuesDMAnlegen. The next ZeigDs that records history adds one to every index in
    ''' Verlauf and then clears the flag.
    ''' </summary>
    Private F8Gedrückt As Boolean
    Private GehAufZeile As Integer = 0
    ''' <summary>
    ''' Raised by every Rtf.TextChanged, text set by the program included. ZeigDs clears it after
    ''' loading a document, and SicherHeit reads it to decide whether to ask about saving.
    ''' </summary>
    Private Geändert As Boolean
    Private Ladefehler As Boolean
    Private lBoxIndex As Integer = -1
    Private LeerzeichenSindWeg As Boolean
    Private LstBlockA As Integer = -1
    Private LstBlockE As Integer = -1
    Private MachDSTabelle As Boolean 'soll DS Tabelle aus behaltenen R Nummern erstellen
    Private MesseDieZeit As Single = 0.0F
    Private MLänge As Integer = 0
    ''' <summary>
    ''' When set, the next ZeigDs adds no history entry. ZeigDs clears it on every call, also when
    ''' the number it gets is refused.
    ''' </summary>
    Private NichtVCountHochzählen As Boolean
    ''' <summary>
    ''' Room left on the line for the word split in Rtf_KeyPress. A value of 0 means no split. The
    ''' value 4711 is set when the caret column equals BreiteImText, and later makes the code append
    ''' a line feed instead of a space.
    ''' </summary>
    Private PassenNoch As Integer = 0
    Private R As Integer = 0
    Private result As Boolean
    Private RausHier As Boolean 'wird benötigt wegen Unzugriffbarkeit Rtf
    ''' <summary>
    ''' Caret column, 0-based within the current line, taken on key events.
    ''' </summary>
    Private rR As Integer = 0
    Private sFile As String = ""
    Private SuchHochDrei As Boolean
    Private SuchWort As String = ""
    Private SysContextIstSichtbar As Boolean

    Private TabellenString As String = ""
    Private Total As Integer = 0
    Private UndoCountDM As Integer = 0
    ''' <summary>
    ''' Text snapshots for Zurücknehmen. Rtf_KeyPress fills them from slot 1 upward, one for each
    ''' typed space. DmLaden puts the text it shows into slot 0.
    ''' </summary>
    Private UndoDm(UndoMaxDM) As String
    ''' <summary>
    ''' Caret offsets belonging to the UndoDm snapshots, kept as strings and converted back with
    ''' CInt and CDbl.
    ''' </summary>
    Private UndoOffsetDm(UndoMaxDM) As String
    ''' <summary>
    ''' Current position in Verlauf and VerlaufOffset. It is -1 before any visit; the handlers turn
    ''' that into 0 before writing VerlaufOffset.
    ''' </summary>
    Private VCount As Integer = -1

    ''' <summary>
    ''' Visited dm indexes in order, with VerlaufOffset holding the caret of each visit. ZeigDs
    ''' appends to both lists, while VRückwärts and VVorwärts only move VCount through them.
    ''' </summary>
    Private Verlauf As New List(Of Integer)
    Private VerlaufOffset As New List(Of Integer)
    Private VglDmName As String = ""
    Private VglDmTotal As Integer = 0

    Private Sub AktDMInBeliebDM()
        ' Index and caret are saved because DmLaden rereads the file and reopens the document
        ' named by LetzteBesuchteR. ZeigDs(SicherR) then returns to the same index, and OffsetimDS
        ' restores the caret.
        Dim SicherR As Integer = R
        Dim SicherOff As Long = Rtf.SelectionStart

        ' The dialog gets the trimmed text through the shared TextStringFürDm. DmLaden runs
        ' afterwards, so dm, Dsn and Total are rebuilt from the file.
        TextStringFürDm = Rtf.Text.Trim
        SpeicherInEinerDM.ShowDialog()
        DmLaden()
        OffsetimDS = SicherOff
        ZeigDs(SicherR)
    End Sub

    Private Sub AktuellesDokumentInExportiert()
        Dim SicherR As Integer = R
        Dim SicherOff As Long = Rtf.SelectionStart

        ' The screen text is handed over with a trailing Chr(6), the separator that ends a
        ' document's text in the stored form. No number follows it.
        NeuenStringInDmSpeichern(PpDokumente & "exportiert.esd", Rtf.Text & Chr(6))
        Prompt = "Aktuelles Dokument wurde in der DM " & PpDokumente & "Exportiert gespeichert."
        mld.ShowDialog()
        DmLaden()
        OffsetimDS = SicherOff
        ZeigDs(SicherR)
    End Sub

    Private Sub AlsMailversenden()
        ' Both paths are lowercased and have forward slashes turned into backslashes, so the check
        ' holds whichever case or separator dMName was opened with.
        If dMName.ToLower.Replace("/", "\") = PpDokumente.ToLower.Replace("/", "\") & "gesendetemails.esd" Then
            DokumentAlsAnlageInMail = False
            Prompt = "In der Dokumentmappe ""Gesendete Mails"" steht diese Funktion nicht zur Verfügung!"
            mld.ShowDialog()
            Exit Sub
        End If
        DirektNachMailenStartmenü = True
        SicherHeit()
        ' The mail is prepared only when SicherHeit asked nothing (None) or got No. After OK,
        ' SicherHeit has saved and nothing further happens here; any other result also skips it.
        If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
            Dim SicherR As Integer = R
            DruckES = Rtf.Text
            ' The search for the next section marker starts one character past the caret. When the
            ' caret is at the very end it starts at the caret instead, because a start index equal
            ' to the length is the largest one IndexOf accepts.
            Dim id As Integer = If(Rtf.SelectionStart = Rtf.Text.Length, 0, 1)
            ' This cuts out the section around the caret. Everything from the next line that
            ' starts with ## is dropped. Then everything up to the last ## before the caret is
            ' dropped, plus three characters: the two hashes and the one after them. For
            ' 'A\n##\nB\n##\nC' with the caret before B, DruckES ends as 'B'.
            Dim DS As Integer = DruckES.IndexOf(vbLf & "##", Rtf.SelectionStart + id)
            If DS <> -1 Then DruckES = DruckES.Remove(DS)
            Dim DA As Integer = DruckES.ToString.LastIndexOf("##")
            If DA <> -1 Then DruckES = DruckES.Remove(0, DA + 3)
            TauscheEasysDruckbefehle()
            Dim L As String = "0"
            ' Strips the codes *X010* to *X095*, written with a leading 0 while i is 95 or less,
            ' and then *X100* to *X190*, all in steps of 5.
            For i = 10 To 190 Step 5
                If i > 95 Then L = ""
                DruckES = DruckES.Replace("*X" & L & i.ToString & "*", "")
            Next
            ' The first line of the cut section becomes the subject. A section without any line
            ' feed gives an empty subject.
            If DruckES.Contains(vbLf) Then BetreffAusDM = DruckES.Substring(0, DruckES.IndexOf(vbLf)) Else BetreffAusDM = ""
            If DokumentAlsAnlageInMail Then
' The code jumps back here until WriteAllText accepts the entered name. An empty entry leaves the
' method instead.
ho:
                EingabeES = " Anlagenname? *.txt "
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.TrimEnd
                If EingabeES = "" Then Exit Sub
                EingabeES = PpAAnlagen & EingabeES & ".txt"
                Try
                    My.Computer.FileSystem.WriteAllText(EingabeES, DruckES, False)
                Catch ex As Exception
                    Prompt = "Als Anlagenname sind nur gültige Dateinamen zulässig." & vbCrLf &
                        "Sonderzeichen wie \ * oder ? sind unzulässig."
                    mld.ShowDialog()
                    GoTo ho
                End Try
            End If
            ' Me.Close runs Dokumente_FormClosed. There, unless EDKAktiv is set,
            ' DirektNachMailenStartmenü set above keeps the file browser from reopening.
            Me.Close()
            MailAdresseAusDS = "@"
            MailenAusFE = True
            Gießkanne(MailAdresseAusDS)
        End If
        ' Reset, so that a later test of sna.DialogResult does not see this answer.
        sna.DialogResult = DialogResult.None
    End Sub

    Private Sub ÄDokument()
        SicherHeit()
        If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
            ' Tries the numbers 1 to Total in turn and shows the first one present, which is the
            ' lowest number in that range. Numbers above Total are not tried.
            For i = 1 To Total
                GibtsDieDsn(i)
                If DsnVorhanden Then
                    OffsetimDS = 0
                    ZeigDs(R)
                    Exit Sub
                End If
            Next
        End If
        sna.DialogResult = DialogResult.None
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Runs on the worker thread. The write itself is the SpeicherDM(dMName) call inside
        ' TimeConsumingOperation; the reload follows in RunWorkerCompleted on the form's thread.
        Dim w As Integer = CInt(Fix(e.Argument))
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        e.Cancel = TimeConsumingOperation(worker, w)
        If worker.WorkerSupportsCancellation Then
            w = 0
            e.Cancel = True
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' DmLaden rebuilds dm, Dsn and Total from the file just written and reopens the document
        ' whose number is in LetzteBesuchteR. Sichern and the other callers set that value before
        ' they start the worker.
        LblMoment.Visible = False
        DmLaden()
        SupressSound = False
        Xk()
    End Sub
    Private Function TimeConsumingOperation(ByVal bw As System.ComponentModel.BackgroundWorker, ByVal sleepPeriod As Integer) As Integer
        blSuccess = True

        SpeicherDM(dMName)
        Return CInt(result)
    End Function

    Private Sub BearbeiteGanzeDM()
        ' The warning comes first. Then CmAlleDM opens with its first item selected, and the
        ' chosen action runs in CmAlleDM_ItemClicked.
        SupressSound = False
        IgnorEnter = True
        Prompt = "Wichtige Hinweise vor der Konvertierung:" & vbCrLf &
           "Die konvertierte Dm wird sofort gespeichert." & vbCrLf &
           "Somit kann die Änderung Deiner DM nicht rückgängig gemacht werden!" & vbCrLf &
           "Ferner musst Du bei einer chronologisch sortierten DM darauf achten," & vbCrLf &
           "dass Du keine Zahlen austauschst, da hierdurch Deine DM mit hoher" & vbCrLf &
           "Wahrscheinlichkeit zerstört wird!"
        mld.ShowDialog()
        CmAlleDM.Show()
        CmAlleDM.Items(0).Select()
    End Sub

    Private Sub BehaltRFürTabelle()
        ' Stores the dm index R as text, not the document number. BgTabellenAufbau_DoWork compares
        ' it with its loop index when MachDSTabelle is set.
        BehaltR.Add(R.ToString)
        If DateiMarkierungI = 1 Then Form1.Snd("DateiMarkierung.wav")
    End Sub

    Private Sub BerechneAnzahlDokumente(ByVal DmFile As String)
        Dim line = ""
        VglDmTotal = -1
        Using sw As New IO.StreamReader(DmFile)
            Do
                VglDmTotal += 1
                line = sw.ReadLine
            Loop Until line = Nothing
            sw.Close()
        End Using
    End Sub

    Private Sub BlockanfangMarkieren()
        ' Only the caret is stored. BlockEndeMarkieren puts the two ends in order later, so the
        ' start may lie after the end.
        BlockAnfang = Rtf.SelectionStart
        XBA()
    End Sub

    Private Sub BlockEndeMarkieren()
        BlockEnde = Rtf.SelectionStart
        ' Swaps the ends when the start was marked behind the end, so SelectionLength and the
        ' Remove lengths in CmBlock are not negative.
        If BlockAnfang > BlockEnde Then
            Dim UmWie As Integer = BlockAnfang
            BlockAnfang = BlockEnde
            BlockEnde = UmWie
        End If
        Rtf.SelectionStart = BlockAnfang
        Rtf.SelectionLength = BlockEnde - BlockAnfang
        BlockInhalt = Rtf.SelectedText
        If BlockInhalt = "" Then
            Prompt = "Kein Block markiert." & vbCrLf &
            "Der Blockanfang und das Blockende sind identisch!"
            mld.ShowDialog()
            Exit Sub
        End If
        ' A block starting with http has its line breaks removed, so a link wrapped over several
        ' lines is handled as one string.
        If BlockInhalt.ToLower.StartsWith("http") Then
            BlockInhalt = BlockInhalt.Replace(vbLf, "")
            BlockInhalt = BlockInhalt.Replace(vbCr, "")
        End If
        If BESoundI = 1 Then Form1.Snd("Blockende.wav")
        CmBlock.Show()
    End Sub

    Private Sub ChronVor()
        SicherHeit()
        If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
            ' Walks upward from the current number to GrößteDsn and shows the first number still
            ' present, stepping over gaps left by deleted documents. With 5 and 8 present and 6
            ' and 7 gone, the step from 5 shows 8. If nothing is found, the view stays where it
            ' is.
            For i = Dsn(R) + 1 To GrößteDsn
                GibtsDieDsn(i)
                If DsnVorhanden Then
                    OffsetimDS = 0
                    ZeigDs(R)
                    Exit Sub
                End If
            Next
            xf()
        End If
        sna.DialogResult = DialogResult.None
    End Sub
    Private Sub ChronZurück()
        SicherHeit()
        If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
            ' The same walk downward to 0. GibtsDieDsn ignores index 0 of Dsn, so the number 0
            ' itself never matches.
            For i = Dsn(R) - 1 To 0 Step -1
                GibtsDieDsn(i)
                If DsnVorhanden Then
                    OffsetimDS = 0
                    ZeigDs(R)
                    Exit Sub
                End If
            Next
            xf()
        End If
        sna.DialogResult = DialogResult.None
    End Sub

    Private Sub Cm_KeyDown(sender As Object, e As KeyEventArgs) Handles Cm.KeyDown
        Select Case e.KeyData
            ' Space on the open menu stores the document in the exported DM, as the caption of
            ' SpeicherDokumentInExportierteDM says.
            Case Keys.Space
                Cm.Close()
                e.SuppressKeyPress = True
                AktuellesDokumentInExportiert()
        End Select
    End Sub

    Private Sub Cm_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Cm.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Enter
                IgnorEnter = True
        End Select
    End Sub

    ''' <summary>
    ''' Dispatches by the clicked item's text. Every literal here must equal, character for
    ''' character and spaces included, the caption that Dokumente_Load added.
    ''' </summary>
    Private Sub Cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles Cm.ItemClicked
        Cm.Close()
        ' Writes the caret into the current history entry before any jump, so VRückwärts can later
        ' return to this spot.
        If VCount = -1 Then VCount = 0
        VerlaufOffset(VCount) = Rtf.SelectionStart
        Dim Wahl As String = e.ClickedItem.ToString
        If Wahl = "Formatiert ab Fokuszeile den Absatz   Alt+F / AltGr+F" Then
            ' FormatiertModul1 works on the copy in GanzerTextES, which is then written back. The
            ' caret returns to the start of the line where the formatting began.
            GanzerTextES = Rtf.Text
            BlockAnfang = Rtf.GetFirstCharIndexOfCurrentLine
            FormatiertModul1(Rtf.GetLineFromCharIndex(BlockAnfang))
            Rtf.Text = GanzerTextES
            Rtf.SelectionStart = BlockAnfang
            Exit Sub
        End If
        If Wahl = SpeicherDokumentInBelDM Then AktDMInBeliebDM() : Exit Sub
        If Wahl = "Globale Websuche für Fokuswort oder markierten Text  Strg+G" Then GoogleSuche() : Exit Sub
        If Wahl = "Mail schreiben mit Dokument als Anlage  Strg+Alt+Umschalt+M" Then DokumentAlsAnlageInMail = True : AlsMailversenden() : Exit Sub
        If Wahl = "Mail schreiben   Strg+M" Then AlsMailversenden() : Exit Sub
        If Wahl = "Programme / FAQs" Then
            HolFokuswort(Rtf.Text, Rtf.SelectionStart)
            ' RskEs carries the text from the caret on into MyApps. If KommtVonRskZurück comes
            ' back set, that tail is replaced by the returned RskEs, and the caret goes TfEs
            ' characters past its old place.
            RskEs = Rtf.Text.Substring(Rtf.SelectionStart)
            MyApps.ShowDialog()
            If KommtVonRskZurück Then
                KommtVonRskZurück = False
                Dim Sicher As Integer = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Substring(0, Sicher) & RskEs
                Rtf.SelectionStart = TfEs + Sicher
            End If
            If GibMyAppsVarAus Then
                GibMyAppsVarAus = False
                Dim Sicher As Integer = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, MyAppsVar)
                Rtf.SelectionStart = Sicher + MyAppsVar.Length
            End If
            Exit Sub
        End If
        If Wahl = "Bearbeitungsoptionen ..." Then CmBearb.Show() : CmBearb.Items(0).Select() : Exit Sub
        If Wahl = BearbeiteAlleDM Then BearbeiteGanzeDM() : Exit Sub
        ' The caption contains BreiteImText as it was when Dokumente_Load built the menu. If the
        ' width changes later, this comparison no longer matches the item.
        If Wahl = "Formatiere das Dokument auf " & BreiteImText.ToString & " Zeichen" Then
            EingabeES = Rtf.Text
            ' FormatierAuf100 returns its result in DruckES. SelectionStart is set to 0 first, so
            ' the caret lies inside the new text.
            FormatierAuf100(EingabeES, BreiteImText)
            Rtf.SelectionStart = 0
            Rtf.Text = DruckES
            Xk()
            Exit Sub
        End If
        If Wahl = DateiGruppeEinfügen Then
            Dim AnzTXt As Integer
            Dim datteils As String
            ' A new dialog each time: Mono's keeps the node chosen last, which the rebuilt tree no longer holds, so no key moves in it.
            FolderDialog = New FolderBrowserDialog With {.RootFolder = Environment.SpecialFolder.MyComputer, .ShowNewFolderButton = False}
            FolderDialog.ShowDialog()
            Dim istOK As Boolean = True
            If FolderDialog.SelectedPath = "" Then Exit Sub
            ' Only .txt files are counted and imported. The prompt below shows both the count of
            ' all files and the count of importable ones.
            AnzTXt = 0
            Dim dateien = My.Computer.FileSystem
            For Each datteils In dateien.GetFiles(
                FolderDialog.SelectedPath)
                If dateien.GetFileInfo(datteils).Extension.ToLower = ".txt" Then AnzTXt += 1
            Next
            If AnzTXt > 0 Then
                Prompt = dateien.GetFiles(FolderDialog.SelectedPath).Count.ToString & " Dateien gibt es in " & FolderDialog.SelectedPath & vbCrLf
                Prompt &= AnzTXt.ToString & " Dateien können in Deine DM übernommen werden." & vbCrLf
                Prompt &= "Fortsetzen?"
                ' With one file, 'Dateien können' becomes 'Datei kann'. The first prompt line says
                ' 'Dateien gibt' and is not touched.
                If AnzTXt = 1 Then Prompt = Prompt.ToString.Replace("en könne", " kan")
                Dim Antwort As DialogResult = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNo)
                If Antwort = Windows.Forms.DialogResult.Yes Then
                    Prompt = "Soll ich als erste Dokumentzeile den Dateinamen mit übernehmen?"
                    Dim MitDateiname As DialogResult = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
                    Dim DOS As DialogResult = MessageBox.Show("Sind das alte Dos-Dateien?", "Abfrage", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
                    ' DF is set to 6 when today's date is to be used; otherwise it stays -1. The
                    ' question is asked only in a chronological DM.
                    Dim DF As Integer = -1
                    If Chronologisch Then
                        Prompt = "Aktuell nutzt Du eine chronologisch sortierte DM." & vbCrLf &
                            "Soll Easys das Tagesdatum verwenden, drücke ein ""j""" & vbCrLf &
                            "soll Easys das Datum aus den jeweiligen Dateianfängen holen, drücke ein ""n""" & vbCrLf &
                            "Haben die Dateien kein Anfangsdatum, ist nur ""j"" möglich!"
                        Dim dtm As DialogResult = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
                        If dtm = Windows.Forms.DialogResult.Yes Then DF = 6
                    End If
                    xW()
                    LblMoment.Text = "Moment bitte"
                    LblMoment.Visible = True
                    LblMoment.Focus()
                    LblMoment.AccessibleName = "Moment bitte"
                    b = ""
                    Dim DatumText As String = ""
                    Dim FehlerString As String = ""
                    For Each Datteils In dateien.GetFiles(FolderDialog.SelectedPath)
                        If dateien.GetFileInfo(Datteils).Extension.ToLower = ".txt" Then
                            If DOS = Windows.Forms.DialogResult.Yes Then
                                ' The DOS answer picks the encoding used to read the file. In both
                                ' cases carriage returns are dropped and line feeds become vbBell,
                                ' the stored line separator.
                                b = dateien.ReadAllText(Datteils, System.Text.Encoding.UTF7)
                            Else
                                b = dateien.ReadAllText(Datteils, System.Text.Encoding.UTF8)
                            End If
                            b = b.ToString.Replace(vbCr, "")
                            b = b.ToString.Replace(vbLf, vbBell)
                            Dim name As String = dateien.GetFileInfo(Datteils).Name.ToLower
                            ' Only the first letter of the lowercased file name is capitalised.
                            If name.Length > 0 Then name = name.ToString.Substring(0, 1).ToUpper & name.ToString.Substring(1)
                            If Chronologisch Then
                                If DF = 6 Then
                                    DatumText = AmiTagesDatum
                                Else
                                    ' Reads a dd.mm.yyyy date from the file's first ten
                                    ' characters, rebuilds it as yyyy.mm.dd, and cuts those ten
                                    ' characters off the text. Assigning the string to a Date
                                    ' throws for a non-date; the Catch then records the file in
                                    ' FehlerString and skips it.
                                    DatumText = b.ToString.Substring(6, 4) & "." & b.ToString.Substring(3, 2) & "." & b.ToString.Substring(0, 2)
                                    b = b.Substring(10)
                                    Try : Dim Datum As Date = DatumText : Catch : FehlerString &= Datteils.ToString & " beginnt nicht mit einem gültigen Datum!" & vbCrLf : Continue For : End Try
                                End If
                            End If
                            ' The file name line goes in first and the date is put in front of it.
                            ' The result is date, space, name, vbBell, text, so the date stays at
                            ' the very start of the entry.
                            If MitDateiname = Windows.Forms.DialogResult.Yes Then b = name & vbBell & b
                            If Chronologisch Then b = DatumText & " " & b
                            ' Every imported document gets number 1 after its Chr(6). Total grows
                            ' first, so the new entries fill dm from Total+1 onward.
                            ' DsnInDMNeuVergeben is called after the loop, before the save.
                            b &= Chr(6) & "1"
                            Total += 1
                            dm(Total) = b
                        End If
                    Next
                    If FehlerString <> "" Then
                        Prompt = "Folgende Fehler traten beim Import auf:" & vbCrLf &
                            FehlerString &
                            "Diese Dateien wurden nicht in die DM eingefügt!"
                        mld.ShowDialog()
                    End If
                    Application.DoEvents()
                    DsnInDMNeuVergeben()
                    ' The save runs in the background, and its completion reloads the DM from the
                    ' file once it has been written.
                    BackgroundWorker1.RunWorkerAsync(0)
                    LblMoment.Visible = False
                    Form1.TimerWartenBeep.Enabled = False
                    Xk()
                End If
            Else
                xf()
            End If
            Exit Sub
        End If
        If Wahl = "Gehe in Zeile..." Then
            EingabeES = "      Zeilennummer? "
            WortEingabe.ShowDialog()
            EingabeES = EingabeES.TrimEnd
            If EingabeES <> "" Then
                GehAufZeile = CInt(Val(EingabeES.ToString))
                GazSub()
            End If
            Exit Sub
        End If
        If Wahl = "Nächsten Abschnitt anspringen   F4" Then SuchHochDrei = False : ZumNächstenAbschnittOderHochDrei(vbLf & "##") : Exit Sub
        If Wahl = "Vorherigen Abschnitt anspringen   Umschalt+F4" Then VorherigenAbschnittAnspringen() : Exit Sub
        If Wahl = "Speichern   Strg+S" Then Sichern() : Exit Sub
        If Wahl = NeuesDokumentAnlegen Then NeuesDMAnlegen() : Exit Sub
        If Wahl = DmDazuC Then
            Dim SicherOff As Integer = Rtf.SelectionStart
            DateiEinfügen.Close()
            ' Opens the file browser for .esd files. The chosen path comes back in EDatei; an
            ' empty EDatei means nothing was chosen.
            DirektOrdner = ""
            Explorer = True
            JokerES = "*.esd"
            MMailZufügen = True
            DateiEinfügen.ShowDialog()
            MMailZufügen = False
            DateiEinfügen.Close()
            Dateiliste.Clear() : Clipboard.Clear()
            Form1.Visible = False
            Dim EDat As String = ""
            If EDatei <> "" Then
                LblMoment.Text = "Moment bitte"
                LblMoment.Visible = True
                LblMoment.AccessibleName = "Moment bitte"
                LblMoment.Focus()
                Prompt = ""
                ' The other DM's first line, its header, is read and dropped. Each further line is
                ' appended after Total until ReadLine returns Nothing or an empty line, which VB's
                ' = also treats as Nothing. The last increment lands on that end, hence Total -=
                ' 1.
                Using sw As New IO.StreamReader(EDatei)
                    Dim line = sw.ReadLine
                    Do
                        Total += 1
                        dm(Total) = sw.ReadLine
                    Loop Until dm(Total) = Nothing
                    Total -= 1
                    sw.Close()
                End Using
                If Prompt <> "" Then
                    Prompt = "Das Einfügen ist nicht möglich, weil die andere DM kein" & vbCrLf &
                        "gültiges Datum im Format TT.MM.JJJJ enthält." & vbCrLf &
                        "Der Import wird abgebrochen und die DM geschlossen!" & vbCrLf &
                        "Das fragliche Dokument lautet:" & vbCrLf &
                        AmerikaDatum
                    mld.ShowDialog()
                    Me.Close()
                    Exit Sub
                End If
                ' Appended entries keep the numbers they had in the other DM, which can repeat
                ' numbers already present here. DsnInDMNeuVergeben is called before the save, as
                ' after the folder import.
                DsnInDMNeuVergeben()
                Application.DoEvents()
                BackgroundWorker1.RunWorkerAsync(0)
                Xk()
            End If
            Exit Sub
        End If
        If Wahl = SpeicherDokumentInExportierteDM Then AktuellesDokumentInExportiert() : Exit Sub
        If Wahl = SpeicherDokumentFürExportTabelleC Then BehaltRFürTabelle() : Exit Sub
        If Wahl = SpeicherTxtC Then
            Dim UmWie As DialogResult = MessageBox.Show("Soll zwischen die Dokumente ein Trennzeichen eingefügt werden?", "Abfrage", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
            Dim DateiName As String = My.Computer.FileSystem.GetFileInfo(dMName).Name
            DateiName = ppEditor & DateiName & ".txt"
            ' Index and caret are saved, because the export below rewrites the dm entries in place
            ' and DmLaden reloads the DM afterwards.
            Dim SicherR As Integer = R, SicherOff As Long = Rtf.SelectionStart
            Using writer As New System.IO.StreamWriter(DateiName)
                For i = 1 To Total
                    ' Cuts each entry at its last Chr(6), dropping the number, turns vbBell back
                    ' into CRLF and trims. This changes dm(i) itself, so the DmLaden call after
                    ' the loop is what restores the stored form.
                    dm(i) = dm(i).Remove(dm(i).LastIndexOf(Chr(6)))
                    dm(i) = dm(i).Replace(vbBell, vbCrLf)
                    dm(i) = dm(i).Trim
                    If UmWie = Windows.Forms.DialogResult.Yes Then
                        ' With separators, each document is followed by an empty line and '##
                        ' nächstes Dokument', the same ## marker that the section jumps look for.
                        writer.Write(dm(i) & vbCrLf & vbCrLf & "## nächstes Dokument")
                    Else
                        writer.Write(dm(i) & vbCrLf)
                    End If
                    writer.WriteLine()
                Next
                writer.Close()
            End Using
            DmLaden()
            OffsetimDS = SicherOff
            ZeigDs(SicherR)
            Prompt = "Der Export ist fertig. Die Textdatei hat den Namen:" & vbCrLf &
                DateiName
            mld.ShowDialog()
            Exit Sub
        End If
        If Wahl = Alphabetrückwärts Then
            SicherHeit()
            If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                OffsetimDS = 0
                ' Steps by index, which is the order of the file. ZeigDs refuses 0 and values past
                ' Total, so stepping does not wrap at the first or last document.
                ZeigDs(R - 1)
            End If
            sna.DialogResult = DialogResult.None

            Exit Sub
        End If
        If Wahl = AlphabetVorwärts Then
            SicherHeit()
            If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                OffsetimDS = 0
                ZeigDs(R + 1)
            End If
            sna.DialogResult = DialogResult.None

            Exit Sub
        End If
        If Wahl = ChronolRückwärts Then ChronZurück() : Exit Sub
        If Wahl = ChronolVorwärts Then ChronVor() : Exit Sub
        If Wahl = DokumentLfdJahr Then ZeigDokumentDesLaufendenJahres() : Exit Sub
        If Wahl = ZeigDieDsn Then HoleDs() : Exit Sub
        If Wahl = AnfangDerDM Then
            SicherHeit()
            If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                OffsetimDS = 0
                ZeigDs(1)
            End If
            sna.DialogResult = DialogResult.None
            Exit Sub
        End If
        If Wahl = ÄltestesDokument Then
            ÄDokument()
            Exit Sub
        End If

        If Wahl = EndeDerDM Then
            SicherHeit()
            If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                OffsetimDS = 0
                ZeigDs(Total)
            End If
            sna.DialogResult = DialogResult.None
            Exit Sub
        End If
        If Wahl = JüngstesDokument Then
            SicherHeit()
            If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                ' Shows the highest number. If GrößteDsn is not present, R stays as it was and the
                ' current document is shown again.
                GibtsDieDsn(GrößteDsn)
                OffsetimDS = 0
                ZeigDs(R)
            End If
            sna.DialogResult = DialogResult.None
            Exit Sub
        End If
        If Wahl = "Suche nach       Strg+F " Then TextsucheVorwärts() : Exit Sub
        If Wahl = "Suchen und Ersetzen...    Strg+E" Then ersetzeText() : Exit Sub
        If Wahl = "Tabellenaufbau   F1 " Then
            SicherHeit()
            If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                EingabeES = "Tabellenaufbau   F1 "
                WortEingabe.ShowDialog()
                BgStarteTabellenaufbau()
            End If
            sna.DialogResult = DialogResult.None
            Exit Sub
        End If
        If Wahl = TabelleAusBehaltenenRC Then If BehaltR.Count > 0 Then MachDSTabelle = True : BgStarteTabellenaufbau()
        If Wahl = WechselInTabelle Then WechselInDieTabelle() : Exit Sub
        If Wahl = "Zeilenanfänge durchsuchen" Then
            ZeilenAnfangssucheIstAktiv = True
            TextsucheVorwärts()
            Exit Sub
        End If
        If Wahl = "Weitersuchen      F3" Then
            ' In VB, SuchWort <> Nothing is also False for an empty string, so F3 needs an earlier
            ' search word.
            If SuchWort <> Nothing Then Suchlauf()
            Exit Sub
        End If
        If Wahl = "Drucken   Strg+P" Then
            DruckES = Rtf.Text
            TauscheEasysDruckbefehle()
            Form1.Druck()
            Exit Sub
        End If
        If Wahl = " Prüfung auf guten Schreibstil   Strg+Umschalt+G" Then GuterStilAnalyse(Rtf.Text) : Exit Sub
        If Wahl = "Verlauf rückwärts   Alt+Pfeillinks" Then VRückwärts() : Exit Sub
        If Wahl = "Verlauf vorwärts   Alt+Pfeilrechts" Then VVorwärts() : Exit Sub
        If Wahl = UniCodeC Then UniCodeEingabe() : Exit Sub
    End Sub

    Private Sub CmAlleDM_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmAlleDM.ItemClicked
        ' WasMache picks the bulk action: 1 aligns lines left, 2 removes leading empty lines, 3
        ' replaces text. DsnNeu and unknown items return before the loop.
        CmAlleDM.Close()
        Dim WasMache As Integer = 1
        Dim item As String = e.ClickedItem.ToString
        If item = AlleDmLinks Then
        ElseIf item = AlleDMLZAnfangWeg Then
            WasMache = 2
        ElseIf item = AlleDmSuE Then
            ersetzZeichenkette.Close()
            ersetzZeichenkette.ShowDialog()
            If ersetzZeichenkette.DialogResult = Windows.Forms.DialogResult.OK Then
                WasMache = 3
            Else
                Exit Sub
            End If
        ElseIf item = DsnNeu Then
            DsnInDMNeuVergeben()
            BackgroundWorker1.RunWorkerAsync(0)
            Xk()
            Exit Sub
        Else
            Exit Sub
        End If
        xW()
        Dim Treffer As Integer = 0
        ' Runs over dm from 1 to the first empty entry. The slots past Total are Nothing after the
        ' ReDim in DmLaden, and = "" matches them too.
        For z As Long = 1 To 64000
            If dm(z) = "" Then Exit For
            ' Splits each entry at its last Chr(6). AnfangDm is the text and EndeDm is the
            ' separator with the number, so actions 1 and 3 never touch the number.
            Dim AnfangDm As String = dm(z).ToString.Substring(0, dm(z).LastIndexOf(Chr(6)))
            Dim EndeDm As String = dm(z).ToString.Substring(dm(z).LastIndexOf(Chr(6)))
            Select Case WasMache
                Case 1
                    AnzahlTrefferinEinemString(AnfangDm, vbBell & " ")
                    Treffer += AnzahlTreffer
                    ' Repeats until no vbBell is followed by a space, so all leading spaces of a
                    ' line go: vbBell & "   x" ends as vbBell & "x". Treffer counts the
                    ' vbBell-space pairs found before the replacing starts.
                    Do : AnfangDm = AnfangDm.Replace(vbBell & " ", vbBell) : Loop Until Not AnfangDm.Contains(vbBell & " ")
                    dm(z) = AnfangDm & EndeDm
                Case 2
                    Do
                        ' Removes one vbBell at a time from the entry's start and trims, so spaces
                        ' between those empty lines go as well. Each removed vbBell counts as one
                        ' hit.
                        If Not dm(z).StartsWith(vbBell) Then Exit Do
                        dm(z) = dm(z).Substring(1).Trim
                        Treffer += 1
                    Loop
                Case 3
                    ' Uses WortEins and WortZwei as ersetzZeichenkette left them when it closed
                    ' with OK.
                    AnzahlTrefferinEinemString(AnfangDm, WortEins)
                    AnfangDm = AnfangDm.Replace(WortEins, WortZwei)
                    Treffer += AnzahlTreffer
                    dm(z) = AnfangDm & EndeDm
            End Select
        Next
        Form1.TimerWartenBeep.Enabled = False
        ' The edited dm is saved in the background, and the result dialog is shown while the save
        ' runs.
        BackgroundWorker1.RunWorkerAsync(0)
        Prompt = "Ergebnis der Bearbeitung:" & vbCrLf
        If WasMache = 3 Then
            Prompt &= "Anzahl ausgetauschter Zeichenketten " & Treffer.ToString
        ElseIf WasMache = 2 Then
            Prompt &= "Anzahl entfernter Leerzeilen " & Treffer.ToString
        ElseIf WasMache = 1 Then
            Prompt &= "Anzahl neu ausgerichteter Zeilen " & Treffer.ToString
        End If
        mld.ShowDialog()
    End Sub

    Private Sub CmBearb_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmBearb.ItemClicked
        CmBearb.Close()
        If VCount = -1 Then VCount = 0
        VerlaufOffset(VCount) = Rtf.SelectionStart
        Dim Wahl As String = e.ClickedItem.ToString
        ' JahresKalenderBblattErstellen leaves its text in EingabeES. The text is inserted at the
        ' caret, and the caret stays in front of it.
        If Wahl = JKBlattC Then
            Dim S As Integer = Rtf.SelectionStart
            JahresKalenderBblattErstellen()
            Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, EingabeES)
            Rtf.SelectionStart = S
            Xk()
            Exit Sub
        End If
        If Wahl = "Monatstage einfügen..." Then
            Dim S As Integer = Rtf.SelectionStart
            ErstelleMonatsTage()
            Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, EingabeES)
            Rtf.SelectionStart = S
            Xk()
            Exit Sub
        End If
        If Wahl = "öffnen mit ...   Strg+Ö" Then
            ' The word at the caret, or the selection if there is one, goes to öffnen through
            ' ÖffneDieDatei.
            HolFokuswort(Rtf.Text, Rtf.SelectionStart)
            ÖffneDieDatei = FokusWort
            If Rtf.SelectionLength > 0 Then ÖffneDieDatei = Rtf.SelectedText
            öffnen.ShowDialog()
            Exit Sub
        End If
        If Wahl = "Kurzschriftausgabe" Then
            Dim Larm As Long
            b = Rtf.Text
            Larm = 0
            ' Line feeds become CRLF in the input file for the external program.
            b = b.Replace(vbLf, vbCrLf)
            ' The working directory is set to Ppp, so that bks.exe and its relative argument
            ' bkstxt are found there. Shell runs the program hidden and waits up to 60000 ms. The
            ' result is then read from bkstxt.brl.
            ChDir(Ppp)
            My.Computer.FileSystem.WriteAllText(Ppp & "bkstxt", b, False, System.Text.Encoding.Default)
            Larm = Shell(Chr(34) & "bks.exe" & Chr(34) & " bkstxt", AppWinStyle.Hide, True, 60000)
            b = My.Computer.FileSystem.ReadAllText(Ppp & "bkstxt.brl")
            b = b.Replace("�", "&")
            Rtf.Text = b
            Rtf.Focus()
            Xk()
            Exit Sub
        End If
        If Wahl = "3 Alle Leerzeilen entfernen" Then
            ' First strips spaces before each line feed until none is left, so lines holding only
            ' spaces become empty. Then it collapses double line feeds until none remain: 'a  \n
            ' \n\nb' ends as 'a\nb'.
            Rtf.SelectionStart = 0
            Rtf.Visible = False
            Do : Rtf.Text = Rtf.Text.Replace(" " & vbLf, vbLf) : Loop Until Not Rtf.Text.Contains(" " & vbLf)
            Do : Rtf.Text = Rtf.Text.Replace(vbLf & vbLf, vbLf) : Loop Until Not Rtf.Text.Contains(vbLf & vbLf)
            Rtf.Visible = True
            Xk()
            Exit Sub
        End If
        If Wahl = LöscheDokument Then DokumentLöschen() : Exit Sub
        If Wahl = "Rückübersetzung von Kurzschrift" Then
            ZurückNachVollschrift(Rtf.Text)
            Rtf.SelectionStart = 0
            Rtf.Text = Prompt
            Exit Sub
        End If
        If Wahl = WortWWLöschen Then
            b = Rtf.Text
            ' Line feeds become the token qqq between spaces, so a word is only compared with the
            ' word right before it and never across a line break. 'der der Hund' becomes 'der Hund
            ' ', because each kept word gets a trailing space.
            b = b.Replace(vbLf, " qqq ")
            Dim Feld2() As String = b.Split(Chr(32))
            Dim NB As String = Feld2(0).ToString & " "
            For z = 0 To Feld2.Length - 1
                If z > 0 Then
                    If Feld2(z) = Feld2(z - 1) Then GoTo weg
                    NB &= Feld2(z).ToString & " "
                End If
weg:        Next
            ' The qqq tokens turn back into line feeds, and the space after each goes with it.
            NB = NB.Replace("qqq ", vbLf)
            Rtf.SelectionStart = 0
            Rtf.Text = NB
            Xk()
            Exit Sub
        End If
        If Wahl = IdentKillC Then
            ' Drops a line when, without trailing blanks, it equals the line before it. 'a', 'a
            ' ', 'b' give 'a\nb\n', because every kept line, the last one included, gets a line
            ' feed.
            Dim Feld As Array = Rtf.Text.Split(vbLf)
            b = ""
            Dim Letzt As String = ""
            For zeil = 0 To Feld.Length - 1
                If Feld(zeil).ToString.TrimEnd <> Letzt Then b &= Feld(zeil).ToString & vbLf
                Letzt = Feld(zeil).ToString.TrimEnd
            Next zeil
            Geändert = True
            Rtf.Text = b
            Rtf.SelectionStart = 0
            Xk()
            Exit Sub
        End If
        If Wahl = LöscheBildschirm Then Rtf.SelectionStart = 0 : Rtf.SelectionLength = 0 : Rtf.Text = "" : Geändert = True : Xk() : Exit Sub
        If Wahl = "Zurücknehmen   Strg+Z" Then Zurücknehmen() : Exit Sub
    End Sub

    Private Sub CmBlock_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmBlock.ItemClicked
        CmBlock.Close()
        Dim wahl As String = e.ClickedItem.ToString
        Select Case wahl
            Case "C Kopieren"
                Clipboard.SetText(BlockInhalt)
                Dateiliste.Clear()
                Rtf.SelectionLength = 0
                Exit Sub
            Case "EDK auslösen"
                Gießkanne(BlockInhalt)
                Exit Sub
            Case "Formatieren"
ho:
                ' Asks again until the width lies between 10 and 120; Cancel leaves.
                ' FormatierSubModule1 works on GanzerTextES in the same way as the paragraph
                ' formatter.
                EingabeES = " Auf welche Breite? "
                WortEingabe.ShowDialog()
                If WortEingabe.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                Breite = CInt(Val(EingabeES))
                If Breite < 10 Or Breite > 120 Then
                    Prompt = "Zulässige Werte liegen zwischen 10 und 120 Zeichen pro Zeile!"
                    GoTo ho
                End If
                GanzerTextES = Rtf.Text
                FormatierSubModule1()
                Rtf.Text = GanzerTextES
                Rtf.SelectionStart = BlockAnfang
                Xk()
                Exit Sub
            Case BlockAlsTextSpeichern
                ' Proposes a file name from the block's first line, with \ : * ? removed and /
                ' turned into -. The proposal is appended to the text of the input prompt.
                Dim off As Integer = BlockInhalt.IndexOf(vbLf)
                If off > 0 Then
                    Prompt = BlockInhalt.Remove(off).Trim
                    Prompt = Prompt.Replace("\", "")
                    Prompt = Prompt.Replace(":", "")
                    Prompt = Prompt.Replace("/", "-")
                    Prompt = Prompt.Replace("*", "")
                    Prompt = Prompt.Replace("?", "")
                End If
                EingabeES = " Als Text speichern " & Prompt
                WortEingabe.ShowDialog()
                If WortEingabe.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                TxtName = EingabeES.Trim
                If TxtName <> "" Then
                    ' A name without a backslash is put into ppEditor. SuffixundOrdnerDran then
                    ' works on TxtName.
                    If Not TxtName.Contains("\") Then TxtName = ppEditor & TxtName
                    SuffixundOrdnerDran()
                    ' JaNein is reset so that, when the file does not exist and no question is
                    ' asked, None counts as yes.
                    JaNein.DialogResult = Windows.Forms.DialogResult.None
                    If IO.File.Exists(TxtName) Then
                        Prompt = " Datei existiert schon! Überschreiben?"
                        JaNein.ShowDialog()
                    End If
                    If JaNein.DialogResult = Windows.Forms.DialogResult.Yes Or JaNein.DialogResult = Windows.Forms.DialogResult.None Then
                        ' For .rtf, the block is put into Rtf for SaveFile and the document text
                        ' is put back afterwards. Other names get CRLF line ends and the system's
                        ' default encoding.
                        If TxtName.ToLower.EndsWith(".rtf") Then
                            Dim Sicher As String = Rtf.Text
                            Rtf.Text = BlockInhalt
                            Rtf.SaveFile(TxtName)
                            Rtf.Text = Sicher
                        Else
                            BlockInhalt = BlockInhalt.Replace(vbCr, "")
                            BlockInhalt = BlockInhalt.Replace(vbLf, vbCrLf)
                            My.Computer.FileSystem.WriteAllText(TxtName, BlockInhalt, False, System.Text.Encoding.Default)
                        End If
                        Xk()
                        Rtf.SelectionLength = 0
                    End If
                End If
                Exit Sub
            Case "X Ausschneiden"
                Clipboard.SetText(BlockInhalt)
                Dim S = Rtf.SelectionStart
                ' Removes BlockEnde - BlockAnfang characters from the selection start, which
                ' BlockEndeMarkieren set to BlockAnfang.
                Rtf.Text = Rtf.Text.Remove(S, BlockEnde - BlockAnfang)
                Rtf.SelectionStart = S
                Exit Sub
            Case "Y Löschen   Entf."
                Dim S = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Remove(S, BlockEnde - BlockAnfang)
                Rtf.SelectionStart = S
                Exit Sub
            Case "Drucken   Strg+P"
                DruckES = Rtf.SelectedText
                TauscheEasysDruckbefehle()
                Form1.Druck()
                Exit Sub
        End Select
    End Sub

    Private Sub CmBlock_KeyDown(sender As Object, e As KeyEventArgs) Handles CmBlock.KeyDown
        Select Case e.KeyData
            Case Keys.Delete
                e.SuppressKeyPress = True
                CmBlock.Close()
                Dim Sicher = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Remove(Sicher, BlockEnde - BlockAnfang)
                Rtf.SelectionStart = Sicher
            ' Ctrl+C, Ctrl+X and Ctrl+P on the open menu do what its Kopieren, Ausschneiden and
            ' Drucken items do.
            Case Keys.C Or Keys.Control
                CmBlock.Close()
                Clipboard.SetText(BlockInhalt)
                Dateiliste.Clear()
                Rtf.SelectionLength = 0
            Case Keys.X Or Keys.Control
                CmBlock.Close()
                Clipboard.SetText(BlockInhalt)
                Dateiliste.Clear()
                Dim Sicher = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Remove(Sicher, BlockEnde - BlockAnfang)
                Rtf.SelectionStart = Sicher
            Case Keys.P Or Keys.Control
                CmBlock.Close()
                e.SuppressKeyPress = True
                DruckES = Rtf.SelectedText
                TauscheEasysDruckbefehle()
                Form1.Druck()
        End Select
    End Sub

    Private Sub CmExtra_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmExtra.ItemClicked
        CmExtra.Close()
        Dim wahl As String = e.ClickedItem.ToString
        If wahl = "Programme / FAQs" Then
            MyApps.ShowDialog()
            Exit Sub
        End If
        If wahl = "Drucken   Strg+P" Then
            DruckES = TabellenString
            TauscheEasysDruckbefehle()
            Form1.Druck()
            Exit Sub
        End If
        If wahl = LöscheAlleGezDS Then
            ' Each table row ends with DsnC and the number. The text after the last colon is taken
            ' as the number, and every dm entry ending in Chr(6) plus that number is emptied.
            ' Because the test includes Chr(6), number 7 does not hit an entry ending in 17.
            Dim arr() As String = TabellenString.Replace(vbCr, "").Split(vbLf)
            ' Refused when the DM holds only one document.
            If Total > 1 Then
                Prompt = "Alle gezeigten Dokumente löschen?"
                JaNein.DialogResult = Windows.Forms.DialogResult.None
                JaNein.ShowDialog()
                If JaNein.DialogResult = Windows.Forms.DialogResult.Yes Then
                    LblMoment.Text = "Moment bitte"
                    LblMoment.AccessibleName = "Moment bitte"
                    LblMoment.Visible = True
                    LblMoment.Focus()
                    Dim DsnNr As Long = 0
                    For Each zeile As String In arr
                        Dim StartOfDsn As Integer = zeile.ToString.LastIndexOf(":") + 1
                        DsnNr = CLng(Val(zeile.ToString.Substring(StartOfDsn)))
                        For i = 1 To Total
                            If dm(i).ToString.EndsWith(Chr(6) & DsnNr.ToString) Then
                                dm(i) = ""
                            End If
                        Next
                    Next
                    ' The save here is synchronous, and DmLaden then rebuilds dm, Dsn and the view
                    ' from the written file.
                    SpeicherDM(dMName)
                    DmLaden()
                    Xk()
                End If
            Else
                Prompt = "Das einzige Dokument Deiner DM kann nicht " &
                    "gelöscht werden!"
                mld.ShowDialog()
            End If
            Exit Sub
        End If
        If wahl = "Speichern unter    Strg+U" Then ListeSpeichernUnter() : Exit Sub
        If wahl = TabelleImEditorLadenC Then
            My.Computer.FileSystem.WriteAllText(ppEditor & "Dokumenttabelle.txt", TabellenString, False)
            Application.DoEvents()
            Me.Close()
            Form1.ÖffneDatei(ppEditor & "Dokumenttabelle.txt")
            Exit Sub
        End If
    End Sub
    Private Sub DatumRichtig(ZKette As String)
        ' An empty Prompt afterwards means the date is fine or the DM is not chronological.
        ' Sichern stores the document only in that case.
        Prompt = ""
        If Chronologisch Then
            Try
                ' Shorter text is replaced by ten letters. Their Val gives year 0, so New Date
                ' throws and the error path runs.
                If ZKette.Length < 10 Then ZKette = "blumentopf"
                ' Turns the shown dd.mm.yyyy prefix into the stored yyyy.mm.dd and checks it with
                ' New Date, which also throws for a day such as 31 in a 30-day month. On success,
                ' the first ten characters of the text are replaced by the stored form.
                ZKette = ZKette.Substring(6, 4) & "." &
                    ZKette.Substring(3, 2) & "." & ZKette.Substring(0, 2)
                Dim datum As New Date
                datum = New Date(CInt(Val(ZKette.Substring(0, 4))), CInt(Val(ZKette.Substring(5, 2))), CInt(Val(ZKette.Substring(8, 2))))
                Rtf.Text = ZKette & Rtf.Text.Substring(10)
                AmerikaDatum = ZKette
            Catch
                Prompt = "Kein gültiges Datum am Dokumentanfang!"
                mld.ShowDialog()
            End Try
        End If
    End Sub
    Private Sub DmLaden()
        ' Slots 0 to 64000. dm, Dsn, GrößteDsn and Total are all reset before reading, so a load
        ' fully replaces the earlier state.
        ReDim dm(64000)
        Dsn.Clear()
        Dsn.Add(0)
        GrößteDsn = 0
        Total = 0
        Dim xy As Long = 0
        Using sw As New IO.StreamReader(dMName)
            ' The first line is a header of three Chr(6)-separated fields: the number of the last
            ' visited document, the caret offset, and a third field not read here. Any other field
            ' count is replaced by 1, 0, 0.
            Dim line = sw.ReadLine
            Dim Lese As Array = line.Split(Chr(6))
            If Lese.Length <> 3 Then line = "1" & Chr(6) & "0" & Chr(6) & "0" : Lese = line.Split(Chr(6))
            LetzteBesuchteR = CLng(Val(Lese(0)))
            OffsetimDS = CLng(Val(Lese(1)))
            UndoOffsetDm(0) = CStr(OffsetimDS)
            Do
                Total += 1
                ' From the 63,991st entry on, every further read shows the warning with the slots
                ' left; at Total 63995 it reports 5.
                If Total > 63990 Then
                    If WarnTonI = 1 Then Form1.Snd("janein.wav")
                    Prompt = "Achtung: In dieser DM können nur noch " & (64000 - Total).ToString & " neue Dokumente gespeichert werden!" & vbCrLf &
                        "Wir empfehlen dringend, eine neue DM anzulegen!"
                    mld.ShowDialog()
                End If
                dm(Total) = sw.ReadLine
                ' A missing line or an empty one ends the loop, since VB's = treats "" as Nothing.
                ' A blank line inside the file therefore ends the DM there.
                If dm(Total) = Nothing Then Exit Do
                xy = dm(Total).LastIndexOf(Chr(6))
                ' A line without Chr(6) gets the number 12345 and sets Ladefehler; so does a
                ' number of 0. Dokumente_Shown then calls DsnInDMNeuVergeben and saves.
                If xy = -1 Then
                    dm(Total) &= Chr(6) & "12345"
                    xy = dm(Total).LastIndexOf(Chr(6))
                    Ladefehler = True
                End If
                ' Mid is 1-based, so xy + 2 starts right after the separator. In 'ab' & Chr(6) &
                ' '17', xy is 2 and Mid from 4 gives '17'.
                Dsn.Add(CInt(Val(Mid(dm(Total), CInt(xy + 2)))))
                If Dsn(Total) > GrößteDsn Then GrößteDsn = Dsn(Total)
                If Dsn(Total) = 0 Then Ladefehler = True
            Loop
            ' The last increment landed on the end of the file, not on a document.
            Total -= 1
            sw.Close()
        End Using
        Chronologisch = False
        Try
            ' The DM counts as chronological only when the first document starts with yyyy.mm.dd.
            ' That needs dots at positions 4 and 7, a month of 1 to 12, a day of 1 to 31, and New
            ' Date accepting all three. Any exception leaves Chronologisch False.
            If dm(1).Length > 9 Then
                If dm(1).Substring(4, 1) <> "." Or
                dm(1).Substring(7, 1) <> "." Or
                Val(dm(1).Substring(5, 2)) < 1 Or Val(dm(1).Substring(5, 2)) > 12 Or
                Val(dm(1).Substring(8, 2)) < 1 Or Val(dm(1).Substring(8, 2)) > 31 Then
                Else
                    Dim datum As DateTime
                    datum = New Date(CInt(Val(dm(1).Substring(0, 4))), CInt(Val(dm(1).Substring(5, 2))), CInt(Val(dm(1).Substring(8, 2))))
                    Chronologisch = True
                End If
            End If
        Catch
        End Try
        ' When EingabeES holds "MailInDMSpeichern", nothing is shown and undo is left as it was,
        ' so a caller can load the DM without changing the view.
        If EingabeES <> "MailInDMSpeichern" Then
            TxtStatus.Visible = True
            ' LetzteBesuchteR is a document number, not an index. A positive DsnES overrides it
            ' once and is then reset. If the number is not present, document 1 is shown.
            If LetzteBesuchteR < 1 Then LetzteBesuchteR = 1
            If DsnES > 0 Then LetzteBesuchteR = DsnES
            DsnES = 0
            GibtsDieDsn(CInt(LetzteBesuchteR))
            If DsnVorhanden Then
                ZeigDs(R)
            Else
                ZeigDs(1)
            End If
            ' Undo starts fresh, with the text just shown in slot 0.
            UndoCountDM = 0
            UndoDm(0) = Rtf.Text
        End If
    End Sub

    Private Sub Dokumente_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' After a media file was opened with Ctrl+Shift+Enter, Prompt holds its path and the file
        ' browser opens on that folder. Otherwise the browser opens on the DM's folder with the
        ' DM's name in Puste, unless the form closed for a mail.
        If EDKAktiv Then
            AnlagenAnsichtIstAktiv = False
            DokumentOrdner = My.Computer.FileSystem.GetFileInfo(Prompt).DirectoryName & "\"
            DirektOrdner = DokumentOrdner
            Puste = My.Computer.FileSystem.GetFileInfo(Prompt).Name
            dMName = ""
            DirektNachMailenStartmenü = False
            Explorer = True
            JokerES = "*.*"
            DateiEinfügen.Close()
            DateiEinfügen.Show()
        Else
            AnlagenAnsichtIstAktiv = False
            DokumentOrdner = My.Computer.FileSystem.GetFileInfo(dMName).DirectoryName & "\"
            DirektOrdner = DokumentOrdner
            Puste = My.Computer.FileSystem.GetFileInfo(dMName).Name
            dMName = ""
            If Not DirektNachMailenStartmenü Then
                DirektNachMailenStartmenü = False
                Explorer = True
                JokerES = "*.esd"
                DateiEinfügen.Close()
                DateiEinfügen.Show()
            End If
        End If
        EDKAktiv = False
    End Sub

    Private Sub Dokumente_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Z Or Keys.Alt
                e.SuppressKeyPress = True
                ZWLeeren()
            Case Keys.T Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                TöneAnAus()
        End Select
    End Sub

    Private Sub Dokumente_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DirektNachMailenStartmenü = False
        ' History and undo start empty each time the form loads.
        Verlauf.Clear()
        VerlaufOffset.Clear()
        VCount = 0
        ReDim UndoDm(UndoMaxDM)
        ReDim UndoOffsetDm(UndoMaxDM)
        DmLaden()
        ' The title shows the file name after the last backslash.
        Text = "Dokumentmappe: " & dMName.Remove(0, dMName.LastIndexOf("\") + 1) &
        "  Easys " & ProgId.ToString

        ' The menus are filled only while empty, so a second Load of the same form does not add
        ' the items twice. The order of the Add calls is the menu order.
        If Cm.Items.Count = 0 Then
            Cm.Items.Add("Programme / FAQs")
            Cm.Items.Add("Bearbeitungsoptionen ...")
            Cm.Items.Add(BearbeiteAlleDM)
            Cm.Items.Add(NeuesDokumentAnlegen)
            Cm.Items.Add("Speichern   Strg+S")
            Cm.Items.Add(SpeicherDokumentInBelDM)
            Cm.Items.Add(SpeicherDokumentInExportierteDM)
            Cm.Items.Add(SpeicherTxtC)
            Cm.Items.Add(SpeicherDokumentFürExportTabelleC)
            Cm.Items.Add(" Prüfung auf guten Schreibstil   Strg+Umschalt+G")
            Cm.Items.Add("Formatiert ab Fokuszeile den Absatz   Alt+F / AltGr+F")
            Cm.Items.Add("Formatiere das Dokument auf " & BreiteImText.ToString & " Zeichen")
            Cm.Items.Add(UniCodeC)
            Cm.Items.Add(DateiGruppeEinfügen)
            Cm.Items.Add(DmDazuC)
            Cm.Items.Add("Tabellenaufbau   F1 ")
            Cm.Items.Add("Tabellenaufbau der markierten Datensätze   Strg+Umschalt+Z")
            Cm.Items.Add(WechselInTabelle)
            Cm.Items.Add(AlphabetVorwärts)
            Cm.Items.Add(Alphabetrückwärts)
            Cm.Items.Add(ChronolVorwärts)
            Cm.Items.Add(ChronolRückwärts)
            Cm.Items.Add("Verlauf vorwärts   Alt+Pfeilrechts")
            Cm.Items.Add("Verlauf rückwärts   Alt+Pfeillinks")
            Cm.Items.Add(DokumentLfdJahr)
            Cm.Items.Add(ZeigDieDsn)
            Cm.Items.Add(AnfangDerDM)
            Cm.Items.Add(EndeDerDM)
            Cm.Items.Add(ÄltestesDokument)
            Cm.Items.Add(JüngstesDokument)
            Cm.Items.Add("Gehe in Zeile...")
            Cm.Items.Add("Nächsten Abschnitt anspringen   F4")
            Cm.Items.Add("Vorherigen Abschnitt anspringen   Umschalt+F4")
            Cm.Items.Add("Suche nach       Strg+F ")
            Cm.Items.Add("Suchen und Ersetzen...    Strg+E")
            Cm.Items.Add("Zeilenanfänge durchsuchen")
            Cm.Items.Add("Weitersuchen      F3")
            Cm.Items.Add("Globale Websuche für Fokuswort oder markierten Text  Strg+G")
            Cm.Items.Add("Mail schreiben   Strg+M")
            Cm.Items.Add("Mail schreiben mit Dokument als Anlage  Strg+Alt+Umschalt+M")
            Cm.Items.Add("Drucken   Strg+P")
        End If

        If CmAlleDM.Items.Count = 0 Then
            CmAlleDM.Items.Add(AlleDmLinks)
            CmAlleDM.Items.Add(DsnNeu)
            CmAlleDM.Items.Add(AlleDMLZAnfangWeg)
            CmAlleDM.Items.Add(AlleDmSuE)
        End If

        If CmBearb.Items.Count = 0 Then
            CmBearb.Items.Add("Kurzschriftausgabe")
            CmBearb.Items.Add("Rückübersetzung von Kurzschrift")
            CmBearb.Items.Add("öffnen mit ...   Strg+Ö")
            CmBearb.Items.Add("Zurücknehmen   Strg+Z")
            CmBearb.Items.Add(JKBlattC)
            CmBearb.Items.Add("Monatstage einfügen...")
            CmBearb.Items.Add(IdentKillC)
            CmBearb.Items.Add("3 Alle Leerzeilen entfernen")
            CmBearb.Items.Add(WortWWLöschen)
            CmBearb.Items.Add(LöscheDokument)
            CmBearb.Items.Add(LöscheBildschirm)
        End If

        If CmBlock.Items.Count = 0 Then
            CmBlock.Items.Add("C Kopieren")
            CmBlock.Items.Add("Drucken   Strg+P")
            CmBlock.Items.Add("EDK auslösen")
            CmBlock.Items.Add("Formatieren")
            CmBlock.Items.Add(BlockAlsTextSpeichern)
            CmBlock.Items.Add("X Ausschneiden")
            CmBlock.Items.Add("Y Löschen   Entf.")
        End If

        If CmExtra.Items.Count = 0 Then
            CmExtra.Items.Add("Drucken   Strg+P")
            CmExtra.Items.Add(LöscheAlleGezDS)
            CmExtra.Items.Add(TabelleImEditorLadenC)
            CmExtra.Items.Add("Speichern unter    Strg+U")
        End If

    End Sub
    Private Sub Dokumente_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Form1.Visible = False
        ' Runs after the first display, so the message and the background save come after the DM
        ' is on screen.
        If Ladefehler Then
            Ladefehler = False
            DsnInDMNeuVergeben()
            BackgroundWorker1.RunWorkerAsync(0)
            Prompt = "Fehler beim Laden der DM. Mindestens ein Dokument hatte" & vbCrLf &
                "keine oder eine falsche DSN." & vbCrLf &
                "Diese Ladefehler wurden beseitigt!"
            mld.ShowDialog()
        End If
    End Sub

    Private Sub DokumentLöschen()
        Prompt = "Dokument endgültig löschen?"
        JaNein.DialogResult = Windows.Forms.DialogResult.None
        JaNein.ShowDialog()
        If JaNein.DialogResult = Windows.Forms.DialogResult.Yes Then
            ' The last document is not removed; it is emptied and saved.
            If Total = 1 Then
                Rtf.Text = ""
                Sichern()
                Rtf.SelectionStart = 0
                Exit Sub
            End If
            ' Empties the entry in dm. The next lower number still present becomes
            ' LetzteBesuchteR, so the reload after the background save opens that document.
            ' Without a lower number, LetzteBesuchteR keeps its earlier value.
            dm(R) = ""
            LblMoment.Text = "Moment bitte"
            LblMoment.Visible = True
            LblMoment.Focus()
            For i = Dsn(R) - 1 To 0 Step -1
                GibtsDieDsn(i)
                If DsnVorhanden Then
                    OffsetimDS = 0
                    LetzteBesuchteR = Dsn(R)
                    Exit For
                End If
            Next
            BackgroundWorker1.RunWorkerAsync(0)
            Xk()
        End If
    End Sub

    Private Sub ersetzeText()
        ersetzZeichenkette.Close()
        ersetzZeichenkette.ShowDialog()
        If ersetzZeichenkette.DialogResult = DialogResult.OK Then
            AnzahlTrefferinEinemString(Rtf.Text, WortEins)
            Rtf.Text = Rtf.Text.Replace(WortEins, WortZwei)
            Prompt = "Anzahl ausgetauschter Zeichenketten " & AnzahlTreffer.ToString
            mld.ShowDialog()
            If AnzahlTreffer > 0 Then Geändert = True
        End If
    End Sub
    Private Sub ErstelleSecurityKopie()
        ' Nothing is copied for a DM that itself lies in pppSecurity.
        If Not dMName.ToLower.StartsWith(pppSecurity.ToLower) Then
            Dim name As String = My.Computer.FileSystem.GetFileInfo(dMName).Name
            Dim Datei As String = pppSecurity & name & " sk9.esd"
            ' Up to nine copies are kept per DM. When sk9 exists, sk1 is deleted and sk2 to sk9
            ' are renamed one number down, which frees sk9. The loop below takes the first free
            ' number, so with sk1 to sk3 present the copy goes to sk4.
            If IO.File.Exists(Datei) Then
                If IO.File.Exists(pppSecurity & name & " sk1.esd") Then Kill(pppSecurity & name & " sk1.esd")
                For i = 2 To 9
                    Try : Rename(pppSecurity & name & " sk" & i.ToString & ".esd", pppSecurity & name & " sk" & (i - 1).ToString & ".esd") : Catch : End Try
                Next
            End If
            Dim u As Integer = 0
            Do
                u += 1
                Datei = pppSecurity & name & " sk" & u.ToString & ".esd"
                If Not IO.File.Exists(Datei) Then
                    FileCopy(dMName, Datei)
                    Exit Do
                End If
            Loop
        End If
    End Sub

    Private Sub FügeTbsDirektEin()
        Dim SicherOff As Integer = Rtf.SelectionStart
        HolFokuswort(Rtf.Text, SicherOff)
        If FokusWort <> "" Then
            ' Takes the focus word as ending at the caret, so its start is the caret minus its
            ' length. The word is replaced by the text HoleTBSAusDatei left in Prompt; an empty
            ' Prompt leads to the xf call.
            SicherOff -= FokusWort.Length
            HoleTBSAusDatei()
            If Prompt <> "" Then
                Rtf.Text = Rtf.Text.Remove(SicherOff, FokusWort.Length)
                Rtf.Text = Rtf.Text.Insert(SicherOff, Prompt)
                Rtf.SelectionStart = SicherOff + Prompt.Length
                Xk()
                Exit Sub
            End If
        End If
        xf()
    End Sub

    Private Sub GazSub()
        ' Line numbers are 1-based. 0, which Val also returns for non-numeric input, is refused.
        If GehAufZeile = 0 Then
            Prompt = uE & " Hier sind nur Zahlen > 0 erlaubt!"
            mld.ShowDialog()
            Exit Sub
        Else
            Feld = Rtf.Text.Split(vbLf)
            If GehAufZeile > Feld.Length Then
                Prompt = "Das Dokument hat nur " & Feld.Length.ToString & " Zeilen!"
                mld.ShowDialog()
            End If
            Dim idx As Integer = 1
            Dim off As Integer = 0
            GehAufZeile -= 1
            For zez = 0 To Feld.Length - 1
                If GehAufZeile = zez Then
                    Rtf.SelectionStart = off
                    Rtf.Focus()
                    Form1.TimerSayAbFokus.Enabled = True
                    Xk()
                    Exit Sub
                End If
                off += Feld(zez).ToString.Length + 1
            Next zez
            Xk()
        End If
    End Sub

    Private Sub GibtsDieDsn(ByVal Nr As Integer)
        DsnVorhanden = False
        ' IndexOf returns the first match, so with a repeated number the earlier document wins.
        ' The 0 that DmLaden puts at index 0 never counts. R changes only when a match is found.
        Dim Index As Integer = Dsn.IndexOf(Nr)
        If Index > 0 Then
            R = Index
            DsnVorhanden = True
        End If
    End Sub
    Private Sub GoogleSuche()
        HolFokuswort(Rtf.Text, Rtf.SelectionStart)
        GeöffneteDatei = dMName
        If Rtf.SelectionLength > 0 Then FokusWort = Rtf.SelectedText
        ' The word or selection is appended to SuchMaschinenHP & "search?q=" as it stands, without
        ' escaping.
        FokusWort = SuchMaschinenHP & "search?q=" & FokusWort
        Gießkanne(FokusWort)
    End Sub

    Private Sub HoleDs()
        SicherHeit()
        If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
            sna.DialogResult = DialogResult.None
            EingabeES = "   Dokumentnummer?  "
            WortEingabe.ShowDialog()
            EingabeES = EingabeES.Trim
            If EingabeES.Length > 0 Then
                GibtsDieDsn(CInt(Val(EingabeES)))
                If DsnVorhanden Then
                    If VCount = -1 Then VCount = 0
                    VerlaufOffset(VCount) = Rtf.SelectionStart
                    OffsetimDS = 0
                    ZeigDs(R)
                Else
                    xf()
                End If
            End If
        End If
        sna.DialogResult = DialogResult.None
    End Sub
    Private Sub ListeSpeichernUnter()
        ' The table text is put into Rtf, which replaces the document on screen. TxtName, as
        ' texte.SichernUnter leaves it, gets .txt when it has no dot and ppEditor when it has no
        ' backslash.
        Rtf.Text = TabellenString
        AktPfad = ppEditor
        texte.SichernUnter()
        If Not TxtName.Contains(".") Then TxtName &= ".txt"
        If Not TxtName.Contains("\") Then TxtName = ppEditor & TxtName
        If TxtName.ToLower.EndsWith(".rtf") Then
            Rtf.SaveFile(TxtName)
        Else
            My.Computer.FileSystem.WriteAllText(TxtName, Rtf.Text, False)
        End If
        Xk()
    End Sub

    Private Sub lsv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsv.SelectedIndexChanged
        If lsv.SelectedIndices.Count > 0 Then
            lBoxIndex = lsv.SelectedIndices(0)
            lsv.Items(lBoxIndex).EnsureVisible()
        End If
    End Sub
    ''' <summary>
    ''' Creation is refused beyond 63,998 documents, so that the new one still leaves dm the
    ''' empty slot that DmLaden's last read needs.
    ''' </summary>
    Private Sub NeuesDMAnlegen()
        If Total > 63998 Then
            If WarnTonI = 1 Then Form1.Snd("janein.wav")
            Prompt = "In dieser DM können keine neuen Dokumente mehr angelegt werden!"
            mld.ShowDialog()
            Exit Sub
        End If
        SicherHeit()
        If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
            sna.DialogResult = DialogResult.None
            If BackgroundWorker1.IsBusy Then
                Prompt = "Neuanlage aktuell nicht möglich. Bitte später wiederholen."
                mld.ShowDialog()
                Exit Sub
            End If
            LblMoment.Text = "Moment bitte"
            LblMoment.Visible = True
            LblMoment.Focus()
            GrößteDsn += 1
            Dim Datum As String = ""
            If Chronologisch Then Datum = AmiTagesDatum
            dm(0) = Datum & Chr(6) & GrößteDsn.ToString
            Rtf.SelectionStart = 0
            Rtf.SelectionLength = 0
            F8Gedrückt = True
            R = Total + 1
            LetzteBesuchteR = GrößteDsn
            BackgroundWorker1.RunWorkerAsync(0)
        End If
        sna.DialogResult = DialogResult.None
    End Sub

    Private Sub Rtf_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rtf.KeyDown
        PassenNoch = 0
        ' rR is the caret's 0-based column in the current line.
        rR = Rtf.SelectionStart - Rtf.GetFirstCharIndexOfCurrentLine()
        If VCount = -1 Then VCount = 0
        VerlaufOffset(VCount) = Rtf.SelectionStart
        Select Case e.KeyData
            Case Keys.L Or Keys.Alt
                e.SuppressKeyPress = True
                ZeigDokumentDesLaufendenJahres()
                Exit Sub
            ' Alt+F and Ctrl+Alt+F (AltGr+F) format from the current line, the same as the
            ' matching menu item.
            Case Keys.F Or Keys.Alt, Keys.F Or Keys.Control Or Keys.Alt
                e.SuppressKeyPress = True
                GanzerTextES = Rtf.Text
                BlockAnfang = Rtf.GetFirstCharIndexOfCurrentLine
                FormatiertModul1(Rtf.GetLineFromCharIndex(BlockAnfang))
                Rtf.Text = GanzerTextES
                Rtf.SelectionStart = BlockAnfang
            Case Keys.OemQuotes Or Keys.Control
                e.SuppressKeyPress = True
                ÄDokument()
                Exit Sub
            Case Keys.A Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                SicherHeit()
                If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                    OffsetimDS = 0
                    ZeigDs(1)
                End If
                sna.DialogResult = DialogResult.None

            Case Keys.E Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                SicherHeit()
                If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                    OffsetimDS = 0
                    ZeigDs(Total)
                End If
                sna.DialogResult = DialogResult.None

            Case Keys.J Or Keys.Control
                e.SuppressKeyPress = True
                SicherHeit()
                If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                    GibtsDieDsn(GrößteDsn)
                    OffsetimDS = 0
                    ZeigDs(R)
                End If
                sna.DialogResult = DialogResult.None
            Case Keys.J Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                JawsBefehl("BrailleMarkingOnOff()")
                Xk()
            Case Keys.PageDown Or Keys.Control
                e.SuppressKeyPress = True
                springZumNächstenAbsatz()
            Case Keys.PageUp Or Keys.Control
                e.SuppressKeyPress = True
                springZumVorherigenAbsatz()


            Case Keys.Oemtilde Or Keys.Control, Keys.Oem1 Or Keys.Control
                e.SuppressKeyPress = True
                HolFokuswort(Rtf.Text, Rtf.SelectionStart)
                ÖffneDieDatei = FokusWort
                If Rtf.SelectionLength > 0 Then ÖffneDieDatei = Rtf.SelectedText
                öffnen.ShowDialog()
            Case Keys.OemPeriod Or Keys.Control
                e.SuppressKeyPress = True
                AktDMInBeliebDM()
            Case Keys.G Or Keys.Control
                e.SuppressKeyPress = True
                GoogleSuche()
            ' Inserts ChrW(160), the no-break space, and puts the caret after it.
            Case Keys.Space Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                Dim sicher As Integer = Rtf.SelectionStart + 1
                Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, ChrW(160))
                Rtf.SelectionStart = sicher
            Case Keys.F11 Or Keys.Control
                Form1.AufnahmeStart()
            Case Keys.F12 Or Keys.Control
                Form1.AufnahmeEnde()
            Case Keys.Z Or Keys.Control
                e.SuppressKeyPress = True
                Zurücknehmen()

            Case Keys.F8
                e.SuppressKeyPress = True
                makros.Show()
            Case Keys.F8 Or Keys.Shift
                e.SuppressKeyPress = True
                MakroausListeStarten.ShowDialog()
            Case Keys.G Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                GuterStilAnalyse(Rtf.Text)

            Case Keys.R Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                RskSwitsch()
            Case Keys.U Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                ZeitAnsageSwitch()

            Case Keys.Space Or Keys.Control
                e.SuppressKeyPress = True
                Prompt = "## Dokumentmappe"
                mld.ShowDialog()
                If mld.DialogResult <> DialogResult.None Then mld.Close()
                SendKeys.Send("{BKSP}")
            Case Keys.L Or Keys.Control Or Keys.Shift
                Process.Start(LautstärkeProgramm)
                Exit Sub
            ' Tab and Shift+Tab both search forward for ³.
            Case Keys.Tab
                e.SuppressKeyPress = True
                SuchHochDrei = True
                ZumNächstenAbschnittOderHochDrei("³")
            Case Keys.Tab Or Keys.Shift
                e.SuppressKeyPress = True
                SuchHochDrei = True
                ZumNächstenAbschnittOderHochDrei("³")
            Case Keys.F4
                SuchHochDrei = False
                ZumNächstenAbschnittOderHochDrei(vbLf & "##")
            Case Keys.F4 Or Keys.Shift
                e.SuppressKeyPress = True
                VorherigenAbschnittAnspringen()
            ' Ctrl+Shift+Enter acts on the word at the caret, checked in this order: a mail
            ' address, a ³ entry, a document number with an optional line, otherwise a file to
            ' open.
            Case Keys.Enter Or Keys.Control Or Keys.Shift
                SicherHeit()
                If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                    sna.DialogResult = DialogResult.None
                    Dim NrR As Integer = R
                    e.SuppressKeyPress = True
                    HolFokuswort(Rtf.Text, Rtf.SelectionStart)
                    GeöffneteDatei = dMName
                    Prompt = FokusWort
                    TauscheOrdnerKurzangaben()
                    ' A space is added to the word's extension so that only whole entries of the
                    ' list match: '.mp3 ' is in the list, '.mp ' is not.
                    Dim Endungen = ".avi .mid .mpeg .mpg .ts .wma .m3u .mov .pls .mp2 .mp3 .mp4 .wav .m4a"
                    If FokusWort.Contains(".") Then
                        Dim Endung As String = FokusWort.Substring(Prompt.LastIndexOf(".")) & " "
                        If Endungen.Contains(Endung) Then EDKAktiv = True
                    End If
                    If FokusWort.Contains("@") Then
                        Gießkanne(Prompt)
                        DmLaden()
                        ZeigDs(NrR)
                        Exit Sub
                    End If
                    ' ³word jumps to the first document whose first line, with a space added,
                    ' starts with the word and a space. So ³Haus finds 'Haus und Hof' but not
                    ' 'Hausbau'. A one-line document is cut at Chr(6) instead of vbBell.
                    If FokusWort.StartsWith("³") Then
                        FokusWort = FokusWort.Substring(1) & " "
                        Dim bb As String = ""
                        For j = 1 To Total
                            Dim d As Integer = InStr(dm(j).ToString, vbBell)
                            If d > 0 Then
                                bb = dm(j).ToString.Substring(0, d - 1) & " "
                            Else
                                Dim TabPos As Integer = InStr(dm(j).ToString, Chr(6))
                                bb = dm(j).ToString.Substring(0, TabPos - 1) & " "
                            End If
                            If bb.StartsWith(FokusWort) Then
                                R = j
                                OffsetimDS = 0
                                ZeigDs(R)
                                Exit Sub
                            End If
                        Next
                        xf()
                        Exit Sub
                    End If
                    If FokusWort.Contains("/") Then FokusWort = FokusWort.Replace("/", "-")
                    SindEsZahlen(FokusWort)
                    If ZahlenJa And Not FokusWort.StartsWith("0") Then
                        GehAufZeile = 0
                        ' InStr is 1-based, so Substring(d) is the text after the hyphen and
                        ' Remove(d - 1) the text before it.
                        Dim d As Integer = InStr(FokusWort, "-")
                        If d > 0 Then
                            GehAufZeile = CInt(Val(FokusWort.Substring(d)))
                            FokusWort = FokusWort.Remove(d - 1)
                        End If
                        GibtsDieDsn(CInt(Val(FokusWort)))
                        If DsnVorhanden Then
                            OffsetimDS = 0
                            ZeigDs(R)
                            If GehAufZeile > 0 Then GazSub()
                            Exit Sub
                        End If
                    End If
                End If
                sna.DialogResult = DialogResult.None
                ' Anything else closes the form and opens the word as a file; a media extension
                ' goes through the video form first.
                If EDKAktiv Then
                    video.Close()
                    VideoDatei = Prompt
                    video.ShowDialog()
                    Me.Close()
                Else
                    Me.Close()
                    Form1.ÖffneDatei(Prompt)
                End If
            Case Keys.Delete Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                DokumentLöschen()
            Case Keys.M Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                HolFokuswort(Rtf.Text, Rtf.SelectionStart)
                memo.ShowDialog()
            Case Keys.Apps, Keys.F10 Or Keys.Shift
                e.SuppressKeyPress = True
                Cm.Show()
                Cm.Focus()
                Cm.Items(0).Select()
            Case Keys.Enter
                JawsBefehl("UIARefresh(true, 200)")
                ' Before the line break goes in, the spaces just before the caret are removed one
                ' at a time: 'Wort   |' becomes 'Wort|'.
                Do
                    Dim SicherOffset As Integer = Rtf.SelectionStart
                    If SicherOffset <= 0 Then Exit Do
                    If Rtf.Text.Substring(SicherOffset - 1, 1) <> Chr(32) Then Exit Do
                    Rtf.Text = Rtf.Text.Remove(SicherOffset - 1, 1)
                    Rtf.SelectionStart = SicherOffset - 1
                Loop
            Case Keys.A Or Keys.Control
                ' Ctrl+A takes the whole text as the block and opens the block menu without
                ' changing the selection.
                BlockInhalt = Rtf.Text
                If BlockInhalt = "" Then
                    Prompt = "Kein Block markiert." & vbCrLf &
                    "Der Blockanfang und das Blockende sind identisch!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                If BESoundI = 1 Then Form1.Snd("Blockende.wav")
                CmBlock.Show()
            Case Keys.B Or Keys.Control
                Dim OffsAlt As Integer = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, CStr(RechenErgebnis))
                Rtf.SelectionStart = OffsAlt + RechenErgebnis.ToString.Length
                Xa()
            Case Keys.C Or Keys.Control
                Xk()
            Case Keys.D Or Keys.Control
                Dim OffsAlt As Integer = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, Date.Now.ToShortDateString)
                Rtf.SelectionStart = OffsAlt + 10
                Xa()
            Case Keys.D Or Keys.Shift Or Keys.Control
                AmiDatumVonHeute()
                Dim OffsAlt As Integer = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, DruckES)
                Rtf.SelectionStart = OffsAlt + 10
                Xa()
            Case Keys.I Or Keys.Control
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                Dim OffsAlt As Integer = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, LokalZeit)
                Rtf.SelectionStart = OffsAlt + 5
                Xa()
            Case Keys.I Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                Dim OffsAlt As Integer = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, WeltZeit)
                Rtf.SelectionStart = OffsAlt + 5
                Xa()
            Case Keys.E Or Keys.Control
                ersetzeText()
            Case Keys.F Or Keys.Control
                ZeilenAnfangssucheIstAktiv = False
                TextsucheVorwärts()
            Case Keys.L Or Keys.Control
                WechselInDieTabelle()
            Case Keys.M Or Keys.Control
                e.SuppressKeyPress = True
                AlsMailversenden()
            Case Keys.M Or Keys.Shift Or Keys.Control Or Keys.Alt
                e.SuppressKeyPress = True
                DokumentAlsAnlageInMail = True
                AlsMailversenden()
            Case Keys.F5
                e.SuppressKeyPress = True
                notizen.Show()
            Case Keys.Q Or Keys.Control
                SicherHeit()
                If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                    quickies.ShowDialog()
                End If
                sna.DialogResult = DialogResult.None
            Case Keys.T Or Keys.Control
                Termin.Show()
            Case Keys.W Or Keys.Shift Or Keys.Control
                Wissen.Show()
            Case Keys.Y Or Keys.Control
                e.SuppressKeyPress = True
                LöschDieZeile(Rtf.Text, Rtf.SelectionStart)
                Rtf.Text = Prompt
                Rtf.SelectionStart = O + 1
                Form1.TimerSayAbFokus.Enabled = True
            Case Keys.OemBackslash Or Keys.Control
                O = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Insert(O, FokusZeileEs)
                Rtf.SelectionStart = O
                Xk()

            Case Keys.F1 Or Keys.Control
                e.SuppressKeyPress = True
                BlockanfangMarkieren()
            Case Keys.F2 Or Keys.Control
                e.SuppressKeyPress = True
                BlockEndeMarkieren()
            Case Keys.H Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
            Case Keys.F1
                SicherHeit()
                If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                    EingabeES = "Tabellenaufbau   F1 "
                    WortEingabe.ShowDialog()
                    BgStarteTabellenaufbau()
                End If
                sna.DialogResult = DialogResult.None
            Case Keys.F2
                e.SuppressKeyPress = True
                Tbs()
            Case Keys.F2 Or Keys.Shift
                e.SuppressKeyPress = True
                FügeTbsDirektEin()
            Case Keys.F3
                Me.Focus()
                If SuchWort <> "" Then Suchlauf()
            Case Keys.P Or Keys.Control
                DruckES = Rtf.Text
                Dim Absch As Integer = -1
                Try
                    Absch = DruckES.IndexOf(vbLf & "##", Rtf.SelectionStart + 1)
                Catch
                End Try
                ' Cuts out the section around the caret as AlsMailversenden does, and also removes
                ' every ³.
                If Absch <> -1 Then DruckES = DruckES.Remove(Absch)
                Dim DA As Integer = DruckES.ToString.LastIndexOf("##")
                If DA <> -1 Then DruckES = DruckES.Remove(0, DA + 3)
                DruckES = DruckES.Replace("³", "")
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case Keys.F6
                HoleDs()

            Case Keys.S Or Keys.Control
                e.SuppressKeyPress = True
                ' The save ends in DmLaden and ZeigDs once the worker finishes; this flag keeps
                ' that redisplay out of the history.
                NichtVCountHochzählen = True
                OffsetimDS = Rtf.SelectionStart
                Sichern()
                Rtf.SelectionStart = CInt(OffsetimDS)
                Geändert = False
            Case Keys.F Or Keys.Shift Or Keys.Control
                Dim OffsAlt As Integer = Rtf.SelectionStart
                Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, SuchWort)
                Rtf.SelectionStart = OffsAlt + SuchWort.Length
                Xa()
            Case Keys.N Or Keys.Control
                e.SuppressKeyPress = True
                NeuesDMAnlegen()
            Case Keys.F9
                e.SuppressKeyPress = True
                ChronZurück()
            Case Keys.F10
                e.SuppressKeyPress = True
                ChronVor()
            Case Keys.F11
                e.SuppressKeyPress = True
                SicherHeit()
                If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                    OffsetimDS = 0
                    ZeigDs(R - 1)
                End If
                sna.DialogResult = DialogResult.None
            Case Keys.F12
                e.SuppressKeyPress = True
                SicherHeit()
                If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                    OffsetimDS = 0
                    ZeigDs(R + 1)
                End If
                sna.DialogResult = DialogResult.None
            Case Keys.Escape, Keys.F4 Or Keys.Alt
                e.SuppressKeyPress = True
                If MusikLäuft Then
                    Form1.mp3Stop(FokusWort)
                    Form1.TimerWartenBeep.Enabled = False
                    MusikLäuft = False
                    Exit Sub
                End If
                If Not SysContextIstSichtbar Then
                    ' The file's last-write time is read before the save and set back afterwards,
                    ' so closing does not change that time. SpeicherDM runs synchronously here,
                    ' with LetzteBesuchteR set to the current number.
                    DmDatumZeit = My.Computer.FileSystem.GetFileInfo(dMName).LastWriteTime.ToString
                    ' RausHier makes ZeigDs and the status timer do nothing while the form closes. It is
                    ' cleared again when the form stays open.
                    RausHier = True
                    SicherHeit()
                    If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
                        LetzteBesuchteR = Dsn(R)
                        SpeicherDM(dMName)
                        If DmDatumZeit <> "" Then
                            My.Computer.FileSystem.GetFileInfo(dMName).LastWriteTime = CDate(DmDatumZeit)
                            DmDatumZeit = ""
                        End If
                        Me.Close()
                    Else
                        RausHier = False
                    End If
                End If
                SysContextIstSichtbar = False
            Case Keys.Left Or Keys.Alt
                e.SuppressKeyPress = True
                VRückwärts()
            Case Keys.Right Or Keys.Alt
                e.SuppressKeyPress = True
                VVorwärts()
            Case Keys.U Or Keys.Alt
                e.SuppressKeyPress = True
                UniCodeEingabe()
            Case Keys.Delete Or Keys.Shift
                Rtf.SelectionStart = 0
                Rtf.SelectionLength = 0
                Rtf.Text = ""
                Geändert = True
                Xk()
            Case Keys.S Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                BehaltRFürTabelle()
            Case Keys.Z Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                If BehaltR.Count > 0 Then MachDSTabelle = True : BgStarteTabellenaufbau()
        End Select
    End Sub
    Private Sub Rtf_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Rtf.KeyPress
        If VCount = -1 Then VCount = 0
        VerlaufOffset(VCount) = Rtf.SelectionStart
        Select Case e.KeyChar
            Case Chr(32)
                Dim StartOfWort As Integer = 0
                ' Each typed space takes an undo snapshot of the text and caret before the space
                ' goes in. Once slot 50 is used, all slots move down one, the oldest is lost, and
                ' the count stays at 50.
                If UndoCountDM = UndoMaxDM Then
                    For y As Integer = 0 To UndoMaxDM - 1
                        UndoDm(y) = UndoDm(y + 1)
                        UndoOffsetDm(y) = UndoOffsetDm(y + 1)
                    Next
                    UndoCountDM -= 1
                End If
                UndoCountDM += 1
                UndoDm(UndoCountDM) = Rtf.Text
                UndoOffsetDm(UndoCountDM) = CStr(Rtf.SelectionStart)
                rR = Rtf.SelectionStart - Rtf.GetFirstCharIndexOfCurrentLine()
                TA = Rtf.Text.Substring(0, Rtf.SelectionStart).Replace(vbLf, " ")
                ' Once the column reaches the width, PassenNoch is the room left after the last
                ' space of the line: width 60 with the last space at column 55 gives 60 - 55 - 1 =
                ' 4. A column exactly at the width sets 4711 instead.
                If rR >= BreiteImText Then
                    StartOfWort = Rtf.SelectionStart
                    Dim Start As Integer = Rtf.GetFirstCharIndexOfCurrentLine
                    PassenNoch = BreiteImText - Rtf.Text.Substring(Start, StartOfWort - Start).LastIndexOf(" ") - 1
                    If rR = BreiteImText Then PassenNoch = 4711
                End If
                StartOfWort = Rtf.SelectionStart
                rR = Rtf.SelectionStart - Rtf.GetFirstCharIndexOfCurrentLine()
                Dim Text As String = Rtf.Text
                Text = Text.Insert(StartOfWort, Chr(32))
                ' Right after a line ending in a hyphen, while the current line has no space yet,
                ' the method returns at once and the control inserts the space itself.
                If Rtf.GetFirstCharIndexOfCurrentLine > 1 Then
                    If Rtf.Text.Substring(Rtf.GetFirstCharIndexOfCurrentLine - 2, 2) = "-" & vbLf And
                    Not Rtf.Text.Substring(Rtf.GetFirstCharIndexOfCurrentLine, rR).Contains(" ") Then
                        Exit Sub
                    End If
                End If
                ' SuchNachAutoText gets the line up to the caret. It is called again as long as it
                ' sets IchBinsNeuesWortKommt.
                Do
                    SuchNachAutoText(Rtf.Text.Substring(StartOfWort - rR, rR))
                    If IchBinsNeuesWortKommt Then
                        IchBinsNeuesWortKommt = False
                    Else
                        Exit Do
                    End If
                Loop
                If SilbTrennI = 1 And rR < BreiteImText And AutoTextI = 0 Then Prompt = ""
                Dim iÜ As Integer = 0
                Prompt = Prompt
                If Prompt = "" Or RskAktiv = 0 Then
                    ' With RskStoppen or RskVonVorne set, the space is written into the text
                    ' directly, the key is cancelled with ChrW(0), and both flags are cleared.
                    If RskStoppen Or RskVonVorne Then
                        Rtf.Text = Text
                        Rtf.SelectionStart = ((StartOfWort + 1))
                        RskStoppen = False
                        RskVonVorne = False
                        e.KeyChar = ChrW(0)
                        Exit Sub
                    End If
                    If RskAktiv = 0 And rR > BreiteImText And SilbTrennI = 0 Then iÜ = AtBI : GoTo lWeilEsNichtWeg
                End If
                ' A non-empty Prompt is the replacement text. The typed key is cancelled, and the
                ' AtBI characters before the caret are replaced by Prompt and a space, or by
                ' Prompt and a line feed after a 4711.
                If Prompt <> "" Then
                    iÜ = 0
                    e.KeyChar = Chr(0)
                    If SilbTrennI = 0 And rR > BreiteImText Then
                        AtBI += Len(SonderzeichenVorWort)
                        Prompt = SonderzeichenVorWort & Prompt
                        PassenNoch = 0
                    Else
                        If PassenNoch = 4711 Then
                            PassenNoch = 0
                            Prompt &= vbLf
                            GoTo DorthinGehts
                        End If
                    End If
                    Prompt &= Chr(32)
DorthinGehts:
                    Rtf.Text = Rtf.Text.Remove(StartOfWort - AtBI, AtBI)
                    Rtf.Text = Rtf.Text.Insert(StartOfWort - AtBI, Prompt)
                    If PassenNoch = 0 Then
                        If rR > BreiteImText Then GoTo lWeilEsNichtWeg
                        If StartOfWort = BreiteImText Then Prompt = "" : AtBI = 0 : Rtf.SelectionStart = (StartOfWort + 1) : Exit Sub
                    End If
                    If PassenNoch > 0 Then
                        Dim Tüddel As Integer = 0
                        Dim ge As Integer = 0
                        ' Silben holds one digit per syllable length, and syllables are added
                        ' while they still fit into PassenNoch. With Silben '232' and PassenNoch
                        ' 5, 2 and 3 fit, so the word is split after 5 characters with '-' and a
                        ' line feed.
                        For se As Integer = 0 To Silben.Length - 1
                            Tüddel = CInt(Val(Silben.ToString.Substring(se, 1)))
                            If ge + Tüddel <= PassenNoch Then
                                ge += Tüddel
                            Else
                                Exit For
                            End If
                        Next
                        If ge > 0 Then
                            Rtf.Text = Rtf.Text.Remove(StartOfWort - AtBI, AtBI)
                            Rtf.Text = Rtf.Text.Insert(StartOfWort - AtBI, Prompt.Substring(0, ge) & "-" & vbLf & Prompt.Substring(ge))
                            iÜ = 2
                            GoTo nachÜ
                        End If
                    Else
                        GoTo nachÜ
                    End If
lWeilEsNichtWeg:
                    ' Past the width without a split, a line feed goes in before the word.
                    Rtf.Text = Rtf.Text.Insert(StartOfWort - AtBI, vbLf)
                    Xk()
                    iÜ += 1
nachÜ:
                    Rtf.SelectionStart = StartOfWort - AtBI + Prompt.Length + iÜ
                End If
                SuchSatzanfang(Rtf.Text.Substring(0, Rtf.SelectionStart))
                If Prompt <> "" Then
                    If RskAktiv = 1 Or SilbTrennI = 1 Then StartOfWort += 1
                    Rtf.Text = Rtf.Text.Remove(AtBI + EinsDazu, 1)
                    Rtf.Text = Rtf.Text.Insert(AtBI + EinsDazu, (Prompt))
                    Rtf.SelectionStart = StartOfWort
                End If
        End Select
    End Sub

    Private Sub Rtf_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles Rtf.LinkClicked
        iSeite = e.LinkText
        If NimmInstallBrowserI = 1 Then
            Try : Process.Start(iSeite) : Catch : End Try
        Else
            internet.Close()
            internet.Show()
        End If
    End Sub

    Private Sub Rtf_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Rtf.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.V Or Keys.Control
                BereinigeTextInZWA()
                Xk()
        End Select
    End Sub
    Private Sub Rtf_SelectionChanged(sender As Object, e As EventArgs) Handles Rtf.SelectionChanged
        ' Plays the margin sound when the 1-based column equals RandTonI times 5. RandTonI 12
        ' sounds at column 60; with 0 it never sounds.
        If Rtf.SelectionStart - Rtf.GetFirstCharIndexOfCurrentLine() + 1 = RandTonI * 5 Then Form1.Snd("randton.wav")
    End Sub
    Private Sub Rtf_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rtf.TextChanged
        ' Fires also when the program sets Rtf.Text. Code that loads a text therefore clears
        ' Geändert afterwards, as ZeigDs does.
        Geändert = True
    End Sub

    Private Sub SicherHeit()
        ' Files inside pppSecurity are never saved here: the change flag is dropped and no
        ' question is asked.
        If dMName.ToLower.StartsWith(pppSecurity.ToLower) Then
            Geändert = False
            Exit Sub
        End If
        ' Callers test the result afterwards. None means nothing was changed, and OK means the
        ' document was saved here. The callers go on only for No or None.
        sna.DialogResult = DialogResult.None
        If Geändert Then
            sna.ShowDialog()
            If sna.DialogResult = Windows.Forms.DialogResult.OK Then
                OffsetimDS = Rtf.SelectionStart
                Sichern()
                Rtf.SelectionStart = CInt(OffsetimDS)
                Geändert = False
            End If
        End If
    End Sub
    Private Sub Sichern()
        Application.DoEvents()
        If dMName.ToLower.StartsWith(pppSecurity.ToLower) Then
            Prompt = "Die Änderung von daten sind in diesem Sicherheitsordner nicht erlaubt!"
            mld.ShowDialog()
            Geändert = False
            Exit Sub
        End If
        LeerzeichenSindWeg = False
        Prompt = ""
        ' In a chronological DM, DatumRichtig also rewrites the date prefix of Rtf.Text into the
        ' stored order, before b is taken from it.
        If Chronologisch Then DatumRichtig(Rtf.Text)
        If Prompt = "" Then
            ' With LZAmZeilenEndeI = 1, each space before a line feed is removed, and OffsetimDS
            ' drops by one for every removed space that lay before it. LeerzeichenSindWeg is set
            ' when the first such space lies before the caret.
            b = Trim(Rtf.Text)
            Dim iw As Integer = b.IndexOf(" " & vbLf)
            If iw <> -1 And LZAmZeilenEndeI = 1 Then
                If iw < OffsetimDS Then LeerzeichenSindWeg = True
                Dim ie As Integer = 0
                Do
                    iw = b.IndexOf(" " & vbLf)
                    If Not iw = -1 Then
                        If iw < OffsetimDS Then ie += 1
                        b = b.Remove(iw, 1)
                    End If
                Loop Until iw = -1
                OffsetimDS -= ie
            End If
            ' Builds the stored form: the text with vbBell for line feeds, then Chr(6), then the
            ' unchanged number Dsn(R). LetzteBesuchteR gets that number, so the reload after the
            ' save reopens this document.
            dm(R) = b & Chr(6) & Dsn(R).ToString
            dm(R) = dm(R).Replace(vbLf, vbBell)
            LetzteBesuchteR = Dsn(R)
            ' While the worker is still busy, this save is refused; dm(R) has already been updated
            ' at this point.
            If BackgroundWorker1.IsBusy Then
                Prompt = "Speicherung aktuell nicht möglich. Bitte später wiederholen!"
                mld.ShowDialog()
                Exit Sub
            End If
            ' The copy is taken from the file before the worker starts writing it.
            ErstelleSecurityKopie()
            BackgroundWorker1.RunWorkerAsync(0)
        End If
        Prompt = ""
    End Sub
    Private Sub springZumNächstenAbsatz()
        OffsetimDS = Rtf.SelectionStart
        Dim Suche As String = vbLf & vbLf
        ' Puts the caret on the first character after the next double line feed from the caret on.
        Dim doppeltAn As Integer = Rtf.Text.Substring(CInt(OffsetimDS)).IndexOf(Suche)
        If doppeltAn <> -1 Then
            Rtf.SelectionStart = CInt(OffsetimDS + doppeltAn + 2)
            Form1.TimerSayAbFokus.Enabled = True
        Else
            xf()
        End If
    End Sub
    Private Sub springZumVorherigenAbsatz()
        ' Starts two characters before the caret, so an empty line right in front of it is not
        ' found again. If there is no earlier one, the caret goes to 0.
        OffsetimDS = Rtf.SelectionStart - 2
        If OffsetimDS < 0 Then Exit Sub
        Dim Suche As String = vbLf & vbLf
        Dim doppeltAn As Integer = Rtf.Text.Remove(CInt(OffsetimDS)).LastIndexOf(Suche)
        If doppeltAn <> -1 Then
            Rtf.SelectionStart = doppeltAn + 2

        Else

            Rtf.SelectionStart = 0
            xf()
        End If
        Form1.TimerSayAbFokus.Enabled = True
    End Sub
    Private Sub Suchlauf()
        SicherHeit()
        If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
            ' Without GroßKleinJa, the word and every document are lowercased before they are
            ' compared.
            If Not GroßKleinJa Then
                IgnorGroßKlein = True
                SuchWort = SuchWort.ToLower
            Else
                IgnorGroßKlein = False
            End If
            ' Line-start search puts vbBell, the stored line separator, in front of the word, so a
            ' hit must follow a line break. The first line of a document has no separator before
            ' it and cannot match.
            If ZeilenAnfangssucheIstAktiv Then If Not SuchWort.StartsWith(vbBell) Then SuchWort = vbBell & SuchWort
            MLänge = SuchWort.Length
            Dim SicherR As Long = R
            ' The search starts two characters past the caret, so the hit under the caret is not
            ' found again by F3. Later documents are searched from 0. An unsaved edit can make the
            ' text on screen longer than the stored one, whose end is then the start.
            Dim OffsAlt As Integer = Math.Min(Rtf.SelectionStart + 2, dm(R).Length)
            Dim DzA As Long = 0
            Dim KlopfAuf As Boolean
lerNochMal:
            ' Searches from document R to Total, then once more from document 1; KlopfAuf stops a
            ' second wrap. With NurAktDokument set, only the current document is searched.
            For DzA = SicherR To Total
                Dim ht As Long = -1
                If IgnorGroßKlein Then
                    ht = dm(DzA).ToString.Substring(OffsAlt).ToLower.IndexOf(SuchWort)
                Else
                    ht = dm(DzA).Substring(OffsAlt).IndexOf(SuchWort)
                End If
                If ht > -1 Then
                    ' OffsetimDS gets the hit's offset in the stored text, which ZeigDs uses as
                    ' the caret; ZeigDs turns each vbBell into one vbLf. MLänge selects that many
                    ' characters from there.
                    OffsetimDS = ht + OffsAlt
                    ZeigDs(CInt(DzA))
                    Exit Sub
                End If
                If NurAktDokument Then Exit For
                OffsAlt = 0
                If DzA = Total Then
                    If KlopfAuf Then Exit For
                    If ErstesElementI = 1 Then Form1.Snd("erstesdatenfeld.wav")
                    SicherR = 1
                    KlopfAuf = True
                    GoTo lerNochMal
                End If
            Next
            MLänge = 0
            xf()
        End If
        sna.DialogResult = DialogResult.None
    End Sub

    Private Sub Tbs()
        ' Bausteine returns InsertBlock and InsertBlockLänge. The text is inserted at the caret
        ' saved before the dialog, and the caret goes after it.
        Dim UmWie As Integer = Rtf.SelectionStart
        Bausteine.ShowDialog()
        If Bausteine.DialogResult = Windows.Forms.DialogResult.OK Then
            Rtf.Text = Rtf.Text.Insert(UmWie, InsertBlock)
            Rtf.SelectionStart = UmWie + InsertBlockLänge
        End If
    End Sub

    Private Sub TextsucheVorwärts()
        SicherHeit()
        If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
            ZeigDMSchalter = True
            MgkSuche = True
            EingabeES = "        Suche nach: " & SuchWort
            WortEingabe.ShowDialog()
            If EingabeES.Length > 0 Then
                SuchWort = EingabeES
                ' In a chronological DM, a ten-character date 'DD.MM.YYYY' is turned into
                ' 'YYYY.MM.DD', the stored form, so it can match a document's start.
                If Chronologisch Then
                    If SuchWort.Length = 10 Then
                        SindEsZahlen(SuchWort.Replace(".", ""))
                        If ZahlenJa Then
                            If SuchWort.Substring(2, 1) = "." And
                                SuchWort.Substring(5, 1) = "." Then
                                SuchWort = SuchWort.Substring(6) & SuchWort.Substring(2, 4) & SuchWort.Substring(0, 2)
                            End If
                        End If
                    End If
                End If
                ' A leading <ENTER> is cut off and turns on line-start search.
                If SuchWort.ToUpper.StartsWith("<ENTER>") Then
                    SuchWort = SuchWort.Substring(7)
                    ZeilenAnfangssucheIstAktiv = True
                End If
                Suchlauf()
            End If
        End If
        sna.DialogResult = DialogResult.None
    End Sub

    Private Sub TxtTabelle_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtTabelle.KeyDown
        Select Case e.KeyData
            Case Keys.U Or Keys.Control
                ListeSpeichernUnter()
            Case Keys.C Or Keys.Control
                BlockInhalt = TxtTabelle.SelectedText
                If BlockInhalt <> "" Then Clipboard.SetText(BlockInhalt)
                Xk()
            Case Keys.A Or Keys.Control
                BlockInhalt = TabellenString
                If BESoundI = 1 Then Form1.Snd("Blockende.wav")
            Case Keys.F1 Or Keys.Control
                LstBlockA = TxtTabelle.SelectionStart
                XBA()
            Case Keys.F2 Or Keys.Control
                b = ""
                If LstBlockA < TxtTabelle.SelectionStart Then
                    b = TxtTabelle.Text.Substring(LstBlockA, TxtTabelle.SelectionStart - LstBlockA)
                    BlockInhalt = b
                    Clipboard.SetText(b)
                    XBE()
                Else
                    Prompt = "Blockanfang nicht oder falsch festgelegt!"
                    mld.ShowDialog()
                End If
            Case Keys.P Or Keys.Control
                DruckES = TabellenString
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case Keys.Apps, Keys.F10 Or Keys.Shift
                e.SuppressKeyPress = True
                CmExtra.Show()
                CmExtra.Focus()
            Case Keys.Escape
                LblMoment.Text = ""
                LblMoment.Visible = False
                TxtTabelle.Visible = False
                Rtf.Visible = True
                Rtf.Focus()
            Case Keys.Enter, Keys.Space, Keys.L Or Keys.Control
                ' The row under the caret is cut before its line end; b - 1 also drops the CR,
                ' since the table file was written with CRLF. The number after the last colon then
                ' opens that document.
                Prompt = TxtTabelle.Text.Substring(TxtTabelle.GetFirstCharIndexOfCurrentLine)
                ' This b is a local Integer; within this Case it hides the String field b.
                Dim b As Integer = Prompt.IndexOf(vbLf)
                If Not b = -1 Then Prompt = Prompt.Substring(0, b - 1)
                Rtf.Text = ""
                BehalteLstIndex = TxtTabelle.GetLineFromCharIndex(TxtTabelle.SelectionStart)
                Dim eins As String = Prompt
                eins = eins.Remove(0, eins.LastIndexOf(":") + 1)
                TxtTabelle.Visible = False
                GibtsDieDsn(CInt(Val(eins)))
                OffsetimDS = 0
                ZeigDs(R)
        End Select
    End Sub

    Private Sub TxtTabelle_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtTabelle.KeyPress
        Dim k As Integer = Asc(e.KeyChar)
        ' A printable key jumps to the first row starting with that character, case-sensitive.
        ' InStr gives the 1-based position of the line feed, which as a 0-based index is the row's
        ' first character. The first row cannot be found this way.
        If k > 32 Then
            SuchWort = vbLf & e.KeyChar
            Dim Pos As Integer = InStr(TxtTabelle.Text, SuchWort)
            If Pos > 0 Then
                TxtTabelle.SelectionStart = Pos
                TxtTabelle.ScrollToCaret()
                Xk()
            Else
                xf()
            End If
        End If
    End Sub

    Private Sub Timer1Status_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1Status.Tick
        If RausHier Then Exit Sub
        If TxtTabelle.Visible Then
            TxtTabelle.Update()
            ' Mono's TextBox counts its lines from 1, so the first line's number is taken off.
            Dim ll As Integer = TxtTabelle.GetLineFromCharIndex(TxtTabelle.SelectionStart) - TxtTabelle.GetLineFromCharIndex(0) + 1
            ' AnzahlTreffer holds the row count set when the table was last built.
            TxtStatus.Text = "Element " & ll.ToString & " von " & AnzahlTreffer.ToString

        Else

            Try
                TxtStatus.Text = "Zeile " & (Rtf.GetLineFromCharIndex(Rtf.SelectionStart) + 1) & " von " &
                (Rtf.GetLineFromCharIndex(Len(Rtf.Text)) + 1) & ", Spalte " &
             (Rtf.SelectionStart - Rtf.GetFirstCharIndexOfCurrentLine() + 1) & ", DN " & Dsn(R).ToString &
                 ", Total " & Total.ToString
            Catch
                TxtStatus.Text = "Die Statuszeile wird nach der nächsten Focusbewegung gezeigt!"
            End Try
        End If
    End Sub

    Private Sub UniCodeEingabe()
        Dim Posi As Integer = Rtf.SelectionStart
        EingabeES = "    Unicodezeichen? "
        WortEingabe.ShowDialog()
        ' ZeichenZumCode returns Nothing for input it cannot turn into a character; nothing is
        ' inserted then.
        Dim Zeichen As String = ZeichenZumCode(EingabeES)
        If Zeichen Is Nothing Then Exit Sub
        Rtf.Text = Rtf.Text.Insert(Rtf.SelectionStart, Zeichen)
        Rtf.SelectionStart = Posi + Zeichen.Length
        Xk()
    End Sub

    Private Sub VorherigenAbschnittAnspringen()
        ' Searches backwards from the caret. When nothing is found, the caret goes to 0 and the
        ' search repeats from there; a text starting with ## ends it at the top with the
        ' first-element sound.
        If Rtf.Text.Contains(vbLf & "##") Then
            Dim DreifachesR As Integer
            Dim VonVorne As Boolean
            Do
                DreifachesR = Finde(Rtf, vbCr & "##", 0, Rtf.SelectionStart, RichTextBoxFinds.Reverse)
                If DreifachesR <> -1 Then
                    Exit Do
                Else
                    Rtf.SelectionStart = 0
                    Rtf.ScrollToCaret()
                    VonVorne = True
                End If
                If Rtf.Text.StartsWith("##") Then
                    GoTo vollfot
                End If
            Loop
            ' The caret moves one past the found separator, onto the ##.
            Rtf.SelectionStart += 1
            Rtf.Refresh()
            Rtf.ScrollToCaret()
            Rtf.Focus()
            Form1.TimerSayAbFokus.Enabled = True
            Xk()
vollfot:
            If VonVorne Then
                VonVorne = False
                If ErstesElementI = 1 Then Form1.Snd("erstesdatenfeld.wav")
            End If
        Else
            Prompt = "Das Texttrennzeichen ""##"" ist nicht vorhanden!"
            mld.ShowDialog()
        End If

    End Sub

    Private Sub VRückwärts()
' Stores the caret of the current entry, steps back, and restores that entry's caret. Entries that
' name the current document or 0 are stepped over. NichtVCountHochzählen keeps ZeigDs from
' appending.
vo:     If VCount > 0 Then
            NichtVCountHochzählen = True
            VerlaufOffset(VCount) = Rtf.SelectionStart
            VCount -= 1
            OffsetimDS = VerlaufOffset(VCount)
            If Verlauf(VCount) = R Or Verlauf(VCount) = 0 Then VCount -= 1 : GoTo vo
            ZeigDs(Verlauf(VCount))
        Else
            xf()
        End If
    End Sub

    Private Sub VVorwärts()
        ' Moves forward only while an entry lies after VCount, restoring that entry's caret.
        If VCount + 1 < Verlauf.Count Then
            NichtVCountHochzählen = True
            VerlaufOffset(VCount) = Rtf.SelectionStart
            VCount += 1
            OffsetimDS = VerlaufOffset(VCount)
            ZeigDs(Verlauf(VCount))
        Else
            xf()
        End If
    End Sub
    Private Sub WechselInDieTabelle()
        SicherHeit()
        If sna.DialogResult = DialogResult.No Or sna.DialogResult = DialogResult.None Then
            If TxtTabelle.Text <> "" Then
                Rtf.Visible = False
                TxtTabelle.Show()
                TxtTabelle.Focus()
                Xk()
            Else
                Prompt = "Es wurde noch keine Tabelle mit ""F1"" erstellt!"
                mld.ShowDialog()
            End If
        End If
        sna.DialogResult = DialogResult.None
    End Sub

    Private Sub ZeigDokumentDesLaufendenJahres()
        Prompt = Date.Now.ToShortDateString
        ' Takes the year from today's short date as the text after its sixth character and looks
        ' for the first document starting with it. Inside that document, the caret goes just after
        ' the vbBell that precedes the line starting with today's day and month. Without such a
        ' line, OffsetimDS keeps its earlier value.
        Dim Az As String = Prompt.Substring(6)
        Dim Bb As String = vbBell & Prompt.Substring(0, 6)
        SicherHeit()
        For i = 1 To Total
            If dm(i).StartsWith(Az) Then
                Dim Schwesch As Integer = dm(i).ToString.IndexOf(Bb)
                If Schwesch <> -1 Then OffsetimDS = Schwesch + 1
                ZeigDs(i)
                Exit Sub
            End If
        Next
        xf()
    End Sub

    Private Sub ZeigDs(ByVal Nummer As Integer)
        ' Returns at once while the form is closing.
        If RausHier Then Exit Sub
        LblMoment.Text = ""
        ' 0 and numbers past Total are refused, and the history flag is cleared. This is how
        ' stepping past either end stops.
        If Nummer > Total Or Nummer = 0 Then
            NichtVCountHochzählen = False
            xf()
            Exit Sub
        End If
        R = Nummer   'R beleibt anschließend im DS stehen
        ' Each vbBell becomes one vbLf, so stored and shown offsets match one to one. Everything
        ' from the last Chr(6) on, the number, is cut off.
        b = dm(Nummer).Replace(vbBell, vbLf)  'b übernimmt dann Inhalt ds
        Dim itab As Long = b.LastIndexOf(Chr(6))
        b = b.Remove(CInt(itab))
        ' In a chronological DM, the stored 'YYYY.MM.DD' prefix is shown as 'DD.MM.YYYY'.
        If Chronologisch Then b = b.Substring(8, 2) & "." & b.Substring(5, 2) &
            "." & b.Substring(0, 4) & b.Substring(10)
        ' AccessibleName gets the first line with its line feed, at most 1000 characters. A text
        ' without a line feed gives a length of 0 and an empty name.
        Dim lenIval As Integer = b.IndexOf(vbLf) + 1
        If lenIval > 1000 Then lenIval = 1000
        Rtf.AccessibleName = b.Substring(0, lenIval)
        ' These replacements change only the shown text, which can then be shorter than the stored
        ' one.
        b = b.Replace("=E4", "ä") : b = b.Replace("=DC", "Ü")
        b = b.Replace("=F6", "ö") : b = b.Replace("=D6", "Ö")
        Rtf.Text = b
        Rtf.SelectionStart = CInt(OffsetimDS)
        Rtf.ScrollToCaret()
        ' MLänge, set by Suchlauf, selects the hit. It is reset, so the next display selects
        ' nothing.
        Rtf.SelectionLength = MLänge
        MLänge = 0
        Rtf.Visible = True
        Rtf.Focus()
        ' Setting Rtf.Text raised Geändert through TextChanged; the freshly loaded document counts
        ' as unchanged.
        Geändert = False
        SupressSound = False
        Xk()
        ' Unless suppressed, the visit is appended and VCount moves to the end. Entries after an
        ' earlier step back stay in the list, before the new one.
        If Not NichtVCountHochzählen Then
            If F8Gedrückt Then
                For i As Integer = 0 To Verlauf.Count - 1
                    Verlauf(i) += 1
                Next i
                F8Gedrückt = False
            End If
            Verlauf.Add(Nummer)
            VerlaufOffset.Add(CInt(OffsetimDS))
            VCount = Verlauf.Count - 1
        End If
        NichtVCountHochzählen = False
        Form1.TimerSayAbFokus.Enabled = True
    End Sub

    Private Sub ZumNächstenAbschnittOderHochDrei(sZeichen As String)
        'sZeichen = vbLf & ## ist Suchtext
        OffsetimDS = Rtf.SelectionStart
        Dim Ret As Integer
        Do
            ' Searches from the caret on. The caret lands one past the start of the hit: on the
            ' first # for vbLf & ##, and right after ³ for ³. With no hit after the caret but one
            ' earlier, the search starts over from 0.
            Ret = Rtf.Text.Substring(CInt(OffsetimDS)).IndexOf(sZeichen)
            If Ret <> -1 Then
                Rtf.SelectionStart = CInt(OffsetimDS + Ret + 1)
                Rtf.Refresh()
                Rtf.ScrollToCaret()
                Rtf.Focus()
                Form1.TimerSayAbFokus.Enabled = True
                Xk()
                ' The first-element sound plays when the hit's offset from the search start equals
                ' the offset of the first occurrence in the whole text.
                If ErstesElementI = 1 Then If Ret = Rtf.Text.IndexOf(sZeichen) Then Form1.Snd("erstesdatenfeld.wav")
                GoTo fertig
            Else
                If Rtf.Text.Contains(sZeichen) Then
                    OffsetimDS = 0
                    GoTo folgt
                End If
            End If
            Exit Do
folgt:  Loop
        Prompt = "Das Texttrennzeichen ""##"" ist nicht vorhanden!"
        If SuchHochDrei Then Prompt = "Das Lexikonzeichen ³ existiert nicht!"
        mld.ShowDialog()
fertig:
        SuchHochDrei = False
    End Sub

    Private Sub ZumVorherigenHochDrei(sZeichen As String)
        'sZeichen = vbLf & ## ist Suchtext
        OffsetimDS = Rtf.SelectionStart
        b = Rtf.Text.Substring(0, CInt(OffsetimDS))
        Dim Ret As Integer
        Do
            Ret = Rtf.Text.Substring(CInt(OffsetimDS)).LastIndexOf(sZeichen)
            If Ret <> -1 Then
                Rtf.SelectionStart = Ret

                Rtf.Refresh()
                Rtf.ScrollToCaret()
                Rtf.Focus()
                Xk()
                If ErstesElementI = 1 Then If Ret = Rtf.Text.IndexOf(sZeichen) Then Form1.Snd("erstesdatenfeld.wav")
                GoTo fertig
            Else
                If Rtf.Text.Contains(sZeichen) Then
                    OffsetimDS = 0
                    GoTo folgt
                End If
            End If
            Exit Do
folgt:  Loop
        Prompt = "Das Texttrennzeichen ""##"" ist nicht vorhanden!"
        If SuchHochDrei Then Prompt = "Das Lexikonzeichen ³ existiert nicht!"
        mld.ShowDialog()
fertig:
        SuchHochDrei = False
    End Sub
    Private Sub Zurücknehmen()
        If UndoCountDM > 0 Then
            ' Before going back, slots whose offset is 0 or less get the offset of the slot before
            ' them plus one.
            For m = 1 To UndoMaxDM
                If CDbl(UndoOffsetDm(m)) <= 0 Then UndoOffsetDm(m) = CStr(CDbl(UndoOffsetDm(m - 1)) + 1)
            Next
            ' Goes back one slot and shows that snapshot. With snapshots in slots 0 to 3, the
            ' first undo shows slot 2, the text before the second of three typed spaces.
            UndoCountDM -= 1

            Rtf.Text = UndoDm(UndoCountDM)
            Rtf.SelectionStart = CInt(UndoOffsetDm(UndoCountDM))
            Xk()
        Else
            UndoCountDM = 0
            xf()
        End If

    End Sub
    Private Sub BgStarteTabellenaufbau()
        ' The search pattern is EingabeES as the input dialog left it just before this call.
        ' MachDSTabelle switches to the remembered documents instead.
        MesseDieZeit = CSng(DateAndTime.Timer)
        LblMoment.Text = "Tabellenaufbau läuft ..."
        LblMoment.Visible = True
        LblTabelle.Visible = True
        LblMoment.Focus()
        BgTabellenAufbau.WorkerReportsProgress = True
        BgTabellenAufbau.RunWorkerAsync()
    End Sub
    Private Sub BgTabellenAufbau_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BgTabellenAufbau.DoWork
        Dim CurProgViewDsnutzend As Long = 0
        Dim CurProgress As Integer = 0
        Dim stufe As Integer = 200
        ' The Total \ 10 value is overwritten: progress is reported at documents 1, 1001, 2001 and
        ' so on, with the values 0, 10, 20.
        Dim Anzahl As Integer = Total \ 10
        Anzahl = 1000

        Dim Mgk As Integer = 1
        TabellenString = ""
        ' <ENTER> in the pattern stands for a stored line break, vbBell.
        EingabeES = EingabeES.ToString.Replace("<ENTER>", vbBell)
        Dim GroßKleinJa As Boolean

        ' Any capital letter in the pattern makes the match case-sensitive; otherwise each
        ' document is lowercased before the test.
        If EingabeES <> EingabeES.ToLower Then GroßKleinJa = True
        Dim PlusZeichen As Array = EingabeES.Split("+"c)
        Using sw As New IO.StreamWriter(Ppp & "dmTabelle.tmp") With {.NewLine = vbCrLf}
            For CurProgViewDsnutzend = 1 To Total
                ' Feld(0) is the document's first line: the text before the first vbBell or
                ' Chr(6).
                Feld = dm(CurProgViewDsnutzend).Split(vbBell, Chr(6))
                ' With remembered documents, only those indexes are listed, whatever the pattern
                ' says.
                If MachDSTabelle Then
                    If BehaltR.Count > 0 Then
                        If Not BehaltR.IndexOf(CurProgViewDsnutzend.ToString) = -1 Then
                            GoTo HM
                        Else
                            GoTo tschüss
                        End If
                    End If
                End If
                ' A pattern with + lists documents that contain every part anywhere, so 'a+b'
                ' needs both. Without +, the document must start with the pattern.
                If EingabeES.Contains("+") Then
                    Dim iu As Integer = 0
                    Dim okay As Integer = 0
                    For iu = 0 To PlusZeichen.Length - 1
                        If GroßKleinJa Then
                            If dm(CurProgViewDsnutzend).Contains(PlusZeichen(iu).ToString) Then okay += 1
                        Else
                            If dm(CurProgViewDsnutzend).ToLower.Contains(PlusZeichen(iu).ToString) Then okay += 1
                        End If
                    Next
                    ' Each row is the first line, DsnC, and the number. CmExtra and
                    ' TxtTabelle_KeyDown rely on this layout.
                    If okay = PlusZeichen.Length Then sw.Write(Feld(0).ToString & DsnC & Dsn(CInt(CurProgViewDsnutzend)).ToString) : sw.WriteLine()
                    GoTo tschüss
                End If
                If GroßKleinJa Then
                    If dm(CurProgViewDsnutzend).StartsWith(EingabeES) Then
                        sw.Write(Feld(0).ToString & DsnC & Dsn(CInt(CurProgViewDsnutzend)).ToString) : sw.WriteLine()
                    End If
                    GoTo tschüss
                End If
                If dm(CurProgViewDsnutzend).ToLower.StartsWith(EingabeES) Then
HM:
                    sw.Write(Feld(0).ToString & DsnC & Dsn(CInt(CurProgViewDsnutzend)).ToString) : sw.WriteLine()
                End If
tschüss:
                If Mgk = CurProgViewDsnutzend Then
                    Mgk += Anzahl
                    BgTabellenAufbau.ReportProgress(CurProgress)
                    CurProgress += 10
                    ' The beep starts at 260 and rises by 60 with each report.
                    If WartetonI = 1 Then stufe += 60 : Beep(stufe, 30)
                End If
            Next CurProgViewDsnutzend
            sw.Close()
        End Using
    End Sub

    Private Sub BgTabellenAufbau_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BgTabellenAufbau.ProgressChanged
        LblTabelle.Text = e.ProgressPercentage.ToString & " %"
    End Sub

    Private Sub BgTabellenAufbau_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BgTabellenAufbau.RunWorkerCompleted
        LblMoment.Visible = False
        MachDSTabelle = False
        LblMoment.Visible = False
        LblTabelle.Text = ""
        LblTabelle.Visible = False
        Me.Refresh()
        TabellenString = IO.File.ReadAllText(Ppp & "dmtabelle.tmp")
        If TabellenString.Length > 0 Then
            Rtf.Visible = False
            ' The last two characters, the final CRLF written by WriteLine, are removed.
            TxtTabelle.Text = TabellenString.Remove(TabellenString.Length - 2)
            TxtTabelle.SelectionStart = 0
            TxtTabelle.Visible = True
            TxtTabelle.Focus()
        Else
            xf()
            Rtf.Focus()
        End If
        ' Row count for the status line: the number of line feeds plus one.
        AnzahlTrefferinEinemString(TxtTabelle.Text, vbLf)
        AnzahlTreffer += 1
        Dim mal As Single = CSng(DateAndTime.Timer)
        mal -= MesseDieZeit
    End Sub

End Class
