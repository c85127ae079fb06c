Imports System.ComponentModel
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "scanner"

    ''' <summary>
    ''' Writes the current day number to pau.sys in Ppp, then fetches rsknew.exe and ab2017.txt into
    ''' Ppp. ab2017.txt is what TimerUpdate_Tick reads. A failure is not raised; its text is kept in
    ''' DaIstEinRunterladFehler, and TimerUpdate_Tick shows that text instead of its "no update"
    ''' message.
    ''' </summary>
    Private Sub RunterladenDerRskUndAb2017Txt()
        DaIstEinRunterladFehler = ""
        ' ToOADate counts days as a Double, with the time of day in the fraction. Fix drops that
        ' fraction, so 45000.75 is stored as 45000.
        Dim pauZ = CInt(Fix(DateTime.Now.ToOADate.ToString))
        File.WriteAllText(Ppp & "pau.sys", pauZ.ToString)
        Try
            ' Both downloads overwrite existing files and give up after 30000 ms. If the first one
            ' throws, the second is never attempted.
            My.Computer.Network.DownloadFile("ftp://ftpuser@cloud.example/rsk.exe", Ppp & "rsknew.exe", "ftpuser", "<FTP_PASSWORD>", False, 30000, True)
            My.Computer.Network.DownloadFile("ftp://ftpuser@cloud.example/ab2017.txt", Ppp & "ab2017.txt", "ftpuser", "<FTP_PASSWORD>", False, 30000, True)
        Catch ex As Exception
            DaIstEinRunterladFehler = ErrorToString()
        End Try
    End Sub

    ''' <summary>
    ''' Asks WIA for a grayscale scan and writes it to a new file in the temp folder. It returns
    ''' that path. When nothing is captured, it sets RausHier for the caller and returns whatever
    ''' path strTempImagePath already held, which is not cleared on that route.
    ''' </summary>
    Public Function scanImage() As [String]
        Dim cDialog = New WIA.CommonDialog()
        Dim imageFile As WIA.ImageFile = Nothing
        Try
            ' The last flag (CancelError) is False, so cancelling the dialog yields Nothing rather
            ' than an exception and ends in the Else branch below.
            imageFile = cDialog.ShowAcquireImage(WIA.WiaDeviceType.ScannerDeviceType, WIA.WiaImageIntent.GrayscaleIntent, WIA.WiaImageBias.MaximizeQuality, "{B96B3CB1-0728-11D3-9D7B-0000F81EF32E}", False, False, False)
        Catch
            Prompt = "Der Scanner ist nicht betriebsbereit!"
            mld.ShowDialog()
        End Try

        ' After the Catch, imageFile is still Nothing, so a scanner error shows two messages in a
        ' row: "not ready", then "no image captured".
        If imageFile IsNot Nothing Then
            strTempImagePath = ""
            strTempImagePath = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            imageFile.SaveFile(strTempImagePath)
            Application.DoEvents()
        Else
            RausHier = True
            Prompt = "Es wurde kein Bild erfasst!"
            mld.ShowDialog()
        End If
        Return strTempImagePath
    End Function

    ''' <summary>
    ''' Disposes the previous bitmap first, which also releases GDI+'s lock on its file.
    ''' FileToDisplay0 remembers the last path. Asking for that same path again returns early with
    ''' RausHier set, before any new Bitmap is made.
    ''' </summary>
    Public Sub ShowMyImage(ByVal fileToDisplay As String, ByVal xSize As Integer, ByVal ySize As Integer)
        If MyImage IsNot Nothing Then MyImage.Dispose()
        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
        If fileToDisplay = FileToDisplay0 Then
            RausHier = True
            Exit Sub
        Else
            FileToDisplay0 = fileToDisplay
        End If
        MyImage = New Bitmap(fileToDisplay)
        PictureBox1.ClientSize = New Size(xSize, ySize)
        PictureBox1.Image = MyImage
    End Sub

#End Region
#Region "textbaustein"

    Private Sub SuchNachFeldErweiterung(ByVal suchnach As String)
        Prompt = ""
    End Sub
