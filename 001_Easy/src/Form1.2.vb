' Holds the main window's state and its sound recording, scanned-text appending, text-block
' marking and background-work handlers. Recording runs in a fixed order through the winmm MCI
' device alias "capture": AufnahmeStart opens it and records, AufnahmePauseWeiter pauses or
' resumes it, and AufnahmeEnde stops, saves, closes and converts it to MP3 with ffmpeg. The flags
' AufnahmeLäuft and PauseIstAktiv, together with the returnstring buffer and callback, are shared
' by all three recording methods. The many Private Const strings are German menu captions and
' messages, and the timers, list boxes, tree view and rich text boxes are the window's controls.
Imports System.IO
Imports IWshRuntimeLibrary
Imports System.Xml.XPath
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.ListBox
Imports Ionic.Zip
Imports System.ComponentModel
Imports System.IO.Compression
Imports OpenPop
Imports System.Drawing.Printing
Imports S22
Imports System.Media.SystemSounds
Imports System.Threading
Imports S22.Imap
Imports AxWMPLib


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Return buffer and callback handle passed to every capture call of mciSendString.
    ''' AufnahmeStart fills the buffer with 128 spaces so it matches the 128 given as its length.
    ''' </summary>
    Dim returnstring As String
    Dim callback As Integer

    Private Declare Ansi Function waveOutGetNumDevs Lib "winmm.dll" () As Long

    ''' <summary>
    ''' Sends a textual MCI command and returns the MCI error code, 0 on success. Any reply is
    ''' written into lpszReturnString, which must already hold at least cchReturnLength characters.
    ''' </summary>
    Private Declare Ansi Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpszCommand As String, ByVal lpszReturnString As String,
        ByVal cchReturnLength As Integer,
        ByVal hwndCallback As Integer) As Integer

    ''' <summary>
    ''' Writes the short form of lpszLongPath into lpszShortPath, a buffer the caller must presize
    ''' to cchBuffer characters.
    ''' </summary>
    Private Declare Ansi Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String,
        ByVal cchBuffer As Integer) As Integer

    Private Abbildzip As String = ""
    Private AktProgVar As String = ""
    Private Const Aktivierung As String = "EASYS aktivieren"
    Private Const AktivierungAnfordern As String = "Aktivierungsinformationen"
    Private Const AktivierungLöschen As String = "Aktivierung löschen"
    Private Const aoö As String = "Anwenderordner öffnen"
    Private Const BearbeiteBackupDateiC As String = "Bearbeite Backup-Dateiliste für Meine Cloud"
    Private Const BWG As String = "Blatt wird gedreht und neu gelesen"
    Private Const BWWG As String = "Blatt wird wieder gedreht und neu gelesen"
    Private B As String = ""
    Private Const CloudC As String = "Cloudanmeldung"
    Private BlockAnfang As Integer = 0
    Private BlockEnde As Integer = 0
    Private BNew As String = ""
    Private BriefkopfDatei = "Briefkopf.txt"
    Private Const DBN As String = "Datenbanken"
    Private Const DemoEnde As String = "Die Demoversion von EASYS ist abgelaufen!" & vbCrLf & "Aus Gründen der Betriebssicherheit sollte der PC neu gestartet werden." & vbCrLf & "Dann kann Easys erneut für 40 Minuten als Demoversion genutzt werden!"
    Private DateiVomServer As String = ""
    Private CmdStart As String = ""
    Private DaIstEinRunterladFehler As String = ""
    Private DateiTypenDatei As String = ""
    Private DemoMinuten As Integer = 0
    Private DemoVersion As String = " - 40 Minuten Demoversion"
    Private Const DMN As String = "K Dokumentmappen"
    Private DirJob As Boolean
    ''' <summary>
    ''' Indices run from 0 to 128000, so the array has 128001 slots.
    ''' </summary>
    Private dm(128000) As String
    Private Const DosC As String = "Dosbox - Eingabeaufforderung"
    Private DruckAbbruch As Boolean
    Private DT As Date = Nothing
    Private Durchlauf As Integer = 0
    Private Const DuNichtAngemeldet As String = "  Du bist nicht angemeldet!"
    Private Const edit As String = "Editor"
    Private Const ErwKette As String = ".bmp.jpeg.jpg.png.tif"
    Private Einlesen As String = ""
    Private Const EsInitDattime As String = "13.04.2017 06:56:36"
    Private EsInitDatei As String = ""
    Private EsUpdateDatei As String = ""
    Private Const ExImportFUndA As String = "FUndA DB importieren / Standardimport / Listendatei"
    Private Const Extras As String = "X Extras"
    Private FeldNummerStr As String = ""
    Private FileToDisplay0 As String = ""
    Private FUndAImportnachES As Boolean
    Private Const Fotokop As String = "Fotokopieren Einscannen (JPG)"
    Private Const gZ As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789-()äöüÄÖÜß"
    Private Const hdSsdC As String = "HD/SSD"
    Private Const hPPflege As String = "Homepage pflegen"
    Private Const hText As String = "Zum Aktivieren drücke den gezeigten " & vbCrLf & "Großbuchstaben oder die Kurztaste oder Enter" & vbCrLf & "Strg+Leerschritt = Kontextsensitive Hilfe"
    Private Const ImmerAnWindows As String = ".exe.pdf."
    Private Hüpf As Integer = 0
    Private iE As Long = 0
    Private iName As String = ""
    Private KommeVonOrdneransicht As Boolean
    Private KreislaufNotifyI As Integer = -1
    Private LBoxIndex As Integer = 0
    Private Lizenznehmer As String = ""
    Private Logdatei As String = ""
    Private LogMit As Boolean
    Private LstElement As String = ""
    Private Const ls As String = "Lese Seite"
    Private LwString As String = ""
    Private Const MailFenster As String = "Mails"
    Private Const MailFensterImap As String = "J Mails per Imap-Konten"
    Private Const Mailkonten As String = "Mailkonten einrichten und bearbeiten"
    Private NachPdfScannen As Boolean
    Private Const MakroerstellenEditierenC As String = "8 Makro erstellen und editieren"
    Private Const N8MakroC As String = "8 Makro erstellen"
    Private Const NDBC As String = "Datenbank anlegen"
    Private Const NDMC As String = "K Dokumentmappe anlegen"
    Private Const NEditC As String = "Editor-Datei anlegen"
    Private NKontos As New List(Of String)
    Private NeueUpdateExe As String = ""
    Private Const NMailC As String = "Mail schreiben"
    Private Const NNC As String = "Neu..."
    Private Const NNotizC As String = "Notiz mit Datum und Uhrzeit schreiben"
    Private Const NLEasys As String = "newsletter zu Easys.esd"
    Private newProc1 As Process
    Private newProc2 As Process
    Private Const NTbsC As String = "B Textbaustein erstellen"
    Private Const NTermC As String = "Termin eintragen"
    Private Const NQuickC As String = "Quickstartverknüpfung"
    Private Const Ocr As String = "OCR Ordner öffnen"
    Private OnlineStr As String = ""
    Private PackZurMelletecDateiMeineSignatur As String = ""
    Private Const PauC As String = "Prüfung auf Updates"
    Private PauI As Boolean
    Private Const PC As String = "Computer"
    Private PdfDateikette As String = ""
    Private Pfad As String = "c:\"
    Private pFont As Font
    Private ProcID1 As Integer = 0
    Private ProcID2 As Integer = 0
    Friend PrinterDialogNichtZeigen As Boolean
    Private ProgIDDatei As String = ""
    Private ProgIDDemo As String = ""
    Private Const Programmliste As String = " convert.exe ds.exe dwmail.exe esupdate.exe rsk.exe scan.exe tesseract.exe "
    Private PppTesseractDatei1 As String = ""
    Private PppTesseractDatei2 As String = ""
    Private PpTif As String = ""
    Private pV As Array
    Private Const QpdfC As String = "Q Scannen in durchsuchbares PDF-Dokument"
    Private Const RadioC As String = "Radio hören"
    Private RausHier As Boolean
    Private RemoteAktivierungNötig As Boolean
    Private RTB As New RichTextBox
    Private rtfDruck As New RichTextBox
    Private ScanJob As Boolean
    Private ScannerIniDatei As String = ""
    Private ScanOriginalOrdner As String = ""
    Private ScanResult As DialogResult = DialogResult.None
    Private ScanTxt As String = ""
    Private Const ScannenAbbrechen As String = "Abbrechen <ESCAPE>"
    Private Const Sar As String = "Scannen und Lesen"
    Private Const ScanErgebnisSpeichern As String = " speichern unter?   "
    Private SeitDatum As String = ""
    Private SonnenAufGangsZeit As String = ""
    Private SonnenUnterGangsZeit As String = ""
    Private SsdOderUSBNochAmPC As String = 22
    Private sTyp As String = ""
    Private sSize As Integer = 11
    Private StartEingabe0 As String = ""
    Private Startzeile As Integer = 0
    Private strTempImagePath As String = ""
    Private TagesIndex As Integer = 0
    ''' <summary>
    ''' Indices 0 to 32 give 33 slots.
    ''' </summary>
    Private TagesSounds(32) As String
    Private tSoundI As Integer = -1
    Private TtWert As Single = 0
    Private Const UT As String = "Ungenügende Texterkennung!"
    Private Const Üe As String = "Über EASYS und mehr"
    Private TvIndexOnlineI As Integer = -1
    Private Const VerarbCloudBefehlC As String = "Verarbeite EasysControl-Befehl"
    Private Const VerarbJaC As String = "Verarbeite EasysControl-Befehl  ControlModus=Strg+Umschalt+V"
    Private Const VerarbNaC As String = "Verarbeite EasysControl-Befehl  Du bist nicht angemeldet!"
    Private VieleSeiten As Boolean
    Private WievieleBlätter As Integer = 0
    Private Const KontaktPflegeC As String = "1 Kontakte"
    Private Const WillkommenC As String = "Herzlich willkommen bei Easys." & vbCrLf & vbCrLf &
    "Die nachfolgenden Antworten erleichtern Dir den Einstieg ins Programm." & vbCrLf &
    "Wenn Du hier den Text gelesen hast, drücke die Leertaste, um das Startmenü" & vbCrLf &
    "aufzurufen. " & vbCrLf & vbCrLf &
    "Drücke an beliebiger Stelle Strg+Umschalt+H, um das Hilfesystem aufzurufen." & vbCrLf &
    "Es ist ratsam, das Kapitel ""Wichtige Informationen für Neueinsteiger"" sorg-" & vbCrLf &
    "fältig zu lesen, um gezielt zum gewünschten Ergebnis zu kommen.    " & vbCrLf & vbCrLf &
    "Drücke an beliebiger Stelle Strg+zweimal Leertaste, um die Befehlsübersicht" & vbCrLf &
    "aufzurufen." & vbCrLf & vbCrLf &
    "Schaue bitte unter Extras in die Einstellungsverwaltung. Dort kannst Du" & vbCrLf &
    "individuelle Einstellungen vornehmen. Keine Angst, da kann nichts kaputt gehen." & vbCrLf & vbCrLf &
    "Wir wünschen Dir viel Erfolg mit Easys."
    Private XPos As Integer = -1
    Private XPosNew As Integer = -1
    Private Const XP As String = "*X000**X010*X015*X020*X025*X030*X035*X040*X045*X050*X055*X060*X065*X070*X075*X080*X085*X090*X095*X100*X105*X110*X115*X120*X125*X130*X135*X140*X145*X150*X155*X160*X165*X170*X175*X180*X185*X190*"
    Private YPos As Integer = -1
    Private YPosNew As Integer = -1
    Private YPosTotal As Integer = -1
    Private zZeile As String = ""
    Private Const ZDateiListe As String = "Zeige letzte Dateiliste"
    Private Const ÖDatei As String = "Öffne Datei im Schnellzugriff"
    Private WithEvents docToPrint As New System.Drawing.Printing.PrintDocument
    Private MyImage As System.Drawing.Bitmap

    Private components As System.ComponentModel.IContainer

    Friend WithEvents LstWahl As System.Windows.Forms.ListBox
    Friend WithEvents rtf As System.Windows.Forms.RichTextBox
    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents CmExtras As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CmBlock As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LstNeue As System.Windows.Forms.ListBox
    Friend WithEvents LblHilfe As System.Windows.Forms.Label
    Friend WithEvents TimerUpdate As System.Windows.Forms.Timer
    Friend WithEvents TimerZeitStartzurMinute As System.Windows.Forms.Timer
    Friend WithEvents TimerNotification As System.Windows.Forms.Timer
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Timerbeta As System.Windows.Forms.Timer
    Friend WithEvents TimerCloudWatch As System.Windows.Forms.Timer
    Friend WithEvents TimerDemo As System.Windows.Forms.Timer
    Friend WithEvents TimerMakro As System.Windows.Forms.Timer
    Friend WithEvents TimerProc As System.Windows.Forms.Timer
    Friend WithEvents TimerSayAbFokus As System.Windows.Forms.Timer
    Friend WithEvents Timertermin As System.Windows.Forms.Timer
    Friend WithEvents TimerWartenAufTif As System.Windows.Forms.Timer
    Friend WithEvents TimerWartenBeep As System.Windows.Forms.Timer
    Friend WithEvents TimerWiaDialogClose As System.Windows.Forms.Timer
    Friend WithEvents LblMoment As System.Windows.Forms.Label
    Friend WithEvents TimerSayAll As System.Windows.Forms.Timer
    Friend WithEvents TimerSay As System.Windows.Forms.Timer
    Friend WithEvents TxtStatus As System.Windows.Forms.TextBox
    Friend WithEvents LabelVorRichEditNötig As System.Windows.Forms.Label
    Friend WithEvents TimerNachVideoEnde As System.Windows.Forms.Timer
    Friend WithEvents TimerUSB As System.Windows.Forms.Timer
    Friend WithEvents BWNachPDF As System.ComponentModel.BackgroundWorker
    Friend WithEvents BgNachPDFLbl As System.Windows.Forms.Label

    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Appends the editor's current text to the file EingabeES as a further page, then returns the
    ''' editor to its read-only welcome state.
    ''' </summary>
    Private Sub Anhängen()

        Dim sw As String = rtf.Text
        ' The RichTextBox separates lines with LF alone, so each becomes CRLF before writing, e.g.
        ' "a" LF "b" is written as "a" CRLF "b".
        sw = sw.Replace(vbLf, vbNewLine)

        Dim FN As Integer = FreeFile()
            ' Append mode adds to the end of the file and never overwrites earlier pages.
            FileOpen(FN, EingabeES, OpenMode.Append)
            ' Print adds no line break of its own, so the separator carries newlines on both sides
            ' to keep each page's text on lines of its own.
            Print(FN, vbNewLine & "::: nächste Seite :::" & vbNewLine)
            Print(FN, sw)
            FileClose(FN)
            Durchlauf = 0
            ScanErfolg = False
            ' Only the file name, without its folder, is kept.
            StartEingabe0 = My.Computer.FileSystem.GetFileInfo(EingabeES).Name
            rtf.ReadOnly = True
            ' Read-only is set first so the restored welcome text and demo suffix cannot be
            ' edited.
            rtf.Text = WillkommenText & DemoVersion
        rtf.Visible = True
        TxtStatus.Visible = True
            tv.Visible = True
            rtf.Focus()
            Xk()
        End Sub


    ''' <summary>
    ''' Ends a recording begun by AufnahmeStart and leaves an MP3 beside the other sounds in
    ''' PpSounds.
    ''' </summary>
    Public Sub AufnahmeEnde()

        If AufnahmeLäuft = True Then
            SoundDateiES = ""
            Dim i As Integer = 1000
            ' Finds the first number from 1000 upward without an existing .mp3. For example, if
            ' n1000.mp3 and n1001.mp3 exist but n1002.mp3 does not, the recording goes to PpSounds
            ' + "n1002.wav", and any WAV left under that name is deleted first.
            Do
                ' Str puts a leading space before a positive number, which Trim removes, so the
                ' name reads n1002 and not n 1002.
                SoundDateiES = PpSounds + "n" + Str(i).Trim + ".mp3"
                If System.IO.File.Exists(SoundDateiES) = False Then
                    SoundDateiES = SoundDateiES.Replace(".mp3", ".wav")
                    If System.IO.File.Exists(SoundDateiES) Then
                        Kill(SoundDateiES)
                    End If
                    Exit Do
                End If
                i += 1
            Loop Until i > 9999
            ' Stop ends recording, save writes the captured audio to SoundDateiES, and Close frees
            ' the alias so a later AufnahmeStart can open "capture" again.
            mciSendString("Stop capture", returnstring, 128, callback)

            mciSendString("save capture " + SoundDateiES, returnstring, 128, callback)


            mciSendString("Close capture", returnstring, 128, callback)
            Application.DoEvents()
            ' The capture device is closed, so the recording has ended whichever exit below is taken.
            AufnahmeLäuft = False
            PauseIstAktiv = False

            ' Without a saved file there is nothing to amplify or convert.
            If System.IO.File.Exists(SoundDateiES) = False Then
                Prompt = "Die Aufnahme ist nicht gelungen. Bitte wiederholen!"
                mld.ShowDialog()
                Exit Sub
            End If

            Maxvol(SoundDateiES)

            ' SoundDateiES muss eine WAV sein, damit später die Media-Wiedergabe möglich ist
            ' Deshalb jetzt die WAV in MP3 wandeln und SoundDateiES wieder löschen

            Dim Pfad7z As String = Ppp + "m4anachmp3\bin\ffmpeg.exe"
            ' In this case the saved WAV stays on disk and no MP3 is made.
            If System.IO.File.Exists(Pfad7z) = False Then
                Prompt = "Das externe Programm ""FFMpeg.exe"" fehlt." + vbNewLine +
                    "Bitte entpacke das im Programmordner enthaltene ZIP-Archiv und kopiere" + vbNewLine +
                    "den entstandenen Ordner ""m4aNachMP3"" in den Programmordner von Easys!"
                mld.ShowDialog()
                Exit Sub
            End If
            Dim Ok As Long = 0
            ' The working folder is moved to ffmpeg's folder so the relative names tmp.wav and
            ' tmp.mp3 used below refer to files there.
            ChDir(Ppp + "m4anachmp3\bin\")
            ' Delete any old tmp.mp3 first. Otherwise the check below would pass on a stale file,
            ' and ffmpeg, run without -y, would stop hidden at its overwrite prompt until the 30 s
            ' timeout.
            If System.IO.File.Exists("tmp.mp3") Then Kill("tmp.mp3")
            FileCopy(SoundDateiES, "tmp.wav")

            ' With Wait True and a 30000 ms timeout, Shell returns 0 when ffmpeg finished in time
            ' and its process ID otherwise.
            Ok = Shell("""ffmpeg.exe""  -i tmp.wav tmp.mp3", AppWinStyle.Hide, True, 30000)
            ' The extension is swapped, e.g. ...\n1000.wav becomes ...\n1000.mp3.
            Dim NeueSoundDatei As String = SoundDateiES.Replace(".wav", ".mp3")
            ' Shell has already waited for ffmpeg. If it timed out or tmp.mp3 is still missing,
            ' the conversion failed and the recording ends here.
            If Ok <> 0 OrElse System.IO.File.Exists("tmp.mp3") = False Then
                ' The saved WAV also stays in place on this path.
                Prompt = "Die Umwandlung in MP3 ist nicht gelungen. Bitte wiederholen!"
                mld.ShowDialog()
                Exit Sub
            End If
            ' Once the MP3 sits under the numbered name, the WAV is deleted, so only the MP3
            ' remains in PpSounds.
            FileCopy("tmp.mp3", NeueSoundDatei)
            Kill(SoundDateiES)
            Snd("runter.wav")
        Else
            Prompt = "Aktuell läuft keine Aufnahme!"
            mld.ShowDialog()
        End If
        ' Also reached when no recording was running, so a stale pause flag is cleared as well.
        AufnahmeLäuft = False
        PauseIstAktiv = False
    End Sub
    ''' <summary>
    ''' Toggles the open capture between paused and recording, using PauseIstAktiv to decide which.
    ''' It is also reached from AufnahmeStart when that method is called while a recording is
    ''' running.
    ''' </summary>
    Public Sub AufnahmePauseWeiter()


        If PauseIstAktiv = False Then
            PauseIstAktiv = True
            mciSendString("Pause capture", returnstring, 128, callback)
            Snd(Ppp + "pause.wav")
        Else
            Xk()
            ' Recording resumes only 200 ms after Xk returns.
            Thread.Sleep(200)
            mciSendString("Resume capture", returnstring, 128, callback)
            PauseIstAktiv = False
        End If
    End Sub
    ''' <summary>
    ''' Starts a new recording under the alias "capture". A second call while recording is running
    ''' pauses or resumes instead of opening again.
    ''' </summary>
    Public Sub AufnahmeStart()
        If AufnahmeLäuft = False Then
            AufnahmeLäuft = True
            Snd("hoch.wav")
            ' The capture device is opened 400 ms after the start sound is requested.
            Thread.Sleep(400)

            ' Presized to 128 characters to match the buffer length passed to mciSendString.
            returnstring = New String(" "c, 128)
            mciSendString("Open New Type waveaudio Alias capture", returnstring, 128, callback)
            Dim Bitrate As Integer = 16
            Dim Format As Integer = 0
            Dim Rückgabe As String = Space(128)
            Dim Samplerate As Long = 44100
            Dim Ok As Long
            mciSendString("open new type waveaudio alias capture", Rückgabe, 128, Ok)
            ' 16 bits, 22050 samples per second and 2 channels give 22050 × 2 × 2 = 88200 bytes
            ' per second and a block alignment of 2 × 2 = 4 bytes.
            mciSendString("set capture time format milliseconds bitspersample 16 samplespersec 22050 channels 2 bytespersec 88200 alignment 4", Rückgabe, 128, Ok)
            mciSendString("record capture", returnstring, 128, callback)
        Else
            AufnahmePauseWeiter()
        End If

    End Sub

    ''' <summary>
    ''' Selects the text between the stored block start and the current cursor, whichever comes
    ''' first, and offers the block menu for it.
    ''' </summary>
    Private Sub BlockEndeMarkieren()
        BlockEnde = rtf.SelectionStart
        ' Swapping keeps the length positive. With BlockAnfang 50 and the cursor at 20, the block
        ' becomes 20 to 50, so 30 characters are selected.
        If BlockAnfang > BlockEnde Then
            Dim f As Integer = BlockAnfang
            BlockAnfang = BlockEnde
            BlockEnde = f
        End If
        rtf.SelectionStart = BlockAnfang
        rtf.SelectionLength = BlockEnde - BlockAnfang
        ' The selected text is kept in BlockInhalt before the menu opens, so menu actions can work
        ' on it.
        BlockInhalt = rtf.SelectedText
        CmBlock.Show()
    End Sub


    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Fix truncates toward zero before conversion, so an argument of 3.7 gives 3 repetitions.
        Dim Repetitions As Integer = CInt(Fix(e.Argument))
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        ' A nonzero result from TimeConsumingOperation marks the work as cancelled.
        e.Cancel = (TimeConsumingOperation(worker, Repetitions) <> 0)
        If worker.WorkerSupportsCancellation Then
            Repetitions = 0
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Runs once the background work ends. It stops the waiting beep and, for a scan job, continues
    ''' with Lesen.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        TimerWartenBeep.Enabled = False
        Xk()
        If ScanJob = True Then Lesen()
    End Sub

End Class
