' Runs a keyboard-driven command menu: Tv gets one node per command, and each command is reached
' either by a letter or shortcut in Tv_KeyDown or by Enter, which matches the selected node's text
' against the same constants. Insert commands put a value into MyAppsVar, set GibMyAppsVarAus and
' close the form. Other commands open forms, start programs, run a minute counter with sound
' files, search drives for files, or run a correction pass over RskEs. The autotext and memo files
' are edited in the single rtf control: AutoTBS or MemoIstAktiv decides which file
' SpeicherAutoTextUndMemos writes, and Abbruch resets that state. LstSwd and LstMemos show search
' hits and memo files, and their key handlers open, delete or create files before handing focus
' back to Tv.
Imports System.IO

Public Class MyApps
    ''' <summary>
    ''' These strings are both the node texts added in MyApps_Load and the Case labels in
    ''' Tv_KeyDown's Enter dispatch, so the two must match character for character, leading spaces
    ''' and double spaces included. MondStändeC and RskWorteC start with "0" and "1", the same
    ''' digits whose keys reach those commands directly.
    ''' </summary>
    Private Const ATWEditieren = "Autokorrektur -texte -wortanfänge editieren"
    Private Const BerechAusgabe = "Berechnungsergebnis einfügen  Strg+B"
    Private Const CHochC = " Counter minutenweise hochzählen"
    Private Const CRunterC = " Counter minutenweise runterzählen"
    Private Const DatumAmiRein = " Amerikanisches Datum einfügen  Strg+Umschalt+D"
    Private Const DatumRein = "Datum einfügen  Strg+D"
    Private Const ErgänzeWochentag = "Ergänze zum Datum den Wochentag"
    Private Const FeiertageBRD = "Feiertage"
    Private Const GeräteMangagC = "Gerätemanager starten"
    Private Const LS = " Lautstärke systemweit ändern  Strg+Umschalt+L"
    Private Const LPA = "Liste der laufenden Programme"
    Private Const MemoDateiWahlC = " MemoDatei wählen"
    Private Const MemosEdit = "Memos editieren"
    Private Const MondStändeC = "0 zeige Mondphasen"
    Private Const nmdw = " neue Memodatei anlegen"
    Private Const PdR = "Prüfe nachträglich die Rechtschreibung"
    Private Const Rch = "Rechner"
    Private Const RskJaNein = " Rechtschreibprüfung aktivieren / deaktivieren  Strg+Umschalt+R"
    Private Const RskWorteC = "1 Ziehe Wortgruppe aus der RSP"
    Private Const SDS = "Systemweite Dateisuche"
    Private Const SWAusgabe = " Suchwort einfügen  Strg+Umschalt+F"
    Private Const Termine = "Termine  Strg+T"
    Private Const WissensBasis = "Wissensbasis  Strg+Umschalt+W"
    Private Const ZeigUniCodeAbC = " Unicode ab dem Wert"
    Private Const ZeitWeltC = " Weltzeit (UTC) einfügen  Strg+Umschalt+I"
    Private Const ZeitC = "Uhrzeit einfügen  Strg+I"

    ''' <summary>
    ''' The file SpeicherAutoTextUndMemos writes to. It is only assigned when AutoTBS or
    ''' MemoIstAktiv is set, so otherwise it keeps its last value, starting from "".
    ''' </summary>
    Private InOutName As String = ""
    ''' <summary>
    ''' True while rtf holds the autotext file for editing. It makes saving target AutoTextDatei and
    ''' caps editing at 80 columns in rtf_KeyDown.
    ''' </summary>
    Private AutoTBS As Boolean
    ''' <summary>
    ''' Counting direction for TimerCounter_Tick: True counts up from 0, False counts down from the
    ''' entered start value.
    ''' </summary>
    Private CHoch As Boolean
    ''' <summary>
    ''' Current counter step. It also picks the sound file for each tick, for example 7 plays
    ''' "c7.wav".
    ''' </summary>
    Private CTimerWert As Integer = 0
    ''' <summary>
    ''' Set by every TextChanged of rtf, including assignments made by code. Code that fills rtf on
    ''' purpose therefore resets it right afterwards, so that Abbruch only asks about real edits.
    ''' </summary>
    Private LocalGeändert As Boolean
    ''' <summary>
    ''' True while rtf holds the memo file MemoDatei. Like AutoTBS, it selects the save target and
    ''' enforces the 80-column limit.
    ''' </summary>
    Private MemoIstAktiv As Boolean

    ''' <summary>
    ''' Leaves the editor view. With unsaved edits it first shows sna, and only its OK result saves.
    ''' It then clears rtf, returns focus to Tv, and resets the mode flags so a later save cannot
    ''' hit the wrong file.
    ''' </summary>
    Private Sub Abbruch()
        If LocalGeändert Then
            sna.DialogResult = DialogResult.None
            sna.ShowDialog()
            If sna.DialogResult = DialogResult.OK Then
                SpeicherAutoTextUndMemos()
            End If
        End If
        AutoTBS = False
        MemoIstAktiv = False
        rtf.Text = ""
        ' The Unicode table view leaves rtf read-only, so the editor is reopened for writing here.
        rtf.ReadOnly = False
        rtf.Visible = False
        If SprechblasenI = 1 Then
            LblHilfe.Visible = True
        End If
        Tv.Visible = True
        Tv.Enabled = True
        Tv.Focus()
        ' Must follow the rtf.Text assignment above, because that assignment raises TextChanged
        ' and sets the flag again.
        LocalGeändert = False
    End Sub

    ''' <summary>
    ''' Handles the two entries MyApps_Load adds to Cm. The menu is closed before the action runs,
    ''' and any other item does nothing.
    ''' </summary>
    Private Sub Cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles Cm.ItemClicked
        Cm.Close()
        ' Compares the item's displayed text, so these literals must stay identical to the ones
        ' added in MyApps_Load.
        Select Case e.ClickedItem.ToString
            Case "Speichern   Strg+S"
                SpeicherAutoTextUndMemos()
            Case "Abbrechen   <ESCAPE>"
                Abbruch()
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Keys in the memo-file list filled under memodateiwaehlen. Entry 0 is the "new memo file"
    ''' line, and every other entry is a file name inside PpVerschiedenes.
    ''' </summary>
    Private Sub LstMemos_KeyDown(sender As Object, e As KeyEventArgs) Handles LstMemos.KeyDown
        Select Case e.KeyData
            Case Keys.Return, Keys.Space
                e.SuppressKeyPress = True
                ' Entry 0 asks for a new file name through WortEingabe. EingabeES carries the
                ' prompt in and the typed answer out.
                If LstMemos.SelectedIndex = 0 Then
                    EingabeES = "    Memo Dateiname? "
                    IgnorEnter = True
                    WortEingabe.ShowDialog()
                    EingabeES = EingabeES.Trim
                    ' Adds the extension when it is missing, so "einkauf" becomes "einkauf.memos",
                    ' while "einkauf.memos" stays unchanged.
                    If EingabeES <> "" And Not EingabeES.EndsWith(".memos") Then EingabeES += ".memos"
                    ' A cancelled name creates nothing; an existing memo file keeps its memos.
                    If EingabeES <> "" AndAlso Not My.Computer.FileSystem.FileExists(PpVerschiedenes & EingabeES) Then
                        My.Computer.FileSystem.WriteAllText(PpVerschiedenes & EingabeES, "", False)
                        LstMemos.Items.Add(EingabeES)
                    End If
                    LstMemos.Focus()
                Else
                    ' Picking an existing file makes it the memo file for later memo commands and
                    ' closes the menu.
                    MemoDatei = PpVerschiedenes & LstMemos.SelectedItem.ToString
                    Close()
                End If
            Case Keys.Escape
                LstMemos.Visible = False
                Tv.Visible = True
                Tv.Focus()
        End Select
    End Sub

    ' The files that match Muster in Ordner and its subfolders. Linked folders (Linux symlinks such as
    ' /usr/bin/X11 -> ., Windows junctions) are not entered, so a link loop cannot hang the search.
    Private Function DateienOhneVerknüpfteOrdner(Ordner As String, Muster As String) As List(Of String)
        ' Collects the top-level matches first, then recurses depth-first. An exception from
        ' GetFiles, GetDirectories or GetAttributes anywhere below propagates to the caller, which
        ' loses the whole result of that call.
        Dim Dateien As New List(Of String)(IO.Directory.GetFiles(Ordner, Muster))
        For Each Unterordner In IO.Directory.GetDirectories(Ordner)
            If (IO.File.GetAttributes(Unterordner) And IO.FileAttributes.ReparsePoint) = 0 Then Dateien.AddRange(DateienOhneVerknüpfteOrdner(Unterordner, Muster))
        Next
        Return Dateien
    End Function

    Private Sub LstSwd_KeyDown(sender As Object, e As KeyEventArgs) Handles LstSwd.KeyDown
        ' The shared Dateiliste is emptied on every key, so the Delete branch only acts on what
        ' the clipboard holds at that moment.
        Dateiliste.Clear()
        Select Case e.KeyData
            Case Keys.Delete
                ' Deletes every path in the clipboard's file drop list once Ctrl+A has filled it from
                ' the search results; files copied elsewhere are not. A file that cannot be deleted
                ' is skipped.
                If Clipboard.ContainsFileDropList AndAlso Clipboard.GetFileDropList.Cast(Of String).All(Function(d) LstSwd.Items.Contains(d)) Then
                    Dateiliste = Clipboard.GetFileDropList
                    For Each suchts In Dateiliste
                        Try
                            Kill(suchts.ToString)
                        Catch
                        End Try
                    Next
                    Xk()
                    LstSwd.Visible = False
                    Tv.Visible = True
                    Tv.Focus()
                Else
                    Prompt = "Drücke Strg+A um alle Dateien zuvor zu markieren!"
                    mld.ShowDialog()
                End If
            Case Keys.Return, Keys.Space
                ' Index 0 is the status line that shows the search progress or count. Choosing it
                ' just returns to the menu, while any other entry is a full path.
                If Me.LstSwd.SelectedIndex > 0 Then
                    TxtName = LstSwd.SelectedItem
                    Close()
                    ' The form closes first and the file is opened after, by Form1.
                    Form1.ÖffneDatei(TxtName)
                Else
                    LstSwd.Visible = False
                    Tv.Visible = True
                    Tv.Focus()
                End If
            Case Keys.Escape
                LstSwd.Visible = False
                Tv.Visible = True
                Tv.Focus()

            Case Keys.Control + Keys.A
                'Die Variable "Datieliste" ist hier nur durch die Suche nach der Datei gefüllt, die hier gelöscht werden soll!
                Dateiliste.Clear()
                ' Starts at 1 to skip the status line at index 0, so only real paths are marked.
                Dim JjMax As Integer = LstSwd.Items.Count - 1
                For JJ = 1 To JjMax
                    Dateiliste.Add(LstSwd.Items(JJ).ToString)
                Next
                DateilisteAblegen()
                Prompt = "Alle gefundenen Dateien sind für das Löschen markiert." & vbCrLf & "Drücke die Entf-Taste zum Löschen der Elemente."
                mld.ShowDialog()
        End Select
    End Sub

    Private Sub MyApps_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        StartMakro = ""
    End Sub

    ''' <summary>
    ''' Ctrl+Shift+T works at form level, outside Tv's own shortcut table.
    ''' </summary>
    Private Sub MyApps_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyData
            Case Keys.Control + Keys.Shift + Keys.T
                e.SuppressKeyPress = True
                TöneAnAus()
        End Select
    End Sub

    ''' <summary>
    ''' Runs each time the form loads. It clears the flags that tell the rest of the program whether
    ''' a value or a correction pass is coming back.
    ''' </summary>
    Private Sub MyApps_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        KommtVonRskZurück = False
        ' Only the action chosen now hands a value back (an insert chosen from the start menu is not kept).
        GibMyAppsVarAus = False
        ' Nodes are only built when Tv is empty, so loading the same instance again does not add
        ' the menu twice. The order here is the order the user scrolls through.
        If Tv.Nodes.Count = 0 Then
            Tv.Update()
            Tv.Nodes.Clear()
            Tv.Nodes.Add(" FAQs")
            Tv.Nodes.Add(DatumAmiRein)
            Tv.Nodes.Add(ATWEditieren)
            Tv.Nodes.Add(BerechAusgabe)
            Tv.Nodes.Add(CHochC)
            Tv.Nodes.Add(CRunterC)
            Tv.Nodes.Add(DatumRein)
            Tv.Nodes.Add(ErgänzeWochentag)
            Tv.Nodes.Add(FeiertageBRD)
            Tv.Nodes.Add(GeräteMangagC)
            Tv.Nodes.Add("Hilfe  Strg+Umschalt+H")
            Tv.Nodes.Add(LS)
            Tv.Nodes.Add(LPA)
            Tv.Nodes.Add(MemoDateiWahlC)
            Tv.Nodes.Add("Memos abrufen/erstellen   Strg+Umschalt+M")
            Tv.Nodes.Add(MemosEdit)
            Tv.Nodes.Add("Notizen  F5")
            Tv.Nodes.Add(PdR)
            Tv.Nodes.Add("Quickstart  Strg+Q")
            Tv.Nodes.Add(Rch)
            Tv.Nodes.Add(RskJaNein)
            Tv.Nodes.Add(SWAusgabe)
            Tv.Nodes.Add(SDS)
            Tv.Nodes.Add(Termine)
            Tv.Nodes.Add("Textbausteine   F2")
            Tv.Nodes.Add("Textbaustein Direktaufruf   Umschalt+F2")
            Tv.Nodes.Add(ZeitC)
            Tv.Nodes.Add(ZeigUniCodeAbC)
            Tv.Nodes.Add(ZeitWeltC)
            Tv.Nodes.Add(WissensBasis)
            Tv.Nodes.Add("Zwischenablage leeren   Alt+Z")
            Tv.Nodes.Add(MondStändeC)
            Tv.Nodes.Add(RskWorteC)
            Tv.EndUpdate()
            ' The last node is named "0" so that Tv_KeyDown can find it by name when Up is pressed
            ' on the first node.
            Tv.Nodes(Tv.Nodes.Count - 1).Name = "0"
        End If
        ' Adds the save and cancel items once. Their texts are the ones Cm_ItemClicked compares
        ' against.
        If Cm.Items.Count = 0 Then
            Cm.Items.Add("Speichern   Strg+S")
            Cm.Items.Add("Abbrechen   <ESCAPE>")
        End If
        Text = "APPS  Easys " & ProgId.ToString
    End Sub

    Private Sub MyApps_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.Refresh()
        ' The hint label appears only when SprechblasenI is 1. Abbruch and
        ' SpeicherAutoTextUndMemos apply the same test when they show it again.
        If SprechblasenI = 1 Then
            LblHilfe.Text = "Drücke den ersten Menübuchstaben oder" & vbLf &
                "die angegebene Tastenkombination!"
            LblHilfe.Visible = True
        End If
        Tv.Visible = True
        Tv.Focus()
    End Sub

    ''' <summary>
    ''' Handles keys in the editor. The line-length check runs before the shortcuts, on every key,
    ''' before the typed character itself is placed.
    ''' </summary>
    Private Sub rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles rtf.KeyDown
        ' This is the caret column on its line, counted from 1. From column 81 on, a line feed is
        ' inserted after the last space before the caret on that line, e.g. typing at column 85
        ' moves the current word to a new line. With no space on the line, the break goes to the
        ' caret.
        Dim AnzahlZeichen As Integer = (rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine) + 1
        If AnzahlZeichen > 80 Then
            Dim SaveStart = rtf.SelectionStart
            Dim tL1 As String = rtf.Text.Substring(0, SaveStart)
            ' Searches backwards from the caret only over the current line. Example: with the line
            ' starting at index 0 and the caret at 85, the column is 86; a space at 79 gives 80,
            ' so the line feed goes in at 80 and the word after it moves down.
            Dim tI1 As Integer = tL1.LastIndexOf(" ", SaveStart - 1, AnzahlZeichen - 1) + 1
            If tI1 = 0 Then tI1 = SaveStart
            rtf.Text = rtf.Text.Insert(tI1, vbLf)
            ' Assigning rtf.Text resets the caret, so it is put back one place further to account
            ' for the inserted line feed.
            rtf.SelectionStart = SaveStart + 1
            ' In autotext or memo mode the method returns here, after the break and the warning,
            ' so none of the shortcuts below are handled for that key.
            If AutoTBS = True Or MemoIstAktiv = True Then
                Prompt = "Ein Autotext oder ein Memo darf nur maximal 80 zeichen lang sein!"
                mld.ShowDialog()
                Exit Sub
            End If
        End If
        Select Case e.KeyData
            Case Keys.Control + Keys.F11
                e.SuppressKeyPress = True
                Form1.AufnahmeStart()
            Case Keys.Control + Keys.F12
                e.SuppressKeyPress = True
                Form1.AufnahmeEnde()
            Case Keys.Alt + Keys.Z 'Zwischenablage löschen
                ZWLeeren()
            Case Keys.Apps, Keys.Shift + Keys.F10 'Kontextmenü
                e.SuppressKeyPress = True
                Cm.Show()
                Cm.Focus()
            Case Keys.Control + Keys.S
                e.SuppressKeyPress = True
                SpeicherAutoTextUndMemos()
            Case Keys.Control + Keys.V
                BereinigeTextInZWA()
            Case Keys.Control + Keys.Y
                e.SuppressKeyPress = True
                Dim FokusPosition As Integer
                FokusPosition = rtf.SelectionStart
                ' LöschDieZeile receives the text and the caret position. The new text is read
                ' back from the shared Prompt, and the caret is restored to where it was.
                LöschDieZeile(rtf.Text, rtf.SelectionStart)
                rtf.Text = Prompt
                rtf.SelectionStart = FokusPosition
                Form1.TimerSayAbFokus.Enabled = True
            Case Keys.Control + Keys.OemBackslash 'Rückwörter
                Dim FokusPosition As Integer
                FokusPosition = rtf.SelectionStart
                ' Inserts FokusZeileEs at the caret and leaves the caret in front of the inserted
                ' text.
                rtf.Text = rtf.Text.Insert(FokusPosition, FokusZeileEs)
                rtf.SelectionStart = FokusPosition
                Xk()
            Case Keys.Control + Keys.Shift + Keys.H
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
            Case Keys.Control + Keys.P
                ' Printing goes through the shared DruckES: the editor text is copied there before
                ' the print command runs.
                DruckES = rtf.Text
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case Keys.Escape
                e.SuppressKeyPress = True
                Abbruch()
        End Select
    End Sub

    Private Sub rtf_TextChanged(sender As Object, e As EventArgs) Handles rtf.TextChanged
        LocalGeändert = True
    End Sub

    ''' <summary>
    ''' Writes rtf back to the active file as sorted lines, then reloads the autotext list and
    ''' returns to the menu with both mode flags cleared.
    ''' </summary>
    Private Sub SpeicherAutoTextUndMemos()
        Dim sArray As Array = rtf.Text.Split(ControlChars.Lf)
        ' Sorting puts the entries in alphabetical order no matter where they were typed. For
        ' example "zz", "", "ab" becomes "", "ab", "zz", and the empty line is then dropped when
        ' writing.
        Array.Sort(sArray) 'Datei sortieren
        If AutoTBS = True Then
            InOutName = AutoTextDatei
        End If
        ' Checked after AutoTBS, so if both flags are set the memo file wins.
        If MemoIstAktiv = True Then
            InOutName = MemoDatei
        End If
        Using FileWrite As System.IO.StreamWriter = New System.IO.StreamWriter(InOutName)
            Dim iMitLeerzeilen As Integer = sArray.Length - 1
            For Index = 0 To iMitLeerzeilen
                ' An empty line compares equal to Nothing, so blank lines are not written; every
                ' kept line ends with a line break.
                If sArray(Index) <> Nothing Then
                    FileWrite.Write(sArray(Index))
                    FileWrite.WriteLine()
                End If
            Next
            FileWrite.Close()
        End Using
        ' LadeAutoText runs after the Using block has closed the file, so it reads what was just
        ' written.
        LadeAutoText()
        rtf.Text = ""
        rtf.Visible = False
        Xk()
        If SprechblasenI = 1 Then
            LblHilfe.Visible = True
        End If
        AutoTBS = False
        MemoIstAktiv = False
        Tv.Enabled = True
        Tv.Visible = True
        Tv.Focus()
    End Sub

    ''' <summary>
    ''' Each tick moves the counter one step in the chosen direction and announces the new value
    ''' with the matching sound file from Ppp.
    ''' </summary>
    Private Sub TimerCounter_Tick(sender As Object, e As EventArgs) Handles TimerCounter.Tick
        If CHoch = True Then
            CTimerWert += 1
        Else
            CTimerWert -= 1
        End If
        ' Counting up from 0 stops at 60, and counting down stops at 0. For example, a countdown
        ' started at 3 plays c2 and c1, then the end sound on the third tick.
        If CTimerWert = 0 Or
        CTimerWert = 60 Then
            TimerCounter.Enabled = False
            ' WaitToComplete holds the handler until the end sound has finished; the per-step
            ' sounds play in the background.
            My.Computer.Audio.Play(Ppp & "cabgelaufen.wav", AudioPlayMode.WaitToComplete)
        Else
            My.Computer.Audio.Play(Ppp & "c" & CTimerWert.ToString & ".wav", AudioPlayMode.Background)
        End If
    End Sub

    ''' <summary>
    ''' Maps letter and shortcut keys straight to the command labels below. Enter goes through
    ''' Label9999, which picks the label from the selected node's text. Each label block ends by
    ''' jumping to LT9999, which returns.
    ''' </summary>
    Private Sub Tv_KeyDown(sender As Object, e As KeyEventArgs) Handles Tv.KeyDown
        Select Case e.KeyData
            Case Keys.Down
                ' Down on the last node wraps to the first. The key press is suppressed so the
                ' default move does not also happen.
                If (Tv.SelectedNode.Index + 1) = Tv.Nodes.Count Then
                    Tv.SelectedNode = Tv.Nodes(0) : e.SuppressKeyPress = True
                End If
            Case Keys.Up
                If (Tv.SelectedNode.Index = 0) Then
                    e.SuppressKeyPress = True
                    ' Up on the first node jumps to the node named "0" in MyApps_Load, which is
                    ' the last one.
                    Tv.SelectedNode = Tv.Nodes.Find("0", True)(0)
                End If
            Case Keys.Alt + Keys.Z 'Zwischenablage löschen
                e.SuppressKeyPress = True
                ZWLeeren()
            Case Keys.Control + Keys.Space
                ' Ctrl+Space passes the selected node's text, prefixed with "## ", through Prompt
                ' to mld.
                Prompt = "## " & Tv.SelectedNode.Text
                mld.ShowDialog()

            Case Keys.Control + Keys.Shift + Keys.L 'Lautstärke
                Process.Start(LautstärkeProgramm)

            Case Keys.Control + Keys.Shift + Keys.M 'Memos
                GoTo oben
            Case Keys.A 'Autotext editieren
                GoTo Lautautotext_editieren
            Case Keys.B 'Berechnungsergebnis
                GoTo Lautberechnungsergebnisseinfügen
            Case Keys.D, Keys.Control + Keys.D 'Datum reinschreiben
                GoTo datum
            Case Keys.Control + Keys.Shift + Keys.D
                GoTo amidatum
            Case Keys.E 'Ergänze den Wochentag
                GoTo Laute
            Case Keys.F 'Feiertage
                GoTo feiertage
            Case Keys.G 'Geräteverwaltung
                GoTo deviceman
            Case Keys.H, Keys.Control + Keys.Shift + Keys.F1
                GoTo helpen
            Case Keys.U, Keys.Control + Keys.I 'Lautzeitreinschreiben 
                e.SuppressKeyPress = True
                GoTo lautzeitreinschreiben
            Case Keys.Control + Keys.Shift + Keys.I
                e.SuppressKeyPress = True
                GoTo lautzeitreinschreiben1
            Case Keys.L 'Laufende Programme
                GoTo Laufpro0
            Case Keys.M 'Memos editieren
                GoTo memoeingabe
            Case Keys.N, Keys.F5 'Notizen
                GoTo notizen
            Case Keys.P 'Prüfe nachträglich die Rechtschreibung
                GoTo ChPruefe
            Case Keys.Q, Keys.Control + Keys.Q 'Start der Quickies
                GoTo quickies
            Case Keys.R 'Rechner
                GoTo Calcu
            Case Keys.Control + Keys.Shift + Keys.F
                GoTo Lautsuchworteinfuegen
            Case Keys.S 'Suchen
                GoTo Suche
            Case Keys.F2 'Textbausteine
                GoTo FF2
            Case Keys.T, Keys.Control + Keys.T
                GoTo FF4
            Case Keys.W, Keys.Control + Keys.Shift + Keys.W 'Wissensbasis
                GoTo wissen
            Case Keys.Z 'Zwischenablage löschen
                GoTo Lautclearclipboard
            Case Keys.D0
                GoTo MondAusgabe
            Case Keys.D1 'Rechtschreibworte
                GoTo rskworte
            Case Keys.Enter
                GoTo Label9999
            Case Keys.Escape
                GoTo Exit0
            Case Else
                GoTo LT9999
        End Select
        ' Keys that matched a Case have already jumped away; this only runs when none matched.
        GoTo LT9999
oben:
        e.SuppressKeyPress = True
        ' Keeps the node text up to its first space. The space appended first makes sure one
        ' exists, so "Memos abrufen/erstellen ..." gives "Memos", and " FAQs" gives "".
        FokusWort = Tv.SelectedNode.Text & " "
        FokusWort = FokusWort.Substring(0, FokusWort.IndexOf(" "))
        memo.ShowDialog()
        GoTo LT9999
Label9999:
        e.SuppressKeyPress = True
        'Hier wird der Menübefehl, der Textbaustein,
        'die Memodatei ausgeführt usw.
        IgnorEnter = True
        ' Enter runs the command whose text is on the selected node. A node text without a Case
        ' here falls through to LT9999 and does nothing.
        Select Case Tv.SelectedNode.Text.ToString
            Case " FAQs"
                GoTo FAQ
            Case ATWEditieren
                GoTo Lautautotext_editieren
            Case BerechAusgabe
                GoTo Lautberechnungsergebnisseinfügen
            Case CHochC
                GoTo CountUpDown
            Case CRunterC
                GoTo CountDown
            Case DatumRein
                GoTo datum
            Case DatumAmiRein
                GoTo amidatum
            Case ErgänzeWochentag
                GoTo Laute
            Case FeiertageBRD
                GoTo feiertage
            Case GeräteMangagC
                GoTo deviceman
            Case "Hilfe  Strg+Umschalt+H"
                GoTo helpen
            Case ZeitC
                GoTo lautzeitreinschreiben
            Case ZeitWeltC
                GoTo lautzeitreinschreiben1
            Case LS
                Process.Start(LautstärkeProgramm)
            Case LPA
                GoTo Laufpro0
            Case MemoDateiWahlC 'Memodatei wählen
                GoTo memodateiwaehlen
            Case "Memos abrufen/erstellen   Strg+Umschalt+M"
                GoTo oben
            Case MemosEdit
                GoTo memoeingabe
            Case "Notizen  F5"
                GoTo notizen
            Case MondStändeC
                GoTo MondAusgabe
            Case PdR ' Prüfe nachträglich die Rechtschreibung
                GoTo ChPruefe
            Case "Quickstart  Strg+Q"
                GoTo quickies
            Case Rch
                GoTo Calcu
            Case RskJaNein
                GoTo Lautrskschalter0
            Case SWAusgabe
                GoTo Lautsuchworteinfuegen
            Case SDS
                GoTo Suche
            Case Termine
                GoTo FF4
            Case "Textbausteine   F2"
                GoTo FF2
            Case WissensBasis
                GoTo wissen
            Case ZeigUniCodeAbC
                GoTo wbs
            Case "Zwischenablage leeren   Alt+Z"
                GoTo Lautclearclipboard
            Case RskWorteC
                GoTo rskworte
        End Select
        GoTo LT9999
FAQ:
        Gießkanne(FaqDatei)
        Close()
        GoTo LT9999
Lautautotext_editieren:
        'Autokorrekturtexte editieren
Lautautotext_editieren0:
        GibMyAppsVarAus = False
        LblHilfe.Visible = False
        Tv.Visible = False
        ' A missing autotext file is created with one sample entry, so there is always a file to
        ' read and save back.
        If Not File.Exists(AutoTextDatei) Then
            File.WriteAllText(AutoTextDatei, "mfg mit freundlichen Grüßen")
        End If
        AutoTBS = True
        rtf.Text = My.Computer.FileSystem.ReadAllText(AutoTextDatei)
        rtf.Visible = True
        rtf.Focus()
        GoTo LT9999
Lautberechnungsergebnisseinfügen:
Lautberechnungsergebnisseinfügen0:
        ' Hands the last calculation result back as the value to insert.
        GibMyAppsVarAus = True
        MyAppsVar = RechenErgebnis
        Close()

        GoTo LT9999
CountUpDown:
        ' The same command starts and stops the counter: while it is running, it stops and plays
        ' the stop sound; otherwise it counts up from 0 and plays the start sound.
        Dim TstS As String = Ppp & "cstop.wav"
        If TimerCounter.Enabled = True Then
            TimerCounter.Enabled = False
        Else
            CHoch = True
            CTimerWert = 0
            TimerCounter.Enabled = True
            TstS = Ppp & "cvw.wav"
        End If
        My.Computer.Audio.Play(TstS, AudioPlayMode.Background)
        GoTo LT9999
CountDown:
        Dim TstR As String = Ppp & "cstop.wav"
        If TimerCounter.Enabled = True Then
            TimerCounter.Enabled = False
        Else
            CHoch = False
' Loop target that re-asks until a start value from 1 to 60 is entered or the dialog is not
' confirmed.
Wiederholte:
            ' WortEingabe is closed first because ShowDialog cannot be called on a form that is
            ' already showing.
            WortEingabe.Close()
            EingabeES = "Rückwärts zählen ab "
            WortEingabe.ShowDialog()
            Me.Refresh()
            If WortEingabe.DialogResult = DialogResult.OK Then
                ' Val reads the leading number, so "15 min" gives 15. Text without a number gives
                ' 0 and is rejected below.
                CTimerWert = CInt(Val(EingabeES))
                If CTimerWert < 1 Or CTimerWert > 60 Then
                    Prompt = "Hier sind nur Werte zwischen 1 und 60 zulässig!"
                    mld.ShowDialog()
                    GoTo Wiederholte
                End If
                TimerCounter.Enabled = True
                TstR = Ppp & "crw.wav"
            End If
        End If
        ' When the dialog was cancelled, TstR still holds the stop sound, so that sound plays.
        My.Computer.Audio.Play(TstR, AudioPlayMode.Background)
        GoTo LT9999
datum:
amidatum0:
        GibMyAppsVarAus = True
        MyAppsVar = Date.Now.ToShortDateString
        Close()
        GoTo LT9999
amidatum:
        GibMyAppsVarAus = True
        AmiDatumVonHeute()
        MyAppsVar = DruckES
        Close()
        GoTo LT9999
Laute:
        'Ergänze den Wochentag
Laute0:
        Try
            ' Expects FokusWort in the form dd.mm.yyyy and reorders the pieces to year, month, day
            ' before converting to Date. A shorter or invalid string lands in Catch, which hands
            ' back "" after a message.
            Dim datvar As Date = FokusWort.Substring(6, 4) & "," & FokusWort.Substring(3, 2) & "," & FokusWort.Substring(0, 2)
            MyAppsVar = Format(datvar, "ddd.").ToString
        Catch
            MyAppsVar = ""
            MessageBox.Show(ErrorToString, "Information")
        End Try
        GibMyAppsVarAus = True
        Close()
        GoTo LT9999
feiertage:
        'Feiertage BRD
Laute11:
        GibMyAppsVarAus = False
        Close()
        feiertage.Show()
        GoTo LT9999
deviceman:
Laute10:
        GibMyAppsVarAus = False
        Close()
        ' The device manager console is started through mmc.exe in the expanded %windir%\system32.
        ' A failure to start it is ignored.
        Dim SM As New System.IO.DirectoryInfo(Environment.ExpandEnvironmentVariables("%windir%\system32"))
        Try : Process.Start(SM.ToString & "\mmc.exe", "devmgmt.msc") : Catch : End Try
        GoTo LT9999
helpen:
Lauthelpen0:
        e.SuppressKeyPress = True
        Tv.Visible = False
        GibMyAppsVarAus = False
        Gießkanne(Handbuch)
        Close()
        GoTo LT9999
lautzeitreinschreiben:
lautzeitreinschreiben0:
        ' AmiDatumVonHeute is called before LokalZeit is read; both time commands and the American
        ' date follow this order.
        AmiDatumVonHeute()
        GibMyAppsVarAus = True
        MyAppsVar = LokalZeit
        Close()
        GoTo LT9999
lautzeitreinschreiben1:
        GibMyAppsVarAus = True
        AmiDatumVonHeute()
        MyAppsVar = WeltZeit
        Close()
        GoTo LT9999
Laufpro0:
Laufpro1:
        GibMyAppsVarAus = False
        Prozesse_Liste()
        mld.ShowDialog()
        Close()
        GoTo LT9999
memodateiwaehlen:
memodateiwaehlen1:
        'Memodatei wählen
        Tv.Visible = False
        ' Rebuilds the list on every visit: the "new memo file" line first, then each *.memos file
        ' directly inside PpVerschiedenes, with subfolders not searched.
        LstMemos.Items.Clear()
        LstMemos.Items.Add(nmdw)
        Dim memos As Microsoft.VisualBasic.MyServices.FileSystemProxy = My.Computer.FileSystem
        Dim searchms As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = memos.GetFiles(PpVerschiedenes, FileIO.SearchOption.SearchTopLevelOnly, "*.memos")
        For Each dateimemo As String In searchms
            LstMemos.Items.Add(memos.GetFileInfo(dateimemo).Name)
        Next
        LstMemos.SelectedIndex = 0
        LstMemos.Visible = True
        LstMemos.Focus()
        GoTo LT9999
memoeingabe:
        'MemoTexteEingabe:
memoeingabe0:
        GibMyAppsVarAus = False
        LblHilfe.Visible = False
        Tv.Visible = False
        MemoIstAktiv = True
        ' A missing memo file is not created here; saving creates it.
        If File.Exists(MemoDatei) Then
            Dim memoText As String = File.ReadAllText(MemoDatei)
            rtf.Text = memoText
        End If
        rtf.Visible = True
        rtf.Focus()
        ' Reset after loading, because filling rtf raised TextChanged.
        LocalGeändert = False
        GoTo LT9999
MondAusgabe:
MondAusgabe0:
0:
        MondZeigen = True
        Prompt = MondJahresString
        mld.ShowDialog()
        GoTo LT9999
notizen:
Notizen0:
        GibMyAppsVarAus = False
        Close()
        notizen.Show()
        GoTo LT9999
ChPruefe:
        'Prüfe nachträglich die Rechtschreibung
Chpruefe0:
        e.SuppressKeyPress = True
        ' Without text in RskEs the pass does nothing and the menu stays open.
        If RskEs = "" Then Exit Sub
        SupressSound = False
        GibMyAppsVarAus = False
        Tv.Visible = False
        KommtVonRskZurück = True
        ' Line feeds become separate Chr(7) tokens, and a leading space is added, so every word
        ' including the first has a space on both sides. For example "a\nb" becomes " a ␇ b",
        ' which splits into "", "a", Chr(7), "b".
        RskEs = " " + RskEs.ToString.Replace(vbLf, " " & Chr(7) & " ")
        ' Starts at 1 because index 0 is the empty token in front of the leading space, and each
        ' check also looks at the previous word.
        Dim lauf As Long = 1
        Dim jjjj As Long = 0                   'Wenn angehakt will er alle Zahlenkombis sauer
        Dim Jw As Array = RskEs.ToString.Split(" ")
        Dim Tw As Long = 0

        RskLäuftGerade = True

        RskVonVorne = False

NeuStart:
        xW()
        LblMoment.Text = "Moment bitte"
        LblMoment.Visible = True
        LblMoment.Focus()
        Dim RrÜberschrift As String = ""
        Dim RrWort2 As String = ""
        Try
            Do
                ' A word ending in "-" followed by a line break is joined with the first word of
                ' the next line, so the split word is checked and replaced as a whole.
                If Jw(lauf).ToString.EndsWith("-") Then
                    If Jw(lauf + 1) = Chr(7) Then RrWort2 = Jw(lauf).ToString & " " & Chr(7) & " " & Jw(lauf + 2).ToString
                Else
                    RrWort2 = ""
                End If
                ' Checks the previous and current word together. A suggested correction comes back
                ' in Prompt, and an empty Prompt means no change.
                SuchNachAutoText(Jw(lauf - 1).ToString & " " & Jw(lauf).ToString)
                ' True exactly when lauf is a multiple of 100, so xW runs once every 100 words.
                If lauf / 100 = lauf \ 100 Then xW()
                ' A restart request jumps back to NeuStart without resetting lauf, so the pass
                ' continues from the current word.
                If RskVonVorne = True Then
                    RskVonVorne = False
                    GoTo NeuStart
                End If
                If RskStoppen = True Then
                    Exit Do
                End If
                If Prompt <> "" Then
                    ' Skips suggestions that equal the word as it already stands, including any
                    ' leading special character.
                    If Jw(lauf).ToString <> (SonderzeichenVorWort + Prompt) Then
                        ' With ZahlenJa set, every suggestion is skipped. Otherwise a word with a
                        ' capital first letter right after a word ending in "." is skipped,
                        ' keeping capitals at the start of a sentence.
                        If ZahlenJa = False Then
                            If Jw(lauf - 1).ToString.EndsWith(".") AndAlso
                            Jw(lauf).ToString.Substring(0, 1) = Jw(lauf).ToString.ToUpper.Substring(0, 1) Then GoTo Labelpp
                        Else
                            GoTo Labelpp
                        End If
                        Tw += 1
                        RrÜberschrift &= Jw(lauf) & " => " & Prompt & vbCrLf
                        If RrWort2 <> "" Then
                            ' Example: "bei-", a line break, then "spiel" gives RrWort2 "bei- ␇
                            ' spiel". If the suggestion "Beispiel" differs in the first letter,
                            ' only that letter is taken, and the line break stays. If the first
                            ' letters match, the joined word replaces both parts.
                            Jw(lauf) = RrWort2
                            If Prompt.Substring(0, 1) <> RrWort2.Substring(0, 1) Then Prompt = Prompt.Substring(0, 1) + RrWort2.Substring(1)
                        End If
                        Prompt = " " & Prompt & " "
                        ' Replaces every space-bounded occurrence of the word in RskEs, not only
                        ' the one at lauf.
                        RskEs = RskEs.ToString.Replace(" " & Jw(lauf).ToString & " ", Prompt)
                    End If
Labelpp:
                    Prompt = ""
                End If
                lauf += 1
                ' The loop stops once lauf reaches two below the token count.
                If lauf = (Jw.Length - 2) Then Exit Do
            Loop
            Form1.TimerWartenBeep.Enabled = False
            LblMoment.Visible = False
            ' Reverses the preparation: the Chr(7) tokens become line feeds again and the leading
            ' space is removed.
            RskEs = RskEs.ToString.Replace(" " & Chr(7) & " ", vbLf)
            RskEs = RskEs.ToString.Substring(1)
            ' TfEs gets the position of the last checked word in the corrected text, or 0 when
            ' that word no longer appears.
            TfEs = RskEs.ToString.IndexOf(Jw(lauf))
            If TfEs = -1 Then TfEs = 0
            RskLäuftGerade = False
            If RrÜberschrift <> "" Then RrÜberschrift = "Folgende Worte wurden korrigiert:" & vbCrLf & RrÜberschrift
            Prompt = "RSK erledigt. Korrekturen: " & Tw.ToString & vbCrLf & RrÜberschrift
            If RskStoppen = False Then mld.ShowDialog()
            RskStoppen = False
            Close()
        Catch
            RskLäuftGerade = False
            Prompt = ErrorToString() & vbCrLf & "Zeichenkette:" & vbCrLf &
                RskEs.ToString & vbCrLf & "Zeichenkettenende" & vbCrLf &
                "Variable Jw: " & Jw.Length.ToString & vbCrLf &
                "Prüfwort :" & Jw(lauf).ToString & ":" & vbCrLf &
                "Prüfwort davor:" & Jw(lauf - 1).ToString & ":" & vbCrLf &
                "Variable lauf: " & lauf.ToString & vbCrLf &
                "Da es sich hierbei um einen Ausnahmefehler handelt bitte ich darum," & vbCrLf &
                "dass Du mir hier die Fehlermeldung zumailst. Vielen Dank!"
            mld.ShowDialog()
            Close()
        End Try
        GoTo LT9999
quickies:
quickies1:
        GibMyAppsVarAus = False
        Close()
        quickies.Dispose()
        quickies.ShowDialog()
        GoTo LT9999
Calcu:
Calcu0:
        GibMyAppsVarAus = False
        Close()
        rechner.ShowDialog()
        GoTo LT9999
Lautrskschalter0:
        RskSwitsch()
        GoTo LT9999
Lautsuchworteinfuegen:
Lautsuchworteinfuegen0:
        GibMyAppsVarAus = True
        MyAppsVar = SuchWort
        Close()
        GoTo LT9999
Suche:
        'Systemweite Dateisuche:
Suche000:
        WortEingabe.Close()
        EingabeES = "   Suche die Datei: "
        WortEingabe.ShowDialog()
        Me.Refresh()
        If WortEingabe.DialogResult = DialogResult.OK Then
            EingabeES = EingabeES.Trim
            If EingabeES = "" Then Exit Sub
            ' The first character names the drive and the rest is the file pattern, e.g. "D
            ' rechnung*.pdf" searches drive D for "rechnung*.pdf"; on Linux the drive is "/". A
            ' leading "#" searches every ready drive.
            Prompt = EingabeES.Substring(0, 1) & ":\"
            Try
                If Not Prompt.StartsWith("#") Then
                    ' A drive letter whose drive is not ready leads back to the input. An invalid
                    ' first character makes GetDriveInfo throw, which the Catch below handles.
                    If Not My.Computer.FileSystem.GetDriveInfo(Prompt).IsReady Then
                        Prompt = "Das angegebene Laufwerk ist aktuell nicht verfügbar!"
                        mld.ShowDialog()
                        GoTo Suche000
                    End If
                End If
            Catch
                Prompt = "Als erstes Zeichen muss ein gültiger Laufwerksbuchstabe angegeben werden!"
                mld.ShowDialog()
                GoTo Suche000
            End Try
            EingabeES = EingabeES.Substring(1).Trim
            LstSwd.Items.Clear()
            ' Item 0 is reserved for status text and first shows that the search is running; the
            ' hits are appended after it.
            LstSwd.Items.Add(" ")
            Dim x As Integer
            x = Asc(Prompt.ToUpper.Substring(0, 1))
            ' 35 is the code of "#", which starts the drive loop at the first drive of the drive
            ' list: "A:\" or "C:\" on Windows, the root "/" (code 47) on Linux.
            If x = 35 Then x = Asc(Environment.GetLogicalDrives(0))
            ' Walks the character codes from the chosen drive up to "Z". For one drive the loop
            ' ends after its first pass; with "#" every existing root in the range is searched.
            For anf = x To 90
                Dim hdd As String = If(anf = 47, "/", Chr(anf) & ":\")
                If IO.Directory.Exists(hdd) Then
                    LstSwd.Items(0) = " Die Suche läuft"
                    LstSwd.SelectedIndex = 0
                    LstSwd.Enabled = True
                    LstSwd.Visible = True
                    LstSwd.Focus()
                    Dim Verzw As Integer = 0
                    Dim Datei As String
                    With My.Computer.FileSystem
                        ' The hits in the root folder itself come first. The 100-hit limit is only
                        ' checked in the subfolder loop below.
                        For Each Datei In .GetFiles(hdd, FileIO.SearchOption.SearchTopLevelOnly, EingabeES)
                            LstSwd.Update()
                            LstSwd.Items.Add(Datei)
                            LstSwd.EndUpdate()
                            Xk()
                        Next
                        Dim SucheInUnterverzeichnissen As String
                        ' Each top-level folder is searched recursively on its own. Verzw calls Xk
                        ' once every 35 folders.
                        For Each SucheInUnterverzeichnissen In .GetDirectories(hdd)
                            Verzw += 1
                            If Verzw = 35 Then
                                Xk()
                                Verzw = 0
                            End If
                            ' A folder that throws, for example one that cannot be read, only
                            ' loses that folder's hits; the search goes on with the next one.
                            Try
                                Dim dateiinvz As String
                                For Each dateiinvz In DateienOhneVerknüpfteOrdner(SucheInUnterverzeichnissen, EingabeES)
                                    LstSwd.Update()
                                    LstSwd.Items.Add(dateiinvz)
                                    LstSwd.EndUpdate()
                                    Xk()
                                    ' More than 100 items means 100 hits plus the status line, and
                                    ' the whole search stops there, on every drive.
                                    If LstSwd.Items.Count > 100 Then
                                        Prompt = "Bisher schon 100 passende Dateien gefunden." & vbCrLf &
                                            "Der Suchlauf wird beendet!"
                                        mld.ShowDialog()
                                        GoTo suchen34
                                    End If
                                Next
                            Catch
                            End Try
                        Next
                    End With
                End If
                ' Prompt still holds the drive text built from the input unless the limit message
                ' replaced it, which jumps past this line anyway.
                If Not Prompt.StartsWith("#") Then Exit For
            Next
suchen34:
            LstSwd.Update()
            ' The count leaves out the status line, so 12 items show as "11 Datei/en gefunden".
            LstSwd.Items(0) = "   " & (LstSwd.Items.Count - 1).ToString & " Datei/en gefunden"
            LstSwd.EndUpdate()
            LblMoment.Visible = False
            ' Only the status line is left when nothing matched.
            If LstSwd.Items.Count = 1 Then
                Call xf()
                LstSwd.Items(0) = "Keine passenden Einträge vorhanden!"
            Else
                LstSwd.SelectedIndex = 0
                Xk()
            End If
        End If
Ende28:
        GoTo LT9999
FF4:
        'Termine:
FF41:
        GibMyAppsVarAus = False
        Close()
        Termin.Show()
        GoTo LT9999
FF2:
        'Textbausteine:
FF20:
        GibMyAppsVarAus = False
        Close()
        Bausteine.ShowDialog()
        GoTo LT9999
wissen:
wissen0:
        GibMyAppsVarAus = False
        Close()
        Wissen.Show()
        GoTo LT9999
wbs:
        'umrechner für International Unicode Characters
Wbs0:
        e.SuppressKeyPress = True
        GibMyAppsVarAus = False
        EingabeES = ZeigUniCodeAbC
        WortEingabe.ShowDialog()
        ' Val reads the leading number of the answer, and values below 33 are rejected.
        Dim StartwortGruppe As Integer = CDbl(Val(EingabeES))
        If StartwortGruppe < 33 Then
            Prompt = "Der wert muss zwischen 33 und 99999 liegen!"
            mld.ShowDialog()
            Exit Sub
        End If
        ' Shows 257 code points from the start value on; for example 65 gives 65 to 321.
        Dim Anzahl As Integer = StartwortGruppe + 256
        Dim bdv As Integer = 0
        Dim BdsEs As String = ""
        For jj = StartwortGruppe To Anzahl
            ' bdv counts entries on the current line, so a line feed goes in before every eighth
            ' entry, giving seven entries per line.
            If bdv = 7 Then
                BdsEs += vbLf
                bdv = 0
            End If
            ' ChrW takes values up to 65535 only; a code point above it (up to 99999 + 256) is two
            ' UTF-16 characters.
            BdsEs = BdsEs + jj.ToString & "=" & If(jj > 65535, Char.ConvertFromUtf32(jj), ChrW(jj).ToString) & "  "
            bdv += 1
        Next
        LblHilfe.Visible = False
        Tv.Visible = False
        ' The table is shown read-only; Abbruch makes rtf writable again.
        rtf.ReadOnly = True
        rtf.Text = BdsEs : LocalGeändert = False
        rtf.Visible = True
        rtf.Focus()
        GoTo LT9999
Lautclearclipboard:
Lautclearclipboard0:
        ZWLeeren()
        Close()
        GoTo LT9999

rskworte:
rskworte0:
1:
        Prompt = "Die Eingabe von 0, 1, 2, 3 bis 9 zieht die zugehörigen Wortgruppen" & vbCrLf &
        "die Buchstaben A - Z die entsprechenden Worte " & vbCrLf &
        "der Punkt alle Zeilen mit Punkt aus der RSK heraus." & vbCrLf &
        "L1 bis L12 die Worte mit der Länge 1 bis Länge 12" & vbCrLf &
        "Die Ergebnisdatei heißt immer: " & ppEditor & "RspAuszug.txt"
        mld.ShowDialog()
        EingabeES = " Wortgruppe aus RSK "
        WortEingabe.ShowDialog()
        Dim RcheckEs As String = ""
        'Wortgruppe ausliefern
        If EingabeES.Length = 1 Then
            EingabeES = EingabeES.ToString.ToUpper
            SindEsZahlen(EingabeES.ToString)
            For Each RskZeile As String In RCheck
                If ZahlenJa = True Then
                    If RskZeile.Contains(" " & EingabeES) Then
                        RcheckEs += RskZeile.Substring(0, RskZeile.IndexOf(" ")) & vbCrLf
                    End If
                Else
                    ' And binds tighter than Or, so a line is taken when it starts with the
                    ' letter, or when the input is "." and the line contains a dot. Only the
                    ' line's first word goes into the result.
                    If RskZeile.StartsWith(EingabeES) Or EingabeES = "." And RskZeile.Contains(".") Then
                        RcheckEs += RskZeile.Substring(0, RskZeile.IndexOf(" ")) & vbCrLf
                    End If
                End If
            Next
            My.Computer.FileSystem.WriteAllText(ppEditor & "Rskauszug.txt", RcheckEs, False)
        End If
        EingabeES = EingabeES.ToUpper
        Dim Länge As Integer = 0
        ' "L" followed by a number takes every first word of that length, so "L5" collects the
        ' five-letter words. A lone "L" has length 1 and is handled as a letter above.
        If EingabeES.Length > 1 And
            EingabeES.StartsWith("L") Then
            'Wort mit Länge ausliefern
            Länge = CDbl(Val(EingabeES.Substring(1)))
            For Each RskZeile As String In RCheck
                Prompt = RskZeile.Substring(0, RskZeile.IndexOf(" "))
                If Prompt.Length = Länge Then
                    RcheckEs += Prompt & vbCrLf
                End If
            Next
            My.Computer.FileSystem.WriteAllText(ppEditor & "Rskauszug.txt", RcheckEs, False)
        End If
        ' After closing, control falls through into LT9999 and returns.
        Close()


LT9999:
        Exit Sub
' Reached only by Escape, which closes the menu.
Exit0:
        Close()
    End Sub

    ''' <summary>
    ''' Enter is seen here before Tv's KeyDown, so IgnorEnter is already set by the time the Enter
    ''' command runs.
    ''' </summary>
    Private Sub Tv_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Tv.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Enter
                IgnorEnter = True
        End Select
    End Sub
End Class
