' Handles the keyboard on the main menu tree and a few helper tasks of the main form.
' ProcessCmdKey wraps the arrow keys around the root nodes. Tv_KeyDown maps key combinations, and
' Enter on a menu entry, to actions. Most actions are labelled blocks reached by GoTo, so a letter
' key and its menu entry run the same code. Those blocks set shared fields such as DirektOrdner,
' Explorer and JokerES before opening another form. Scanning moves back and forth between several
' labels and ends in a background worker or a timer. The file also holds an async HTTP POST helper
' with its completion callback, and Überschreiben, which saves the editor text and restores the
' start screen.
Imports System.Text
Imports System.IO
Imports System.Net

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Up and Down wrap around the root nodes here, before the tree moves its selection: Mono's
    ' TreeView moves the selection before it raises KeyDown, so Tv_KeyDown saw the new node.
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Wrapping only applies while the tree has focus and a node is selected. Returning True
        ' marks the key as handled, so the tree never moves its selection for it.
        If tv.Focused AndAlso tv.SelectedNode IsNot Nothing Then
            ' With 20 root nodes, a selected Index of 19 makes 19 + 1 = 20 match the count, so
            ' Down jumps to Nodes(0).
            If keyData = Keys.Down AndAlso tv.SelectedNode.Index + 1 = tv.Nodes.Count Then tv.SelectedNode = tv.Nodes(0) : Return True
            ' Up on the first node jumps to the first node whose Name key is "x". Find searches
            ' every level of the tree because its second argument is True.
            If keyData = Keys.Up AndAlso tv.SelectedNode.Index = 0 Then tv.SelectedNode = tv.Nodes.Find("x", True)(0) : Return True
        End If
        ' Every other key, and every key while the tree is unfocused, goes through the normal
        ' processing.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub Tv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tv.KeyDown
        ' e.KeyData holds the key plus its modifiers, so each Case matches one exact combination.
        ' For example, Keys.F8 and Keys.F8 Or Keys.Shift are different cases, and Z with Ctrl+Alt
        ' matches neither Z case.
        Select Case e.KeyData
            Case Keys.Z Or Keys.Alt
                e.SuppressKeyPress = True
                ZWLeeren()
            Case Keys.T Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                TöneAnAus()
            Case Keys.U Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                ZeitAnsageSwitch()
            Case Keys.J Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                JawsBefehl("BrailleMarkingOnOff()")
                Xk()
            Case Keys.V Or Keys.Shift Or Keys.Control
                ' An empty pW means no cloud login yet. CloudModus and TimerCloudWatch are always
                ' switched together, so the timer runs only while direct processing is on.
                If pW <> "" Then
                    If CloudModus Then
                        CloudModus = False
                        TimerCloudWatch.Enabled = False
                        MsgBox("Die direkte Verarbeitung Deiner Cloudbefehle ist abgeschaltet!", MsgBoxStyle.OkOnly)
                    Else
                        MsgBox("Die direkte Verarbeitung Deiner Cloudbefehle ist aktiv!", MsgBoxStyle.OkOnly)
                        CloudModus = True
                        TimerCloudWatch.Enabled = True
                    End If
                Else
                    Prompt = "Du hast Dich noch nicht bei Deiner Cloud angemeldet." & vbCrLf & "Gehe hierfür ins Extramenü auf ""Cloudanmeldung""!"
                    My.Forms.mld.ShowDialog()
                End If
            ' Both OEM keys go to the same quick-open block as the ÖDatei menu entry.
            Case Keys.Oemtilde, Keys.Oem1
                e.SuppressKeyPress = True
                GoTo Schnellzugriff
            Case Keys.F2
                TBSAufrufAusStart = True
                My.Forms.Bausteine.ShowDialog()
            Case Keys.F11 Or Keys.Control
                AufnahmeStart()
            Case Keys.F12 Or Keys.Control
                AufnahmeEnde()
            Case Keys.F8
                e.SuppressKeyPress = True
                My.Forms.makros.Show()
            Case Keys.F8 Or Keys.Shift
                e.SuppressKeyPress = True
                My.Forms.MakroausListeStarten.ShowDialog()
            Case Keys.M Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                ' The space appended first makes sure IndexOf finds a space, so the result is the
                ' first word. "Radio" becomes "Radio " and then "Radio"; "Mails 3" becomes
                ' "Mails".
                FokusWort = tv.SelectedNode.Text & " "
                FokusWort = FokusWort.Substring(0, FokusWort.IndexOf(" "))
                My.Forms.memo.ShowDialog()
            Case Keys.Space Or Keys.Control
                e.SuppressKeyPress = True
                My.Forms.mld.Close()
                Prompt = tv.SelectedNode.Text
                ' A node text whose second character is a space loses its first two characters. "A
                ' Anlagen" becomes "Anlagen" before the "## " prefix is added.
                If Prompt.Substring(1, 1) = " " Then Prompt = Prompt.Substring(2)
                Prompt = "## " & Prompt
                My.Forms.mld.ShowDialog()
                ' If the dialog ended with a result, the form is closed explicitly as well.
                If My.Forms.mld.DialogResult <> DialogResult.None Then My.Forms.mld.Close()
            Case Keys.L Or Keys.Shift Or Keys.Control
                System.Diagnostics.Process.Start(LautstärkeProgramm)
            Case Keys.F5
                My.Forms.notizen.ShowDialog()
            Case Keys.T Or Keys.Control
                My.Forms.Termin.Show()
            Case Keys.Q Or Keys.Control
                e.SuppressKeyPress = True
                ' Disposing first makes My.Forms create a new quickies instance, so every Ctrl+Q
                ' opens a freshly built dialog.
                My.Forms.quickies.Dispose()
                My.Forms.quickies.ShowDialog()
            Case Keys.W Or Keys.Shift Or Keys.Control
                My.Forms.Wissen.Show()
            Case Keys.H Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
            Case Keys.D8
                GoTo MakroDateien
            Case Keys.V
                GoTo CloudBefehl
            Case Keys.A
                GoTo AnwenderordnerZeigen
            Case Keys.C
                GoTo ComputerZeigen
            Case Keys.D
                GoTo DatenbankenZeigen
            Case Keys.E
                GoTo EditorZeigen
            Case Keys.F
                GoTo FotokopierenStarten
            Case Keys.H
                GoTo HomepagePflegen
            Case Keys.I
                GoTo InternetÖffnen
            Case Keys.I Or Keys.Alt
                MitEasysInsNetz = True
                GoTo InternetÖffnen
            Case Keys.K
                GoTo DokumenteZeigen
            Case Keys.J
                GoTo ImapMails
            Case Keys.M
                GoTo MailsZeigen
            Case Keys.N
                GoTo NeuZeigen
            Case Keys.O
                GoTo OcrZeigen
            Case Keys.P
                e.SuppressKeyPress = True
                GoTo ProgrammeZeigen
            Case Keys.Q
                GoTo PdfScannen
            Case Keys.R
                GoTo RadioZeigen
            Case Keys.S
                GoTo ScannenUndLesen
            Case Keys.X
                CmExtras.Show()
            Case Keys.Z
                GoTo DateilisteZeigen
            Case Keys.D1
                GoTo KontakteZeigen
            Case Keys.Escape
                ' Escape only acts when startbildschirmI is 1. It plays the start sound and stops
                ' playback when TxtName ends in ".mp3", in any letter case.
                If startbildschirmI = 1 Then
                    Snd("startbildschirm.wav")
                    If TxtName.ToLower().EndsWith(".mp3") Then mp3Stop(TxtName)
                    Exit Sub
                End If
            Case Keys.Return
                e.SuppressKeyPress = True
                ' Enter compares the node text with the same menu captions and constants the
                ' letter keys stand for. A text matching no Case does nothing.
                Select Case tv.SelectedNode.Text.ToString()
                    Case "Programme / FAQs"
                        GoTo ProgrammeZeigen
                    Case MakroerstellenEditierenC
                        GoTo MakroDateien
                    Case VerarbJaC, VerarbNaC
                        GoTo CloudBefehl
                    Case ÖDatei
                        GoTo Schnellzugriff
                    Case PC
                        GoTo ComputerZeigen
                    Case RadioC
                        GoTo RadioZeigen
                    Case DBN
                        GoTo DatenbankenZeigen
                    Case hPPflege
                        GoTo HomepagePflegen
                    Case DMN
                        GoTo DokumenteZeigen
                    Case edit
                        GoTo EditorZeigen
                    Case Fotokop
                        GoTo FotokopierenStarten
                    Case Extras
                        CmExtras.Show()
                    Case "Internet"
                        GoTo InternetÖffnen
                    Case aoö
                        GoTo AnwenderordnerZeigen
                    Case MailFensterImap
                        GoTo ImapMails
                    Case MailFenster
                        GoTo MailsZeigen
                    Case NNC
                        GoTo NeuZeigen
                    Case Ocr
                        GoTo OcrZeigen
                    Case QpdfC
                        GoTo PdfScannen
                    Case Sar
                        GoTo ScannenUndLesen
                    Case ZDateiListe
                        GoTo DateilisteZeigen
                    Case KontaktPflegeC
                        GoTo KontakteZeigen
                End Select
        End Select
        ' Ends the key handler. The labelled blocks below are reached only by GoTo, and each one
        ' ends with Exit Sub or jumps on to another label.
        Exit Sub

