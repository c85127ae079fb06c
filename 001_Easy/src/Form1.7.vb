' Handles MP3 playback through the Windows MCI command interface and the program's startup file
' layout. MP3_Play opens a file under an MCI alias and starts it; the pause and stop wrappers act
' on that alias, and mp3Play and mp3Stop both use the fixed alias "MyAlias". OrdnerAnlegen derives
' the base folder Pp, creates the folders under Pp\Anwenderdaten and Pp\Programmdaten if they are
' missing, and stores each path, ending in a backslash, in a shared field. PrüfObAlleDateienDaSind
' then checks the Programmdaten folder through Ppp, a field that only OrdnerAnlegen sets in this
' file.
Imports S22.Imap
Imports CommonMark
Imports System.IO
Imports System.Drawing.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when both the MCI open and the play command succeed; if the short-path
    ''' lookup or the open fails, the function ends without assigning and returns False. MusikLäuft
    ''' is set only on success.
    ''' </summary>
    Function MP3_Play(ByVal sFile As String, ByVal sAlias As String) As Boolean
        '25.01.2018 Musik
        ' http://www.activevb.de/rubriken/apiliste/funktionen/funktion_1018.html
        Dim l As Long
        Dim sShortPath As String = ""
        ' Fills a 255-character buffer for GetShortPathName to write into; its length is passed as
        ' the buffer size.
        sShortPath = Space(255)
        Dim S As String
        ' GetShortPathName returns the length of the short path, or 0 on failure, in which case
        ' nothing is opened. The short form keeps spaces out of the path, since the MCI command
        ' below is separated by spaces.
        l = GetShortPathName(sFile, sShortPath, Len(sShortPath))
        If l <> 0 Then
            ' The API writes a string ending in Chr(0), so only the characters before the first
            ' Chr(0) are kept. For example, a 20-character short path has Chr(0) at position 21,
            ' and Left keeps 20 characters.
            sFile = Microsoft.VisualBasic.Left(sShortPath, InStr(sShortPath, Chr(0)) - 1)
            S = "open " & sFile & " type MPEGVideo alias " & sAlias
            ' mciSendString returns 0 on success; no return buffer is requested, so the buffer
            ' length is 0.
            l = mciSendString(S, CStr(0), 0, 0)
            If l = 0 Then
                ' "from 0" always starts playback at the beginning of the file.
                S = "play " & sAlias & " from 0"
                If mciSendString(S, CStr(0), 0, 0) = 0 Then
                    MP3_Play = True
                    MusikLäuft = True
                Else
                    MP3_Play = False
                    ' Closes the alias after a failed play so that a later open under the same
                    ' alias is not blocked.
                    mciSendString("close " & sAlias, CStr(0), 0, 0)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Plays the file named in TxtName under "MyAlias" and records that name in TxtName0.
    ''' </summary>
    Sub mp3Play(ByVal Mp3Datei As String)
        MP3_Play(TxtName, "MyAlias")
        TxtName0 = TxtName
    End Sub

    ''' <summary>
    ''' The argument goes into the MCI command as an alias, so callers must pass an alias such as
    ''' "MyAlias", not a file path.
    ''' </summary>
    Private Sub Mp3Pause(ByVal Mp3Datei As String)
        Dim S As String
        S = "pause " & Mp3Datei
        mciSendString(S, CStr(0), 0, 0)
    End Sub

    ''' <summary>
    ''' Uses the same fixed alias as mp3Play, so it stops whatever mp3Play started.
    ''' </summary>
    Public Sub mp3Stop(Mp3Datei As String)
        MP3_Stop("MyAlias")
    End Sub

    Private Sub OrdnerAnlegen()
        ' Runs started from these three build output folders are redirected to a fixed data path,
        ' which the next step shortens to its parent.
        If Pp.ToLower = "c:\vs19\easy\bin\x64\debug" Or
           Pp.ToLower = "c:\vs19\easy\bin\debug" Or
           Pp.ToLower = "c:\vs19\easy\bin\x86\debug" Then
            Pp = "c:\es\programmdaten"
        End If
        ' For example, "c:\es\programmdaten" becomes "c:\es" and then "c:\es\" below.
        Pp = Pp.Remove(Pp.LastIndexOfAny("\/"))    'Letzten Ordnerteil abschneiden, falls Aufruf aus VB+Ordner z. B c:\vs19\easy\bin\debug
        ' Every path field built below relies on Pp ending in a backslash.
        If Not Pp.EndsWith("\") Then
            Pp &= "\"
        End If
        ' Each folder follows the same pattern: it is created only if missing, then the field gets
        ' a trailing backslash so that later code can append file names directly.
        PpA = Pp & "Anwenderdaten"
        If Not IO.Directory.Exists(PpA) Then
            System.IO.Directory.CreateDirectory(PpA)
        End If
        PpA = PpA & "\"
        PpAAnlagen = PpA & "AnlagenAusMails"
        If Not IO.Directory.Exists(PpAAnlagen) Then
            System.IO.Directory.CreateDirectory(PpAAnlagen)
        End If
        PpAAnlagen = PpAAnlagen & "\"
        PpAAnlagenFürSerienmails = PpA & "AnlagenFürSerienmails"
        If Not IO.Directory.Exists(PpAAnlagenFürSerienmails) Then
            System.IO.Directory.CreateDirectory(PpAAnlagenFürSerienmails)
        End If
        PpAAnlagenFürSerienmails = PpAAnlagenFürSerienmails & "\"

        PpDaten = PpA & DBN
        If Not IO.Directory.Exists(PpDaten) Then
            System.IO.Directory.CreateDirectory(PpDaten)
        End If
        PpDaten = PpDaten & "\"

        PpDokumente = PpA & "Dokumentmappen"
        If Not IO.Directory.Exists(PpDokumente) Then
            System.IO.Directory.CreateDirectory(PpDokumente)
        End If
        PpDokumente = PpDokumente & "\"

        ppDownloads = PpA & "Downloads"
        If Not IO.Directory.Exists(ppDownloads) Then
            System.IO.Directory.CreateDirectory(ppDownloads)
        End If
        ppDownloads = ppDownloads & "\"

        PPEntzippt = PpA & "EntzippteArchive"
        If Not IO.Directory.Exists(PPEntzippt) Then
            System.IO.Directory.CreateDirectory(PPEntzippt)
        End If
        PPEntzippt = PPEntzippt & "\"

        PpGezippt = PpA & "GezippteArchive"
        If Not IO.Directory.Exists(PpGezippt) Then
            System.IO.Directory.CreateDirectory(PpGezippt)
        End If
        PpGezippt = PpGezippt & "\"

        PpGrafiken = PpA & "Grafiken"
        If Not IO.Directory.Exists(PpGrafiken) Then
            System.IO.Directory.CreateDirectory(PpGrafiken)
        End If
        PpGrafiken = PpGrafiken & "\"

        PpI = PpA & "Internetseiten"
        If Not IO.Directory.Exists(PpI) Then
            System.IO.Directory.CreateDirectory(PpI)
        End If
        PpI = PpI & "\"

        ' Unlike the neighbouring folders, PpM gets no existence check and no trailing backslash
        ' in this method.
        PpM = PpA & MailFenster
        erstellezugehörigeMailOrdner()

        PpOCR = PpA & "Ocr"
        If Not IO.Directory.Exists(PpOCR) Then
            System.IO.Directory.CreateDirectory(PpOCR)
        End If
        PpOCR = PpOCR & "\"

        ' Ppp sits beside Anwenderdaten under Pp. For example, Pp "c:\es\" gives
        ' "c:\es\Programmdaten\", the folder the file check searches.
        Ppp = Pp & "Programmdaten"
        If Not IO.Directory.Exists(Ppp) Then
            System.IO.Directory.CreateDirectory(Ppp)
        End If
        Ppp = Ppp & "\"

        PppAJPGDir = PpA & "jpg"
        If Not IO.Directory.Exists(PppAJPGDir) Then
            System.IO.Directory.CreateDirectory(PppAJPGDir)
        End If
        PppAJPGDir = PppAJPGDir & "\"

        ' Only a path is stored; no file is created here.
        PdfDatei = Ppp & "scan.pdf"

        PppAPDfDir = PpA & "Pdf"
        If Not IO.Directory.Exists(PppAPDfDir) Then
            System.IO.Directory.CreateDirectory(PppAPDfDir)
        End If
        PppAPDfDir = PppAPDfDir & "\"

        pppBrenner = Ppp & "brenner"
        If Not IO.Directory.Exists(pppBrenner) Then
            System.IO.Directory.CreateDirectory(pppBrenner)
        End If
        pppBrenner = pppBrenner & "\"

        PppFotokopierTool = Ppp & "iview438g"
        ' A missing iview438g folder is not created but reported through the mld dialog.
        ' Application.Exit returns to this method, so the remaining folder setup below still runs.
        If Not IO.Directory.Exists(PppFotokopierTool) Then
            Prompt = "Es fehlt das komplette Fotokopiermodul." & vbCrLf &
                      "Starte im Programmordner das Programm: " & Chr(34) & "EasysFotokopiermodul.exe" & Chr(34) & " und" & vbCrLf &
                      "gib als Ziel für das Entpacken den Programmordner: " & vbCrLf &
                      Ppp & " an." & vbCrLf &
                      "Der Easys Programmstart ist daher nicht möglich!"
            mld.ShowDialog()
            Application.Exit()
        End If


        PppPapierkorb = PpA & "Papierkorb"
        If Not IO.Directory.Exists(PppPapierkorb) Then
            System.IO.Directory.CreateDirectory(PppPapierkorb)
        End If
        PppPapierkorb = PppPapierkorb & "\"

        pppSecurity = Ppp & "security"
        If Not IO.Directory.Exists(pppSecurity) Then
            System.IO.Directory.CreateDirectory(pppSecurity)
        End If
        pppSecurity = pppSecurity & "\"

        PppTessdata = Ppp & "tessdata"
        If Not IO.Directory.Exists(PppTessdata) Then
            System.IO.Directory.CreateDirectory(PppTessdata)
        End If
        PppTessdata = PppTessdata & "\"

        PppTmp = Ppp & "tmp"
        If Not IO.Directory.Exists(PppTmp) Then
            System.IO.Directory.CreateDirectory(PppTmp)
        End If
        PppTmp = PppTmp & "\"

        PPPvogelVerz = Ppp & "vögel"
        If Not IO.Directory.Exists(PPPvogelVerz) Then
            System.IO.Directory.CreateDirectory(PPPvogelVerz)
        End If
        PPPvogelVerz = PPPvogelVerz & "\"

        PpSounds = PpA & "Sounds"
        If Not IO.Directory.Exists(PpSounds) Then
            System.IO.Directory.CreateDirectory(PpSounds)
        End If
        PpSounds = PpSounds & "\"

        ppEditor = PpA & edit
        If Not IO.Directory.Exists(ppEditor) Then
            System.IO.Directory.CreateDirectory(ppEditor)
        End If
        ppEditor = ppEditor & "\"

        EsUpdateDatei = "esupdate.txt"
        HilfeChm = Ppp & "HelpEasys.chm"
        ilmDatei = Ppp & "easysolution.ilm"

        ' Any existing easysolution.ilm is deleted each time this method runs.
        If IO.File.Exists(ilmDatei) Then
            FileSystem.Kill(ilmDatei)
        End If

        ' These are plain path assignments; no existence check is made.
        iROrdner = Ppp & "sender\argentinien"
        TwainDatei = Ppp & "Twain.ini"
        iConName = Ppp & "litening.ico"
        ScanTxt = Ppp & "scan.txt"
    End Sub


    Private Sub PrüfObAlleDateienDaSind() 'Danach Prüfen ob Programm (manuell,config.ini <> CD und es sich um die Vollversion handelt)

        Dim Tst As String = ""
        ' Exactly 24 *.nsw files must be present in Ppp; more or fewer both stop the start. Exit
        ' Sub skips the file checks that follow.
        If System.IO.Directory.GetFiles(Ppp, "*.nsw").Count <> 24 Then
            MessageBox.Show("Eines der 24 Wörterbücher bzw. Lexika fehlt!" & vbLf &
                            "Der Programmstart ist nicht möglich!", "Information",
            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Exit Sub
        End If

        ' Changes the working directory so that the bare file names below resolve inside Ppp; a
        ' few checks also prefix Ppp explicitly.
        ChDir(Ppp)
        ' Each failed check overwrites Tst, so only the last missing file in this order is
        ' reported. For example, if both bks.exe and plz.txt are missing, Tst ends as "plz.txt".
        If Not IO.File.Exists("befehlsliste.txt") Then Tst = "befehlsliste.txt"
        If Not IO.File.Exists(BrennerProg) Then Tst = "cdbxpcmd.exe"
        If Not IO.File.Exists("bks.exe") Then Tst = "bks.exe"
        If Not IO.File.Exists("bks2txt.exe") Then Tst = "bks2txt.exe"
        If Not IO.File.Exists("convert.exe") Then Tst = "convert.exe"
        If Not IO.File.Exists("ds.exe") Then Tst = "ds.exe"
        If Not IO.File.Exists(DSBDatei) Then Tst = DSBDatei
        If Not IO.File.Exists(EsInitDatei) Then Tst = "zum Programmstart"
        If Not IO.File.Exists("esupdate.exe") Then Tst = "Esupdate.exe"
        If Not IO.File.Exists("eztw32.dll") Then Tst = "Eztw32.dll"
        If Not IO.File.Exists(FaqDatei) Then Tst = FaqDatei
        If Not IO.File.Exists(Handbuch) Then Tst = Handbuch
        If Not IO.File.Exists("kontakte.daten") Then Tst = "kontakte.daten"
        If Not IO.File.Exists(KurzHilfeDatei) Then Tst = KurzHilfeDatei
        If Not IO.File.Exists(MakoDatei) Then Tst = "Makrobefehle.txt"
        If Not IO.File.Exists(Ppp & "mcdir.ori") Then Tst = "mcdir.ori"
        If Not IO.File.Exists("mscomct2.ocx") Then Tst = "mscomct2.ocx"
        If Not IO.File.Exists("mscomctl.ocx") Then Tst = "mscomctl.ocx"
        If Not IO.File.Exists(Ppp & "nt.txt") Then Tst = "nt.txt"
        If Not IO.File.Exists("plz.txt") Then Tst = "plz.txt"
        If Not IO.File.Exists("rsk.exe") Then Tst = "rsk.exe"
        If Not IO.File.Exists("scan.exe") Then Tst = "Scan.exe"
        If Not IO.File.Exists(SpruchDatei) Then Tst = "sdt.exe"
        If Not IO.File.Exists("tesseract.exe") Then Tst = "Tesseract.exe"
        If Tst <> "" Then
            Prompt = "Es fehlt die Programmdatei " & Tst & vbLf &
                     "Der Programmstart ist nicht möglich!"
            ' The warning sound plays only when WarnTonI is 1; the message in Prompt is shown
            ' through the mld dialog in either case.
            If WarnTonI = 1 Then
                Snd("janein.wav")
            End If
            mld.ShowDialog()
            Application.Exit()
        End If
    End Sub

End Class
