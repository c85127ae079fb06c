' Holds program-wide settings, folder paths, counters and fixed-size buffers as public module
' fields, plus helper routines that clean and convert text, dates and characters, collect mail
' addresses, create the mail folders and check field names. Most helpers take a ByVal string or
' read the clipboard, then hand back their result through a shared field rather than a return
' value. Prompt carries text conversions and validation messages, DruckES carries print text,
' EingabeES carries dialog input, and wTag, AnzahlTreffer and the AdressenSchwung arrays with
' their Max counters carry the rest. A caller must read that field straight after the call, before
' another helper overwrites it. AdressenSchwung and AdressenSchwungCc are the only arrays this
' module resizes; all others keep the upper bound declared here.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Threading.Thread
Imports CommonMark
Imports S22.Imap
Imports System.Windows.Forms
Partial Module Module1
    ''' <summary>
    ''' Two literal backslashes, since VB strings have no escapes; AufNetzWerkPrüfen uses it to
    ''' recognise a UNC path such as \\Rechner\Freigabe.
    ''' </summary>
    Public Const C2 As String = "\\"
    ''' <summary>
    ''' Section marker. DruckAbschnitt cuts print text at it, and ErstelleInhalt collects the lines
    ''' that start with it as a table of contents.
    ''' </summary>
    Public Const Abschnitt As String = "##"
    ''' <summary>
    ''' Two spaces. AdresseVorbereiten repeats its replace loop while this pair remains, so any run
    ''' of spaces shrinks to one.
    ''' </summary>
    Public Const Lzz As String = "  "
    Public Const a As String = " aktiviert"

    ''' <summary>
    ''' Reserved field names, padded with a space at each end and between names. FeldnameOkay can
    ''' then match a whole name by wrapping its input in spaces: "Total" is found, "Totals" is not.
    ''' </summary>
    Public Const NoGo As String = " Datensatznummer EingabeBox Ergebnis LdD LdDMax Total  Zähler Zähler.hochzählen Zähler.runterzählen "
    Public Const RskAusDatei As String = "runter.wav"
    Public Const RskEinDatei As String = "hoch.wav"
    Public AKIC As Object = "Aktuell besteht keine Internetverbindung!" & vbCrLf
    Public Dateiliste As New System.Collections.Specialized.StringCollection()
    Public IstNichtMöglich As Object = " ist leider nicht möglich!"
    Public JKBlattC As Object = "Jahreskalenderblatt einfügen..."


    Public StdTabFormularC As Object = "TabellenFormular (Standard nur erstes Feld)"
    Public StdTabFormularAltC As Object = "Standardreportliste (Nur erstes Feld)"
    Public uE As Object = "Unzulässige Eingabe!"
    Public UniCodeC As Object = "Unicodezeichen eingeben   Alt+U"
    Public vL As Object = "Verarbeitung läuft"
    Public WillkommenText As Object = "          Willkommen bei EASYS!"
    Public Abbild As String = ""
    Public AbSpalteLesen As Integer = 1
    Public AdapterDesPC As String = ""

    ''' <summary>
    ''' Indices 0 to 50 give 51 slots to start. MaxAdr holds the index of the last address filled,
    ''' and -1 means none.
    ''' </summary>
    Public AdressenSchwung(50) As String
    Public AdressenSchwungCc(50) As String
    Public AktionsLinie As Integer
    Public AktionsSpalte As Integer
    Public AktPfad As String = ""
    Public AktuellerMailBetreff As String = ""
    Public AktuellermailLsvIndex As Integer = -1
    Public AktuellerMailOffset As Integer = -1
    Public AktuellerMailOrdner As String = ""
    Public AlleFeldnamenStringmitC8 As String = ""

    Public AltDatei As String = ""
    Public AltIndex As Integer
    Public AltStringES As String = ""
    Public AnsageHalbI As Integer
    Public AnsageHalbIOrigwert As Integer
    Public AnsageVollI As Integer
    Public AnsageVollIOrigwert As Integer
    Public AnzahlTreffer As Integer

    Public ArrayAllerFeiertage As New List(Of String)
    Public AtBI As Integer
    Public Aufrüsten As String = "0"
    Public AutoKTWSoundI As Integer
    Public AutoTextDatei As String = ""
    Public AutoTextI As Integer
    Public AWSignatur As String = ""
    Public BackupDateiFürCloud As String = ""
    Public BASoundI As Integer
    Public BESoundI As Integer
    Public ÜberallString As Object = ""
    Public VornameK As Integer = -1
    Public ZunameK As Integer = -1
    Public AnredeK As Integer = -1
    Public TelPrivatK As Integer = -1
    Public TelBüroK As Integer = -1
    Public FaxK As Integer = -1
    Public MobilK As Integer = -1
    Public MailK As Integer = -1
    Public GebK As Integer = -1
    Public HochK As Integer = -1
    Public GedenkK As Integer = -1

    Public BetreffAusDM As String = ""
    Public BetrefffeldInhalt As String = ""
    Private BitPerSample As Short
    Public BlattBreite As Integer
    Public BlattHöhe As Integer
    Public BlockAnfang As Integer

    Public BlockInhalt As String = ""
    Public BootMarkI As Integer

    Public BrailleString As String = ""
    Public Breite As Integer

    Public BrennerProg As String = ""
    Public Brett(1600) As String
    Public BrlSchnittStelle As String = ""
    Public BreiteImText As Integer = 1
    Public BrlSeiteI As Integer = 30
    Public BrlZeileI As Integer = 30
    ''' <summary>
    ''' Read once when the module initialises, from the primary screen's working area, which
    ''' excludes the taskbar. A later resolution change is not reflected.
    ''' </summary>
    Public BsBreite As Single = My.Computer.Screen.WorkingArea.Width
    Public BSHöhe As Single = My.Computer.Screen.WorkingArea.Height
    Public BzbI As Integer
    Public CloudGröße As Long = 2000000000
    Public CountES As Integer
    Public DateiMarkierungI As Integer
    Public DatenbankOrdner As String = ""
    Public DbNameUndDSNFürTermin As String = ""
    Public DBSucheFeldbezogenI As Integer
    Public DBSucheFeldErweiterungI As Integer
    Public DBSucheGroßKleinI As Integer
    Public dBName As String = ""
    Public DefaultIni As String = ""
    Public Delname As String = ""
    Public DieZuLangeZeile As Integer
    Public DirektOrdner As String = ""
    ''' <summary>
    ''' Records sit at indices 1 upward, and the first empty slot ends the list (see
    ''' DsnInDMNeuVergeben). Index 0 is not touched there.
    ''' </summary>
    Public dm(64000) As String
    Public dMName As String = ""
    Public DokumentOrdner As String = ""

    Public DsBlock As String = ""
    Public DsInklusiveFE As String = ""
    Public DsnES As Integer
    Public Druckausrichtung As Integer

    Public DruckES As String = ""
    Private DruckFonti0 As Integer
    Private DruckGrößeI0 As Integer
    Public DruckVorschauDatei As String = ""

    Public DSBDatei As String = "Druckersteuerbefehle.txt"
    Public EDatei As String = ""
    Public EditorOrdner As String = ""
    Public EigDialogZeigen As Long

    Public EingabeES As String = ""

    Public EinsDazu As Integer = 2


    Public EinzelMailKontoname As String = ""

    Public ErfolgreicherMcUpload As String = ""
    Public ErgebnisES As String = ""
    Private ErsteDmZeileString As String = ""
    Public Erw As String = ""

    Public ExtLängeBeimUmbenennenMitF2 As Integer

    Public FaqDatei As String = ""
    Public FaqStr As String = ""

    Public FarbDruck As Integer = 0

    Public FehlertonI As Integer
    Public FelderweiterungI As Integer

    Public FeldNamenFürSerienBrief As String = ""
    Public FertigerString As String = ""
    Public FestplatteZuKleinI As Integer = 1

    Public FETextMitFeldinhalten As String = ""
    Public HilfstextfüraktuellesfeldI As Integer


    Public FokusWort As String = ""
    Public FokusZeileEs As String = ""
    Public Frei As String = "0"
    Public FtpBenutzerVariable As String = ""
    Public FtpDomänenVariable As String = ""
    Public FtpPasswortVariable As String = ""
    Public FtpZugang As String = ""
    Public GanzerTextES As String = ""
    Public GeburtstagI As Integer
    Public GefüllteMailOrdnerI As Integer

    Public GesamtAuftrag As Integer
    Public GeöffneteDatei As String = ""
    Public GDateien(5000) As String
    Public GDateienMax As Integer

    Public gMax As Integer
    Public GrößeEs As String = ""
    Public GuterStilI As Integer = 1
    Public HalbStundeI As Integer

    Public Handbuch As String = ""
    Public HilfeChm As String = ""
    Public iConName As String = ""

    Public IdentischES As Integer
    Public ilmDatei As String = ""
    Public ImapAnlagenZeigenI As Integer

    Public ImapOrdnerEasy As String = ""

    Public InsertBlock As String = ""
    Public iROrdner As String = ""
    Public iSeite As String = ""

    Public JokerES As String = ""
    Public JpgInfo As String = ""
    Public jQuassel As String = ""
    Public KalenderOnlineI As Integer
    Public KFMenge As Integer
    Public kGrenze As Integer
    Public KGrößteDsn As Integer
    Public kKopfEins As String = ""
    Public kKopfZwei As String = ""
    Public kKopfDrei As String = ""
    Public kAlleFelder(5000) As String
    Public KDSN(5000) As String
    Public KZuname(5000) As String
    Public kVorname(5000) As String
    Public kAnrede(5000) As String
    Public kMail(5000) As String
    Public kGeburtstag(5000) As String
    Public kGedenktag(5000) As String
    Public kHochzeitstag(5000) As String
    Public KontakteOnlineI As Integer
    Public KontaktDB As String = ""
    Public Konto As String = ""
    Public KontrolltonI As Integer
    Public KopfZeile As String = ""
    Public KopierDatei As String = ""
    Public kTotal As Integer

    Public KurzHilfeDatei As String = "kurzhilfe.txt"
    Public KurzHilfeString As String = ""
    Public LautstärkeProgramm As String = IO.Path.Combine(System.Environment.SystemDirectory, "sndvol.exe")


    Public LBAnfordernI As Integer
    Public LBoxIndex As Integer = -1
    Public LBSendenI As Integer
    Public LetzteBesuchteR As Long
    Public LinkerRandI As Integer

    Public LokalZeit As String = ""
    Public lRand As Integer

    Public MailAdresseAusDS As String = ""
    Public MailAnsichtI As Integer
    Public MailAufServerLassen As String = ""

    Public MailId As Integer = 1
    Public MailRegelnI As Integer

    Public MailSubjekt As String = ""
    Public MailText As String = ""
    Public MakoDatei As String = ""
    Public MakroStr As String = ""
    Public MaxAdr As Integer
    Public MaxAdrCc As Integer
    Public McMitZählen As Single
    Public McOrdner As String = ""
    Public MehrTermineI As Integer
    Public mEigeneMailadresse As String = ""
    Public MemoDatei As String = ""
    Public MerkeDirAktuelleRsPWert As Integer
    Public mKontoname As String = ""
    Public mBenutzername As String = ""
    Public MsgET As String = ""
    Public MsgAutoCloseTime As Integer
    Public mSMTP As String = ""
    Public mSMTPPort As String = ""
    Public mServerAuth As String = ""
    Public mSSL As String = ""
    Public mPop As String = ""
    Public mPopPort As String = ""
    Public mVorZuname As String = ""
    Public MyAppsVar As String = ""

    Public MondJahresString As String = ""
    Public MondMonatsanfang As Integer
    Public mPasswort As String = ""

    Public NamenstagI As Integer


    Public NeueWorteDatei As String = ""
    Public nichtDatei As String = ""

    Public NichtInsWB As String = ""


    Public NichtTrennbareWorte As String = ""
    Public NimmInstallBrowserI As Integer = 1
    Public NotifyI As Integer
    Public NotifyMailMengeI As Integer
    Public NotizenBakDatei As String = ""
    Public NotizenDatei As String = ""
    Public NotizenOhneRSPI As Integer
    Public NotizenOnlineI As Integer
    Public NotizI As Integer

    Public NWO(32) As String
    Public NWOMax As Integer = -1
    Public O As Integer
    Public ObererRandI As Integer
    Public OffsetimDS As Long
    Public OffsetInFEBeiSuchlauf As Integer = -1
    Public OGrößeLong As Long
    Public OilI As Integer
    Public OkaBindestrich As String = ""
    Public OkaKlammerAuf As String = ""
    Public OKAKomma As String = ""
    Public OKAPunkt As String = ""
    Public OKASemikolon As String = ""
    Public OkaKlammerZu As String = ""
    Public OkaUnterStrich As String = ""
    Public oRand As Integer
    Public OrdnerES As String = ""


    Public ÖffneDieDatei As String = ""
    Public PdfDatei As String = ""
    Public PdfMakerProg As String = ""
    Public PopOderImap As String = ""
    Public PpGsOrdner As String = ""
    Public PppTesseractDatei As String = ""

    ''' <summary>
    ''' Folder of the running executable, fixed at module initialisation.
    ''' </summary>
    Public Pp As String = Application.StartupPath
    Public PpA As String = ""
    Public PpAAnlagen As String = ""

    Public PpAAnlagenFürSerienmails As String = ""
    Public PppAJPGDir As String = ""
    Public PppAPDfDir As String = ""
    Public PPEntzippt As String = ""
    Public PpDaten As String = ""
    Public PpDokumente As String = ""


    Public ppDownloads As String = ""
    Public PpGezippt As String = ""
    Public PpGrafiken As String = ""
    Public PpI As String = ""
    Public PpM As String = ""
    Public PpmEntwürfe As String = ""
    Public PpmGelöscht As String = ""
    Public PpmGesendet As String = ""
    Public PpMKonten As String = ""
    Public PpmPostAusgang As String = ""
    Public PpMPostEingang As String = ""
    Public PpOCR As String = ""
    Public Ppp As String = ""

    Public pppBrenner As String = ""
    Public PppFotokopierTool As String = ""
    Public PppPapierkorb As String = ""
    Public pppSecurity As String = ""
    Public PppTessdata As String = ""
    Public PppTmp As String = ""
    Public PPPvogelVerz As String = ""
    Public PpSounds As String = ""
    Public ppEditor As String = ""
    Public PpVerschiedenes As String = ""


    Public ppVMakros As String = ""
    Public ProblemZeichen As String = ""
    Public ProgId As Integer
    Public ProgStarts As Integer
    ''' <summary>
    ''' Shared output slot. Asc2Windowds, AktualisiereDasDatumImText, ErstelleInhalt, FeldnameOkay
    ''' and DateiVonAsciiNachWindows all leave their result here, so each call replaces the previous
    ''' one.
    ''' </summary>
    Public Prompt As String = ""

    Public pW As String = ""
    Private PWDatei As Object = ""
    Public Q(1024) As String
    Public QSD As String = "QuickStartDatei.txt"
    Public QMax As Integer

    Public QuickInternetSeite As String = ""
    Public QuotingI As Integer
    Public RAktion(100) As String
    Public RandTonI As Integer
    Public RCheck As New List(Of String)()
    Public RechenErgebnis As Object = "0"
    Public RFeld(100) As String
    Public RFilterWort(100) As String

    Public Regel(100) As String
    Public RegelDatei As String = ""
    Public RegelMax As Integer = -1

    Public RichtigeEndung As String = ".m4a"
    Public rName(100) As String

    Public ROrdner(100) As String
    Public rRand As Integer
    Public Rsk As New List(Of String)()
    Public RskGenau As New List(Of String)()
    Public RskZahlen As New List(Of String)()
    Public RskAktiv As Integer
    Public RskAktiv0 As Integer
    Public RskHotkeySound As Integer
    Public RskEs As String = ""
    Public RspOffsetES As Integer
    Public RspOhneGroßschreibungI As Integer
    Public RtfDm As String = ""
    Public RtfTexte As String = ""
    Public SatzAnfangI As Integer
    Public scannerZugriffI As Integer
    Public SeitenAnsageI As Integer = 1
    Public SfAktionsLinie As Integer
    Public SfAktionsSpalte As Integer
    Public SFGröße As Integer = 10
    Public SFGrößeQ As Integer = 100
    Public SFInhalt As String = CStr(0)
    Public SFLinie As Integer = 1
    Public SFOffset As Integer
    Public SFSpalte As Integer = 1
    Public LZAmZeilenEndeI As Integer
    Public SicherheitSndI As Integer = 1
    Public SilbTrennI As Integer
    Public SilbTrennI0 As Integer
    Public Silben As String = ""
    Public SMaschine(4) As String
    Public SnaTitel As String = ""
    Public SonderzeichenVorWort As String = ""

    Public SonnenSuche As String = ""
    Public SoundDateiES As String = ""
    Public SoundSchemaI As Integer
    Public SprechblasenI As Integer
    Public SpruchDatei As String = ""
    Public SpruchI As Integer
    Public SsfListe As String = ""

    Public ssFZeile As String = ""
    Public SsfZeileES As String = ""
    Public startbildschirmI As Integer
    Public StartInfoI As Integer
    Public StartMelodieI As Integer

    Public StartMakro As String = ""

    Public StatuszeilenInhalt As String = ""
    Public SuchmaschineStr As String = "0"
    Public StundeI As Integer

    Public SuchMaschinenHP As String = ""
    Public SuchWort As String = ""
    Public SuchwortIndex As Integer
    Public SuffixI As Integer
    Public SynSuchWort As String = ""
    Public sZ As String = "•" & ChrW(&H201C) & ChrW(&H201D) & "„«»…³*?$\<>()[]{}‘’,;.!:"""
    Public TA As String = ""
    Public terminDatei As String = ""
    Public terminDateiBak As String = ""


    Public TerminSoundI As Integer
    Public TextStringFürDm As String = ""
    Public TfEs As Integer
    Public ThesaurusDatei As String = ""
    Public tMarkenDatei As String = ""
    Public TmpES As String = ""
    Public TöneAktiv As Boolean = True
    Public TuDirektWas As String = ""
    Public TxtName As String = ""
    Public TxtName0 As String = ""
    Private UniCodeI(256) As Integer
    Private UniZeichen(256) As String
    Public UmleitDatei As String = ""
    Public uRand As Integer


    Public UniCodeSuchWort As String = ""


    Public UpdatecheckI As Integer = 1
    Public UsrDBOrdnerVariable As String = ""
    Public UsrDKOrdnerVariable As String = ""
    Public UsrEditorOrdnerVariable As String = ""
    Public UsrMailOrdnerVariable As String = ""
    Public UsrOCROrdnerVariable As String = ""
    Public UsrTmp As String = Nothing
    Public UsrVerOrdnerVariable As String = ""


    Public UserWorte As Integer

    Public VideoDatei As String = ""
    Public VorZuname As String = ""
    Public VögelDb As String = ""
    Public WarnTonI As Integer
    Public WartetonI As Integer

    Public WeltZeit As String = ""
    Public WortEins As String = ""
    Public WortZwei As String = ""

    ''' <summary>
    ''' Result of DeutscheWochentage, because that routine's parameter is ByVal and changing it
    ''' cannot reach the caller.
    ''' </summary>
    Public wTag As String = ""


    Public ZeigDieHtmlDatei As String = ""

    Public ZipPasswort As String = ""

    Public ZuletztBesuchteDatei As String = ""
    Public zS As Integer
    Public zZ As Integer


    ''' <summary>
    ''' Fills AdressenSchwung, or AdressenSchwungCc when CcDurchgang is True, with every
    ''' space-separated word that contains "@". The chosen array is reset to 51 empty slots and its
    ''' counter to -1 first, so each call replaces the previous list. Duplicates are kept and no
    ''' address syntax is checked beyond the "@".
    ''' </summary>
    Public Sub AdresseVorbereiten(convert As String)
        If CcDurchgang = False Then
            MaxAdr = -1
            ReDim AdressenSchwung(50)
        Else
            MaxAdrCc = -1
            ReDim AdressenSchwungCc(50)
        End If

        convert = convert.Replace(vbLf, " ").Replace(vbCr, " ")
        convert = Regex.Replace(convert, "[\\/:?*,;()^""<>|]", " ")

        convert = convert.Replace(ControlChars.Quote, " ")

        Dim WortArray As Array
        Dim zähler As Integer = 0
        ' Splitting on single spaces leaves empty words where spaces were doubled. Empty words
        ' hold no "@" and fall through the test below.
        WortArray = convert.ToString.Split(" ")

        Do
            convert = convert.Replace(Lzz, " ")
        Loop While convert.Contains(Lzz)

        For X = 0 To WortArray.Length - 1
            If WortArray(X).ToString.Contains("@") Then
                If CcDurchgang = False Then
                    MaxAdr = MaxAdr + 1
                    ' Grows the array one slot at a time once more than 51 addresses are found,
                    ' keeping the earlier entries.
                    If MaxAdr > UBound(AdressenSchwung) Then ReDim Preserve AdressenSchwung(MaxAdr)
                    AdressenSchwung(MaxAdr) = WortArray(X).ToString
                Else
                    MaxAdrCc = MaxAdrCc + 1
                    If MaxAdrCc > UBound(AdressenSchwungCc) Then ReDim Preserve AdressenSchwungCc(MaxAdrCc)
                    AdressenSchwungCc(MaxAdrCc) = WortArray(X).ToString
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets AlsNetzwerkModulVerfügbar only when UsrTmp is a UNC path whose host answers a ping. For
    ''' "\\Server\Freigabe\tmp" the host is "Server". A local path, a failed ping or any exception
    ''' from Ping leaves the flag False.
    ''' </summary>
    Public Sub AufNetzWerkPrüfen()
        Dim Rechner As String = UsrTmp
        AlsNetzwerkModulVerfügbar = False
        If Rechner.StartsWith(C2) Then
            Rechner = Rechner.Substring(2)
            Dim Ende = Rechner.IndexOf("\")
            ' Without a further backslash, as in "\\Server", everything after the two leading
            ' backslashes is taken as the host.
            If Not Ende = -1 Then Rechner = Rechner.Substring(0, Ende)
            Try
                If My.Computer.Network.Ping(Rechner) Then AlsNetzwerkModulVerfügbar = True
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Finds the first two non-breaking spaces, ChrW(160), in the text. When exactly ten characters
    ''' lie between them and those characters parse as a date, they are replaced by today's short
    ''' date. The text, changed or not, ends up in Prompt.
    ''' </summary>
    Public Sub AktualisiereDasDatumImText(BStr As String)

        Try

            Dim C = InStr(BStr, ChrW(160))
            If C > 0 Then
                Dim D = InStr(Mid(BStr, C + 1), ChrW(160))
                If D > 0 Then

                    ' InStr is 1-based on the rest after the first marker, so D = 11 means the
                    ' second marker follows the first after ten characters. For example NBSP
                    ' "12.03.2020" NBSP gives D = 11.
                    If D = 11 Then
                        Dim BD As String = BStr.Substring(C, 10)
                        ' CDate throws on text that is not a date, such as "abcdefghij". The Catch
                        ' then shows the error, and the unchanged text still reaches Prompt.
                        Dim ConvBD As Date = CDate(BD)
                        ConvBD = Date.UtcNow

                        BStr = BStr.Substring(0, C) + Date.Now.ToShortDateString + BStr.Substring(C + 10)

                    End If
                End If
            End If

        Catch
            MsgBox(ErrorToString)

        End Try

        Prompt = BStr
    End Sub

    ''' <summary>
    ''' Sets three fields from the clock. LokalZeit gets local "HH:mm". DruckES gets the UTC date as
    ''' "yyyy.MM.dd", and WeltZeit gets the UTC time with a literal Z, for example 14:05 UTC gives
    ''' "1405Z".
    ''' </summary>
    Public Sub AmiDatumVonHeute()
        Dim OHeute As New Date

        OHeute = Date.Now
        LokalZeit = Format(OHeute, "HH:mm")
        OHeute = Date.UtcNow
        DruckES = Format(OHeute, "yyyy.MM.dd")
        WeltZeit = Format(OHeute, "HHmmZ")
    End Sub

    Public Sub AnzahlTrefferinEinemString(ByVal ZString As String, ByVal zSuchwort As String)

        ' Regex.Escape makes the search word literal, so "." or "(" match only themselves. Matches
        ' do not overlap: "aa" counts 2 in "aaaa", not 3.
        AnzahlTreffer = Regex.Matches(ZString, Regex.Escape(zSuchwort)).Count
    End Sub

    ''' <summary>
    ''' Replaces a fixed set of characters, such as typographic quotes and those that Chr gives for
    ''' the listed codes, with their Windows forms. Chr maps codes through the current ANSI code
    ''' page, so which character each of these replacements hits depends on the system's code page.
    ''' The result goes to Prompt.
    ''' </summary>
    Public Sub Asc2Windowds(mist As String)
        mist = mist.Replace(ChrW(&H201D), ControlChars.Quote)
        mist = mist.Replace("„"c, ControlChars.Quote)
        mist = mist.Replace(Chr(21), "§")
        mist = mist.Replace(Chr(&H94), "ö")
        mist = mist.Replace("ö", "ö")
        mist = mist.Replace("Ö", "Ö")

        mist = mist.Replace(Chr(&H81), "ü")
        mist = mist.Replace(Chr(&H8E), "Ä")
        mist = mist.Replace("Ä", "Ä")
        mist = mist.Replace("ä", "ä")
        mist = mist.Replace(Chr(&H99), "Ö")
        mist = mist.Replace(Chr(&H9A), "Ü")
        mist = mist.Replace("Ü", "Ü")

        mist = mist.Replace("Ä" & ControlChars.Quote, "Ä")
        ' Drops the three characters "=09" wherever they directly follow a line feed, keeping the
        ' line feed.
        mist = mist.Replace(vbLf & "=09", vbLf)
        mist = mist.Replace("º", "->")
        Prompt = mist
    End Sub

    ''' <summary>
    ''' Puts the marked files on the clipboard. With none left the clipboard is emptied, as
    ''' SetFileDropList rejects an empty collection. A copy goes there: Mono's clipboard keeps the
    ''' collection it is given (Windows' copies it), so a later Dateiliste.Clear would empty it.
    ''' </summary>
    Public Sub DateilisteAblegen()
        Dim Kopie As New Specialized.StringCollection
        For Each Datei As String In Dateiliste : Kopie.Add(Datei) : Next
        If Kopie.Count > 0 Then My.Computer.Clipboard.SetFileDropList(Kopie) Else My.Computer.Clipboard.Clear()
    End Sub

    ''' <summary>
    ''' The character for the decimal code that Val reads from the input, a code above 65535 as
    ''' a surrogate pair. A code outside -32768 to &H10FFFF gives Nothing.
    ''' </summary>
    Public Function ZeichenZumCode(Eingabe As String) As String
        Dim Wert As Double = Val(Eingabe)
        If Wert < -32768 Or Wert > &H10FFFF Then Return Nothing
        ' CInt rounds to the nearest integer, ties to even, so "65.5" and "66.4" both give 66. Val
        ' reads only the leading number, so "65abc" gives "A".
        Dim Code As Integer = CInt(Wert)
        ' Codes above 65535 need two UTF-16 chars, for example 70000 gives a surrogate pair. ChrW
        ' also accepts -32768 to -1 and reads them as 65536 plus the value.
        Return If(Code > 65535, Char.ConvertFromUtf32(Code), CStr(ChrW(Code)))
    End Function

    ''' <summary>
    ''' Toggles the cut mark Ausgeschnitten, but only while Dateiliste holds files; with an empty
    ''' list the flag stays as it was. The down sound marks the switch off and the up sound the
    ''' switch on. It is played only when RskHotkeySound is 1.
    ''' </summary>
    Public Sub AusSchneidenUmschalter()
        Dim DelTon As String

        SupressSound = False
        If Dateiliste.Count > 0 Then


            If Ausgeschnitten = True Then
                Ausgeschnitten = False
                DelTon = RskAusDatei
            Else
                Ausgeschnitten = True
                DelTon = RskEinDatei
            End If
            If RskHotkeySound = 1 Then Form1.Snd(DelTon)

        End If
        ' SupressSound stays False for these 400 ms before being set back to True. The sleep
        ' blocks the calling thread for that time.
        Threading.Thread.Sleep(400)

        SupressSound = True
    End Sub

    ''' <summary>
    ''' Rewrites the clipboard text: trailing white space is trimmed, matches of the
    ''' SteuerzeichenZWA pattern are removed and tabs become spaces. The result is also left in
    ''' DruckES.
    ''' </summary>
    Public Sub BereinigeTextInZWA()

        Dim a = Clipboard.GetText.ToString.TrimEnd()
        a = Regex.Replace(a, SteuerzeichenZWA, "")
        DruckES = a.Replace(ControlChars.Tab, " ")


        Do
            ' Strips any line feeds that the pattern removal left at the end, one per pass, until
            ' the text no longer ends with one.
            If DruckES.EndsWith(vbLf) Then DruckES = DruckES.Substring(0, DruckES.LastIndexOf(vbLf)) Else Exit Do
        Loop

        ' Empty text leaves the clipboard as it was, with no empty string written back.
        If DruckES = "" Then Exit Sub

        Clipboard.SetText(DruckES)
    End Sub

    Public Sub BrailleMeldung_MomentBitte()
        ' The message parts are joined by the character in the literal, and the finished string is
        ' passed to JawsBefehl as a BrailleString command with both numeric arguments 0.
        jQuassel = "ŉ".ToString & "Moment" & "ŉ".ToString & "bitte..."
        JawsBefehl("BrailleString(" & jQuassel & ",0,0)")

    End Sub

    ''' <summary>
    ''' Rewrites the file in place. A first read uses the system default ANSI encoding. If that
    ''' produced U+FFFD replacement characters, the file is read again as UTF-7. The text then goes
    ''' through Asc2Windowds and is written back without an encoding argument, so WriteAllText's
    ''' default encoding applies. Prompt is overwritten as a side effect.
    ''' </summary>
    Public Sub DateiVonAsciiNachWindows(Quelle As String)
        Dim M3 As String = ""
        M3 = My.Computer.FileSystem.ReadAllText(Quelle, System.Text.Encoding.Default)
        If M3.Contains("�") Then M3 = My.Computer.FileSystem.ReadAllText(Quelle, System.Text.Encoding.UTF7)
        Asc2Windowds(M3)
        M3 = Prompt
        My.Computer.FileSystem.WriteAllText(Quelle, M3, False)
    End Sub

    ''' <summary>
    ''' Swaps each English weekday name wherever it occurs, so "Monday, 3" becomes "Montag, 3". No
    ''' English name contains another, so the order of the replacements does not matter.
    ''' </summary>
    Public Sub DeutscheWochentage(Konvtag As String)
        Konvtag = Konvtag.Replace("Sunday", "Sonntag")
        Konvtag = Konvtag.Replace("Monday", "Montag")
        Konvtag = Konvtag.Replace("Tuesday", "Dienstag")

        Konvtag = Konvtag.Replace("Wednesday", "Mittwoch")

        Konvtag = Konvtag.Replace("Thursday", "Donnerstag")

        Konvtag = Konvtag.Replace("Friday", "Freitag")

        Konvtag = Konvtag.Replace("Saturday", "Samstag")
        wTag = Konvtag

    End Sub

    ''' <summary>
    ''' Trims DruckES to the "##" section that contains position wo. The text is cut before the next
    ''' line that starts with "##" after wo. Everything up to and including the last remaining "##"
    ''' and the one character after it is then removed. For "## A" LF "text" LF "## B" LF "more"
    ''' with wo = 6, the cut at index 9 leaves "## A" LF "text", and the second step leaves "A" LF
    ''' "text".
    ''' </summary>
    Public Sub DruckAbschnitt(wo As Integer)

        Dim x = 1
        ' IndexOf throws when its start index is beyond the length. At wo = Length the search
        ' therefore starts at wo instead of wo + 1.
        If wo = DruckES.Length Then x = 0
        Dim y = DruckES.IndexOf(vbLf & Abschnitt, wo + x)
        If y <> -1 Then DruckES = DruckES.Remove(y)

        Dim z = DruckES.ToString.LastIndexOf(Abschnitt)
        If z <> -1 Then DruckES = DruckES.Remove(0, z + 3)
    End Sub

    ''' <summary>
    ''' Renumbers the records in dm from 1 upward until the first empty slot; a never-set slot also
    ''' compares equal to "". Each record keeps everything up to its last ChrW(6) and gets its own
    ''' index after it. A record at dm(3) ending in ChrW(6) &amp; "17" then ends in ChrW(6) &amp;
    ''' "3". Every non-empty record must contain ChrW(6), or Substring receives -1 and throws.
    ''' </summary>
    Public Sub DsnInDMNeuVergeben()
        Dim I As Integer
        For I = 1 To 64000
            If dm(I) = "" Then Exit For
            dm(I) = dm(I).ToString.Substring(0, dm(I).LastIndexOf(ChrW(6))) + ChrW(6) + I.ToString
        Next I
    End Sub

    ''' <summary>
    ''' Builds in EasysHtml a page with one textarea named "eingabe" and a submit button. The form
    ''' posts to the script that EasysPhpDatei produces.
    ''' </summary>
    Public Sub EasysHtmlDatei()
        EasysHtml = "<!DOCTYPE html>" & vbCrLf & "<html>" & vbCrLf & "<body>" & vbCrLf & "<H1>Easys via Internet steuern</h1>" & vbCrLf & "<p>" & vbCrLf & "<br><br>" & vbCrLf & "Deine Eingabe<br>" & vbCrLf & "<form action=""??????tmp.php"" method=""post"">" & vbCrLf & "<textarea name=""eingabe"" cols=""30"" rows=""5""></textarea>" & vbCrLf & "<br>" & vbCrLf & "<input type=""submit"" value=""Befehl senden"">" & vbCrLf & "</form>" & vbCrLf & "</p>" & vbCrLf & "</body>" & vbCrLf & "</html>"
    End Sub

    ''' <summary>
    ''' Builds in EasysPhp a script that trims the posted "eingabe", adds CR LF and appends it as
    ''' one line to a command file. Writes happen under flock mode 2, which is an exclusive lock in
    ''' PHP. The page then confirms the send and links back to the input page.
    ''' </summary>
    Public Sub EasysPhpDatei()
        EasysPhp = "<? header(""Content-Type: text/html; charset=ISO-8859-15""); ?>" & vbCrLf & "<? session_start(); ?>" & vbCrLf & "<html>" & vbCrLf & "<body>" & vbCrLf & "<?" & vbCrLf & "$name = trim($_REQUEST['eingabe']);" & vbCrLf & "$nl = chr(13) . chr(10);" & vbCrLf & "$name = $name . $nl;" & vbCrLf & "$datei = fopen(""??????befehl.txt"",""a"");" & vbCrLf & "flock($datei,2);" & vbCrLf & "fputs($datei,$name);" & vbCrLf & "fclose($datei);" & vbCrLf & "flock($datei,3);" & vbCrLf & "echo ""Dein Befehl wurde erfolgreich gesendet!"";" & vbCrLf & "?>" & vbCrLf & "<br><br><br>" & vbCrLf & "<a href=""??????easys.html"">Neuen Befehl eingeben</a>" & vbCrLf & "</body>" & vbCrLf & "</html>"
    End Sub

    ''' <summary>
    ''' Puts into Prompt, one per CRLF-ended line, the text of every line that starts with "##". The
    ''' two marker characters are removed and the rest trimmed. The split is on LF only, so the Trim
    ''' also removes a trailing CR: "## Kapitel 1" CR becomes "Kapitel 1", and "### X" becomes "#
    ''' X".
    ''' </summary>
    Public Sub ErstelleInhalt(Inhalt As String)

        Prompt = ""

        Dim WortArray As Array

        WortArray = Inhalt.Split(vbLf)

        Dim AnzahlW As Integer = WortArray.Length.ToString - 1

        For X = 0 To AnzahlW

            If WortArray(X).ToString.StartsWith(Abschnitt) Then

                'Aufbauen des Inhaltes
                Prompt = Prompt & WortArray(X).ToString.Substring(2).Trim & vbCrLf


            End If
        Next

    End Sub

    ''' <summary>
    ''' Asks for a month through WortEingabe, which reads and writes EingabeES. It then replaces
    ''' EingabeES with one CRLF-ended line per day of that month, such as "01.03." to "31.03." for
    ''' input "3". Cancel leaves EingabeES empty.
    ''' </summary>
    Public Sub ErstelleMonatsTage()
        Dim MonatsTag As String
        EingabeES = " für welchen Monat? " & DateTime.Now.Month.ToString
        WortEingabe.ShowDialog()


        If WortEingabe.DialogResult = DialogResult.Cancel Then
            EingabeES = ""
            Exit Sub
        End If


        MonatsTag = EingabeES
        ' Val reads the leading number, so "13", "0" or text without digits fail here with a
        ' message, while "3" and "03" both pass.
        If Val(EingabeES) < 1 Or Val(EingabeES) > 12 Then
            EingabeES = ""
            Prompt = "Hier sind nur Zahlen zwischen 1 und 12 erlaubt!"
            mld.ShowDialog()
            Exit Sub
        End If

        If MonatsTag.Length = 1 Then MonatsTag = "0" & MonatsTag
        Dim TageszahlIm_Monat = 30
        ' The month has two digits by now and is looked up as a substring of the space-padded
        ' list, so "03" is found and "04" keeps 30 days.
        If " 01 03 05 07 08 10 12 ".Contains(MonatsTag) Then TageszahlIm_Monat = 31
        If MonatsTag = "02" Then
            TageszahlIm_Monat = 28
            ' Both sides are equal only when the current year divides by 4; for example 2024 / 4
            ' and 2024 \ 4 are both 506, which gives February 29 days. The year is always the
            ' current one, whatever month was entered.
            If (DateTime.Now.Year / 4) = (DateTime.Now.Year \ 4) Then
                TageszahlIm_Monat = 29
            End If
        End If

        'Monatsschlüssel für später erstellen
        MonatsTag = "." + MonatsTag + "."

        'Los gehts:
        EingabeES = ""
        Dim NuLl = "0"
        For X = 1 To TageszahlIm_Monat

            ' Days 1 to 9 get a leading zero, so every day is written with two digits.
            If X > 9 Then NuLl = ""
            EingabeES = EingabeES & NuLl & X.ToString & MonatsTag & vbCrLf
        Next


    End Sub

    ''' <summary>
    ''' Makes sure PpM and its five mail subfolders exist, creating only those that are missing.
    ''' Afterwards PpM and each of the five Ppm path fields end with a backslash: "D:\Mail\" gives
    ''' PpmGesendet = "D:\Mail\GesendeteMails\".
    ''' </summary>
    Public Sub erstellezugehörigeMailOrdner()
        ' Dropping a trailing backslash first means a repeated call, when PpM already ends in "\",
        ' does not produce a double backslash.
        If PpM.EndsWith("\") Then PpM = PpM.Remove(PpM.Length - 1)
        With My.Computer.FileSystem
            If Not .DirectoryExists(PpM) Then .CreateDirectory(PpM)
            PpM = PpM & "\"
            PpmEntwürfe = PpM & "entwürfe"
            If Not .DirectoryExists(PpmEntwürfe) Then .CreateDirectory(PpmEntwürfe)
            PpmEntwürfe = PpmEntwürfe & "\"

            PpmGelöscht = PpM & "GelöschteMails"
            If Not .DirectoryExists(PpmGelöscht) Then .CreateDirectory(PpmGelöscht)
            PpmGelöscht = PpmGelöscht & "\"

            PpmGesendet = PpM & "GesendeteMails"
            If Not .DirectoryExists(PpmGesendet) Then .CreateDirectory(PpmGesendet)
            PpmGesendet = PpmGesendet & "\"

            PpmPostAusgang = PpM & "Postausgang"
            If Not .DirectoryExists(PpmPostAusgang) Then .CreateDirectory(PpmPostAusgang)
            PpmPostAusgang = PpmPostAusgang & "\"

            PpMPostEingang = PpM & "Posteingang"
            If Not .DirectoryExists(PpMPostEingang) Then .CreateDirectory(PpMPostEingang)
            PpMPostEingang = PpMPostEingang & "\"
        End With

    End Sub

    ''' <summary>
    ''' Checks a proposed field name and leaves Prompt empty when it is accepted. Otherwise Prompt
    ''' holds the first rule it breaks, in this order: empty, reserved, forbidden character, longer
    ''' than 18.
    ''' </summary>
    Public Sub FeldnameOkay(FnPrüf As String)
        Prompt = ""
        If FnPrüf = "" Then

            Prompt = "Du hast keinen Feldnamen angegeben!"
            Exit Sub

        End If

        ' Comparison ignores case and needs spaces on both sides, so "zähler.hochzählen" is
        ' rejected while "Zähler2" is not.
        If NoGo.ToLower.Contains(" " & FnPrüf.ToLower & " ") Then
            Prompt = "Der Feldname " & FnPrüf.ToString & " ist unzulässig!"
            Exit Sub
        End If

        ' A name with a space could never match a single reserved entry above, but this test
        ' rejects it anyway.
        If FnPrüf.Contains("*") Or FnPrüf.Contains("?") Or FnPrüf.Contains("/") Or FnPrüf.Contains(":") Or FnPrüf.Contains("\") Or FnPrüf.Contains(" ") Or FnPrüf.Contains(ControlChars.Quote) Then
            Prompt = "Der Feldname " & FnPrüf.ToString & " ist unzulässig!"
            Exit Sub
        End If

        ' A name of exactly 18 characters still passes.
        If FnPrüf.Length > 18 Then
            Prompt = "Der Feldname " & FnPrüf.ToString & " ist zu lang!"
            Exit Sub
        End If
    End Sub
End Module