ProgrammeZeigen:
        My.Forms.MyApps.ShowDialog()
        Exit Sub

MakroDateien:
        ' The file-list branches all follow one pattern: the start folder, explorer mode and file
        ' pattern are set in fields, then DateiEinfügen is shown. Here only makro*.txt files are
        ' listed.
        DirektOrdner = ppVMakros
        EditorOrdner = ""
        Explorer = True
        JokerES = "makro*.txt"
        My.Forms.DateiEinfügen.Show()
        Exit Sub

CloudBefehl:
        ' Without a login the user gets the not-logged-in message and no macro is built.
        If pW = "" Then
            Prompt = DuNichtAngemeldet
            My.Forms.mld.ShowDialog()
            Exit Sub
        End If
        CloudBefehlzumMakroMachen()
        Exit Sub

Schnellzugriff:
        ' ShowDialog throws on a form that is already visible, so any open quick-open window is
        ' closed first.
        My.Forms.openquick.Close()
        My.Forms.openquick.ShowDialog()
        Exit Sub

ComputerZeigen:
        DirektOrdner = ""
        Explorer = True
        JokerES = "*.*"
        My.Forms.DateiEinfügen.Show()
        Exit Sub

RadioZeigen:
        ' A closed modeless form is disposed, so the following Show opens a new instance with the
        ' fields set here. Only folders and .m3u files are listed.
        My.Forms.DateiEinfügen.Close()
        DirektOrdner = iROrdner
        NurOrdnerZeigen = True
        JokerES = "*.m3u"
        My.Forms.DateiEinfügen.Show()
        Exit Sub

