Imports System.IO.Compression
Imports System.IO
Imports S22.Imap
Imports OpenPop
Imports OpenPop.Pop3
Imports OpenPop.Mime
Imports System.Net

Partial Module Module1
    ''' <summary>
    ''' Base web address of the cloud folder; OnlinePasswort appends McOrdner and "meinecloud.html"
    ''' to it to show the user their own cloud page.
    ''' </summary>
    Public Const CloudOrdnerAufHP = "https://web.example/cloud/"
    ''' <summary>
    ''' Login name and password passed to every FTP download and upload in OnlinePasswort; FtpCloudC
    ''' is the upload target to which a file name is appended.
    ''' </summary>
    Public Const FtpCloudBN = "FTP_USER"
    Public Const FtpCloudC = "ftp://FTP_USER@cloud.web.example/"
    Public Const FtpCloudPW = "FTP_PASSWORD"
    ''' <summary>
    ''' Deletes each direct subfolder of KillIhn whose whole tree holds no files, so a folder
    ''' containing only empty folders goes too. Files in KillIhn itself and non-empty subfolders
    ''' stay. Any error, such as a missing or locked folder, is swallowed and ends the loop early,
    ''' leaving the remaining subfolders unchecked.
    ''' </summary>
    Public Sub LeereUnterordnerLöschen(ByVal KillIhn As String)
        Dim Verzeichnisse As String, i As Integer, Anzahl As Integer
        Try
            For Each Verzeichnisse In My.Computer.FileSystem.GetDirectories(KillIhn)
                ' AllDirectories counts files at any depth, so a single file deep inside keeps the
                ' folder.
                Anzahl = My.Computer.FileSystem.GetDirectoryInfo(Verzeichnisse).EnumerateFiles("*", IO.SearchOption.AllDirectories).Count
                If Anzahl = 0 Then My.Computer.FileSystem.DeleteDirectory(Verzeichnisse, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Next Verzeichnisse
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Fills the parallel arrays UniZeichen and UniCodeI from the text file, one entry per line
    ''' starting at index 0. Each line holds the character in its first column and a number in
    ''' columns 3 to 7, so a line "a 00065" gives entry 0 the values "a" and 65. Without the file
    ''' the user is told through Prompt and mld.
    ''' </summary>
    Private Sub LiesUnicodeEin()
        Dim Datei As String, i As Integer, ssss As String
        Datei = Ppp & "unicodebraille.txt"
        i = -1
        ssss = ""
        If File.Exists(Datei) Then
            Using sr1 As New StreamReader(Datei)
                Do
                    i = i + 1
                    ssss = sr1.ReadLine()
                    ' At end of file ReadLine returns Nothing, which VB compares equal to "", so
                    ' this one test ends the loop both at an empty line and at end of file.
                    If ssss = "" Then
                        Exit Do
                    End If
                    UniZeichen(i) = ssss.Substring(0, 1)
                    ' Val reads the leading digits of the five characters and yields 0 if none are
                    ' numeric.
                    UniCodeI(i) = Val(ssss.Substring(2, 5))
                Loop
                sr1.Close()
            End Using
        Else
            Prompt = "Es fehlt die Systemdatei: " & Datei & vbCrLf & "Die Konvertierung" & IstNichtMöglich
            mld.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Removes each top-level makro*.txt file in ppVMakros whose size is exactly 3 bytes; files of
    ''' any other size are kept.
    ''' </summary>
    Public Sub LöscheLeereMakros()
        Dim Datei As String
        For Each Datei In My.Computer.FileSystem.GetFiles(ppVMakros, FileIO.SearchOption.SearchTopLevelOnly, "makro*.txt")
            If FileLen(Datei) = 3 Then Kill(Datei)
        Next Datei
    End Sub
    ''' <summary>
    ''' Cuts the line containing character position OIS out of Eingang, keeps the removed line with
    ''' its line feed in FokusZeileEs and the rest in Prompt, then calls Xk. Example: "ab" LF "cd"
    ''' LF "ef" with OIS 4 gets a trailing LF, O becomes 2, L becomes 2, FokusZeileEs is "cd" LF and
    ''' Prompt ends as "ab" LF "ef". Empty input does nothing.
    ''' </summary>
    Public Sub LöschDieZeile(ByVal Eingang As String, ByVal OIS As Integer)
        Dim Abbruch, RET As Boolean, L As Integer
        If Eingang <> "" Then
            ' A trailing LF is added so the last line also ends with one and IndexOf finds its
            ' end; RET remembers this so the added LF is stripped again afterwards.
            If Not Eingang.ToString.EndsWith(vbLf) Then
                Eingang += vbLf
                RET = True
            End If
            O = -1
            ' O is the line feed before the line at OIS, or -1 when it is the first line, so O + 1
            ' is always that line's start.
            O = Eingang.ToString.Substring(0, OIS).LastIndexOf(vbLf)
            L = Eingang.ToString.Substring(O + 1).IndexOf(vbLf)
            If L > -1 Then FokusZeileEs = Eingang.ToString.Substring(O + 1, L + 1)
            Prompt = Eingang.ToString.Remove(O + 1, L + 1)
            ' When the only line was removed Prompt would be empty and LastIndexOf below would
            ' return -1; putting back one LF lets the strip step leave an empty string.
            If Prompt = "" And RET = True Then
                Prompt = vbLf
            End If
            If RET = True Then
                Prompt = Prompt.Remove(Prompt.LastIndexOf(vbLf))
            End If
            Xk()
        End If
    End Sub
    ''' <summary>
    ''' Prompt must hold the macro name on entry; the file makro-&lt;name&gt;.txt in ppVMakros is
    ''' read as Windows-1252 text.
    ''' </summary>
    Public Sub MakroEinlesenUndStarten()
        Dim Datei As String
        Datei = ppVMakros & "makro-" & Prompt & ".txt"
        MakroStr = My.Computer.FileSystem.ReadAllText(Datei, System.Text.Encoding.GetEncoding(1252))
        ' Line ends become Chr(7) separators, and the final Chr(7) makes sure every command, the
        ' last one included, is terminated.
        MakroStr = MakroStr.Replace(vbCr, "")
        MakroStr = MakroStr.Replace(vbLf, Chr(7))
        If Not MakroStr.EndsWith(Chr(7)) Then MakroStr += Chr(7)
        ' While a macro runs, RskAktiv and SilbTrennI are switched off; their old values are kept
        ' in RskAktiv0 and SilbTrennI0.
        If RskAktiv = 1 Then
            RskAktiv0 = 1 : RskAktiv = 0
            SilbTrennI0 = SilbTrennI : SilbTrennI = 0
        End If
        ' The timer is enabled only after MakroStr is complete, so it never sees a half-built
        ' string.
        Form1.TimerMakro.Enabled = True
    End Sub
    ''' <summary>
    ''' Normalizes the volume of the WAV file mvd in place: the 44-byte header goes to tmp.wav, a
    ''' first pass finds the peak sample and, for 16- and 32-bit files, a second pass multiplies
    ''' each sample by a whole-number gain, then tmp.wav is copied over mvd. The marker file vxjj7
    ''' exists while this runs. WaveHeaderAuslesen must set BitPerSample before the Select.
    ''' </summary>
    Public Sub Maxvol(ByVal mvd As String)
        Dim oldper, shortoriginal, tmpstr As String, DataLength As Long, TempByte, CurValue, MaxValue, MinValue As Byte, newper As Double, counter As Long
        Dim MinI16, MaxI16, CurI16, newi16 As Short
        Dim MaxI32, MinI32, CurI32, NewI32 As Integer
        Dim datei, DataWav, TmpWav As String
        datei = mvd
        DataWav = Ppp & "tmp.wav"
        My.Computer.FileSystem.WriteAllText(DataWav, "", False)
        My.Computer.FileSystem.WriteAllText(Ppp & "vxjj7", "warten", False)
        WaveHeaderAuslesen(datei)
        DataLength = FileLen(datei)
        ' Reading starts after the fixed 44-byte header; counter tracks the position in bytes.
        counter = 44
        Dim datstr As FileStream, treamw As FileStream
        Dim datbr As BinaryReader, datbw As BinaryWriter
        datstr = New FileStream(datei, FileMode.Open)
        treamw = New FileStream(DataWav, FileMode.Create)
        datbr = New BinaryReader(datstr)
        datbw = New BinaryWriter(treamw)
        KompletterHeader = datbr.ReadBytes(44)
        treamw.Write(KompletterHeader, 0, 44)

        ' Finally closes both files on every way out, so neither stays locked.
        Try
        Select Case BitPerSample
            Case 8
                TempByte = 255
                Do
                    CurValue = datbr.ReadByte()
                    If MaxValue < CurValue Then MaxValue = CurValue
                    If MinValue > CurValue Then MinValue = CurValue
                    counter = counter + 1
                Loop Until counter = DataLength
                newper = TempByte / MaxValue
                datstr.Seek(44, SeekOrigin.Begin)
                counter = 44
                tmpstr = ""
                Do
                    Try
                        tmpstr = datbr.ReadChar
                        datbw.Write(tmpstr)
                    Catch ex As Exception
                        MsgBox(ErrorToString())
                    End Try
                    counter = counter + 1
                Loop Until counter >= DataLength
                datbr.Close()
                datbw.Close()
                datstr.Close()
                treamw.Close()
            Case 16
                newi16 = 32767
                ' This loop ends only when counter equals DataLength exactly, so the data after
                ' the header must be a whole number of 2-byte samples.
                Do
                    CurI16 = datbr.ReadInt16
                    If MaxI16 < CurI16 Then MaxI16 = CurI16
                    If MinI16 > CurI16 Then MinI16 = CurI16
                    counter = counter + 2
                Loop Until counter = DataLength
                ' The peak is the larger of the highest value and the magnitude of the lowest; a
                ' maximum of 8000 and a minimum of -10000 give a peak of 10000.
                If MinI16 * -1 > MaxI16 Then MaxI16 = MinI16 * -1
                ' Integer division gives a whole-number gain: for a peak of 10000 it is 32767 \
                ' 10000 = 3, so -10000 becomes -30000. Math.Max keeps a silent file from dividing
                ' by zero.
                newi16 = newi16 \ Math.Max(MaxI16, 1S)
                ' Rewinds to the first sample for the second pass, which reads and writes the same
                ' number of bytes, so tmp.wav ends with the source's length.
                datstr.Seek(44, SeekOrigin.Begin)
                counter = 44
                Do
                    CurI16 = datbr.ReadInt16()
                    Try
                        ' Short multiplication is overflow-checked, so a product outside -32768 to
                        ' 32767 throws; the values are then shown and the program ends.
                        CurI16 = CurI16 * newi16
                    Catch ex As Exception
                        MsgBox(CurI16.ToString & ":" & newi16.ToString)
                        MsgBox((-32953).ToString)
                        End
                    End Try
                    datbw.Write(CurI16)
                    counter = counter + 2
                Loop Until counter = DataLength
                datbr.Close()
                datbw.Close()
                datstr.Close()
                treamw.Close()
            Case 32
                NewI32 = 2147483646
                Do
                    CurI32 = datbr.ReadInt32()
                    If MaxI32 < CurI32 Then MaxI32 = CurI32
                    If MinI32 > CurI32 Then MinI32 = CurI32
                    counter = counter + 4
                Loop Until counter = DataLength
                ' Same peak and gain rule as for 16 bits, with 2147483646 as full scale and 4-byte
                ' samples.
                If MinI32 * -1 > MaxI32 Then MaxI32 = MinI32 * -1
                NewI32 = NewI32 \ Math.Max(MaxI32, 1)
                datstr.Seek(44, SeekOrigin.Begin)
                counter = 44
                Do
                    CurI32 = datbr.ReadInt32()
                    CurI32 = CurI32 * NewI32
                    datbw.Write(CurI32)
                    counter = counter + 4
                Loop Until counter = DataLength
                datbr.Close()
                datbw.Close()
                datstr.Close()
                treamw.Close()
            Case Else
                ' Other sample sizes, such as 24 bits, are not handled and the file stays as it is.
                Exit Sub
        End Select
        Finally
            datbr.Close()
            datbw.Close()
        End Try
        ' Lets pending window messages run before the result replaces the source file.
        Application.DoEvents()
        FileCopy(DataWav, mvd)
        ' Deleting the marker signals that the work is over; the label below waits until it is
        ' gone.
        Kill(Ppp & "vxjj7")
NochmalMaxVol:
        If File.Exists(Ppp & "vxjj7") Then GoTo NochmalMaxVol
    End Sub
    ''' <summary>
    ''' Sets Prompt to a notice that UsrTmp cannot be reached and that the default folder applies,
    ''' and shows it through mld.
    ''' </summary>
    Public Sub NetzwerkGehtnichtMeldung()
        Prompt = "Auf Deinen Userordner " & UsrTmp & vbCrLf &
            "kann aktuell nicht zugegriffen werden." & vbCrLf &
            "Das Gerät bzw. der Datenträger ist im Netzwerk nicht angemeldet!" & vbCrLf &
            "Es gilt daher der Easys Standardordner!"
        mld.ShowDialog()
    End Sub
    ''' <summary>
    ''' Adds NeuString as a new entry to the data file NDMName. A missing file is created with a
    ''' header line and the entry numbered 1. Otherwise all entries are loaded into dm, the new
    ''' entry becomes dm(0) with the number after the largest one found, and SpeicherDM writes the
    ''' file back. Xk runs in both cases.
    ''' </summary>
    Public Sub NeuenStringInDmSpeichern(ByVal NDMName As String, ByVal NeuString As String)
        NeuString = NeuString.Replace(vbCr, "")
        ' Line breaks inside the text become Chr(7), so the entry stays on one line of the file.
        NeuString = NeuString.Replace(vbLf, Chr(7))
        If Not File.Exists(NDMName) Then
            Using sw As New StreamWriter(NDMName)
                sw.Write("1" + Chr(6) + "0" + Chr(6) + "0")
                sw.WriteLine()
                sw.Write(NeuString & "1")
                sw.WriteLine()
                sw.Close()
            End Using
            Xk()
            Exit Sub
        End If
        Dim güZ As Double, i As Integer, io As Integer, jd As Integer
        ' Existing entries go into dm(1) onward; dm(0) is left for the new entry.
        ReDim dm(64000)
        GrößteDsn = 0
        güZ = 0
        i = 0
        io = 0
        Using sr1 As New StreamReader(NDMName)
            ErsteDmZeileString = sr1.ReadLine()
            Do
                i = i + 1
                dm(i) = sr1.ReadLine()
                If dm(i) = "" Then
                    Exit Do
                End If
                ' The number after the last Chr(6) is the entry's number: for "Text" & Chr(6) &
                ' "17" io is 4 and Mid from position 6 gives 17; with no Chr(6) io is -1 and Val
                ' reads the whole line.
                io = dm(i).LastIndexOf(Chr(6))
                güZ = Val(Mid(dm(i), io + 2))
                If güZ > GrößteDsn Then
                    GrößteDsn = güZ
                End If
            Loop
            i = i - 1
            sr1.Close()
        End Using
        Dim NeuesDatum As DateTime, DatumIst As Boolean
        Try
            ' If the first entry starts with a date laid out as yyyy.MM.dd, the new entry is given
            ' today's date in front too; other text makes New Date throw, which is caught and
            ' leaves DatumIst False.
            If dm(1).Length > 9 Then
                NeuesDatum = New Date(Val(dm(1).Substring(0, 4)), Val(dm(1).Substring(5, 2)), Val(dm(1).Substring(8, 2)))
                DatumIst = True
            End If
        Catch
        End Try
        If DatumIst Then NeuString = Format(Now, "yyyy.MM.dd") & " " & NeuString
        GrößteDsn = GrößteDsn + 1
        dm(0) = NeuString
        dm(0) = dm(0).Replace(vbLf, Chr(7)) & GrößteDsn.ToString
        ' Set before SpeicherDM so the header line held in ErsteDmZeileString is written back as
        ' it is.
        ErsteDmZeileSoLassen = True
        SpeicherDM(NDMName)
        Xk()
    End Sub
    ''' <summary>
    ''' Asks whether the file named in the address DLFile should be downloaded into ppDownloads; on
    ''' No the address is opened through explorer.exe instead. Prompt ends as "" when nothing was
    ''' offered, as a result or error text after a download, or as "x" after opening.
    ''' </summary>
    Private Sub ÖffneOderDownload(ByVal DLFile As String)
        Prompt = ""
        JaNein.DialogResult = DialogResult.None
        ' An address without a scheme is treated as https so New Uri can parse it.
        If Not DLFile.Contains("://") Then DLFile = "https://" & DLFile
        Dim Datei As String = Path.GetFileName(New Uri(DLFile).AbsolutePath)
        ' Padding with spaces makes only whole extensions match: ".htm" finds " .htm " while ".h"
        ' finds nothing. Addresses without an extension or pointing to web pages are not offered.
        If Path.GetExtension(Datei) = "" Or " .htm .html .php .asp .aspx ".Contains(" " & Path.GetExtension(Datei).ToLower & " ") Then Exit Sub
        Prompt = Datei & " in den Ordner Downloads herunterladen?"
        JaNein.ShowDialog()
        If JaNein.DialogResult = DialogResult.Yes Then
            Try
                ' Downloads with empty credentials, a 30-second timeout and overwriting any file
                ' of the same name.
                My.Computer.Network.DownloadFile(DLFile, ppDownloads & Datei, "", "", False, 30000, True)
                Prompt = Datei & " ist im Ordner Downloads."
            Catch
                Prompt = ErrorToString()
            End Try
            mld.ShowDialog()
        Else
            Try
                Process.Start("explorer.exe", """" & DLFile & """")
            Catch
            End Try
            Prompt = "x"
        End If
    End Sub
    ''' <summary>
    ''' Registers the user for the cloud services or, when easys.icoo exists, reads it and lists the
    ''' cloud addresses. Registration asks for first name, last name and activation code, checks the
    ''' input against a list fetched by FTP, writes the encoded credentials file and uploads an HTML
    ''' and a PHP page whose "??????" placeholder is replaced by the code in pW. Messages go through
    ''' Prompt and mld.
    ''' </summary>
    Public Sub OnlinePasswort()
        Dim NeuePW, pwtmp As String
        PWDatei = Ppp & "easys.icoo"
        Dim wc As New WebClient
        NeuePW = ""
        If Not File.Exists(PWDatei) Then
            Prompt = "Bitte gib Deinen Vornamen, Deinen Zunamen und den Aktivierungscode ein," & vbCrLf
            Prompt += "um die cloud-dienste von Easys nutzen zu können." & vbCrLf
            Prompt += "Dieser Service wird Dir von Elrabex kostenlos zur Verfügung gestellt!" & vbCrLf
            Prompt += "Es sind dieselben Angaben zu machen, wie bei der Aktivierung von Easys." & vbCrLf
            mld.ShowDialog()
            NeuePW = InputBox("Deine Aktivierung", "cloud Anmeldung", "Vorname Zuname Aktivierungscode")
            ' Empty input skips the check and falls through to the message that the details are
            ' not correct.
            If NeuePW.Trim = "" Then
            Else
                Try
                    My.Computer.Network.DownloadFile("ftp://FTP_USER@cloud.web.example/ilmesnew.txt", ilmDatei, FtpCloudBN, FtpCloudPW, False, 30000, True)
                Catch
                    If ErrorToString().Contains("Der Remoteserver") Or ErrorToString().ToLower.Contains("the remote server returned") Then
                        IgnorEnter = True
                        Prompt = "Innerhalb dieses Netzwerks kann keine FTP Verbindung zum cloudserver" & vbCrLf
                        Prompt += "von Elrabex aufgebaut werden!"
                    Else
                        Prompt = ErrorToString()
                    End If
                    mld.ShowDialog()
                    Exit Sub
                End Try
                pwtmp = File.ReadAllText(ilmDatei)
                File.Delete(ilmDatei)
                ' The whole input, name and code together, must appear as a substring of the
                ' downloaded list.
                If pwtmp.ToString.Contains(NeuePW) Then
                    ' Everything before the last space is the name and the rest is the code, which
                    ' needs at least six characters for the Substring calls below.
                    VorZuname = NeuePW.Substring(0, NeuePW.LastIndexOf(" "))
                    NeuePW = NeuePW.Substring(NeuePW.LastIndexOf(" ") + 1)
                    pwtmp = ""
                    ' The code's six characters are mixed into the run Chr(128) to Chr(255), each
                    ' right after one fixed character; counting from 1 they land at positions 4,
                    ' 22, 39, 51, 77 and 120, where PWAusDateiAuslesen reads them. Chr(128) to
                    ' Chr(130) fill positions 1 to 3, so the first code character is at 4.
                    For i = 128 To 255
                        pwtmp = pwtmp + Chr(i)
                        If i = 130 Then pwtmp = pwtmp + NeuePW.Substring(0, 1)
                        If i = 147 Then pwtmp = pwtmp + NeuePW.Substring(1, 1)
                        If i = 163 Then pwtmp = pwtmp + NeuePW.Substring(2, 1)
                        If i = 174 Then pwtmp = pwtmp + NeuePW.Substring(3, 1)
                        If i = 199 Then pwtmp = pwtmp + NeuePW.Substring(4, 1)
                        If i = 241 Then pwtmp = pwtmp + NeuePW.Substring(5, 1)
                    Next i
                    pwtmp = pwtmp + Chr(255)
                    Dim vzie As Integer, vasc As Integer
                    vzie = Len(VorZuname)
                    For i = 1 To vzie
                        ' Each name character is stored 30 codes lower and PWAusDateiAuslesen adds
                        ' 30 back, so "A" (65) is kept as Chr(35).
                        vasc = Asc(Mid(VorZuname, i, 1)) - 30
                        pwtmp = pwtmp + Chr(vasc)
                    Next i
                    File.WriteAllText(PWDatei, pwtmp)
                    ' Reading the file back sets pW, McOrdner and VorZuname for the uploads and
                    ' messages below.
                    PWAusDateiAuslesen()
                    Try
                        EasysHtmlDatei()
                        EasysHtml = EasysHtml.Replace("??????", pW)
                        TxtName = Ppp & pW & "easys.html"
                        Dim fNr As Integer = FreeFile()
                        FileOpen(fNr, TxtName, OpenMode.Output)
                        Print(fNr, EasysHtml)
                        FileClose(fNr)
                        My.Computer.Network.UploadFile(TxtName, FtpCloudC & pW & "easys.html", FtpCloudBN, FtpCloudPW)
                        EasysPhpDatei()
                        EasysPhp = EasysPhp.Replace("??????", pW)
                        TxtName = Ppp & pW & "tmp.php"
                        fNr = FreeFile()
                        FileOpen(fNr, TxtName, OpenMode.Output)
                        Print(fNr, EasysPhp)
                        FileClose(fNr)
                        My.Computer.Network.UploadFile(TxtName, FtpCloudC & pW & "tmp.php", FtpCloudBN, FtpCloudPW)
                    Catch ex As Exception
                        ' On any failure during the uploads the credentials file is deleted, so
                        ' the next call starts registration again.
                        If File.Exists(Ppp & "easys.icoo") Then Kill(Ppp & "easys.icoo")
                        Prompt = "Die Anmeldung an den Easys CloudDienst war nicht erfolgreich." & vbCrLf & ErrorToString() & vbCrLf & "Bestand keine Internetverbindung, so versuche es später noch einmal!"
                        mld.ShowDialog()
                        Exit Sub
                    End Try
                    Prompt = "Die Anmeldung an den Cloud-Dienst war erfolgreich." & vbCrLf
                    GoTo weiterBefehl
                End If
            End If
            Prompt = "Die Anmeldeinformationen sind nicht richtig." & vbCrLf
            Prompt += "Die Nutzung der Cloud ist daher nicht möglich!"
            mld.ShowDialog()
            Exit Sub
        End If
        PWAusDateiAuslesen()
        Prompt = "Du bist schon bei Deiner Cloud angemeldet." & vbCrLf
        Prompt += "Aufruf Deiner in ""Meiner Cloud bei Elrabex"" gespeicherten Dateien:" & vbCrLf
        Prompt += CloudOrdnerAufHP & McOrdner & "meinecloud.html" & vbCrLf & vbCrLf
weiterBefehl:
        Prompt += "EasysControl - https://web.example/cloud/" & pW & "easys.html" & vbCrLf
        Prompt += "Mit Deinem Smartphone sendest Du Anweisungen an Easys." & vbCrLf & vbCrLf
        Prompt += "Wähle in der Einstellungsverwaltung unter Clouddienste aus, " & vbCrLf
        Prompt += "welche Dienste Du nutzen möchtest." & vbCrLf
        Prompt += "Hierdurch aktivierst Du gleichzeitig die Synchronisation auf allen Deinen PCs." & vbCrLf
        Prompt += "Verfügbar sind:" & vbCrLf
        Prompt += "Deine Kontakte - https://web.example/cloud/" & pW & "k.html" & vbCrLf
        Prompt += "Deine Notizen - https://web.example/cloud/" & pW & "n.html" & vbCrLf
        Prompt += "Deine Terminkalender - https://web.example/cloud/" & pW & "t.html" & vbCrLf
        Prompt += File.ReadAllText(Ppp & "cloudbefehle.txt")
        mld.ShowDialog()
    End Sub
    ''' <summary>
    ''' Counts the top-level files in oGr matching JokerAlle, sums their sizes into OGrößeLong and
    ''' builds Prompt as " - count - size - OK", or asks to tidy up above 1,000,000,000 bytes.
    ''' GrößeUmrechnen must set GrößeEs from the byte total.
    ''' </summary>
    Public Sub OrdnerGrößeBestimmen(ByVal oGr As String)
        Dim dat As String, i As Integer
        OGrößeLong = 0
        With My.Computer.FileSystem
            Prompt = " - " & .GetFiles(oGr, FileIO.SearchOption.SearchTopLevelOnly, JokerAlle).Count.ToString & " - "
            For Each dat In .GetFiles(oGr, FileIO.SearchOption.SearchTopLevelOnly, JokerAlle)
                OGrößeLong += .GetFileInfo(dat).Length
            Next dat
        End With
        GrößeUmrechnen(OGrößeLong)
        If OGrößeLong > 1000000000 Then
            Prompt += GrößeEs & " - Bitte aufräumen!" & vbCrLf
        Else
            Prompt += GrößeEs & " - OK" & vbCrLf
        End If
    End Sub
    ''' <summary>
    ''' Looks up a four- or five-digit code: five digits are searched in plz.txt, four in plz-a.txt.
    ''' DruckES starts with " &lt;unbekannt&gt;" and gets, for each line starting with the code, the
    ''' text from index 5 on, followed by Chr(7). Any other length or a non-numeric word leaves
    ''' DruckES empty.
    ''' </summary>
    Public Sub PlzSuche(ByVal sWort As String)
        Dim Datei As String, RET As String
        Datei = Ppp & "plz.txt"
        sWort = sWort.Trim
        DruckES = ""
        If sWort.Length = 4 Or sWort.Length = 5 Then
            Datei = Ppp & "plz.txt"
            If sWort.Length = 4 Then Datei = Ppp & "plz-a.txt"
            SindEsZahlen(sWort)
            If ZahlenJa Then
                DruckES = " <unbekannt>" & Chr(7)
                Using sr1 As StreamReader = New StreamReader(Datei)
                    Do
                        RET = sr1.ReadLine()
                        ' Nothing compares equal to "" here, so reading also stops at the first
                        ' empty line.
                        If RET = Nothing Then
                            Exit Do
                        End If
                        If RET.ToString.StartsWith(sWort) Then DruckES += RET.ToString.Substring(5) & Chr(7)
                    Loop
                    sr1.Close()
                End Using
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds Prompt as a list of running processes with name and ID. ProgStarts grows by one per
    ''' process named easys and is not reset here, so it keeps counting across calls; Jaws becomes
    ''' True when a process named jfw runs.
    ''' </summary>
    Public Sub Prozesse_Liste()
        Dim liste() As Process, ip As Process, Anzahl As Integer
        liste = Process.GetProcesses
        Anzahl = CInt(Process.GetProcesses.Count.ToString)
        Prompt = "Aktuell laufen bei Dir " & Anzahl.ToString & " Anwendungen." & vbCrLf & vbCrLf &
            "Programm-ID und Programmname:" & vbCrLf
        Jaws = False
        Dim JfwID As Integer
        JfwID = 0
        For Each ip In liste
            ' A process that exits or denies access while being read is skipped instead of ending
            ' the list.
            Try
            Prompt += ip.ProcessName & Lzz & ip.Id & " " & vbCrLf
            If ip.ProcessName.ToLower = "easys" Then
                ProgStarts += 1
            End If
            If ip.ProcessName.ToLower = "jfw" Then
                JfwID = ip.Id
                Jaws = True
            End If
            Catch
            End Try
        Next ip

    End Sub
    ''' <summary>
    ''' Shortens a number text in Prompt by dropping digits. With more than 7 characters the last 6
    ''' go and " TB" follows, so "12345678" becomes "12 TB"; with 5 to 7 the last 2 go and " GB"
    ''' follows, so "12345" becomes "123 GB". Shorter texts get " MB". Dots become commas.
    ''' </summary>
    Public Sub PrüfAufMbGbOderTb()
        Dim LänL As Integer
        LänL = Prompt.Length
        If LänL > 7 Then
            Prompt = Prompt.ToString.Remove(Prompt.Length - 6)
            Prompt = Prompt.Replace(".", ",") & " TB"
        Else
            Select Case LänL
                Case 5, 6, 7
                    Prompt = Prompt.ToString.Remove(Prompt.Length - 2)
                    Prompt = Prompt.Replace(".", ",") & " GB"
                Case Else
                    Prompt += " MB"
            End Select

        End If
    End Sub
    ''' <summary>
    ''' Reads easys.icoo back into pW, McOrdner and VorZuname, reversing what OnlinePasswort writes;
    ''' without the file all three stay empty.
    ''' </summary>
    Public Sub PWAusDateiAuslesen()
        Dim pwtmp As String
        PWDatei = Ppp & "easys.icoo" : McOrdner = "" : pW = "" : VorZuname = ""
        If File.Exists(PWDatei) Then
            pwtmp = File.ReadAllText(PWDatei)
            ' Mid is 1-based, so these are the six positions where OnlinePasswort placed the
            ' code's characters.
            pW = Mid(pwtmp, 4, 1) & Mid(pwtmp, 22, 1) & Mid(pwtmp, 39, 1) & Mid(pwtmp, 51, 1) & Mid(pwtmp, 77, 1) & Mid(pwtmp, 120, 1)
            ' The name follows the last Chr(255), which closes the run written before it.
            pwtmp = pwtmp.Substring(pwtmp.LastIndexOf(Chr(255)) + 1)
            ' McOrdner is pW with 1 as b and 2 as e, lowercased, plus a slash: "A1B2C3" gives
            ' "abbec3/".
            McOrdner = pW.ToString.Replace("1", "b")
            McOrdner = McOrdner.Replace("2", "e")
            McOrdner = McOrdner.ToLower
            McOrdner += "/"
            Dim vzie As Integer, vasc As Integer
            vzie = Len(pwtmp)
            For i = 1 To vzie
                vasc = Asc(Mid(pwtmp, i, 1)) + 30
                VorZuname = VorZuname + Chr(vasc)
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Evaluates a space-separated expression of numbers and + - * / strictly from left to right
    ''' with no precedence, putting the result text into ErgebnisES; "2 + 3 * 4" first gives 5, then
    ''' 20. A single number is returned unchanged, and an even token count shows uE.
    ''' </summary>
    Public Sub Rechne(ByVal rString As String)
        Dim r As Array, re As Integer, Rd, srE, Rw As Double
        ErgebnisES = "" : Prompt = ""
        rString = " " & rString & " "
        ' A lone dot between spaces becomes 0; the padding spaces let this also work at both ends.
        rString = rString.Replace(" . ", " 0 ")
        rString = rString.Trim
        SindEsZahlen(rString.ToString.Replace(" * ", " ").Replace(" / ", " ").Replace(" ", ""))
        If Not ZahlenJa Then Exit Sub
        r = rString.ToString.Split(" ")
        re = r.Length
        If re = 1 Then
            ErgebnisES = r(0).ToString
            Exit Sub
        End If
        ' Valid input alternates number, operator, number, so the token count must be odd.
        If re / 2 = re \ 2 Then
            Prompt = uE
            mld.ShowDialog()
            Exit Sub
        End If
        Rw = 0
        srE = 0
        re = 0
        srE = r(re)
RechenVonVorne:
        Rw = r(re + 2)
        Select Case r(re + 1).ToString
            Case "+"
                Rd = srE + Rw
            Case "-"
                Rd = srE - Rw
            Case "*"
                Rd = srE * Rw
            Case "/"
                Rd = srE / Rw
        End Select
        ErgebnisES = Rd.ToString
        ' While tokens remain after this operator and number, the result becomes the left operand
        ' and the next pair is applied.
        If r.Length > re + 3 Then
            srE = Rd
            re += 2
            GoTo RechenVonVorne
        End If
    End Sub
End Module