#End Region
#Region "ton"
    ''' <summary>
    ''' Plays a sound file. SupressSound swallows exactly one call and then resets itself. Callers
    ''' that must be heard, such as the notification and appointment timers, clear it first.
    ''' </summary>
    Public Sub Snd(ByVal GibWieder As String)
        If SupressSound Then
            SupressSound = False
            Exit Sub
        End If
        If Not TöneAktiv Then Exit Sub
        ' A bare file name such as "hoch.wav" is taken relative to Ppp. The case-insensitive test
        ' below then applies the sound scheme only to files inside Ppp.
        If GibWieder.Contains("\") = False Then GibWieder = String.Concat(Ppp, GibWieder)
        If GibWieder.ToLower.Contains(Ppp.ToLower) Then
            ' The scheme number is prefixed to the file name in the same folder. With scheme 2,
            ' "…\hoch.wav" becomes "…\2hoch.wav". Scheme 4 blanks the path instead.
            If SoundSchemaI > 0 Then GibWieder = My.Computer.FileSystem.GetFileInfo(GibWieder).DirectoryName & "\" & SoundSchemaI.ToString & My.Computer.FileSystem.GetFileInfo(GibWieder).Name
            If SoundSchemaI = 4 Then GibWieder = ""
        End If
        ' In AudioPlayMode, 1 is Background and 0 is WaitToComplete. So names matching Ppp & "tw"
        ' and the birthday sound block the UI thread until they finish, while all others play
        ' asynchronously.
        Dim TonCode As Integer = 1
        If GibWieder.Contains(Ppp & "tw") Or GibWieder.Contains("geburtstag.wav") Then TonCode = 0
        Try
            My.Computer.Audio.Play(GibWieder, CType(TonCode, AudioPlayMode))
        Catch
            My.Computer.Audio.Stop()
        End Try
    End Sub
#End Region
#Region "toene"

    ''' <summary>
    ''' Collects today's timed entries from terminDatei. A line qualifies if it is longer than nine
    ''' characters, starts with TagesIndex, and its characters 5–9 pass ZeitOkay (which sets
    ''' ZeitJa). For the line "ABCDE12:30 MLD:Arzt", "12:30" is checked and "12:30 MLD:Arzt" is
    ''' stored in TagesSounds.
    ''' </summary>
    Private Sub TagesZeitenSuchen()
        Using sR As StreamReader = New StreamReader(terminDatei)
            Do
                zZeile = sR.ReadLine()
                If (zZeile Is Nothing) Then
                    Exit Do
                End If
                If zZeile.Length > 9 Then
                    If zZeile.ToString.StartsWith(TagesIndex.ToString) Then
                        ZeitOkay(zZeile.ToString.Substring(5, 5))
                        If ZeitJa Then
                            ' tSoundI is the index of the last stored entry, so -1 means none. It
                            ' is not reset here, so a second call appends to the entries already
                            ' present.
                            tSoundI += 1
                            TagesSounds(tSoundI) = zZeile.ToString.Substring(5)
                        End If
                    End If
                End If
            Loop
            sR.Close()
        End Using
        If tSoundI <> -1 Then Timertermin.Enabled = True
    End Sub

#End Region
#Region "text"

    ''' <summary>
    ''' The caret position is saved before the dialog because assigning rtf.Text resets the caret.
    ''' With the caret at 10 and a five-character block, the caret ends at 15.
    ''' </summary>
    Private Sub Tbs()
        Dim a As Integer
        a = rtf.SelectionStart
        Bausteine.ShowDialog()
        If Bausteine.DialogResult = DialogResult.OK Then
            rtf.Text = rtf.Text.Insert(a, InsertBlock)
            rtf.SelectionStart = a + InsertBlockLänge
        End If
    End Sub
#End Region

