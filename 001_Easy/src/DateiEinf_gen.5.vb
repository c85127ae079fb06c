' Runs batch jobs over the paths in Dateiliste on the BgDos background worker, and also holds
' helpers for free disk space, FTP listings and an HTTP delete. BgDosStarten shows the progress
' controls and starts the worker. BgDos_DoWork applies every job whose flag is set to each file
' and keeps counts in BgTotalI and BgFehlerI. BgDos_RunWorkerCompleted then clears the list and
' all job flags and shows Prompt through mld. The form's fields carry the shared state between
' these steps: the job flags, the counters and Prompt. FreierLWPlatz must run before
' ZerlegePlatzTotal, because the second only formats the PlatzTotal that the first stores.
Imports System.Net
Imports System.IO
Imports System.Math
Imports System.ComponentModel
Imports System.Threading

Partial Public Class DateiEinfügen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds one 64-bit byte count that GetDiskFreeSpaceEx fills in FreierLWPlatz, read back
    ''' through QuadPart.
    ''' </summary>
    Structure _ULARGE_INTEGER
        Public QuadPart As ULong
    End Structure

    ''' <summary>
    ''' Runs on the worker thread and handles one file per pass. Several job blocks may run for the
    ''' same file, in the order shown, unless Continue For skips the rest.
    ''' </summary>
    Private Sub BgDos_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgDos.DoWork

        Dim BgD1WorkerI As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim BgDPercentI As Integer = 0
        Dim BgFortschrittI As Integer = 0
        ' Percent added per progress report. It stays 5 when there are 20 or more files, which
        ' gives twenty reports. For 2 to 19 files it is roughly 100 divided by the count; for 4
        ' files the reports read 0, 25, 50 and 75.
        Dim BgTuWasW As Integer = 5

        BgCounterI = 0
        BgFehlerI = 0
        BgFrequenz = 200
        ' Files between two reports. With 100 files this is 5, so reports fall on files 1, 6, 11
        ' and so on, twenty in all.
        BgTeilI = Dateiliste.Count \ 20
        If Dateiliste.Count < 20 Then BgTeilI = 1

        Select Case Dateiliste.Count
            Case = 2
                BgTuWasW = 50
            Case = 3
                BgTuWasW = 33
            Case = 4
                BgTuWasW = 25
            Case = 5
                BgTuWasW = 20
            Case = 6
                BgTuWasW = 17
            Case = 7
                BgTuWasW = 14
            Case = 8
                BgTuWasW = 12
            Case = 9
                BgTuWasW = 12
            Case = 10
                BgTuWasW = 10
            Case = 11
                BgTuWasW = 11
            Case = 12, = 13
                BgTuWasW = 8
            Case = 14, = 15
                BgTuWasW = 7
            Case = 16, = 17
                BgTuWasW = 6
            Case = 18, = 19
                BgTuWasW = 6
        End Select

        BgTotalI = 0
        BgZählerI = 1
        ' Index into Zeile, advanced in step with Dateiliste. Starting at -1 makes the first
        ' advance read entry 0.
        Dim ZeileI As Integer = -1
        For Each Datei In Dateiliste
            ' Cancellation is only seen at the start of a file (and in the image wait loop), so a
            ' running conversion finishes first.
            If BgD1WorkerI.CancellationPending Then
                e.Cancel = True
                Exit For
            End If
            BgCounterI += 1

            ' BgZählerI holds the counter value of the next report. It starts at 1, so the first
            ' file reports 0 percent before the step is added.
            If BgZählerI = BgCounterI Then
                BgZählerI += BgTeilI
                BgDos.ReportProgress(BgDPercentI)
                BgDPercentI += BgTuWasW
                ' With WartetonI = 1, each report beeps 90 ms, rising by 40 Hz from 240 Hz.
                If WartetonI = 1 Then
                    BgFrequenz += 40
                    Beep(BgFrequenz, 90)
                End If
            End If

            ' Runs tesseract with German language data on PppMachPdfDatei and waits for it to
            ' finish. The same command runs on each pass, and BgTotalI is set to the list count
            ' rather than increased by one.
            If DurchSuchPDFmachenAktiv = True Then
                Dim ConvertPdf2Txt As String = Chr(32) + "-l deu " + PppMachPdfDatei + " scan pdf"
                iE = Shell(PppTesseractDatei + ConvertPdf2Txt, AppWinStyle.Hide, True)
                BgTotalI = Dateiliste.Count
            End If

            If DatumZeitGemäßListeÄndern = True Then
                ZeileI = ZeileI + 1
                Dim Wert = Zeile(ZeileI).ToString()
                ' The last 19 characters are taken as the date and time, the length of dd.MM.yyyy
                ' HH:mm:ss.
                Dim Ergebnis = Wert.Substring(Zeile(ZeileI).ToString.Length - 19)

                ' The implicit String to Date conversion follows the current culture. Text it
                ' cannot read throws, which ends the worker and reaches e.Error in
                ' RunWorkerCompleted.
                Dim Fdatum As Date = Ergebnis
                File.SetLastWriteTime(Datei, Fdatum)

                BgTotalI += 1
            End If

            If SerienMailAktiv = True Then
                ' In serial-mail mode each file only pauses five seconds and is counted.
                Thread.Sleep(5000)
                BgTotalI += 1
            End If

            If NachWavAktiv = True Then
                ' Changes the process working directory to the ffmpeg folder, so ffmpeg.exe and
                ' the relative tmp names resolve there.
                ChDir(Ppp & "m4anachmp3\bin\")

                If Datei.ToString().ToLower().EndsWith(RichtigeEndung) Then
                    ' Deleting the old tmp.wav keeps a previous file's output from being copied as
                    ' this file's result.
                    If IO.File.Exists("tmp.wav") Then Kill("tmp.wav")

                    FileCopy(Datei.ToString(), "tmp" & RichtigeEndung)
                    Dim Prozess As Process
                    ' The command always reads tmp.mp3, so the copy just made is its input when
                    ' RichtigeEndung is .mp3. WaitForExit blocks until ffmpeg ends.
                    Prozess = Process.Start("ffmpeg.exe", "-i tmp.mp3 tmp.wav")
                    Prozess.WaitForExit()

                    ' The result sits beside the source under the same name, for example song.mp3
                    ' becomes song.wav.
                    Dim ZielDatei = IO.Path.ChangeExtension(Datei, ".wav")
                    FileCopy("tmp.wav", ZielDatei)
                    BgTotalI += 1
                End If
            End If

            ' In WaveMax mode, matching files go through Maxvol only and Continue For skips every
            ' later job for them. Other files fail the ending test below, so nothing more happens
            ' to them.
            If NachMp3Aktiv Or WaveMaxAktiv Then
                If WaveMaxAktiv Then
                    If Datei.ToString().ToLower().EndsWith(RichtigeEndung) Then
                        Maxvol(Datei.ToString())
                        BgTotalI += 1
                        Continue For
                    End If
                End If
                iE = 0
                ChDir(Ppp & "m4anachmp3\bin\")

                If Datei.ToString.ToLower.EndsWith(RichtigeEndung) Then
                    ' Removing tmp.mp3 first lets the wait loop below detect this file's output
                    ' rather than the previous one's.
                    If IO.File.Exists("tmp.mp3") Then Kill("tmp.mp3")
                    FileCopy(Datei.ToString(), "tmp" & RichtigeEndung)
                    If RichtigeEndung = ".m4a" Then
                        ' With Wait set to True, Shell returns 0 if ffmpeg ends within the timeout
                        ' (60 s here, 120 s for .mp2). Otherwise it returns the process id while
                        ' ffmpeg keeps running, which is why the loop below also waits.
                        iE = Shell(Chr(34) & "ffmpeg.exe" & Chr(34) & " " & " -i tmp.m4a tmp.mp3", vbHide, True, 60000)
                    ElseIf RichtigeEndung = ".mp2" Then
                        iE = Shell(Chr(34) & "ffmpeg.exe" & Chr(34) & " " & " -i tmp.mp2 tmp.mp3", vbHide, True, 120000)
                    ElseIf RichtigeEndung = ".mp4" Then
                        iE = Shell(Chr(34) & "ffmpeg.exe" & Chr(34) & " " & " -i tmp.mp4 tmp.mp3", vbHide, True, 60000)
                    ElseIf RichtigeEndung = ".opus" Then
                        iE = Shell(Chr(34) & "ffmpeg.exe" & Chr(34) & " " & " -i tmp.opus tmp.mp3", vbHide, True, 60000)
                    ElseIf RichtigeEndung = ".wav" Then
                        iE = Shell(Chr(34) & "ffmpeg.exe" & Chr(34) & " " & " -i tmp.wav -ab 256k tmp.mp3", vbHide, True, 60000)
                    Else
                        ' Any other ending (.vob, .mov) is read from its own tmp copy.
                        iE = Shell(Chr(34) & "ffmpeg.exe" & Chr(34) & " " & " -i tmp" & RichtigeEndung & " tmp.mp3", vbHide, True, 60000)
                    End If

                    ' Warten, bis die Datei tmp.mp3 erstellt wurde
                    While Not IO.File.Exists("tmp.mp3")
                        ' Polls every five seconds until ffmpeg has created tmp.mp3.
                        Thread.Sleep(5000)
                    End While

                    Dim zielDateiname = IO.Path.ChangeExtension(Datei, ".mp3")
                    FileCopy("tmp.mp3", zielDateiname)
                    BgTotalI += 1
                End If
            End If

            ' Image conversion appends ZielTyp to the whole file name rather than replacing the
            ' extension, so bild.bmp with ZielTyp .jpg becomes bild.bmp.jpg.
            If BmpNachIrgendwasAktiv = True Then
                If Datei.ToString.ToLower.EndsWith(QuellTyp) Then
                    ' The source's modification time is kept here so the new file can receive it
                    ' once it exists.
                    Dim DateiDatumI As Date = IO.File.GetLastWriteTime(Datei)
                    Dim DateiDatum As String = DateiDatumI.ToString
                    BgTotalI += 1

                    Delname = Datei.ToString
                    Dim befehl As String = " /convert=""" & Delname & ZielTyp & """"
                    Prompt = Delname
                    ' Starts i_ViewProg with the source path and a /convert= target, without
                    ' waiting for it.
                    Process.Start(i_ViewProg, """" & Delname & """" & befehl)

                    Dim NeueDatei As String = Datei.ToString + ZielTyp.ToString
                    ' Process.Start does not wait, so this loop spins until the output exists or
                    ' BgDosCancel is pressed.
                    While IO.File.Exists(NeueDatei) = False And Not BgD1WorkerI.CancellationPending
                    End While
                    ' The date string made by ToString above is converted back to Date by the same
                    ' culture.
                    IO.File.SetLastWriteTime(NeueDatei.ToString, DateiDatum.ToString)

                End If
            End If

            If DateinamenNeuvergebenAktiv = True Then
                Dim Z As Integer = 0
                Dim DDatum As String = ""
                ' Suffix numbers start at _10000 and count up until a free name is found in
                ' AktPfad, so the first free name wins.
                Dim ErsteNr As Integer = 9999
                Dim i_schreibname As String = ""
                Dim i_extension As String = FileIO.FileSystem.GetFileInfo(Datei).Extension
                Dim i_nummer As String = "_10000"

                Dim DateiDatumI As Date = IO.File.GetLastWriteTime(Datei)
                DDatum = DateiDatumI.ToString
                ' Assumes a dd.MM.yyyy HH:mm:ss string and reorders it to yyyy_MM_dd_HH:mm:ss.
                i_schreibname = DDatum.Substring(6, 4) & "_" & DDatum.Substring(3, 2) & "_" & DDatum.Substring(0, 2) & "_" & DDatum.Substring(11)
                ' The fourth argument of Replace is the start position, so every colon is removed,
                ' giving yyyy_MM_dd_HHmmss.
                i_schreibname = Replace(i_schreibname, ":", "", 1)

                'Staring Loop:
Starting: ErsteNr += 1
                i_nummer = "_" + ErsteNr.ToString
                If IO.File.Exists(AktPfad & i_schreibname + i_nummer & i_extension) Then GoTo Starting
                ' The target is always in AktPfad, so a file from another folder is moved there as
                ' well.
                Rename(Datei, AktPfad + i_schreibname & i_nummer & i_extension)
                BgTotalI += 1
            End If
            ' Dateinamen Zeichen ersetzen
            If DateiNamenZeichenErsetzenAktiv = True Then
                Dim Zeichen As Integer
                Zeichen = Datei.LastIndexOf("\")
                Dim Schreibname As String = FileIO.FileSystem.GetFileInfo(Datei).Name
                ' Replaces WortEins with WortZwei in the name only, never in the folder part, and
                ' puts the result in AktPfad.
                Schreibname = AktPfad + Schreibname.Replace(WortEins, WortZwei)
                Try
                    ' An invalid character or an existing target makes Rename throw; that file is
                    ' counted in BgFehlerI and the loop goes on.
                    Rename(Datei, Schreibname)
                    BgTotalI += 1
                Catch
                    BgFehlerI += 1
                End Try
            End If
        Next
        ' Builds the summary here; RunWorkerCompleted shows it later through mld.
        Prompt = "Anzahl bearbeiteter Dateien: " + BgTotalI.ToString
        ' The error hint is added only for the text-replace job, the only one that counts
        ' failures.
        If DateiNamenZeichenErsetzenAktiv = True And BgFehlerI > 0 Then Prompt = Prompt + vbCrLf + BgFehlerI.ToString + " konnten nicht bearbeitet werden!" + vbCrLf + "Denke daran, dass nur gültige Zeichen für Dateinamen erlaubt sind." + vbCrLf + "Zeichen wie \ ? * / oder : sind nicht erlaubt!" + vbCrLf + "Beim Umbenennen von Dateien ist die Groß- und Kleinschreibung zu beachten!"

    End Sub

    ''' <summary>
    ''' Runs on the UI thread and writes the reported percent as text into BgDosProgressBar.
    ''' </summary>
    Private Sub BgDos_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BgDos.ProgressChanged
        BgDosProgressBar.Text = e.ProgressPercentage.ToString & " %"
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the worker ends, whether it finished, was cancelled or threw.
    ''' Resetting all the flags keeps the next run from repeating old jobs.
    ''' </summary>
    Private Sub BgDos_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BgDos.RunWorkerCompleted
        BgDosCancel.Visible = False
        BgDosMld.Visible = False
        BgDosProgressBar.Visible = False
        Dateiliste.Clear()
        Lsv.Visible = True
        Lsv.Focus()
        Zeigdateien()
        BmpNachIrgendwasAktiv = False
        DateinamenNeuvergebenAktiv = False
        DateiNamenZeichenErsetzenAktiv = False
        DatumZeitGemäßListeÄndern = False
        NachMp3Aktiv = False
        NachWavAktiv = False
        WaveMaxAktiv = False

        ' Finds the first free imgNNNN.pdf name, starting at img1000.pdf in PppAPDfDir, and copies
        ' PdfDatei there.
        If DurchSuchPDFmachenAktiv = True Then
            Dim pdfnummerI As Integer = 1000
            Dim I_pdfnummer As String
            While True
                I_pdfnummer = "img" & Val(pdfnummerI.ToString) & ".pdf"
                If File.Exists(PppAPDfDir + I_pdfnummer) = False Then Exit While
                pdfnummerI += 1
            End While
            FileSystem.FileCopy(PdfDatei, PppAPDfDir + I_pdfnummer)
            DurchSuchPDFmachenAktiv = False
        End If
        ' On an exception, Prompt is replaced by the error message plus the count reached.
        If e.Error IsNot Nothing Then xf() : Prompt = e.Error.Message & vbCrLf & "Anzahl bearbeiteter Dateien: " + BgTotalI.ToString
        ' Closing mld before ShowDialog makes sure an open instance is gone before the modal one
        ' opens.
        mld.Close()
        mld.ShowDialog()
    End Sub

    Private Sub BgDosCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BgDosCancel.Click
        ' CancelAsync only sets CancellationPending; DoWork stops at its next check.
        If BgDos.WorkerSupportsCancellation Then BgDos.CancelAsync()
    End Sub

    ''' <summary>
    ''' Clearing Prompt first keeps the summary from the previous run out of this one.
    ''' RunWorkerAsync throws if BgDos is still busy.
    ''' </summary>
    Public Sub BgDosStarten()
        Prompt = ""
        Lsv.Visible = False
        BgDosCancel.Visible = True
        BgDosCancel.Focus()
        BgDosMld.Visible = True
        BgDosProgressBar.Visible = True
        BgDos.RunWorkerAsync()
        ' With Jaws on, JawsBefehl announces that the conversion is running.
        If Jaws = True Then
            jQuassel = "KonvertierungLäuft..."
            JawsBefehl("Say(" & jQuassel & ",0,0)")
        End If
    End Sub

    Public Sub SindDateienInDerZWA()
        Prompt = ""
        ' The message appears only if the clipboard has no file list and Dateiliste is also empty.
        If Clipboard.ContainsFileDropList = False Then
            If Dateiliste.Count = 0 Then
                Prompt = "Die Zwischenablage ist leer!"
                mld.ShowDialog()
            Else
            End If
        Else
        End If
    End Sub

    Private Sub FreierLWPlatz()
        Dim liFreeBytesAvailableI As _ULARGE_INTEGER = New _ULARGE_INTEGER()
        Dim liTotalNumberOfBytesI As _ULARGE_INTEGER = New _ULARGE_INTEGER()
        Dim liTotalNumberOfFreeBytesI As _ULARGE_INTEGER = New _ULARGE_INTEGER()

        ' Stores the bytes free to the calling user on the drive of AktPfad, which can be less
        ' than the total free bytes. On failure PlatzTotal stays 0.
        Dim blSuccessI As Boolean = GetDiskFreeSpaceEx(AktPfad, liFreeBytesAvailableI, liTotalNumberOfBytesI, liTotalNumberOfFreeBytesI)
        PlatzTotal = 0
        If blSuccessI Then
            PlatzTotal = liFreeBytesAvailableI.QuadPart
        Else
            MessageBox.Show("Fehler beim Ermitteln des freien Platzes.")
        End If
    End Sub

    ''' <summary>
    ''' The thresholds are decimal but the divisors are 1024, and each later line overwrites the
    ''' earlier one. For 5,000,000 bytes, 5000000 / 1048576 = 4.77, cut by Fix to "4 MB". Below 1000
    ''' bytes TmpES stays empty.
    ''' </summary>
    Private Sub ZerlegePlatzTotal()
        TmpES = ""
        If PlatzTotal > 999 Then TmpES = Fix(PlatzTotal / 1024).ToString & "KB"
        If PlatzTotal > 999999 Then TmpES = Fix(PlatzTotal / 1024 / 1024).ToString & " MB"
        If PlatzTotal > 999999999 Then TmpES = Fix(PlatzTotal / 1024 / 1024 / 1024).ToString & " GB"
    End Sub

    ''' <summary>
    ''' Writes one directory entry name per line into Prompt, using a fixed address and login. On
    ''' failure a message box appears and Prompt keeps only the lines read so far.
    ''' </summary>
    Public Sub ListFtpFiles()
        Dim ftpUri As String = "ftp://files.example/html/"
        Dim request As FtpWebRequest = CType(FtpWebRequest.Create(ftpUri), FtpWebRequest)
        request.Method = WebRequestMethods.Ftp.ListDirectory
        request.Credentials = New NetworkCredential("<FTP_USER>", "<FTP_PASSWORD>")

        Prompt = ""
        Try
            Using response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                Using responseStream As Stream = response.GetResponseStream()
                    Using reader As StreamReader = New StreamReader(responseStream)
                        While Not reader.EndOfStream
                            Dim line As String = reader.ReadLine()
                            Prompt = Prompt + line + vbCrLf
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show("Fehler beim Abrufen der Dateiliste: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the detailed listing lines into Prompt and counts them. The count header is added
    ''' even after a failure, showing only the lines read before it.
    ''' </summary>
    Public Sub GetFtpFileDetails(ftpUri As String, username As String, password As String)
        Dim zählerI As Integer = 0
        Prompt = ""
        Try
            Dim request As FtpWebRequest = CType(FtpWebRequest.Create(ftpUri), FtpWebRequest)
            request.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            request.Credentials = New NetworkCredential(username, password)

            Using response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                Using responseStream As Stream = response.GetResponseStream()
                    Using reader As StreamReader = New StreamReader(responseStream)
                        While Not reader.EndOfStream
                            Dim line As String = reader.ReadLine()
                            zählerI = zählerI + 1
                            Prompt = Prompt + line + vbCrLf
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show("Fehler: " & ex.Message)
        End Try
        Prompt = "Anzahl Elemente: " + zählerI.ToString() + vbCrLf + Prompt
    End Sub
    ''' <summary>
    ''' Sends an HTTP DELETE with the given login. GetResponse throws a WebException for error
    ''' statuses, so the success box only appears for successful replies. Other exception types are
    ''' not caught here.
    ''' </summary>
    Private Sub DeleteFileOnServer(ByVal url As String, ByVal username As String, ByVal password As String)
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            request.Method = "DELETE"

            ' Anmeldeinformationen festlegen
            Dim credentials As New NetworkCredential(username, password)
            request.Credentials = credentials

            ' Die Anfrage senden und die Antwort holen
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                MessageBox.Show("Datei erfolgreich gelöscht. Status: " & response.StatusCode.ToString())
            End Using
        Catch ex As WebException
            MessageBox.Show("Fehler beim Löschen: " & ex.Message)
        End Try
    End Sub

End Class