DatenbankenZeigen:
        My.Forms.DateiEinfügen.Close()
        DirektOrdner = PpDaten
        ' DatenbankOrdner overrides PpDaten once and is then cleared. The next call starts in
        ' PpDaten again unless someone sets the override again.
        If DatenbankOrdner.Length > 0 Then DirektOrdner = DatenbankOrdner
        DatenbankOrdner = ""
        Explorer = False
        JokerES = "*.daten"
        My.Forms.DateiEinfügen.Show()
        Exit Sub

HomepagePflegen:
        ' Runs only when an FTP address is configured. The tree and status are hidden, and two
        ' explorer windows are opened, one on FtpZugang and one on C:. Their process IDs are kept,
        ' and TimerProc is enabled with them available.
        If FtpZugang <> "" Then
            TxtStatus.Visible = False
            tv.Visible = False
            Prompt = "Easys öffnet nun zweimal den Windows-Computer." & vbCrLf & "Links ist Deine Homepage und im rechten Fenster das Laufwerk C:." & vbCrLf & "Alle Windows Kopier- und Löschfunktionen sind verfügbar, so dass Du" & vbCrLf & "bequem Dateien hoch- und herunterladen kannst, indem Du" & vbCrLf & "mit Alt+Tab zwischen den Fenstern umschaltest." & vbCrLf & "Mit zhweimal Alt+F4 werden die beiden Fenster wieder geschlossen."
            My.Forms.mld.ShowDialog()
            newProc1 = System.Diagnostics.Process.Start("explorer.exe", FtpZugang)
            ProcID1 = newProc1.Id
            newProc2 = System.Diagnostics.Process.Start("explorer.exe", "C:")
            ProcID2 = newProc2.Id
            TimerProc.Enabled = True
        End If
        Exit Sub