#Region "Tesseract"
    ''' <summary>
    ''' Runs the OCR program PppTesseractDatei with German language data on Ppp\scan&lt;ext&gt;,
    ''' using output base Ppp\scan, or PDF output when NachPdfScannen is set. Extensions not listed
    ''' do nothing. With Wait True and no timeout, Shell blocks until the program exits and returns
    ''' 0.
    ''' </summary>
    Private Sub Tesserract(ByVal endung As String)
        Dim scanBefehl As String = " -l deu " & Ppp & "scan" & endung & " " & Ppp & "scan"
        If NachPdfScannen Then scanBefehl = " -l deu " & Ppp & "scan" & endung & " " & Ppp & "scan pdf"
        Select Case endung
            Case ".bmp", ".jpeg", ".jpg", ".png", ".tif"
                Application.DoEvents()
                iE = Shell(PppTesseractDatei & scanBefehl, Style:=AppWinStyle.Hide, Wait:=True)
        End Select
    End Sub

    ''' <summary>
    ''' Same OCR step with page segmentation mode 1, but tesseract.exe and scan.* are resolved
    ''' against the current directory rather than Ppp. The 60000 ms timeout stops the wait, not the
    ''' process; in that case Shell returns the process ID instead of 0.
    ''' </summary>
    Private Sub TesserractPsm(ByVal endung As String)
        Select Case endung
            Case ".bmp"
                iE = Shell("""tesseract.exe"" -psm 1 -l deu scan.bmp scan", Style:=AppWinStyle.Hide, Wait:=True,
                Timeout:=60000)
            Case ".jpeg"
                iE = Shell("""tesseract.exe"" -psm 1 -l deu scan.jpeg scan", Style:=AppWinStyle.Hide, Wait:=True, Timeout:=60000)
            Case ".jpg"
                iE = Shell("""tesseract.exe"" -psm 1 -l deu scan.jpg scan", Style:=AppWinStyle.Hide, Wait:=True, Timeout:=60000)
            Case ".png"
                iE = Shell("""tesseract.exe"" -psm 1 -l deu scan.png scan", Style:=AppWinStyle.Hide, Wait:=True, Timeout:=60000)
            Case ".tif"
                iE = Shell("""tesseract.exe"" -psm 1 -l deu scan.tif scan", Style:=AppWinStyle.Hide, Wait:=True, Timeout:=60000)
        End Select
    End Sub

    ''' <summary>
    ''' Chooses the OCR variant for the file extension in Erw, only while ScanJob is set. DrehAktion
    ''' 3 selects the segmentation-mode call.
    ''' </summary>
    Private Function TimeConsumingOperation(ByVal bw As BackgroundWorker, ByVal sleepPeriod As Integer) As Integer
        If ScanJob Then
            If DrehAktion = 3 Then
                TesserractPsm(Erw)
            Else
                Tesserract(Erw)
            End If
        End If
    End Function
#End Region
#Region "timer"
    ''' <summary>
    ''' Builds "hh:mm" with a leading zero, so 7:05 becomes "07:05", and compares it with the
    ''' sunrise and sunset times. TimerZeitStartZurMinute_Tick starts this timer on a full minute.
    ''' </summary>
    Private Sub TimerBeta_Tick(sender As Object, e As EventArgs) Handles Timerbeta.Tick
        Dim aktuelleMinute As Integer = Minute(TimeOfDay)
        Dim STunde As Integer = Hour(TimeOfDay)
        Dim StundeMitNull As String = ""
        If STunde < 10 Then StundeMitNull = "0"
        If StundeMitNull.ToString & STunde.ToString & ":" & aktuelleMinute.ToString("00") = SonnenAufGangsZeit Then Snd("saa.wav")
        If StundeMitNull.ToString & STunde.ToString & ":" & aktuelleMinute.ToString("00") = SonnenUnterGangsZeit Then Snd("sua.wav")
        ' At :30, the announcement file is e.g. "0730.wav" at 7:30. At :00, the name gets "0" plus
        ' "0.wav", so 14:00 plays "1400.wav".
        If aktuelleMinute = 30 Then
            If HalbStundeI = 0 Then
                If AnsageHalbI = 1 Then Snd(StundeMitNull & STunde.ToString & aktuelleMinute.ToString & ".wav")
            Else
                Snd("halbstunde.wav")
            End If
        End If
        If aktuelleMinute = 0 Then
            If AnsageVollI = 0 Then
                If StundeI = 1 Then Snd("stunde.wav")
            Else
                Snd(StundeMitNull & STunde.ToString & aktuelleMinute.ToString & "0.wav")
            End If
        End If
    End Sub

    Private Sub TimerCloudWatch_Tick(sender As Object, e As EventArgs) Handles TimerCloudWatch.Tick
        Xk()
        CloudBefehlzumMakroMachen()
    End Sub

    ''' <summary>
    ''' Each tick adds one to DemoMinuten. The warning comes at 37, three ticks before the cut-off.
    ''' At 40 or more, the counter is clamped and the timer stopped before the final message and
    ''' exit.
    ''' </summary>
    Private Sub TimerDemo_Tick(sender As Object, e As EventArgs) Handles TimerDemo.Tick
        DemoMinuten += 1
        Snd("Kontrollton.wav")
        If DemoMinuten = 37 Then MessageBox.Show("Die Demoversion läuft in drei Minuten ab!", "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        If DemoMinuten >= 40 Then
            DemoMinuten = 40
            TimerDemo.Enabled = False
            MessageBox.Show(DemoEnde, "Information", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Works through MakroStr one step per tick; steps are separated by Chr(7). Comment steps
    ''' starting with "'" are dropped within the same tick via Restart. Every fixed token must be
    ''' followed by exactly one separator, because the cut lengths are token length plus one, e.g.
    ''' 13 for "{SPRACHEAUS}". When the string is empty, Raus stops the timer.
    ''' </summary>
    Public Sub TimerMakro_Tick(sender As Object, e As EventArgs) Handles TimerMakro.Tick
Restart:
        If MakroStr = "" Then GoTo Raus
        If MakroStr.StartsWith("Msg:") Then
            TimerMakro.Enabled = False
            Dim posI = InStr(MakroStr, Chr(7))
            ' InStr is 1-based. For "Msg:Hi" & Chr(7), posI is 7, so the text shown is
            ' Substring(4, 2) = "Hi", and Substring(7) keeps what follows the separator.
            MsgBox(MakroStr.Substring(4, posI - 5))
            MakroStr = MakroStr.Substring(posI)
            ' The next line goes out on the next tick: Mono gives the form the keyboard back only after
            ' the message box has returned, Windows before.
            TimerMakro.Enabled = True
            Exit Sub
        End If
        If MakroStr.StartsWith("{ABBRUCH}") Then
            MakroStr = ""
            GoTo Raus
        End If
        If MakroStr.StartsWith("'") Then
            Dim posI = InStr(MakroStr, Chr(7))
            MakroStr = MakroStr.Substring(posI)
            GoTo Restart
        End If
        If MakroStr.StartsWith("{SPRACHEAUS}") Then
            JawsBefehl("SpeechOff")
            MakroStr = MakroStr.Substring(13)
            Exit Sub
        End If
        If MakroStr.StartsWith("{SPRACHEAN}") Then
            JawsBefehl("SpeechOn")
            MakroStr = MakroStr.Substring(12)
            Exit Sub
        End If
        If MakroStr.StartsWith("{LEERSCHRITT ") Then
            Dim posI = InStr(MakroStr, "}")
            ' For "{LEERSCHRITT 12}", the closing brace is at position 16, so Mid$ reads two
            ' digits from position 14. Then Substring(17) drops the 16-character token plus its
            ' separator.
            Dim pauZ As Integer = Val(Mid$(MakroStr, 14, posI - 14))
            SendKeys.Send(Space(pauZ))
            MakroStr = MakroStr.Substring(15 + Len(pauZ.ToString))
            Exit Sub
        End If
        If MakroStr.StartsWith("{LEERSCHRITT}") Then
            SendKeys.Send(" ")
            MakroStr = MakroStr.Substring(14)
            Exit Sub
        End If
        If MakroStr.StartsWith("{EDK}") Then
            SendKeys.Send("^+{ENTER}")
            MakroStr = MakroStr.Substring(6)
            Exit Sub
        End If
        ' A plain step is sent as SendKeys text up to its separator. Without a Chr(7), pauI1 is 0
        ' and Substring(0, -1) throws.
        Dim pauI1 = InStr(MakroStr, Chr(7))
        SendKeys.Send(MakroStr.Substring(0, pauI1 - 1))
        MakroStr = MakroStr.Substring(pauI1)
        Exit Sub
Raus:
        ' RskAktiv0 = 1 is consumed here: RskAktiv is switched back on and SilbTrennI is restored
        ' from SilbTrennI0.
        If RskAktiv0 = 1 Then
            RskAktiv0 = 0
            RskAktiv = 1
            SilbTrennI = SilbTrennI0
        End If
        TimerMakro.Enabled = False
        Snd("hoch.wav")
    End Sub

    ''' <summary>
    ''' Only while no notifications are pending, the next account in NKontos is loaded in rotation;
    ''' with three accounts the index goes 2, then wraps to 0. The second test runs in the same
    ''' tick, so a count raised by mails.Notify sounds at once. SupressSound is cleared so that
    ''' sound is not swallowed.
    ''' </summary>
    Private Sub TimerNotification_Tick(sender As Object, e As EventArgs) Handles TimerNotification.Tick
        If NotifyMailMengeI = 0 Then
            KreislaufNotifyI += 1
            If KreislaufNotifyI >= NKontos.Count Then
                KreislaufNotifyI = 0
            End If
            LadeKonto(NKontos(KreislaufNotifyI).ToString)
            mails.Notify()
        End If
        If NotifyMailMengeI > 0 Then
            SupressSound = False
            Snd("notify.wav")
        End If
    End Sub

    ''' <summary>
    ''' Polls until both started processes have ended, then stops polling and puts the focus on tv.
    ''' </summary>
    Private Sub TimerProc_Tick(sender As Object, e As EventArgs) Handles TimerProc.Tick
        If newProc1.HasExited And newProc2.HasExited Then
            TimerProc.Enabled = False
            Me.Refresh()
            TxtStatus.Visible = True
            tv.Visible = True
            tv.Show()
            tv.Focus()
        End If
    End Sub
#End Region

#Region "TimerSayAbFokus"

    Public Sub TimerSayAbFokus_Tick(sender As Object, e As EventArgs) Handles TimerSayAbFokus.Tick
        TimerSayAbFokus.Enabled = False
        If Jaws Then
            Try
                Dim oJAWS As Object = CreateObject("FreedomSci.JawsApi")
                oJAWS.RunFunction("SayFromCursor")
            Catch
            End Try
        End If
        If Jaws = False Then
            ' Down and Up bring the caret back to its column on Windows, not under Mono: the caret
            ' is put back where Find put it, with nothing selected, as Down and Up leave it, on the
            ' line of the found text (past a line break it begins with, "\n# " of a heading). Mono
            ' has no ActiveForm for a dialog shown a second time.
            Dim t = TryCast(If(ActiveForm, Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.ContainsFocus))?.ActiveControl, TextBoxBase), a = t?.SelectionStart + t?.SelectedText.Length - t?.SelectedText.TrimStart(vbLf).Length
            ' SendWait returns only after the keys are processed, so the Select below wins over
            ' the caret move.
            SendKeys.SendWait("{DOWN}{UP}")
            t?.Select(a, 0)
        End If
    End Sub

    ''' <summary>
    ''' One-shot: each of these speech timers disables itself first, so it speaks once per enabling.
    ''' </summary>
    Private Sub TimerSay_Tick(sender As Object, e As EventArgs) Handles TimerSay.Tick
        TimerSay.Enabled = False
        If Jaws Then JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub

    Private Sub TimerSayAll_Tick(sender As Object, e As EventArgs) Handles TimerSayAll.Tick
        TimerSayAll.Enabled = False
        If Jaws Then
            Try
                Dim oJaws As Object = CreateObject("FreedomSci.JawsApi")
                oJaws.RunFunction("SayAll")
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' CStr(TimeOfDay) gives e.g. "14:05:00"; Remove(5) leaves "14:05" to match the stored entries.
    ''' Only the first matching entry is handled per tick.
    ''' </summary>
    Private Sub timerTermin_Tick(sender As Object, e As EventArgs) Handles Timertermin.Tick
        Dim aktuelleZeit$ = CStr(TimeOfDay)
        aktuelleZeit = aktuelleZeit.Remove(5)
        For i = 0 To tSoundI
            If TagesSounds(i).ToString.StartsWith(aktuelleZeit) Then
                If TerminSoundI = 1 Then
                    SupressSound = False
                    Snd("Terminsound.wav")
                End If
                Dim posI = TagesSounds(i).IndexOf("MLD:")
                If posI <> -1 Then
                    MessageBox.Show(TagesSounds(i).ToString.Substring(posI + 4), "Information")
                    Exit For
                End If
                ' For "12:30 QS:abc", the prefix "abc " is looked up in Q up to the first empty
                ' slot. The entry "abc hello" then passes "hello" to Gießkanne.
                posI = TagesSounds(i).IndexOf("QS:")
                If posI <> -1 Then
                    Prompt = TagesSounds(i).ToString.Substring(posI + 3) & " "
                    For v = 0 To QMax
                        If Q(v) = "" Then Exit For
                        If Q(v).ToString.StartsWith(Prompt) Then
                            Prompt = Q(v).ToString.Substring(Prompt.Length)
                            Gießkanne(Prompt)
                            Exit Sub
                        End If
                    Next
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' The timer is off while it works, so the modal message cannot let another tick run inside it.
    ''' SsdUsbCountI counts consecutive ticks with a drive still attached. The notice comes on the
    ''' 150th such tick, unless a copy is running. The counter resets either way.
    ''' </summary>
    Private Sub TimerUSB_Tick(sender As Object, e As EventArgs) Handles TimerUSB.Tick
        TimerUSB.Enabled = False
        SsdOderUSBNochAmPC = ""
        LaufwerkeBereitUndIhreGröße()
        If SsdOderUSBNochAmPC <> "" Then
            SsdUsbCountI += 1
        Else
            SsdUsbCountI = 0
        End If
        If SsdUsbCountI > 149 Then
            If kopieren.BackgroundWorker1.IsBusy = False Then
                Prompt = "Hinweis: folgende SSD bzw. USB Datenträger sind noch aktiv:" & vbCrLf & SsdOderUSBNochAmPC & "!"
                mld.ShowDialog()
            End If
            SsdUsbCountI = 0
        End If
        TimerUSB.Enabled = True
    End Sub

    ''' <summary>
    ''' WaitToComplete plays warten.wav synchronously on the UI thread at every tick.
    ''' </summary>
    Public Sub TimerWartenBeep_Tick(sender As Object, e As EventArgs) Handles TimerWartenBeep.Tick
        My.Computer.Audio.Play(Ppp & "warten.wav", AudioPlayMode.WaitToComplete)
    End Sub

    ''' <summary>
    ''' Polls until PpTif exists, then stops polling and starts the background worker with the
    ''' argument 60000.
    ''' </summary>
    Private Sub TimerwartenAufTif_Tick(sender As Object, e As EventArgs) Handles TimerWartenAufTif.Tick
        If File.Exists(PpTif) Then
            TimerWartenAufTif.Enabled = False
            BackgroundWorker1.RunWorkerAsync(60000)
        End If
    End Sub

    ''' <summary>
    ''' One-shot update check. It runs only if ab2017.txt exists, this is not a demo version, and
    ''' either automatic checks are on or PauI requests a manual check. The file holds a
    ''' six-character version, one separator character, then the text to show.
    ''' </summary>
    Private Sub TimerUpdate_Tick(sender As Object, e As EventArgs) Handles TimerUpdate.Tick
        TimerUpdate.Enabled = False
        If Not File.Exists(Ppp & "ab2017.txt") Or DemoVersion <> "" Or (UpdatecheckI = 0 And Not PauI) Then Exit Sub
        Dim pauS As String = File.ReadAllText(Ppp & "ab2017.txt")
        If pauS.Length < 10 Then
            PauI = False
            Exit Sub
        End If
        Dim pauV As String = pauS.ToString.Substring(0, 6)
        If Val(System.Windows.Forms.Application.ProductVersion) > 7.3 Then
            If Environment.Is64BitOperatingSystem = False And pauV >= "25.2.1" Then
                Prompt = "Ein weiteres Update für 32-Bit-Systeme ist nicht mehr verfügbar!" & vbCrLf & "Ab Version 25.3.1 läuft Easys nur noch auf 64-Bit-Systemen!"
                mld.Visible = False
                mld.ShowDialog()
                Exit Sub
            End If
        Else
            Prompt = "Ein neues Update ist verfügbar." & vbCrLf & "Dieses Update kann aber nicht genutzt werden," & vbCrLf &
                     "weil auf Deinem System mindestens Version 8.4 installiert sein muss!" & vbCrLf & "Wir empfehlen die Neuinstallation der Vollversion von Easys!"
            mld.Visible = False
            mld.ShowDialog()
            Exit Sub
        End If
        Dim mystext As String = Me.Text
        Me.Text = ""
        Dim pauZ = System.Windows.Forms.Application.ProductVersion.ToString
        If New Version(pauV.Trim) > New Version(pauZ) Then
            Prompt = pauS.ToString.Substring(7) & vbCrLf & "Aktuell läuft Version: " & System.Windows.Forms.Application.ProductVersion.ToString & vbLf & "Drücke Enter, um das Update herunterzuladen und zu installieren."
            Spielen = True
            mld.Visible = False
            mld.ShowDialog()
            Me.Text = mystext
            If mld.DialogResult = DialogResult.OK Then
                ' ChDir makes the relative "esupdate.exe" resolve inside Ppp. The updater is
                ' started without waiting, and the application then exits.
                ChDir(Ppp)
                Shell("esupdate.exe", Wait:=False)
                Application.Exit()
            End If
        Else
            If PauI Then
                Prompt = "Kein Update verfügbar!" & vbCrLf & "Du nutzt die aktuelle Version  " & System.Windows.Forms.Application.ProductVersion.ToString
                If DaIstEinRunterladFehler <> "" Then Prompt = DaIstEinRunterladFehler
                mld.Visible = False
                mld.ShowDialog()
            End If
        End If
        PauI = False
    End Sub
    Private Sub TimerWiaDialogClose_Tick(sender As Object, e As EventArgs) Handles TimerWiaDialogClose.Tick
        SendKeys.Send("s")
    End Sub

    ''' <summary>
    ''' Characters 6–7 of "14:05:00" are the seconds. On the first tick at "00", the minute timer
    ''' starts and today's entries are loaded.
    ''' </summary>
    Private Sub TimerZeitStartZurMinute_Tick(sender As Object, e As EventArgs) Handles TimerZeitStartzurMinute.Tick
        Dim aktuelleSekunde As String = CStr(TimeOfDay)
        aktuelleSekunde = aktuelleSekunde.ToString.Substring(6, 2)
        If aktuelleSekunde = "00" Then
            TimerZeitStartzurMinute.Enabled = False
            Timerbeta.Enabled = True
            TagesZeitenSuchen()
        End If
    End Sub

    Private Sub Tv_GotFocus(sender As Object, e As EventArgs) Handles tv.GotFocus
        ' The flag is cleared before the mail form is reopened, so the restart happens once per
        ' request.
        If MailModulNeuStarten Then
            MailModulNeuStarten = False
            mails.Close()
            mails.Show()
        Else
            TxtStatus.Visible = True
            If startbildschirmI = 1 Then Snd("startbildschirm.wav")
        End If
    End Sub

#End Region
End Class
