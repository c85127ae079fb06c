Partial Public Class db
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Captions for the context menu entries added in db_Load. Each string, with its leading
    ''' spaces, leading digit or letter and shortcut hint, is the exact text added as a menu item,
    ''' so changing a caption changes the item it names.
    ''' </summary>
    Private Const Alphabetrückwärts As String = " Alphabetisch rückwärts   F11"
    Private Const Alphabetvorwärts As String = " Alphabetisch vorwärts   F12"
    Private Const AndereDBDazu As String = "Andere Datenbank einfügen"
    Private Const AnfangDerDb As String = "Anfang der Datenbank   Strg+Umschalt+A"
    Private Const ÄltesterDS As String = "Ältester Datensatz   Strg+Ä"
    Private Const FeldAnalyseC As String = "# Feldanalyse starten"
    Private Const BlockAlle As String = "Addiere Spalten"
    Private Const CDSN As String = "Datensatznummer"
    Private Const CFokusPos As String = "Fokusposition"
    Private Const ChronolRückwärts As String = " Chronologisch rückwärts   F9"
    Private Const ChronolVorwärts As String = " Chronologisch vorwärts   F10"
    Private Const DatensatzLöschen As String = "Datensatz löschen   Strg+Umschalt+Entf."
    Private Const DBAusListeErstellen As String = "DB aus der Exporttabelle erstellen"
    Private Const DbAutoCheckC As String = " Autocheck beim Öffnen der aktuellen Datenbank"
    Private Const DefBSC As String = "6 Felderanzahl pro Bildschirmseite..."
    Private Const DSIFEA As String = "Datensatz und Felderweiterung markieren"
    Private Const DSIFEV As String = "Datensatz und Felderweiterung einfügen"
    Private Const DsnNeu As String = "4 Datensatznummern neu vergeben"
    Private Const EndeDerDb As String = "Ende der Datenbank   Strg+Umschalt+E"
    Private Const EtikettenC As String = "Etiketten drucken"
    Private Const FeldErweiterungC As String = "Felderweiterung   Strg+E"
    Private Const FeldHilfeMenü As String = "Hilfstext für aktuelles Feld   Strg+H"
    Private Const FUmbenennen As String = "Feldnamen ändern..."
    Private Const GInsFeld As String = "Gehe ins Feld   F4"
    Private Const GZNLabel As String = " Gehe zum nächsten Label F1"
    Private Const GZNSub As String = " Gehe zur nächsten Sub-routine  F4"
    Private Const JüngsterDS As String = "Jüngster Datensatz   Strg+J"
    Private Const LöscheAlleGezDS As String = "Lösche alle gezeigten Datensätze"
    Private Const L As String = ".Länge"
    Private Const LeseAbC As String = "JAWS: Lese mit F1 und F2 die Tabelle ab Spalte"
    Private Const LöscheFeld As String = "Lösche ein Feld aus der Datenbank..."
    Private Const NeuerDs As String = "Neuen Datensatz anlegen   Strg+N"
    Private Const NeuesFeldzufügen As String = "Neues Feld zufügen"
    Private Const OrdneTabelleC As String = "Ordne Spalte eins nach Beträgen"
    Private Const pdl As String = "Lade Programmierdatei"
    Private Const PlatzSparendC As String = "Platzsparende Darstellung für Braillezeilen"
    Private Const PLaufFürDieDB As String = "Programmierlauf für die ganze Datenbank"
    Private Const PLaufVonDSNBisDSN As String = " Programmierlauf von Datensatz bis Datensatz"
    Private Const SerienBriefeC As String = "B SerienBriefe drucken"
    Private Const SerienMail As String = "Serienmails versenden"
    Private Const StatistikC As String = "Informationen zur Datenbank zeigen"
    Private Const TabellenAufbauMitFiltern As String = " Tabellenaufbau mit Filtern  Umschalt+F1 "
    Private Const TabellenSpaltenAngleichen As String = "Tabellenspalten angleichen"
    Private Const TerminzumDS As String = "Termin zum Datensatz eintragen"
    Private Const VerdoppleElement As String = "Verdopple aktuelles Element in der Liste"
    Private Const VornamenSpeichern As String = "Vorname in Liste speichern"
    Private Const WechselInTabelle As String = "- Wechsel zwischen Tabelle und Datensatz   Strg+L"
    Private Const yLösch As String = "Y Felder zum Eintragen der Exportfilter leeren   Umschalt+Entf."
    Private Const ZeigNurFeldErwDatensätzeC As String = "Zeige Datensätze mit Felderweiterung"
    Private Const ZeigLogDatei As String = "Log-Datei anzeigen"
    Private Const ZeigDieDsn As String = " Datensatznummer eingeben     F6"
    Private Const ZweiteDBAnlegen As String = "Zweite Datenbank anlegen"

    ''' <summary>
    ''' Runs in three stages. It first syncs the contacts data when KontakteOnlineI is 1. It then
    ''' resolves dBName and the caption, fills each context menu if it is still empty, and loads the
    ''' database. Last, it picks the record to show, checks the field help against the field count,
    ''' and sets the date strings and EVarName slots.
    ''' </summary>
    Private Sub db_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim a As String = ""
        Dim u As String = ""
        Dim lokalStand As String = ""
        ' The marker file is deleted before the download. If the download fails, a stays "" and is
        ' not filled from an old copy.
        Dim fname As String = Ppp & "kontakte.dwl"
        If KontakteOnlineI = 1 Then
            If IO.File.Exists(fname) Then Kill(fname)
            ' With no network, online contacts are switched off for this session by setting
            ' KontakteOnlineI to 0. Everything else in the sync sits in the Else branch, so it is
            ' skipped.
            If My.Computer.Network.IsAvailable = False Then
                Prompt = "Aktuell besteht keine Internetverbindung!" & vbNewLine &
                    "Daher ist die neue Einrichtung und / oder Synchronisation" & vbNewLine &
                         "zur Zeit nicht möglich! Versuche es zu einem späteren zeitpunkt erneut," & vbNewLine &
                         "wenn Du wieder online bist!"
                KontakteOnlineI = 0
                mld.ShowDialog()
            Else
                ' Without a pW value there is no remote path to build. Syncing is switched off and
                ' control jumps to e1, past the comparison.
                If pW <> "" Then
                    Try
                        ' The arguments are: no progress UI, a 30000 ms (30 second) connection
                        ' timeout, and overwrite of an existing target. Any failure is swallowed
                        ' by the empty Catch, which leaves a as "".
                        My.Computer.Network.DownloadFile(
                      "ftp://" & "ftpuser" & "@" & "files.example/" & pW & "k.upl",
                      fname,
                      "ftpuser",
                      "<FTP_PASSWORD>", False, 30000, True)
                        a = System.IO.File.ReadAllText(fname)
                    Catch
                    End Try
                Else
                    KontakteOnlineI = 0
                    Prompt = "Du musst Dich zuerst über das Extramenü für den Cloud-dienst anmelden!" & vbNewLine &
                    "Anderenfalls deaktiviere in der Einstellungsverwaltung bei" & vbNewLine &
                        "den Clouddiensten die aktuelle Voreinstellung!"
                    mld.ShowDialog()
                    GoTo e1
                End If
                ' The local marker is read from PpDaten. If it is missing, a fixed non-empty
                ' fallback is used so that Val(lokalStand) stays positive and the comparison below
                ' can still run.
                If IO.File.Exists(PpDaten & "kontakte.daten.upl") Then
                    lokalStand = System.IO.File.ReadAllText(PpDaten & "kontakte.daten.upl")
                Else
                    lokalStand = "11111,222"
                End If
                ' An empty remote marker means nothing could be read. The upload flag is set, and
                ' Val(a) = 0 then skips the comparison.
                If a = "" Then
                    KontaktUploadIstNötig = True
                End If
                ' The comparison runs only when both markers have a positive leading number. Equal
                ' text does nothing. If the local text sorts lower than the remote one, the cloud
                ' copy is downloaded; otherwise the local copy is flagged for upload. The <
                ' comparison is on strings, not numbers.
                If Val(lokalStand) > 0 And Val(a) > 0 Then
                    If lokalStand = a Then
                    ElseIf lokalStand < a Then
                        Try
                            ' The data file is fetched before the remote marker. If the first
                            ' download fails, the local marker stays unchanged, so the next load
                            ' still sees the remote copy as newer and tries again.
                            My.Computer.Network.DownloadFile(
                      "ftp://" & "ftpuser" & "@" & "files.example/" & pW & "k.pc",
                      PpDaten & "kontakte.daten",
                      "ftpuser",
                      "<FTP_PASSWORD>", False, 30000, True)
                            My.Computer.Network.DownloadFile(
                     "ftp://" & "ftpuser" & "@" & "files.example/" & pW & "k.upl",
                     PpDaten & "kontakte.daten.upl",
                     "ftpuser",
                     "<FTP_PASSWORD>", False, 30000, True)
                        Catch
                            Prompt = "Die Synchronisation ist aktuell nicht möglich!" & vbNewLine &
                    "In Deiner Cloud ist jedoch eine aktuellere Fassung vorhanden!"
                            mld.ShowDialog()
                        End Try
                    Else
                        KontaktUploadIstNötig = True
                    End If
                End If
            End If
        End If
' A dBName that starts with BEL carries a record number after its last colon. For example, BEL &
' "C:\x\a.daten:42" gives DsBeimVerlassen0 = "42" and dBName = "C:\x\a.daten". LastIndexOf is used
' so that the drive colon is kept.
e1:
        If dBName.StartsWith(BEL) Then
            dBName = dBName.Substring(1)
            DsBeimVerlassen0 = dBName.Substring(dBName.LastIndexOf(":") + 1)
            dBName = dBName.Substring(0, dBName.LastIndexOf(":"))
        End If
        ' The window caption shows only the file name: everything after the last backslash.
        Text = "Datenbank: " & dBName.Remove(0, dBName.LastIndexOf("\") + 1) & "  Easys " & ProgId.ToString
        LadeVornamen()
        KontaktDBAktiv = False
        ' The match is case-insensitive. KontaktDBAktiv decides whether the ZaF item joins the
        ' menu and whether ErstelleUndZeigeDauertermine produces anything.
        If dBName.ToLower = KontaktDB.ToLower Then KontaktDBAktiv = True
        ' Each menu is filled only while it has no items. Loading the form again therefore does
        ' not add the captions twice.
        If cm.Items.Count = 0 Then
            cm.Items.Add("Programme / FAQs")
            cm.Items.Add("Bearbeitungsoptionen ...")
            cm.Items.Add(NeuerDs)
            cm.Items.Add("Speichern   Strg+S")
            cm.Items.Add("Mail schreiben   Strg+M")
            cm.Items.Add(FeldErweiterungC)
            cm.Items.Add(FeldHilfeMenü)
            cm.Items.Add(TerminzumDS)
            cm.Items.Add(VornamenSpeichern)
            cm.Items.Add(pdl)
            cm.Items.Add(Alphabetvorwärts)
            cm.Items.Add(Alphabetrückwärts)
            cm.Items.Add(ChronolVorwärts)
            cm.Items.Add(ChronolRückwärts)
            cm.Items.Add("Verlauf vorwärts   Alt+Pfeilrechts")
            cm.Items.Add("Verlauf rückwärts   Alt+Pfeillinks")
            cm.Items.Add(AnfangDerDb)
            cm.Items.Add(EndeDerDb)
            cm.Items.Add(JüngsterDS)
            cm.Items.Add(ÄltesterDS)
            cm.Items.Add(GInsFeld)
            cm.Items.Add(ZeigDieDsn)
            cm.Items.Add("Suche nach       Strg+F ")
            cm.Items.Add("Weitersuchen      F3")
            cm.Items.Add("Globale Websuche für Fokuswort oder markierten Text  Strg+G")
            cm.Items.Add(StatistikC)
            cm.Items.Add(DbAutoCheckC)
            cm.Items.Add("Tabellenaufbau   F1 ")
            cm.Items.Add(TabellenAufbauMitFiltern)
            cm.Items.Add("Tabellenaufbau der markierten Datensätze   Strg+Umschalt+Z")
            cm.Items.Add("Speichere Datensatz für ExportTabelle   Strg+Umschalt+S")
            If KontaktDBAktiv = True Then cm.Items.Add(ZaF)
            cm.Items.Add(ZeigNurFeldErwDatensätzeC)
            cm.Items.Add(WechselInTabelle)
            cm.Items.Add("Druckvorschau   Strg+Umschalt+P")
            cm.Items.Add("Drucken   Strg+P")
        End If
        If CmBlock.Items.Count = 0 Then
            CmBlock.Items.Add("C Kopieren")
            CmBlock.Items.Add("Drucken   Strg+P")
            CmBlock.Items.Add("Speichere Block")
            CmBlock.Items.Add("X Ausschneiden")
            CmBlock.Items.Add("Y Löschen   Entf.")
        End If
        If CmBlockLsv.Items.Count = 0 Then
            CmBlockLsv.Items.Add(BlockAlle)
            CmBlockLsv.Items.Add("C Kopieren")
            CmBlockLsv.Items.Add("Drucken   Strg+P")
            CmBlockLsv.Items.Add(OrdneTabelleC)
            CmBlockLsv.Items.Add("Speichere Block")
            CmBlockLsv.Items.Add(TabellenSpaltenAngleichen)
        End If
        If CmBlockRPro.Items.Count = 0 Then
            CmBlockRPro.Items.Add("C Kopieren")
            CmBlockRPro.Items.Add("Drucken   Strg+P")
            CmBlockRPro.Items.Add("Speichere Block")
            CmBlockRPro.Items.Add("X Ausschneiden")
            CmBlockRPro.Items.Add("Y Löschen   Entf.")

        End If
        If CmLst.Items.Count = 0 Then
            CmLst.Items.Add(LöscheAlleGezDS)
            CmLst.Items.Add(LeseAbC)
            CmLst.Items.Add(PlatzSparendC)
            CmLst.Items.Add(VerdoppleElement)
            CmLst.Items.Add(WechselInTabelle)
            CmLst.Items.Add(SerienBriefeC)
            CmLst.Items.Add(EtikettenC)
            CmLst.Items.Add(SerienMail)
            CmLst.Items.Add("Notizen  F5")
            CmLst.Items.Add(DBAusListeErstellen)
            CmLst.Items.Add("Drucken   Strg+P")
            CmLst.Items.Add("Abbrechen   <ESCAPE>")
        End If
        If CMX.Items.Count = 0 Then
            CMX.Items.Add(DatensatzLöschen)
            CMX.Items.Add(LöscheFeld)
            CMX.Items.Add(FUmbenennen)
            CMX.Items.Add(NeuesFeldzufügen)
            CMX.Items.Add(DSIFEA)
            CMX.Items.Add(DSIFEV)
            CMX.Items.Add(PLaufFürDieDB)
            CMX.Items.Add(PLaufVonDSNBisDSN)
            CMX.Items.Add(FeldAnalyseC)
            CMX.Items.Add(yLösch)
            CMX.Items.Add(AndereDBDazu)
            CMX.Items.Add(ZweiteDBAnlegen)
            CMX.Items.Add(DsnNeu)
            CMX.Items.Add(DefBSC)
        End If
        If CmRPro.Items.Count = 0 Then
            CmRPro.Items.Add("Gehe in Zeile...")
            CmRPro.Items.Add(GZNLabel)
            CmRPro.Items.Add(GZNSub)
            CmRPro.Items.Add("Hilfe  Strg+Umschalt+H")
            CmRPro.Items.Add("Memos abrufen/erstellen   Strg+Umschalt+M")
            CmRPro.Items.Add("Notizen  F5")
            CmRPro.Items.Add("Textbausteine   F2")
            CmRPro.Items.Add("Speichern   Strg+S")
            CmRPro.Items.Add("Suche nach       Strg+F ")
            CmRPro.Items.Add("Suchen und Ersetzen...    Strg+E")
            CmRPro.Items.Add("Zeilenanfänge durchsuchen")
            CmRPro.Items.Add("Weitersuchen      F3")
            CmRPro.Items.Add(ZeigLogDatei)
        End If
        ' The navigation history is cleared so that Verlauf does not carry entries over from a
        ' previously loaded database.
        VCount = 0
        Verlauf.Clear()
        Laden()
        LadeVonPlatte = True
        R = 1
        ' The start record is chosen by priority. A number taken from dBName replaces the stored
        ' DsBeimVerlassen. A "DSN:" prefix in EingabeES then overrides it, and a positive DsnES
        ' overrides both. The value as it stands here is saved and restored after display, so the
        ' last two overrides last only for this load.
        If DsBeimVerlassen0 <> "" Then DsBeimVerlassen = DsBeimVerlassen0
        DsBeimVerlassen0 = DsBeimVerlassen
        If EingabeES.StartsWith("DSN:") Then
            DsBeimVerlassen = EingabeES.Substring(4)
            EingabeES = ""
        End If
        If DsnES > 0 Then DsBeimVerlassen = DsnES
        DsnES = 0
        ' R is 1 before GibtsDieDsn is asked for the chosen number. ZeigDs then shows record R on
        ' page bs = 1, the same pattern that F6 uses.
        GibtsDieDsn(Val(DsBeimVerlassen))
        bs = 1
        ZeigDs(R, bs)
        ' This restores the saved start number, so a one-shot EingabeES or DsnES jump is not kept
        ' as the stored DsBeimVerlassen.
        DsBeimVerlassen = DsBeimVerlassen0
        ZuletztBesuchteDatei = dBName
        ' fHilfeBlock holds one vbBack-separated entry per field, so its vbBack count must equal
        ' FMenge. A mismatch only warns: the database stays usable, and the raw block is appended
        ' between colons so it can be inspected.
        AnzahlTrefferinEinemString(fHilfeBlock, vbBack)
        If AnzahlTreffer <> FMenge Then
            Prompt = "Achtung: Die Anzahl der Feldhilfe passt nicht zur Anzahl der Felder!" & vbNewLine &
                "Bitte melde Deine letzte Aktion vor der Sicherung an Elrabex." & vbNewLine &
                 "Maile mich an unter support@mail.example." & vbNewLine &
                "Die DB kann weiter genutzt werden, allerdings mit vermutlich verschobenen Feldhilfen!"
            Prompt &= vbNewLine & ":" & fHilfeBlock & ":"
            mld.ShowDialog()
        End If
        ' Four date strings are built from the current date in different patterns, each ending
        ' with a trailing space so it can be inserted before following text.
        Datum6 = Format(Now, "dd.MM.").ToString & " "
        Datum11 = Format(Now, "ddd, dd.MM.yy").ToString & " "
        Datum20 = Format(Now, "dddd, dd.MM.yyyy").ToString & " "
        Datum10 = Format(Now, "dd.MM.yyyy").ToString & " "
        ' Slots 0 to 12 get fixed names. Slots 1 and 12 reuse the CDSN and CFokusPos captions, so
        ' those texts and the slot names stay identical.
        EVarName(0) = "Ergebnis"
        EVarName(1) = CDSN
        EVarName(2) = "Total"
        EVarName(3) = "Zähler"
        EVarName(4) = "VergleichsErgebnis"
        EVarName(5) = "SuchergebnisAusDatei"
        EVarName(6) = "SF.Linie"
        EVarName(7) = "SF.Spalte"
        EVarName(8) = "Datum.Index"
        EVarName(9) = "SF.AktionsLinie"
        EVarName(10) = "SF.AktionsSpalte"
        EVarName(11) = "Zwischenablage"
        EVarName(12) = CFokusPos
    End Sub
    ''' <summary>
    ''' Runs once the form is visible. It closes DateiEinfügen, sets the Rtb options, focuses RDS,
    ''' hides Form1, clears the change and mode flags, and derives the statistics file name. When
    ''' DbAutoCheck is 1, it also reports on the newest backups before starting the status timer.
    ''' </summary>
    Private Sub db_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        DateiEinfügen.Close()
        Rtb.AcceptsTab = False
        Rtb.AutoWordSelection = False
        Rtb.ShortcutsEnabled = False
        Rtb.Width = 500
        RDS.Visible = True
        RDS.Focus()
        StartMakro = ""
        Form1.Visible = False
        Geändert = False
        fEAktiv = False
        fHAktiv = False
        DbNameStatistik = dBName & ".statistik"
        SupressSound = False
        ' Lists up to ten backups from pppSecurity, taken from the highest two-digit number down.
        ' Each row shows a record count, a byte difference and a date. The first difference is
        ' against the open database, and each later one is against the backup listed just before
        ' it.
        If DbAutoCheck = 1 Then
            Dim gr As Long = FileLen(dBName)
            Dim dn As String = My.Computer.FileSystem.GetFileInfo(dBName).Name
            Dim fName As String = ""
            Dim fNr As String = ""
            Dim zel As Integer = 0
            Dim tx As String = "Datensätze - Abweichung in Bytes - Datum" & vbNewLine &
                      "geöffnete DB: " & Total.ToString & "  " & gr.ToString & "  " &
                      My.Computer.FileSystem.GetFileInfo(dBName).LastWriteTime.ToLongDateString & vbNewLine
            Dim az As Integer = -1
            Prompt = ""
            Tmp = ""
            ' fNr is set to "0" once i drops below 10 and is never cleared. This works only
            ' because the loop counts down, so every later i is also below 10. For example, i = 7
            ' gives the name ending " sk07.daten".
            For i As Integer = 50 To 1 Step -1
                If i < 10 Then fNr = "0"
                fName = pppSecurity & dn & " sk" & fNr & i.ToString & ".daten"
                If IO.File.Exists(fName) = True Then
                    ' az starts at -3, so three lines of each backup are not counted. A file with
                    ' 103 lines therefore reports 100.
                    az = -3
                    Using reader As New IO.StreamReader(fName)
                        Do
                            Tmp = reader.ReadLine()
                            If Tmp Is Nothing Then Exit Do
                            az += 1
                        Loop
                    End Using
                    tx = tx & az.ToString & "  " & (FileLen(fName) - gr).ToString & "    " & My.Computer.FileSystem.GetFileInfo(fName).LastWriteTime.ToLongDateString & vbNewLine
                    ' gr moves to this backup's length, so the next row's difference is measured
                    ' against this file, not the open database.
                    gr = FileLen(fName)
                    zel += 1
                    If zel = 10 Then Exit For
                End If
            Next
            If zel = 0 Then tx = "Es sind keine Vergleichsdateien im Security-Ordner vorhanden!"
            Prompt = "Prüfungsergebnis der letzten 10 Sicherungen:" & vbNewLine & tx
            mld.ShowDialog()
        End If
        Timer1Status.Enabled = True
    End Sub
    ''' <summary>
    ''' Needs the preview file to exist, since nothing is printed without it. AlleFeldersammeln must
    ''' leave KopfZeile with at least one character, because Substring(1) drops its first character
    ''' and throws on an empty string. texte.WiSiG runs last, with DruckES and the field names
    ''' already set.
    ''' </summary>
    Private Sub DruckvorschauSub()
        If IO.File.Exists(DruckVorschauDatei) = False Then
            Prompt = "Zuerst musst Du die zu druckende Datei öffnen und mit Strg+S speichern." & vbNewLine &
    "Anschließend hier die DB neu laden!"
            mld.ShowDialog()
            Exit Sub
        End If
        ' Read as the editor writes it: Windows-1252, UTF-8 only with its byte order mark.
        DruckES = System.IO.File.ReadAllText(DruckVorschauDatei, System.Text.Encoding.GetEncoding(1252))
        AlleFeldersammeln()
        FeldNamenFürSerienBrief = KopfZeile.Substring(1)
        texte.WiSiG()
    End Sub
    ''' <summary>
    ''' Inserts the text put on the clipboard by DSInklusiveMarkieren. BitteEinfügen is True only
    ''' for the ZeigDs call, so only that one redisplay inserts. The record is marked as changed,
    ''' but nothing is written yet.
    ''' </summary>
    Private Sub DSInklusiveFEEinfügen()
        DsInklusiveFE = Clipboard.GetText
        If DsInklusiveFE <> "" Then
            BitteEinfügen = True
            ZeigDs(R, 1)
            BitteEinfügen = False
            Geändert = True
            Prompt = "Der DS inklusive Felderweiterung wurde eingefügt, aber noch nicht gespeichert."
            mld.ShowDialog()
        Else
            Prompt = "Du hast keinen DS mit Strg+Umschalt+A markiert!"
            mld.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Copies the whole stored record R, field extension included, into both DsInklusiveFE and the
    ''' clipboard. Clipboard.SetText throws for an empty string, so Db(R) must hold text.
    ''' </summary>
    Private Sub DSInklusiveMarkieren()
        BitteEinfügen = False
        DsInklusiveFE = Db(R).ToString
        Clipboard.SetText(DsInklusiveFE)
        Xk()
    End Sub
    Private Sub DsnNeuVergeben()
        'Die Datensatznummern werden neu vergeben. Auchnenn die DSN von Beginn
        'der DB an eine lückenlose Reihe bildet, so war es beim schnellen Wechseln des Editors
        'schon mehrfach vor, das dieReihenfolge der DSN verfälscht wird. Dieser Fehler tritt sogar auf,
        'wenn die Programmierung jedes Wechsels abgewartet wird! Darf allerdings nicht erst nach
        'dem Einlesen ausgeführt werden!
        Dim k As Integer = 0
        ' Each record must end in BEL and its number. The text after the last BEL is replaced by
        ' the record's position, so a record at position 5 ending in BEL & "17" becomes BEL & "5".
        For U As Integer = 1 To Total
            k = Db(U).ToString.LastIndexOf(BEL)
            ' A record with no BEL, or with BEL only at the start, stops the renumbering before
            ' WegSchreiben. Nothing is written to disk, although records before it have already
            ' been renumbered in memory.
            If k <= 0 Then
                GibtsDieDsn(U)
                Prompt = "Die DSN kann nicht neu vergeben werden, weil die DB beschädigt ist!" & vbNewLine
                Prompt &= "Du solltest mit dieser DB nicht weiter arbeiten!" & vbNewLine
                Prompt &= "Problem bei der DSN: " & R.ToString & "!" & vbNewLine
                Prompt &= "Vielleicht kannst Du die DB durch löschen des fraglichen DS retten!"
                mld.ShowDialog()
                Exit Sub
            End If
            Db(U) = Db(U).ToString.Substring(0, k) & BEL & U.ToString
        Next
        ' The renumbered records are written, then reloaded from disk, and the first record is
        ' shown on page 1.
        WegSchreiben()
        LadeVonPlatte = True
        Laden()
        ZeigDs(1, 1)
        Xk()
    End Sub
    ''' <summary>
    ''' Refuses to delete the only record. After confirmation, the deletion runs in
    ''' BackgroundWorker1 with the DSLöschen flag set, and the method returns while that work is
    ''' still going on.
    ''' </summary>
    Private Sub DSEndgültigLöschen()
        DSLöschen = False
        If Total > 1 Then
            Prompt = "DSN " & Dsn.Item(CInt(R)).ToString & " endgültig löschen?"
            ' DialogResult is reset to None before showing the dialog, so an earlier Yes cannot
            ' count as confirming this deletion.
            JaNein.DialogResult = Windows.Forms.DialogResult.None
            JaNein.ShowDialog()
            If JaNein.DialogResult = DialogResult.Yes Then
                DSLöschen = True
                LblMoment.Text = "Moment bitte"
                LblMoment.Visible = True
                LadeVonPlatte = True
                BackgroundWorker1.RunWorkerAsync(0)
                Xk()
                Exit Sub
            End If
        Else
            Prompt = "Der einzige DS einer DB kann nicht gelöscht werden!"
            mld.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Handles FokusWort in three ways. A leading "³" searches for the first record whose text
    ''' starts with the rest. A plain number jumps to that record number, and any other non-empty
    ''' text goes to Gießkanne. Empty text calls xf.
    ''' </summary>
    Private Sub EDKAuslösen()
        EDK = False
        Prompt = FokusWort
        If Prompt.StartsWith("³") Then
            Prompt = Prompt.Substring(1)
            For u As Long = 1 To Total
                ' The first record whose whole text starts with the search string wins, but only
                ' if GibtsDieDsn confirms its number. Otherwise the search goes on to the next
                ' record.
                If Db(u).StartsWith(Prompt) Then
                    GibtsDieDsn(Dsn(u))
                    If DsnVorhanden = True Then
                        bs = 1
                        ZeigDs(R, bs)
                        Exit Sub
                    End If
                End If
            Next
            Prompt = "Gesuchten Datensatz nicht gefunden!"
            mld.ShowDialog()
        Else
            If Prompt <> "" Then
                GeöffneteDatei = dBName
                Dim m As String = FokusWort
                ' "/" becomes "-" so that a record and line can be given together. For "12/3",
                ' InStr finds "-" at 3, so Linie = 3 - 1 = 2 and FokusWort becomes "12".
                If FokusWort.Contains("/") Then FokusWort = FokusWort.Replace("/", "-")
                SindEsZahlen(FokusWort)
                ' A number with a leading zero does not take the jump path and goes to the else
                ' branch instead. ZeigDirektDSN makes F6 use EingabeES without asking.
                If ZahlenJa = True And FokusWort.StartsWith("0") = False Then
                    Dim Bindestrich As Integer = InStr(FokusWort, "-")
                    If Bindestrich > 0 Then
                        Linie = CInt(Val(FokusWort.Substring(Bindestrich)) - 1)
                        FokusWort = FokusWort.Remove(Bindestrich - 1)
                    End If
                    ZeigDirektDSN = True
                    EingabeES = FokusWort
                    F6()
                Else
                    ' FokusWort is restored from m, undoing the "/" replacement before
                    ' TauscheOrdnerKurzangaben works on it.
                    FokusWort = m
                    TauscheOrdnerKurzangaben()
                    If FokusWort.Contains("@") = False And
                       FokusWort.ToString.ToLower.EndsWith(".mp3") = False And
                       ZahlenJa = False And
                       FokusWort.ToString.ToLower.EndsWith(".wav") = False Then
                        ' Close does not end this method, so Gießkanne still runs with Prompt.
                        ' Prompt was taken from FokusWort at the start, before the "/"
                        ' replacement. Text with "@" or ending in .mp3 or .wav keeps the form
                        ' open.
                        Me.Close()
                    End If
                    Gießkanne(Prompt)
                    ZeigeNichtDateieinfügenDialog = True
                End If
            Else
                xf()
            End If
        End If
    End Sub
    ''' <summary>
    ''' ersetzZeichenkette is closed first so that it opens as a fresh modal dialog. Matches are
    ''' counted before Replace, so the count reported is the number of replacements. String.Replace
    ''' is case-sensitive and throws if WortEins is empty.
    ''' </summary>
    Private Sub ersetzeText()
        ersetzZeichenkette.Close()
        ersetzZeichenkette.ShowDialog()
        If ersetzZeichenkette.DialogResult = DialogResult.OK Then
            AnzahlTrefferinEinemString(RPro.Text, WortEins)
            RPro.Text = RPro.Text.Replace(WortEins, WortZwei)
            Prompt = "Anzahl ausgetauschter Zeichenketten " & AnzahlTreffer.ToString
            mld.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Works only for the contacts database; for any other database nothing is shown. For each
    ''' record with a non-blank birthday field, it adds a line of that field (cut at the first BSP),
    ''' the word Geburtstag, and fields 2 and 0. Every record must have at least GeburtstagsFeld + 1
    ''' fields.
    ''' </summary>
    Private Sub ErstelleUndZeigeDauertermine()
        If KontaktDBAktiv = True Then
            Prompt = ""
            For i As Integer = 1 To Total
                Feld = Db(i).Split(BEL)
                If Feld(GeburtstagsFeld).ToString.Contains(BSP) Then Feld(GeburtstagsFeld) = Feld(GeburtstagsFeld).ToString.Remove(Feld(GeburtstagsFeld).ToString.IndexOf(BSP))
                If Feld(GeburtstagsFeld).ToString.Trim <> "" Then Prompt &= Feld(GeburtstagsFeld).ToString & " Geburtstag " & Feld(2).ToString & " " &
                Feld(0).ToString & vbNewLine
            Next
            mld.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Shows the last record on page 1. The check after Sicherheit is shared with F6, f11 and F12:
    ''' nothing moves while BackgroundWorker1 runs or when the sna dialog ended with Cancel.
    ''' </summary>
    Private Sub eTaste()
        'Verbleib in der Tabelle
        Sicherheit()
        If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        bs = 1
        LadeVonPlatte = True
        ZeigDs(Total, bs)
    End Sub
    Private Sub F6()
        Sicherheit()
        If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        ' Asks for a number unless EDKAuslösen has already put one in EingabeES. The flag is
        ' cleared right after, so it affects only this one call.
        If ZeigDirektDSN = False Then
            EingabeES = "   Datensatznummer? "
            WortEingabe.ShowDialog()
            EingabeES = EingabeES.Trim
        End If
        ZeigDirektDSN = False
        If EingabeES.Length > 0 Then
            ' Val reads the leading digits of the input, so text such as "12x" looks up record 12.
            ' An empty entry does nothing.
            GibtsDieDsn(Val(EingabeES))
            If DsnVorhanden = True Then
                LadeVonPlatte = True
                bs = 1
                ZeigDs(R, bs)
            Else
                Prompt = "Diese DSN  existiert nicht!"
                mld.ShowDialog()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves to the record before R and keeps the current page bs. There is no range check here.
    ''' </summary>
    Private Sub f11()
        Sicherheit()
        If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        LadeVonPlatte = True
        ZeigDs(R - 1, bs)
    End Sub
    ''' <summary>
    ''' Moves to the record after R and keeps the current page bs. As with f11, there is no range
    ''' check here.
    ''' </summary>
    Private Sub F12()
        Sicherheit()
        If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        LadeVonPlatte = True
        ZeigDs(R + 1, bs)
    End Sub
End Class