DokumenteZeigen:
        DirektOrdner = PpDokumente
        ' Same one-time override as for databases: DokumentOrdner wins once, then the default
        ' PpDokumente applies.
        If DokumentOrdner.Length > 0 Then DirektOrdner = DokumentOrdner
        DokumentOrdner = ""
        Explorer = False
        JokerES = "*.esd"
        My.Forms.DateiEinfügen.Close()
        My.Forms.DateiEinfügen.Show()
        Exit Sub

EditorZeigen:
        DirektOrdner = ppEditor
        Explorer = True
        JokerES = "*.*"
        My.Forms.DateiEinfügen.Show()
        Exit Sub

FotokopierenStarten:
        ' Any scan.jpg left from an earlier run is deleted before a new photocopy or scan starts.
        If File.Exists(Ppp & "iview438g\scan.jpg") Then Kill(Ppp & "iview438g\scan.jpg")
        NachPdfScannen = False
        Prompt = "J = Fotokopieren," & vbLf & "N = Scannen nach: " & PppAJPGDir & "*.Jpg" & vbLf & "ESC = Abbrechen"
        ScanResult = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        e.SuppressKeyPress = True
        SupressSound = True
        ' Cancel and any other result leave the method. Yes falls through to ScanStarten with
        ' iName unchanged. No first picks a new file name.
        Select Case ScanResult
            Case DialogResult.Cancel
                Exit Sub
            Case DialogResult.No
                ' Counts up from 1000 to the first unused name. If img1000.jpg and img1001.jpg
                ' exist in PppAJPGDir, iName becomes img1002.jpg.
                Dim u As Integer = 1000
                Do
                    iName = "img" & Val(u.ToString()) & ".jpg"
                    If Not File.Exists(PppAJPGDir & iName) Then Exit Do
                    u += 1
                Loop
            Case DialogResult.Yes
            Case Else
                Exit Sub
        End Select
' Photocopy, scan-to-JPG and PDF scan all meet here. The UI is hidden, and the work runs on
' BWNachPDF, so this handler returns at once.
ScanStarten:
        IstOkay = False
        TxtStatus.Visible = False
        tv.Visible = False
        xW()
        BWNachPDF.RunWorkerAsync()
        Exit Sub

