Imports AxWMPLib
Imports System.Linq
Imports Easy.Form1
Imports CommonMark
Imports System.Text
Imports System.Security.AccessControl
Imports System.Diagnostics.Eventing.Reader
Imports Microsoft.VisualBasic.FileIO
Imports System.Web
Imports Yeti.WMFSdk
Imports System.ComponentModel
Imports Yeti.MMedia.Mp3
Imports System.Drawing.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs before the window is first shown, so every path, flag and menu entry that Form1_Shown
    ''' reads must be set here.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The operating system is judged only by the prefix of OSFullName; any name starting with
        ' neither prefix gets the warning, and start-up continues either way.
        If My.Computer.Info.OSFullName.ToString.StartsWith("Microsoft Windows 10") = False Then
            If My.Computer.Info.OSFullName.ToString.StartsWith("Microsoft Windows 11") = False Then
                Prompt = "Easys läuft ab Version 8.2.2 nur noch unter Windows ab Version 10 sicher!" & vbCrLf & "Auf diesem PC läuft " & My.Computer.Info.OSFullName.ToString & vbCrLf
                Prompt &= "Für dieses Betriebssystem wird kein Support mehr geleistet!"
                MessageBox.Show(Prompt, "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If

        OrdnerAnlegen()
        Logdatei = Application.StartupPath & "\logdatei.txt"
        ' The raw command line is kept in CmdStart and only processed later in Form1_Shown, after
        ' the tree nodes it may refer to exist.
        CmdStart = Command()
        My.Computer.FileSystem.WriteAllText(Logdatei, "Easys wird gestartet." & vbCrLf, True)

        Dim ProgIdString As String = ""
        Dim GestarteteZeit As String = ""
        ' Takes the integer day part of the current OLE Automation date, e.g. 45000.75 becomes
        ' 45000. Form1_Shown compares it with the value stored in pau.sys.
        TagesIndex = Fix(DateTime.Now.ToOADate.ToString)
        LstWahl.Items.Add(" Datei existiert schon!Aktuelle Seite anhängen?")
        LstWahl.Items.Add("Existierende Datei überschreiben?")
        LstWahl.Items.Add("Speichern abbrechen?")
        ' Preselects the first choice ("append current page").
        LstWahl.SelectedIndex = 0
        'Ordner anlegen===================================================================================
        My.Computer.FileSystem.WriteAllText(Logdatei, "Ordner wurden angelegt" & vbCrLf, True)

        ' These paths are built by plain concatenation, so Ppp is expected to end with a
        ' backslash.
        BrennerProg = Ppp & "cdbxpcmd.exe"
        MakoDatei = Ppp & "Makrobefehle.txt"
        SpruchDatei = Ppp & "sdt.exe"
        EsInitDatei = Ppp & "es.init"
        FaqDatei = Ppp & "faqs.md.html"
        Handbuch = Ppp & "easys handbuch.md.html"

        Call PrüfObAlleDateienDaSind()
        My.Computer.FileSystem.WriteAllText(Logdatei, "Prüfung ob alle Dateien da sind abgeschlossen" & vbCrLf, True)

        Dim WrLeer As Integer
        WrLeer = FreeFile()
        ' Output mode creates leer.txt or truncates an existing one, so the file is left with no
        ' text on every start.
        FileOpen(WrLeer, Ppp & "leer.txt", OpenMode.Output)
        Print(WrLeer, "")
        FileClose(WrLeer)
        PpVerschiedenes = PpA & "Verschiedenes"
        If Not System.IO.Directory.Exists(PpVerschiedenes) Then System.IO.Directory.CreateDirectory(PpVerschiedenes)
        ' The trailing backslash is added only after the directory check, so later paths can be
        ' appended directly.
        PpVerschiedenes &= "\"

        LadeVoreinstellungen()
        If FtpBenutzerVariable <> "" And FtpDomänenVariable <> "" Then FtpZugang = "ftp://" & FtpBenutzerVariable & "@" & FtpDomänenVariable.Substring(6)
        My.Computer.FileSystem.WriteAllText(Logdatei, "Voreinstellung wurden geladen" & vbCrLf, True)

        ' ___Makroverzeichnis wird erstellt. _______________________________________________________________________________________________================________________
        ppVMakros = PpVerschiedenes & "Makros"
        If Not System.IO.Directory.Exists(ppVMakros) Then System.IO.Directory.CreateDirectory(ppVMakros)
        ppVMakros &= "\"


        PpMKonten = PpVerschiedenes & "Mailkonten"
        If Not System.IO.Directory.Exists(PpMKonten) Then System.IO.Directory.CreateDirectory(PpMKonten)
        PpMKonten &= "\"
        AltDatei = Ppp & "altDateien.txt"
        AutoTextDatei = PpVerschiedenes & "Autokorrekturtextwortanfänge.txt"
        BackupDateiFürCloud = PpVerschiedenes & "backupdateifürcloud.txt"
        ' Creates an empty backup list only if none exists, so existing entries are never
        ' overwritten.
        If Not System.IO.File.Exists(BackupDateiFürCloud) Then My.Computer.FileSystem.WriteAllText(BackupDateiFürCloud, "", False)
        DateiTypenDatei = PpVerschiedenes & "Dateitypen.txt"
        ' DSBDatei must hold a bare file name at this point, because the folder is prepended to
        ' its current value.
        DSBDatei = Ppp & DSBDatei
        ' Reads the short-help text as UTF-7; a missing file raises an exception here and stops
        ' the Load handler.
        KurzHilfeString = System.IO.File.ReadAllText(Ppp & KurzHilfeDatei, Encoding.UTF7)

        KontaktDB = PpDaten & "kontakte.daten"

        MemoDatei = PpVerschiedenes & "memo.memos"
        ' The old memo.txt is renamed only when memo.memos does not yet exist, so an existing
        ' memos file is never replaced.
        If Not System.IO.File.Exists(MemoDatei) Then
            If System.IO.File.Exists(PpVerschiedenes & "memo.txt") Then Rename(PpVerschiedenes & "memo.txt", PpVerschiedenes & "memo.memos")
        End If

        NeueWorteDatei = PpVerschiedenes & "NeueWorte.txt"
        NotizenDatei = PpVerschiedenes & "notizen.txt"
        NotizenBakDatei = PpVerschiedenes & "notizenbak.txt"
        ProgIDDatei = Ppp & "progid.id"
        ProgIDDemo = Ppp & "scanid.id"
        PpGsOrdner = Ppp & "gs\bin"
        PppTesseractDatei1 = Ppp & "tesseract\tesseract.exe"
        PppTesseractDatei2 = Ppp & "tesseract\tesseract\tesseract.exe"
        ' If both tesseract locations exist, the second check runs later and wins.
        If IO.File.Exists(PppTesseractDatei1) Then PppTesseractDatei = PppTesseractDatei1
        If IO.File.Exists(PppTesseractDatei2) Then PppTesseractDatei = PppTesseractDatei2

        ' With no tesseract found, a fallback path in the program folder is set and the message
        ' text is placed in Prompt before mld is shown.
        If PppTesseractDatei = "" Then
            PppTesseractDatei = Ppp & "tesseract.exe"
            Prompt = "Die seit Version 25.2.1 verfügbare neue OCR Software ist noch nicht installiert." & vbCrLf
            Prompt &= "Im Programmordner von Easys findest Du das Zip-Archiv ""tesseract.zip""." & vbCrLf
            Prompt &= "Entpacke es im programmordner ""..\programmdaten\tesseract\""!" & vbCrLf
            Prompt &= "Deshalb wird weiterhin die alte Scannersoftware verwendet!"
            mld.ShowDialog()
        End If

        ' Like DSBDatei, QSD is turned from a file name into a full path by prefixing Ppp.
        QSD = Ppp & QSD
        RegelDatei = PpVerschiedenes & "Regeln.regeln"
        terminDatei = PpVerschiedenes & "termine"
        terminDateiBak = PpVerschiedenes & "terminebak"
        ThesaurusDatei = PpVerschiedenes & "thesaurus.txt"
        tMarkenDatei = PpVerschiedenes & "tMarken.txt"
        Prozesse_Liste()
        If System.IO.File.Exists(AltDatei) Then AltStringES = System.IO.File.ReadAllText(AltDatei)
        ' When ProgStarts is 1, the counter file is reset to "0 " before it is read, so the count
        ' restarts at 1.
        If ProgStarts = 1 Then System.IO.File.WriteAllText(ProgIDDatei, "0 ")
        ' The first start stores the seconds since midnight in scanid.id; later starts only read
        ' that stored value.
        If Not System.IO.File.Exists(ProgIDDemo) Then System.IO.File.WriteAllText(ProgIDDemo, DateAndTime.Timer.ToString)
        GestarteteZeit = System.IO.File.ReadAllText(ProgIDDemo)
        My.Computer.FileSystem.WriteAllText(Logdatei, "Startzeit wurde gespeichert" & vbCrLf, True)
        Dim ProgIDString2 As String = System.IO.File.ReadAllText(ProgIDDatei)
        ProgIdString = System.IO.File.GetLastWriteTime(ProgIDDatei).ToShortDateString
        ' Only the last entry of the counter file is read: for "0 1 2 " it is "2"
        ' and ProgId becomes 3. The new value and a space are then appended, so the file grows by
        ' one entry on every start and the title bar shows this count.
        ProgId = Val(ProgIDString2.Trim.Split(" "c).Last) + 1
        System.IO.File.WriteAllText(ProgIDDatei, ProgIDString2 & ProgId.ToString & " ")
        ' The NLEasys file is moved from the program folder into the documents folder, deleting
        ' any older copy first, because File.Move fails when the target exists.
        If System.IO.File.Exists(Ppp & NLEasys) Then
            If System.IO.File.Exists(PpDokumente & NLEasys) Then Kill(PpDokumente & NLEasys)
            IO.File.Move(Ppp & NLEasys, PpDokumente & NLEasys)
        End If
        Dim KontaktDatei = "kontakte.daten"
        ' A missing user contacts file is created by copying the one shipped in the program
        ' folder, and a copy of it is placed in the security folder if none is there.
        If Not System.IO.File.Exists(KontaktDB) Then IO.File.Copy(Ppp & KontaktDatei, KontaktDB)
        If Not System.IO.File.Exists(pppSecurity & KontaktDatei) Then IO.File.Copy(KontaktDB, pppSecurity & KontaktDatei)
        If Not System.IO.File.Exists(terminDatei) Then System.IO.File.WriteAllText(terminDatei, "")

        ' A thesaurus shipped in the program folder replaces the user's copy only when that copy
        ' is smaller than a fixed size; otherwise the shipped file is deleted. In every branch the
        ' program-folder copy is gone afterwards.
        If System.IO.File.Exists(Ppp & "thesaurus.txt") Then
            If System.IO.File.Exists(ThesaurusDatei) Then
                If FileLen(ThesaurusDatei) < 2721787 Then
                    Kill(ThesaurusDatei)
                    IO.File.Move(Ppp & "thesaurus.txt", ThesaurusDatei)
                Else
                    Kill(Ppp & "thesaurus.txt")
                End If
            Else
                IO.File.Move(Ppp & "thesaurus.txt", ThesaurusDatei)
            End If
        End If
        My.Computer.FileSystem.WriteAllText(Logdatei, "Thesaurus erledigt" & vbCrLf, True)
        ' The window title shows the start count computed above.
        Text = "Startmenü  Easys " & ProgId.ToString()
        LadeAutoText()
        ' Easys.prv holds tab-separated values: field 0 is the folder and field 1 the last visited
        ' file. Any read error, or a file with fewer than two fields, is swallowed and both values
        ' keep what they had.
        If IO.File.Exists(Ppp & "Easys.prv") Then
            Try
                AktProgVar = IO.File.ReadAllText(Ppp & "Easys.prv")
                pV = AktProgVar.Split(Chr(9))
                OrdnerES = pV(0)
                ZuletztBesuchteDatei = pV(1)
            Catch

            End Try
        End If
        Abbild = Ppp & "Abbild.txt"
        Abbildzip = Ppp & "abbild.zip"
        AmiTagesDatum = Format(Date.Now, "yyyy.MM.dd")
        PpTif = Ppp & "scan.tif"
        rtf.ReadOnly = True
        Dim vL As Array
        My.Computer.FileSystem.WriteAllText(Logdatei, "Aktivierung wird geprüft" & vbCrLf, True)

        ' Reads the activation file as bytes; it must hold at least 101 bytes, or the indexing
        ' below throws.
        vL = System.IO.File.ReadAllBytes(EsInitDatei)
        ' If either of the two bytes at positions 99 and 100 differs from its fixed value, the
        ' demo timer runs and easys.icoo is deleted. When both match, DemoVersion is cleared,
        ' which switches off every demo-only branch below and in Form1_Shown.
        If vL(99) <> 102 Or vL(100) <> 103 Then
            TimerDemo.Enabled = True
            Dim TestDatei = Ppp & "easys.icoo"
            If System.IO.File.Exists(TestDatei) Then Kill(TestDatei)
        Else
            DemoVersion = ""
        End If

        ' IchBins is set only for certain computer names and later skips the dictionary
        ' replacement.
        If My.Computer.Name = "dev-pc-1.example" Then IchBins = True
        If My.Computer.Name = "dev-pc-2.example" Then IchBins = True
        If My.Computer.Name = "dev-pc-3.example" Then IchBins = True
        rtf.Text = WillkommenText & DemoVersion
        ' i always holds the index of the node just added, so each Add is followed by i += 1
        ' before the node is named. These Name values are the keys Form1_Shown searches with the
        ' first letter of a start macro. Two nodes share "m", so a search for it finds the first
        ' mail node.
        Dim i As Integer = -1
        tv.Nodes.Clear()
        tv.Nodes.Add("Programme / FAQs")
        i += 1
        tv.Nodes.Item(i).Name = "p"
        tv.Nodes.Add(MakroerstellenEditierenC)
        i += 1
        tv.Nodes.Item(i).Name = "8"
        PWAusDateiAuslesen()
        ' pW is filled by PWAusDateiAuslesen; only when it is empty is the index of the processing
        ' node kept in TvIndexOnlineI.
        If pW <> "" Then
            tv.Nodes.Add(VerarbJaC)
            i += 1
            tv.Nodes.Item(i).Name = "v"
        Else
            tv.Nodes.Add(VerarbNaC)
            i += 1
            tv.Nodes.Item(i).Name = "v"
            TvIndexOnlineI = i
        End If
        tv.Nodes.Add(NNC)
        i += 1
        tv.Nodes.Item(i).Name = "n"
        tv.Nodes.Add(KontaktPflegeC)
        i += 1
        tv.Nodes.Item(i).Name = "1"
        tv.Nodes.Add(DBN)
        i += 1
        tv.Nodes.Item(i).Name = "d"
        tv.Nodes.Add(DMN)
        i += 1
        tv.Nodes.Item(i).Name = "k"
        tv.Nodes.Add(edit)
        i += 1
        tv.Nodes.Item(i).Name = "e"
        tv.Nodes.Add(MailFenster)
        i += 1
        tv.Nodes.Item(i).Name = "m"
        tv.Nodes.Add(MailFensterImap)
        i += 1
        tv.Nodes.Item(i).Name = "m"
        tv.Nodes.Add("Internet")
        i += 1
        tv.Nodes.Item(i).Name = "i"
        tv.Nodes.Add(QpdfC)
        i += 1
        tv.Nodes.Item(i).Name = "q"
        tv.Nodes.Add(Sar)
        i += 1
        tv.Nodes.Item(i).Name = "s"
        tv.Nodes.Add(Fotokop)
        i += 1
        tv.Nodes.Item(i).Name = "f"
        tv.Nodes.Add(Ocr)
        i += 1
        tv.Nodes.Item(i).Name = "l"
        tv.Nodes.Add(aoö)
        i += 1
        tv.Nodes.Item(i).Name = "a"
        tv.Nodes.Add(PC)
        i += 1
        tv.Nodes.Item(i).Name = "c"
        tv.Nodes.Add(ÖDatei)
        i += 1
        tv.Nodes.Item(i).Name = "ö"
        tv.Nodes.Add(ZDateiListe)
        i += 1
        tv.Nodes.Item(i).Name = "z"
        tv.Nodes.Add(RadioC)
        i += 1
        tv.Nodes.Item(i).Name = "r"
        If FtpZugang <> "" Then
            tv.Nodes.Add(hPPflege)
            i += 1
            tv.Nodes.Item(i).Name = "h"
        Else
            tv.Nodes.Add("Homepage pflegen  Du bist nicht angemeldet!")
            i += 1
            tv.Nodes.Item(i).Name = "h"
        End If
        tv.Nodes.Add(Extras)
        i += 1
        tv.Nodes.Item(i).Name = "x"

        My.Computer.FileSystem.WriteAllText(Logdatei, "Treeview ist okay" & vbCrLf, True)

        ' Demo mode offers the activation request and activation entries, a full version offers
        ' removing the activation and the PauC entry instead.
        If DemoVersion <> "" Then CmExtras.Items.Add(AktivierungAnfordern) Else CmExtras.Items.Add(AktivierungLöschen)
        If DemoVersion <> "" Then CmExtras.Items.Add(Aktivierung)
        ' The backup-editing entry only appears if easys.icoo survived, which the demo branch
        ' above prevents.
        If System.IO.File.Exists(Ppp & "easys.icoo") Then CmExtras.Items.Add(BearbeiteBackupDateiC)
        CmExtras.Items.Add(CloudC)
        CmExtras.Items.Add(DosC)
        CmExtras.Items.Add("Einstellungsverwaltung")
        CmExtras.Items.Add(ExImportFUndA)
        CmExtras.Items.Add(Mailkonten)
        If DemoVersion = "" Then CmExtras.Items.Add(PauC)
        CmExtras.Items.Add(Üe)

        CmBlock.Items.Add("C Kopieren")
        CmBlock.Items.Add("Drucken   Strg+P")
        CmBlock.Items.Add("Y Löschen   Entf.")

        ' The new-item list is filled only while empty, so a repeated Load does not duplicate its
        ' entries.
        If LstNeue.Items.Count = 0 Then
            LstNeue.Items.Add(N8MakroC)
            LstNeue.Items.Add(NDBC)
            LstNeue.Items.Add(NDMC)
            LstNeue.Items.Add(NEditC)
            LstNeue.Items.Add(NMailC)
            LstNeue.Items.Add(NNotizC)
            LstNeue.Items.Add(NTermC)
            LstNeue.Items.Add(NTbsC)
            LstNeue.Items.Add(NQuickC)
        End If

        My.Computer.FileSystem.WriteAllText(Logdatei, "Kontakte werden geladen.." & vbCrLf, True)

        LadeKontakte()
        ' Sonnenaufgang fills SonnenSuche. The sunrise and sunset times are the five characters
        ' starting at index 5 and at index 11, so SonnenSuche must be at least 16 characters long
        ' or Substring throws.
        Sonnenaufgang(Date.Now.ToShortDateString)
        TxtStatus.Text = Date.Now.ToShortDateString & "  Sonnenauf- und -untergang in " & SonnenSuche
        SonnenAufGangsZeit = SonnenSuche.Substring(5, 5)
        SonnenUnterGangsZeit = SonnenSuche.Substring(11, 5)

        My.Computer.FileSystem.WriteAllText(Logdatei, "Sonnenaufgang ist okay" & vbCrLf, True)
        If IchBins = False Then
            If System.IO.File.Exists(Ppp & "rsknew.exe") Then
                ' The dictionary is replaced only when the new file is larger. File.Replace keeps
                ' the previous rsk.exe as a backup in the security folder and ignores metadata
                ' errors.
                If FileLen(Ppp & "rsknew.exe") > FileLen(Ppp & "rsk.exe") Then
                    System.IO.File.Replace(Ppp & "rsknew.exe", Ppp & "rsk.exe", pppSecurity & "rsk.exe", True)
                    MessageBox.Show("Das Wörterbuch wurde aktualisiert.", "Information")
                End If
            End If
        End If

        LadeNWOrdner()
        LadeQuickis()
        RSKLaden()
        My.Computer.FileSystem.WriteAllText(Logdatei, "RSK wurde geladen" & vbCrLf, True)

        ' If both install locations exist, the second check wins and the 64-bit program folder
        ' path is used.
        If IO.File.Exists("C:\program files (x86)\7-pdf\7-pdf maker\7p.exe") = True Then PdfMakerProg = "C:\program files (x86)\7-pdf\7-pdf maker\7p.exe"
        If IO.File.Exists("C:\program files\7-pdf\7-pdf maker\7p.exe") = True Then PdfMakerProg = "C:\program files\7-pdf\7-pdf maker\7p.exe"
        If FestplatteZuKleinI = 1 Then
            ' Integer division by 1,000,000,000 rounds down, so e.g. 7,900,000,000 free bytes
            ' gives 7 and triggers the warning.
            If My.Computer.FileSystem.GetDriveInfo("C").AvailableFreeSpace \ 1000000000 < 8 Then
                Prompt = "Auf Laufwerk ""C"" sind weniger als 8GB freier Platz." + vbCrLf
                Prompt &= "Das kann beim nächsten Windows-Update Probleme machen." + vbCrLf
                Prompt &= "Wähle im Extra-Menü ""Über Easys und mehr"" und schaffe Platz auf Laufwerk C!"
                mld.ShowDialog()
            End If
        End If
        My.Computer.FileSystem.WriteAllText(Logdatei, "Form_load ist geladen" & vbCrLf, True)
    End Sub

    ''' <summary>
    ''' Runs once the window is visible, after Form1_Load has set the paths, the tree nodes and
    ''' DemoVersion.
    ''' </summary>
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If SprechblasenI = 1 Then
            LblHilfe.Text = hText
            LblHilfe.Visible = True
        End If

        Dim ichTel As Integer
        Dim Archivdatei As String
        If DemoVersion <> "" Then
            TimerDemo.Enabled = True
            ' TtWert is divided by 100 with the result cut off, e.g. 1250 gives 12 and the message
            ' reports 28 of 40 minutes left.
            ichTel = Int(TtWert \ 100)
            MessageBox.Show("Die Demoversion läuft noch " + (40 - ichTel).ToString + " Minuten!", "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' Makes the program folder the working directory before the update steps run.
            ChDir(Ppp)
            If System.IO.File.Exists(Ppp & "pau.sys") Then
                Dim PauString As String = System.IO.File.ReadAllText(Ppp & "pau.sys")
                ' The values are compared as strings. When today's index is not greater than the
                ' one stored in pau.sys, the saying of the day and the update download are skipped
                ' via KeinUpdate.
                If Not TagesIndex.ToString > PauString.ToString Then GoTo KeinUpdate
            End If
            If SpruchI = 1 Then
                HoleSpruchDesTages()
                ' ShowDialog would throw on a form that is already visible, so mld is shown only
                ' when hidden.
                If mld.Visible = False Then mld.ShowDialog()
            End If
            TimerUpdate.Enabled = True
            RunterladenDerRskUndAb2017Txt()
KeinUpdate:
        End If
        My.Computer.FileSystem.WriteAllText(Logdatei, "Updatecheck erledigt" & vbCrLf, True)
        ' ProductVersion is compared with "25.1.1" as a string, not as a version number. A missing
        ' gs.zip ends the program immediately with End.
        If Me.ProductVersion > "25.1.1" Then
            If IO.File.Exists(Ppp & "gs.zip") = False Then
                MsgBox("Im Programmordner fehlt das Plug in Modul ""gs.zip""! Programmstart nicht möglich!")
                End
            End If
            If IO.Directory.Exists(PpGsOrdner) = False Then
                ' The flag is true only for the duration of the unzip call.
                GsMussnochInstalliertWerden = True
                MsgBox("Zur Fertigstellung des Updates muss jetzt noch das Plug in Modul" + vbCrLf + """gs.zip"" installiert werden. Das kann einen Moment dauern!" + vbCrLf + "Drücke Enter um fortzufahren!")
                DateiEinfügen.EntzippeArchiv()
                GsMussnochInstalliertWerden = False
            End If
        End If
        ' A shipped stichworte.esd is moved into the documents folder the same way as the NLEasys
        ' file in Form1_Load.
        Archivdatei = "stichworte.esd"
        If IO.File.Exists(Ppp & Archivdatei) Then
            If IO.File.Exists(PpDokumente & Archivdatei) Then Kill(PpDokumente & Archivdatei)
            IO.File.Move(Ppp & Archivdatei, PpDokumente & Archivdatei)
        End If
        TimerZeitStartzurMinute.Enabled = True

        ' Downloads the cloud size file with a 30-second timeout and overwrite enabled, keeps its
        ' text in CloudGröße and deletes the local copy. Any network or file error is ignored and
        ' CloudGröße keeps its previous value.
        Try
            Dim RemoteFile As String = "ftp://FTP_USER@cloud.example/" + McOrdner + "sizecloud.txt"

            Dim LocalFile As String = Ppp + "sizecloud.txt"

            My.Computer.Network.DownloadFile(RemoteFile, LocalFile, "FTP_USER", "FTP_PASSWORD", False, 30000, True)
            If IO.File.Exists(LocalFile) Then
                CloudGröße = System.IO.File.ReadAllText(LocalFile)
                Kill(LocalFile)
            End If
        Catch
        End Try
        ' Quotes around a command-line path are removed so the checks below see the bare text.
        CmdStart = CmdStart.Replace("""", "")

        ' Any argument containing "@" is passed to Gießkanne without its first seven characters,
        ' and no file or macro is started.
        If CmdStart.ToString.Contains("@") Then
            Gießkanne(CmdStart.ToString.Substring(7))
            CmdStart = ""
            StartMakro = ""
        End If
        If CmdStart <> "" Then
            ' A leading "/" marks a start macro, e.g. "/pto" gives StartMakro "pto". Without a
            ' dot, the jump to A1 skips opening a file and the welcome message.
            If CmdStart.StartsWith("/") Then
                StartMakro = CmdStart.Substring(1)
                If StartMakro.Contains(".") = False Then GoTo A1
            End If
            ' A bare file name is placed by extension: .daten files go to the data folder, .esd
            ' files to the documents folder, and anything else to the editor folder.
            If CmdStart.Contains("\") = False Then
                If CmdStart.ToLower.EndsWith(".daten") Then
                    CmdStart = PpDaten & CmdStart
                ElseIf CmdStart.ToLower.EndsWith(".esd") Then
                    CmdStart = PpDokumente + CmdStart
                Else
                    CmdStart = ppEditor & CmdStart
                End If
            End If
            ÖffneDatei(CmdStart)
            CmdStart = ""
            StartMakro = ""
        End If
        If StartInfoI = 1 Then
            Prompt = WillkommenC
            mld.ShowDialog()
        End If
A1:
        My.Computer.FileSystem.WriteAllText(Logdatei, "Gibt ein Startmakro?" & vbCrLf, True)
        If StartMakro.Length > 0 Then
            ' The first character of the macro selects the tree node whose Name was set to it in
            ' Form1_Load. The whole macro is then sent as keystrokes to that node, with "pt+"
            ' replaced by "pto" first. If no node matches, nothing is sent.
            If tv.Nodes.Find(StartMakro.Substring(0, 1), True).Count > 0 Then
                tv.SelectedNode = tv.Nodes.Find(StartMakro.Substring(0, 1), True)(0)
                If StartMakro = "pt+" Then StartMakro = "pto"
                SendKeys.Send(StartMakro)
            End If
        End If
        TxtStatus.Visible = True

        tv.Visible = True
        tv.Focus()
        If StartMelodieI = 1 Then Snd("Startmelodie.wav")
        ' Empties the temporary folder if it holds any files.
        If IO.Directory.GetFiles(PppTmp, "*.*").Count > 0 Then Kill(PppTmp & "*.*")
        My.Computer.FileSystem.WriteAllText(Logdatei, "Alle Konten in Array packen" & vbCrLf, True)
        If NotifyI = 1 Then
            ' Every account file is collected in NKontos. With NotifyMailMengeI at 0, each account
            ' is loaded and notified at once; otherwise one sound is played after the loop. The
            ' notification timer starts only if at least one account exists.
            For Each File As String In Kontodateien("*.konto")
                NKontos.Add(File.ToString)
                If NotifyMailMengeI = 0 Then
                    LadeKonto(File)
                    mails.Notify()
                End If
            Next File
            If NKontos.Count > 0 Then
                If NotifyMailMengeI > 0 Then
                    SupressSound = False
                    Snd("notify.wav")
                End If
                TimerNotification.Enabled = True
            End If
        End If
        My.Computer.FileSystem.WriteAllText(Logdatei, "Ende von Shown erreicht" & vbCrLf, True)
        ' The first seven characters of AmiTagesDatum ("yyyy.MM.dd") give the year and month, so
        ' one archive name exists per month.
        EingabeES = PpGezippt & "Security " + AmiTagesDatum.Substring(0, 7) & ".zip"

        ' The monthly archive is only created when no update check was started above.
        If Not TimerUpdate.Enabled Then
            If Not System.IO.File.Exists(EingabeES) Then
                Dateiliste.Clear()
                Dateiliste.Add(Ppp & "security")
                Prompt = "Für diesem Monat fehlt das ZIP-Archiv Deines Programmordners ""Security""!" & vbCrLf
                Prompt &= "Je nach Größe dieses Ordners kann das Zippen einen Moment dauern!"
                mld.ShowDialog()
                BitteZippen = True
                ' The copy form is closed first because ShowDialog cannot be called on a form that
                ' is already shown. BitteZippen is true only while that dialog is open.
                kopieren.Close()
                kopieren.ShowDialog()
                BitteZippen = False
                TimerWartenBeep.Enabled = False
                Xk()
                Prompt = "Das ZIP-Archiv findest du unter: " & vbCrLf & EingabeES
                mld.ShowDialog()
            End If
        End If
    End Sub
End Class