InternetÖffnen:
        iSeite = "https://homepage.example"
        If NimmInstallBrowserI = 1 And Not MitEasysInsNetz Then
            Try
                System.Diagnostics.Process.Start("explorer.exe", """" & iSeite & """")
            Catch
            End Try
        Else
            iSeite = "http://homepage.example/"
            My.Forms.internet.Close()
            My.Forms.internet.Show()
            MitEasysInsNetz = False
        End If
        Exit Sub

AnwenderordnerZeigen:
        DirektOrdner = PpAAnlagen
        NurOrdnerZeigen = True
        EditorOrdner = ""
        Explorer = True
        JokerES = "*.*"
        My.Forms.DateiEinfügen.Show()
        Exit Sub

ImapMails:
        ' The IMAP and plain mail entries open the same mails form and differ only in
        ' ImapKontenzeigen and ImapAktiv. The form is closed first so it reopens as a new instance
        ' with these flags.
        ImapKontenzeigen = True
        My.Forms.mails.Close()
        My.Forms.mails.Show()
        Exit Sub

MailsZeigen:
        ImapAktiv = False
        ImapKontenzeigen = False
        My.Forms.mails.Close()
        My.Forms.mails.Show()
        Exit Sub

NeuZeigen:
        e.SuppressKeyPress = True
        tv.Visible = False
        ' The tree is swapped for the LstNeue list with its first entry selected, and focus moves
        ' to the list.
        LstNeue.SelectedIndex = 0
        LstNeue.Visible = True
        LstNeue.Focus()
        Exit Sub

OcrZeigen:
        DirektOrdner = PpOCR
        Explorer = True
        JokerES = "*.*"
        My.Forms.DateiEinfügen.Show()
        Exit Sub

PdfScannen:
        ' A PDF scan skips the question dialog. ScanResult is set to None and the prompt is
        ' cleared, and the flow jumps to the shared start.
        NachPdfScannen = True
        ScanResult = DialogResult.None
        Prompt = ""
        GoTo ScanStarten

ScannenUndLesen:
        NachPdfScannen = False
        RausHier = False
        LblHilfe.Visible = False
        TxtStatus.Visible = False
        tv.Visible = False
        ' Makes Ppp the current directory; the relative "scan.exe" started further down is looked
        ' up from there. Old .tif and text results are deleted so a stale file cannot pass as a
        ' new scan.
        ChDir(Ppp)
        If File.Exists(PpTif) Then Kill(PpTif)
        If File.Exists(ScanTxt) Then Kill(ScanTxt)
        ' Any nonzero scannerZugriffI skips scanImage. Only the value 1 then opens the TWAIN
        ' selection, and other values go straight to the wait setup.
        If scannerZugriffI <> 0 Then GoTo ScannerAufruf
        Einlesen = ""
        Einlesen = scanImage()
ScanPrüfen:
        ' ScanPrüfen is the exit for a cancelled or empty scan. It restores the tree, status text
        ' and help label, and returns focus to the tree.
        If Einlesen = String.Empty Or RausHier Then
            TimerWartenBeep.Enabled = False
            LblMoment.Text = ""
            LblMoment.Visible = False
            rtf.Visible = True
            If SprechblasenI = 1 Then LblHilfe.Visible = True
            SupressSound = True
            TxtStatus.Visible = True
            tv.Visible = True
            tv.Focus()
            Exit Sub
        End If
        rtf.Text = ""
        ShowMyImage(strTempImagePath, 600, 850)
        If RausHier Then GoTo ScanPrüfen
        Me.Focus()
        ' The image is saved as PpTif and then disposed, so MyImage cannot be used after this
        ' point.
        ' Mono's GDI+ takes the path as it is, not mapped by MONO_IOMAP: "\" made a file named "...\scan.tif".
        MyImage.Save(PpTif.Replace("\", IO.Path.DirectorySeparatorChar))
        MyImage.Dispose()
ScannerAufruf:
        If scannerZugriffI = 1 Then
            ' If scan.mld still exists after the delete, or the scan was cancelled, the flow
            ' returns to ScanPrüfen.
            If File.Exists(Ppp & "scan.mld") Then Kill(Ppp & "scan.mld")
            If RausHier Or File.Exists(Ppp & "scan.mld") Then GoTo ScanPrüfen
            My.Forms.TwainAuswahl.ShowDialog()
            If My.Forms.TwainAuswahl.DialogResult = DialogResult.Cancel Then
                RausHier = True
                GoTo ScanPrüfen
            End If
            If My.Forms.TwainAuswahl.DialogResult = DialogResult.OK Then
                ' The scanner program runs hidden. With Wait set to False, Shell returns its
                ' process ID at once and the 20000 ms timeout does not apply.
                iE = Shell("""scan.exe""", AppWinStyle.Hide, False, 20000)
                Application.DoEvents()
            End If
        End If
        rtf.Text = Nothing
        Me.Focus()
        xW()
        LblMoment.Text = ScannenAbbrechen
        LblMoment.AccessibleName = ScannenAbbrechen
        LblMoment.Visible = True
        LblMoment.Focus()
        ' The method does not wait for the file. It sets the expected extension ".tif", resets
        ' Durchlauf, sets ScanJob, enables TimerWartenAufTif, and returns.
        Erw = ".tif"
        Durchlauf = 0
        ScanJob = True
        TimerWartenAufTif.Enabled = True
        If RausHier Then GoTo ScanPrüfen
        rtf.Text = WillkommenText & DemoVersion
        Exit Sub

DateilisteZeigen:
        ' A folder in OrdnerES that no longer exists makes this key do nothing.
        If Directory.Exists(OrdnerES) Then
            DirektOrdner = OrdnerES
            Explorer = True
            JokerES = "*.*"
            My.Forms.DateiEinfügen.Show()
        End If
        Exit Sub

KontakteZeigen:
        ÖffneDatei(KontaktDB)
    End Sub

    ''' <summary>
    ''' A failed upload shows its error (e.Result would rethrow it); the message box "Upload okay"
    ''' only appears after a successful upload.
    ''' </summary>
    Private Shared Sub UploadDataCallback2(ByVal sender As Object, ByVal e As System.Net.UploadDataCompletedEventArgs)
        If e.Error IsNot Nothing Then xf() : MessageBox.Show(e.Error.Message, "Information") : Exit Sub
        ' Reached only on success, because the error case returned above.
        Dim returnedData As Byte() = e.Result
        Dim resultString As String = System.Text.Encoding.UTF8.GetString(returnedData)
        MessageBox.Show("Upload okay", "Information")
    End Sub
    Public Shared Sub UploadDataInBackground2(ByVal address As String)
        ' The request body is a fixed text encoded as UTF-8 and sent as POST. The handler is
        ' attached before the upload starts, so the completion callback runs afterwards.
        Dim client As New WebClient()

        Dim requestString As String = "Time = 12:00am temperature = 50"

        Dim requestData As Byte() = System.Text.Encoding.UTF8.GetBytes(requestString)
        Dim method As String = "POST"

        AddHandler client.UploadDataCompleted, AddressOf UploadDataCallback2

        ' The address must be an absolute URI, or the Uri constructor throws before anything is
        ' sent.
        Dim uri As New System.Uri(address)

        client.UploadDataAsync(uri, method, requestData)
    End Sub

    Private Sub Überschreiben()
        Try
            Dim value As String = rtf.Text
            ' rtf.Text separates lines with LF alone, so "a" LF "b" is written as "a" CR LF "b".
            value = value.Replace(vbLf, vbCrLf)
            Dim f1 As Int32 = FreeFile()
            ' Output mode creates EingabeES or empties an existing file. Print writes the text
            ' with no extra line break at the end.
            FileOpen(f1, EingabeES, OpenMode.Output, OpenAccess.Default, OpenShare.Default)
            Print(f1, value)
            FileClose(f1)
            ScanErfolg = False
            ' Keeps only the file name of EingabeES, without its folder.
            StartEingabe0 = My.Computer.FileSystem.GetFileInfo(EingabeES).Name
            Durchlauf = 0 'Fotokopierdurchlauf geht von vorne los
            rtf.ReadOnly = True 'gibt das ReadOnly zur Textbearbeitung schon mal frei
            rtf.Text = WillkommenText & DemoVersion 'und schützt den Inhalt
            rtf.Visible = True
            If SprechblasenI = 1 Then LblHilfe.Visible = True
            TxtStatus.Visible = True
            tv.Visible = True
            tv.Focus()
            Xk()
        Catch
            ' Any failure while writing or resetting ends here, and the message of the last error
            ' is shown.
            MessageBox.Show(ErrorToString(), "Information")
        End Try
    End Sub
End Class
