' Declares program-wide text and state for Module1: an import of the Win32 Beep function,
' constants holding German menu captions with their shortcut hints, messages, sound file names,
' space-padded word and extension lists and control characters, and then Public and Private fields
' that serve as shared flags and values. Every member of a module is shared, so each field exists
' once for the whole program and any code in the project can read or set it without qualification.
' Partial lets other declarations of Module1 add members, and those declarations can also use the
' Private members here. All constants are fixed when the program is compiled, so their order does
' not matter. The fields start at their defaults (False, 0 or Nothing) until some code assigns
' them.
Partial Module Module1

    ''' <summary>
    ''' Binds to the Win32 Beep function in kernel32.dll: dwFreq is the tone frequency in hertz and
    ''' dwDuration its length in milliseconds, and a nonzero return means success; Integer matches
    ''' the 32-bit DWORD parameters.
    ''' </summary>
    Public Declare Function Beep Lib "kernel32.dll" (ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Integer

    ''' <summary>
    ''' A single space character, kept as a named constant so text can be padded or joined without a
    ''' bare literal.
    ''' </summary>
    Public Const Lz = " "

    Public Const Apps = "Programme / FAQs"
    ''' <summary>
    ''' Holds only a bare file name with no folder part, like the other constants ending in .wav
    ''' below.
    ''' </summary>
    Public Const Alarm = "janein.wav"
    ''' <summary>
    ''' The caption and its keyboard hint share one string, separated by spaces, so changing a
    ''' shortcut means editing this text as well.
    ''' </summary>
    Public Const AlleDateienMarkierenC = "Alle Elemente kopieren   Strg+A"
    Public Const AlleLeerzeilenWeg = "3 Alle Leerzeilen entfernen"
    Public Const AllesMarkieren = "Alles ist markiert"
    Public Const AlsMailAnhangC = "Mail schreiben mit Dokument als Anlage  Strg+Alt+Umschalt+M"
    Public Const AlsMailC = "Mail schreiben   Strg+M"
    Public Const AnzahlGetauscht = "Anzahl ausgetauschter Zeichenketten "
    Public Const ArchiviereinBeliebigerDMC = ". Speichere Text in beliebiger Dokumentmappe   Strg+Punkt"
    Public Const AuswahlNein = "Abbrechen   <ESCAPE>"

    Public Const BAMarkiert = "Blockanfang markiert."
    Public Const BATon = "blockanfang.wav"
    Public Const BBlockAddiere = "Addiere die Werte der Spalte..."
    Public Const BBlockCopy = "C Kopieren"
    Public Const BBlockFormatieren = "Formatieren"
    Public Const BBlockSpeichern = "Speichere Block"
    Public Const BBlockTextStart = "Textstart auf Position..."
    Public Const BBlockXAusschneiden = "X Ausschneiden"
    Public Const BBlockYLöschen = "Y Löschen   Entf."
    Public Const BearbeitetAm = "Letzte Änderung:"
    Public Const BearbOpt = "Bearbeitungsoptionen ..."
    Public Const BEMarkiert = "Der Block ist markiert."
    Public Const BETon = "Blockende.wav"
    Public Const Braille = "Kurzschriftausgabe"

    ''' <summary>
    ''' Joining literals with &amp; and vbNewLine is still a constant expression, so a Const can
    ''' hold this three-line message.
    ''' </summary>
    Public Const cloudAnmeldungNötig = "Du musst Dich zuerst über das Extramenü für den Cloud-dienst anmelden!" & vbNewLine & "Anderenfalls deaktiviere in der Einstellungsverwaltung bei" & vbNewLine & "den Clouddiensten die aktuelle Voreinstellung!"
    ''' <summary>
    ''' Holds a single backslash character.
    ''' </summary>
    Public Const C = "\"
    ''' <summary>
    ''' Chr with a literal argument is a constant expression, which is why it can initialize a
    ''' Const; codes 6, 7 and 8 are the ASCII control characters ACK, BEL and backspace.
    ''' </summary>
    Public Const C6 = Chr(6)
    Public Const C7 = Chr(7)
    Public Const C8 = Chr(8)
    ''' <summary>
    ''' vbAck and vbBell only alias C6 and C7, so both names yield the same one-character strings.
    ''' </summary>
    Public Const vbAck = C6
    Public Const vbBell = C7
    ''' <summary>
    ''' ChrW(160) is the Unicode no-break space, which looks like a space but is a different
    ''' character from Lz.
    ''' </summary>
    Public Const C160 As String = ChrW(160)
    ''' <summary>
    ''' A mutable Public field among the constants; it starts as False until some code sets it.
    ''' </summary>
    Public CopyBreak As Boolean
    Public Const DateienJetztLöschen = "Sollen alle markierten Elemente endgültig gelöscht werden?"
    ''' <summary>
    ''' The extensions are separated by spaces and the whole list has a space at each end, so the
    ''' text contains matches such as " .txt " with a space on both sides.
    ''' </summary>
    Public Const DateiTypen = " .apv .asc .bas .bat .brl.cfg .config .css .dwe .dwm  .enc .eml .emlu .err .frm .ini .konto .md .mld .prx .regeln .rtf .tmp .txt "
    Public Const DatMarkTon = "DateiMarkierung.wav"
    Public Const dEs = " Datei existiert schon!"
    Public Const DruckenConst = "Drucken   Strg+P"
    Public Const DsbZeigenC = "Druckersteuerbefehle zeigen   Alt+Plus"
    Public Const DruckVorSchauC = "Druckvorschau   Strg+Umschalt+P"
    Public Const kH = vbNewLine & "Strg+Leerschritt = Kontextsensitive Hilfe"
    Public Const DrückKtx = vbNewLine & "Kontext-Taste = weitere Funktionen!" & vbNewLine & "Strg+Leerschritt = Kontextsensitive Hilfe"

    ''' <summary>
    ''' A Const with no access modifier in a module is Private, so only Module1's own declarations
    ''' can use it; the same holds for IchWorte, PersFürworte, Präpos, SiebenSpezial and
    ''' SteuerzeichenZWA.
    ''' </summary>
    Const EasysKeineRSK = " IHNEN IHR IHRE IHREM IHREN IHRER IHRES SIE "
    Public Const EDKAuslC = "EDK auslösen"
    Public Const EigDialogC = "Eigenschaftendialog   Alt+Enter"
    Public Const Einfügen = "V Markierte Elemente einfügen   Strg+V"
    Public Const ElementeDa = " Elemente gefunden."
    Public Const ElementeInZWA = " Elemente markiert und kopiert."
    Public Const Erl = "Erledigt."
    Public Const ErstesElementTon = "erstesdatenfeld.wav"
    Public Const Ev = "Einstellungsverwaltung"

    ''' <summary>
    ''' The upper-case names are padded with a space on both sides, so " ORT " occurs as a whole
    ''' word and not inside another name.
    ''' </summary>
    Public Const FeldNamenSeiteEins = " ANREDE MAIL MGNR ORT VORNAME "
    ''' <summary>
    ''' Chr(34) inserts a double quote into the list of forbidden characters, and the _
    ''' continuations join the parts into one constant string.
    ''' </summary>
    Public Const FeldnamenFehler = vbNewLine & _
        "Die Maximale Feldlänge beträgt 18 Zeichen." & vbNewLine & _
        "Unzulässig sind: Leeräume und *?/:\" & Chr(34) & "!" & vbNewLine & _
        "Folgende Feldnamen sind reserviert:" & vbNewLine & _
        " Datensatznummer EingabeBox Ergebnis LdD LdDMax Total " & _
        " Zähler Zähler.hochzählen Zähler.runterzählen !"
    Public Const FormatierAbFokuszeileDenBlockC = "Formatiert ab Fokuszeile den Absatz   Alt+F / AltGr+F"
    Public Const FormatC = "Formatiere das Dokument auf "
    Public Const FTon = "Fehlerton.wav"
    ''' <summary>
    ''' The value ends with a slash, so a name appended directly to it lands inside that folder.
    ''' </summary>
    Public Const FtpMcOrdnerC = "ftp://files.example/html/"

    Public Const Fünftausend = 5000
    Public Const GehZumAbs = "Gehe zu Absatz Nr."
    Public Const GehZumNAbs = "Folgeabsatz anspringen"
    Public Const GehInZeileC = "Gehe in Zeile..."
    Public Const GoogleSucheC = "Globale Websuche für Fokuswort oder markierten Text  Strg+G"
    ''' <summary>
    ''' Space-padded on both ends, like the other word lists, so each upper-case word occurs with a
    ''' space on either side.
    ''' </summary>
    Public Const GuterStilEinzelworte = " EBEN WEIL WIEDER "
    ''' <summary>
    ''' Another mutable Public field placed among the constants; it defaults to False.
    ''' </summary>
    Public GsMussnochInstalliertWerden As Boolean
    ''' <summary>
    ''' Holds the 26 upper-case ASCII letters followed by the ten digits, 36 characters in all;
    ''' lower-case letters and umlauts are not in it.
    ''' </summary>
    Public Const gZ = "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
    ''' <summary>
    ''' The mail header labels are padded to the same width of 13 characters: "An:" plus 10 spaces,
    ''' "Betreff:" plus 5, "Gesendet am:" plus 1 and "Von:" plus 9, so values written after them
    ''' line up.
    ''' </summary>
    Public Const HAn = "An:          "
    Public Const HBetreff = "Betreff:     "
    Public Const HinterGrundLäuftC = "Eine Aufgabe im Hintergrund läuft noch." & vbNewLine & "Bitte nach 2 oder 3 Sekunden den Arbeitsschritt wiederholen!"
    Public Const HGesendetAm = "Gesendet am: "
    Public Const hilfeConst = "Hilfe  Strg+Umschalt+H"
    Public Const HVon = "Von:         "
    Public Const HtmlAnsicht = "HTML-Ansicht"

    ''' <summary>
    ''' Unlike the upper-case lists, these words are lower case; the list starts and ends with a
    ''' space, so each word has a space on both sides.
    ''' </summary>
    Const IchWorte = " abend abends aber aktuell also auch bin bitte da dadurch daher danach dann darum das derzeit denke deshalb deswegen dich doch dort drüben ehrlich eigentlich einmal emsig er es fülle ganz gerade gestern hallo heute hier hiermit hierneben hierüber hin hinterher ich immerhin irgendwann ihn immer jetzt komplett lache lass laufe lärme liege lutsche lüge mir mich man manchmal meistens mich mittag mittags momentan morgen morgens natürlich nebenan nebenbei nebenher nie niemals noch nochmal normalerweise nun nur oder oft oftmals öfter schreibe sehr selten so sofort tanze tatsächlich trage treffe trotzdem tröste tue überall unendlich und uns vollkommen vollständig völlig wir wirklich zu zunächst "
    Public Const InterNetBesuch = "Internet"
    ''' <summary>
    ''' Embeds the BEL character Chr(7) between two spaces, the same sequence that Schnitt holds.
    ''' </summary>
    Public Const InDMWahlC = "  " & Chr(7) & "  Enter oder ESC für Abbruch"
    Public Const IZK = "C Markieren und Kopieren   Leertaste"

    ''' <summary>
    ''' Wildcard patterns in which * stands for any name in front of the given extension.
    ''' </summary>
    Public Const JokerDB = "*.daten"
    Public Const JokerDM = "*.esd"

    Public Const KalenderEwigDatum = "Sa.24.06.2079  "
    Public Const KBM = "Kein Block markiert." & vbNewLine & "Der Blockanfang und das Blockende sind identisch!"
    Public Const KGDatum = "Kein gültiges Datum am Dokumentanfang!"
    ''' <summary>
    ''' KontakteNichtOkayC appends this constant to its own text, so editing this list changes that
    ''' message too.
    ''' </summary>
    Public Const kPflichtFelder = " Anrede Vorname Zuname Telefon-Privat Telefon-Büro " & vbNewLine & " Fax Mobil Mail Geburtstag Hochzeitstag Gedenktag"
    Public Const KInternetC = "Aktuell besteht keine Internetverbindung!" & vbNewLine & _
        "Daher ist die neue Einrichtung und / oder Synchronisation" & vbNewLine & _
        "zur Zeit nicht möglich! Versuche es zu einem späteren zeitpunkt erneut," & vbNewLine & _
        "wenn Du wieder online bist!"
    Public Const KlapperTon = "randton.wav"
    ''' <summary>
    ''' Built entirely from literals, vbNewLine and kPflichtFelder, so it remains a compile-time
    ''' constant.
    ''' </summary>
    Public Const KontakteNichtOkayC = "Deine Kontakte Datenbank entspricht nicht den Easys Konventionen." & _
        vbNewLine & "Sie muss unbedingt von Dir repariert werden! Im Programmordner von Easys" & _
        vbNewLine & "findest du eine funktionierende Kontakte Datenbank!" & _
        vbNewLine & "Einzige Vorgabe für die Kontakte-DB:" & _
        vbNewLine & "Sie muss irgendwo die folgenden acht Felder haben:" & _
        vbNewLine & kPflichtFelder
    Public Const KonvertNachUnicodeBrailleC = "Konvertiere Text nach Unicode Braille"
    Public Const KonvertVonUnicodeBrailleNachAsciiC = "Konvertiere Text von Unicode nach Ascii"
    Public Const KpEG = "Keine passenden Einträge vorhanden!"
    Public Const KTon = "Kontrollton.wav"

    Public Const LöscheElement = "Element löschen   Entf."

    Public Const MailVersanderfolgreich = "Mailversand erfolgreich."
    Public Const McDateitypenNichtmöglich = " .aom .asmx .asp .aspx .atom .cdx .cer .cfc .cfm .cfml .cgz .csn .csr .db .dochtml .docmhtml .frm .htc .htm .html .iis .js .jsf .jsp .lasso .master .mht .mso .php .php3 .php4 .php5 .ppthtml .pptmhtml .psp .scp .sht .shtm .shtml .ssi .stl .stm .stm .tpl .vtm .vtml .xhtml .xlshtml .xlsmhtml .xlthtml"
    Public Const McUploadC = "Speichern in meiner Cloud  Strg+Umschalt+S"
    Public Const Memos = "Memos abrufen/erstellen   Strg+Umschalt+M"
    Public Const MitEasysÖffnen = ".asc .avi .bat .bmp .cfg .jpeg .jpg .m3u .mid .mp3 .mp4 .mpeg .mpg" & _
        ".pls .png .tif .tiff .ts .txt .wav .wma"
    Public Const MonatsTageC = "Monatstage einfügen..."
    ''' <summary>
    ''' Ends with Chr(7) followed by "=", so the BEL character sits between the text and the equals
    ''' sign.
    ''' </summary>
    Public Const MsgETC = "MsgBox.erlaubteTasten" & Chr(7) & "="
    Public Const MusterDateiNichtLöschbar = "Diese Easys-Musterdatei kann nicht gelöscht werden!"

    Public Const NachBrailleC = "Soll der Text In Kurzschrift konvertiert werden?" & vbNewLine & "Der Vorgang kann nicht rückgängig gemacht werden. Fortfahren?"
    Public Const NachVollschriftC = "Soll der Text In Vollschrift konvertiert werden?"
    Public Const Na = " nicht aktiviert"
    Public Const NAbschnittAnspringenC = "Nächsten Abschnitt anspringen   F4"
    ''' <summary>
    ''' The default document names come in three variants with .md, .rtf and .txt extensions, plus
    ''' one with no extension.
    ''' </summary>
    Public Const NewMd = "Unbenannt.md"
    Public Const NewRtf = "Unbenannt.rtf"
    Public Const NewOhne = "Unbenannt"
    Public Const NewTxt = "Unbenannt.txt"
    Public Const NeuerOrdnerC = "        Ordnername: "
    Public Const NeuenDateinamenEingeben = "   Neuer Dateiname? "
    ''' <summary>
    ''' Mixed-case entries such as "nr." and "Nr." are listed separately, so the list holds both
    ''' spellings and each one is padded with spaces.
    ''' </summary>
    Public Const NichtGroß = " autom. bl. B. bzw. e.t.a. E.T.A. etc. evtl. gem. ggfl. nr. Nr. usw. vorl. "
    Public Const NotizC = "Notizen  F5"

    ''' <summary>
    ''' Chr(34) on both sides puts the ## separator in double quotes inside the message.
    ''' </summary>
    Public Const NummernzeichenFehlt = "Das Texttrennzeichen " & Chr(34) & "##" & Chr(34) & " ist nicht vorhanden!"

    Public Const nV = " Nicht verfügbar!"
    Public Const OrdnerLöschenC = "Ordner löschen   Entf."
    Public Const OrdnerNeu = "Ordner anlegen   Strg+N"
    Public Const OrdnerUmbenennen = "Ordner umbenennen   F2"
    Public Const OiL = ".  **  Der Ordner ist leer!"
    Public Const öMC = "öffnen mit ...   Strg+Ö"

    Public Const PAGS = " Prüfung auf guten Schreibstil   Strg+Umschalt+G"
    Const PersFürworte = " dein deine deinem deinen deiner deines dir du euer euere euerem eueren"
    ''' <summary>
    ''' The four continued literals join into one upper-case, space-separated constant; because each
    ''' part starts or ends with a space, the words stay apart where the parts meet.
    ''' </summary>
    Const Präpos = " AM AN ANS ANSTÄNDIGEN ANSTÄNDIGES AUFRICHTIGES BEIM BESCHWINGTEN BESCHWINGTES DEIN DEINEM DEM DEN DIESEN DIESEM DURCHS EINZIGES EHRLICHEN EHRLICHES ENTSETZLICHEN ENTSETZLICHES EMSIGEN EMSIGES ENGAGIERTEN ENGAGIERTES ERNSTEN ERNSTES EUEREM FACHKUNDIGEN FACHKUNDIGES FACHMÄNNISCHEN FACHMÄNNISCHES FANTASTISCHEN FANTASTISCHES FLEIßIGEN FLEIßIGES FREUNDLICHEM FREUNDLICHEN FREUNDLICHER FREUNDLICHES  FRIVOLEN FRIVOLES FRÖHLICHES FÜRCHTERLICHEN FÜRCHTERLICHES FÜRS FÜRSTLICHES GEKONNTEN GEKONNTES GEWÖHNLICHEN GEWÖHNLICHES GUTEN GUTES HASTIGEN HASTIGES HÄSSLICHEN HÄSSLICHES HEISEREN HEISERES HEITEREN HEITERES HERRLICHEN HERRLICHES HERVORRAGENDEN HERVORRAGENDES HIMMLISCHEN HIMMLISCHES HÖLLISCHEN HÖLLISCHES HURTIGEN HURTIGES HÜBSCHEN HÜBSCHES" & _
        " IHREM IM INS INSTÄNDIGEN INSTÄNDIGES JEDEM KEIN KRAFTVOLLEN KRAFTVOLLES KRÄFTIGEN KRÄFTIGES KURZEN KURZES LANGWEILIGEN LANGWEILIGES LAUTEN LAUTES" & _
        " LEISEN LEISES LUSTIGEN LUSTIGES LUSTLOSEN LUSTLOSES MEINEM MEISTERHAFTEN MEISTERHAFTES MIT MUNTEREM MUNTEREN MUNTERES MUTIGEM MUTIGEN MUTIGES NACKTEN NACKTES" & _
        " NERVIGEN NERVIGES NATÜRLICHEN NATÜRLICHES SCHIEFEN SCHIEFES SCHÖNEN SCHÖNES SCHRÄGEN SCHRÄGES SEINEM STOLZEN STOLZES UMS UNSEREM VERHALTENEN VERHALTENES VIELEN VOM WENIGEN WUNDERBAREN WUNDERBARES " & _
        " ZUM "
    Public Const PN = "Easys"
    Public Const PStartUnmöglich = "Der Programmstart ist nicht möglich!"
    Public Const Qs = "Quickstart  Strg+Q"
    Public Const QuickVerbindung = "Quickstartverknüpfung erstellen   Strg+Umschalt+Q"

    Public Const RTon = "Ruheton.wav"
    Public Const RückWBks2txt = "Rückübersetzung von Kurzschrift"

    ''' <summary>
    ''' Two spaces, the BEL character and two more spaces; InDMWahlC begins with this same sequence.
    ''' </summary>
    Public Const Schnitt = "  " & Chr(7) & "  "
    Public Const SchreibFehler = "Das Schreiben auf den Datenträger ist leider nicht möglich!"
    Public Const SenkStrC = "|"
    Const SiebenSpezial = " BITTE 0 WEG WÜRDE "
    Public Const SpeicherDsFürExportTabelleC = "Speichere Datensatz für ExportTabelle   Strg+Umschalt+S"
    Public Const SpeichernC = "Speichern   Strg+S"

    ''' <summary>
    ''' A three-character string holding ACK, BEL and backspace in that order; the leading "" joined
    ''' with + keeps the result a String.
    ''' </summary>
    Const SteuerzeichenZWA = "" + C6 + C7 + C8
    Public Const SucheCM = "Suche nach       Strg+F "
    Public Const sU = "Speichern unter    Strg+U"
    Public Const SuE = "Suchen und Ersetzen...    Strg+E"
    Public Const SuchNach = "        Suche nach: "
    Public Const SynchNichtMöglich = "Die Synchronisation ist aktuell nicht möglich!" & vbNewLine & "In Deiner Cloud ist jedoch eine aktuellere Fassung vorhanden!"
    Public Const SynLstC = "Synonymliste zeigen"

    Public Const TabellenAufbau = "Tabellenaufbau   F1 "
    Public Const TabelleAusBehaltenenRC = "Tabellenaufbau der markierten Datensätze   Strg+Umschalt+Z"
    Public Const TextBaustein = "Textbausteine   F2"
    Public Const TextBausteinDirektC = "Textbaustein Direktaufruf   Umschalt+F2"
    ''' <summary>
    ''' Used with tm1C to tm8C, the eight bookmark captions that follow one pattern: number n jumps
    ''' with Strg+Umschalt+n and is set with Strg+n.
    ''' </summary>
    Public Const TMSprungC = ". Textmarke Strg+Umschalt; Setzen mit Strg+"
    Public Const tm1C = "1. Marke Strg+Umschalt+1 - Setzen mit Strg+1"
    Public Const tm2C = "2. Marke Strg+Umschalt+2 - Setzen mit Strg+2"
    Public Const tm3C = "3. Marke Strg+Umschalt+3 - Setzen mit Strg+3"
    Public Const tm4C = "4. Marke Strg+Umschalt+4 - Setzen mit Strg+4"
    Public Const tm5C = "5. Marke Strg+Umschalt+5 - Setzen mit Strg+5"
    Public Const tm6C = "6. Marke Strg+Umschalt+6 - Setzen mit Strg+6"
    Public Const tm7C = "7. Marke Strg+Umschalt+7 - Setzen mit Strg+7"
    Public Const tm8C = "8. Marke Strg+Umschalt+8 - Setzen mit Strg+8"
    ''' <summary>
    ''' The lines are separated by vbLf alone, except after the ESCAPE sentence, where vbNewLine
    ''' adds a carriage return and line feed and the following vbLf leaves an empty line.
    ''' </summary>
    Public Const TxtHeader = "Dies ist eine Beispieldatei für eine Textdatei. Drücke jetzt die Kontexttaste," & vbLf & _
        "oder Umschalt+F10 um die Befehle zum Speichern oder Editieren  zu sehen!" & vbLf & _
        "Im Einstellungsmenü kann die Dateinamenserweiterung voreingestellt werden!" & vbLf & _
        "Mit ESCAPE wird die Textbearbeitung abgebrochen." & vbNewLine & _
          vbLf & _
        "Dieser Text ist als Information gedacht und kann von Dir nicht geändert werden!" & vbLf & _
        "Änderungen an dieser Datei gehen beim Speichern verloren!"


    Public Const VAbschnittAnspringenC = "Vorherigen Abschnitt anspringen   Umschalt+F4"
    Public Const VRück = "Verlauf rückwärts   Alt+Pfeillinks"
    Public Const VVor = "Verlauf vorwärts   Alt+Pfeilrechts"

    ''' <summary>
    ''' The two leading line breaks put an empty line between the preceding message and this hint; +
    ''' joins the strings here just as &amp; does.
    ''' </summary>
    Public Const WeiterMitLeer = vbNewLine + vbNewLine + "Leertaste oder Enter."
    Public Const WSuch = "Weitersuchen      F3"

    Public Const XMarkierteAusschneiden = "X Markierte Elemente ausschneiden   Strg+X"

    Public Const ZehnTausend = 10000
    Public Const ZeilenAnfangsSuche = "Zeilenanfänge durchsuchen"
    Public Const ZurücknehmenC = "Zurücknehmen   Strg+Z"
    Public Const ZwAblageLeeren = "Zwischenablage leeren   Alt+Z"
    Public Const ZwAblageIstLeer = "Die Zwischenablage ist leer!"

    ''' <summary>
    ''' From here on the Public fields are shared program-wide state; any part of the program can
    ''' change them, and Boolean fields start as False, Integer fields as 0 and String and Array
    ''' fields as Nothing.
    ''' </summary>
    Public AbsatzWeise As Boolean
    Public Achtgedrückt As Boolean

    Public AddiereSpalte As Boolean
    Public AlleRegelnZeigen As Boolean
    Public AlsNetzwerkModulVerfügbar As Boolean
    ''' <summary>
    ''' A String field that is Nothing until assigned, not an empty string.
    ''' </summary>
    Public AmiTagesDatum As String

    Public AnlagenAnsichtIstAktiv As Boolean
    ''' <summary>
    ''' The list is Nothing until a New List(Of UInteger) is assigned, so calling Add or Count
    ''' before that throws a NullReferenceException.
    ''' </summary>
    Public anzahlImap As List(Of UInteger)
    ''' <summary>
    ''' Declared as System.Array, so it can hold an array of any element type and rank, and element
    ''' access goes through late binding or Array methods; it stays Nothing until an array is
    ''' assigned.
    ''' </summary>
    Public ATB As Array
    Public AufnahmeLäuft As Boolean
    Public Ausgeschnitten As Boolean

    Public ÄÖÜAktiv As Boolean '..ÄÖÜ-Vokabel gefunden!? ja: Bedeutung speichern

    Public BitteHochladen As Boolean
    Public BitteDateienZippen As Boolean
    Public BitteOrdnerkopieErstellen As Boolean
    Public BitteRunterladen As Boolean
    Public BitteZippen As Boolean
    ''' <summary>
    ''' Private to Module1, so only Module1's own declarations, including other partial parts, can
    ''' reach it; it starts as Nothing.
    ''' </summary>
    Private BöseWorte As Array

    Public BrailleDruck As Boolean
    Public BrlString As String

    Public CcDurchgang As Boolean
    Public CloudModus As Boolean

    Public DateilisteJetztHochladen As Boolean
    Public DBFokusI As Integer
    Public Demo As Boolean
    Public DiaSchau As Boolean
    Public DirektNachMailenStartmenü As Boolean
    Public DokumentAlsAnlageInMail As Boolean
    Public DruckFontI As Integer
    Public DruckGrößeI As Integer
    ''' <summary>
    ''' An Integer like the I-suffixed fields, but its name has no suffix; the same goes for
    ''' GrößteDsn and InsertBlockLänge.
    ''' </summary>
    Public DrehAktion As Integer

    Public EasysHtml As String '..pfad zu Easys.htm im Programmverzeichnis ermitteln
    Public EasysPhp As String '..        "        Easys.php          "       " 
    Public EDK As Boolean
    Public EDKusDBHeraus As Boolean
    Public EinmalInfoGenügt As Boolean
    Public Einzelwert As Array
    Public ErsteDmZeileSoLassen As Boolean
    Public ErstesElementI As Integer
    Public EtikettenDruckIstAktiv As Boolean
    Public Explorer As Boolean

    Public fEAktiv As Boolean
    Public Fehler As Boolean
    Public fHAktiv As Boolean
    Public FeldbezogenJa As Boolean
    Public FeldErweiterungJa As Boolean
    ''' <summary>
    ''' A Private flag, so code outside Module1 cannot read or set it directly.
    ''' </summary>
    Private FormatierungLäuft As Boolean
    ''' <summary>
    ''' Private and declared as System.Array, so it stays Nothing until Module1's own code assigns
    ''' an array.
    ''' </summary>
    Private FüllWorte As Array
    Public GeändertES As Boolean '..Datei geändert - gilt in vielen Unterprogrammen für RSK und Ersetzen

    Public GibMyAppsVarAus As Boolean
    Public GroßKleinJa As Boolean
    Public GrößteDsn As Integer

    Public HörbuchIstAktiv As Boolean
    Public HtmlAusQuickstartOhneDoppelklick As Boolean

    Public IchBins As Boolean
    Public IchBinsNeuesWortKommt As Boolean
    Public IgnorEnter As Boolean '..Ingnoriere Enter
    Public IgnorGroßKlein As Boolean
    Public ImapKontenzeigen As Boolean
    Public InsertBlockLänge As Integer

    Public IstOkay As Boolean

    Public Jaws As Boolean
    Public JpgAktiv As Boolean

    ''' <summary>
    ''' Private Array field, visible only within Module1 and Nothing until assigned.
    ''' </summary>
    Private KompletterHeader As Array
    Public KommeVomEditor As Boolean
    Public KommeVonWorteingabe As Boolean
    Public KommtVonRskZurück As Boolean
    Public KontaktDBAktiv As Boolean
    Public KopierFehler As Boolean
    ''' <summary>
    ''' A Public Array, so any code can replace the whole array as well as change its elements.
    ''' </summary>
    Public Korr As Array

    Public LöschenImPapierkorbI As Integer
    Public LöschOderMoveDatei As Boolean

    Public MailenAusFE As Boolean
    Public ImapAktiv As Boolean  'siehe Modul16, wird oft als modul gesetzt durch "€imap.mod"
    Public MailModulNeuStarten As Boolean
    Public MailOrdnerLöschen As Boolean
    Public MemoSuche As Boolean
    Public MfErweiterungsSuche As Boolean
    Public MfSuche As Boolean
    Public MgkSuche As Boolean
    Public MitEasysInsNetz As Boolean
    Public MldTasteI As Integer
    Public MMailZufügen As Boolean
    Public MondZeigen As Boolean
    Public MusikLäuft As Boolean

    Public NachMp3Aktiv As Boolean
    Public NDBAnlegen As Boolean
    Public NDMAnlegen As Boolean
    Public NEditAnlegen As Boolean
    Public NeuerNameIstDa As Boolean
    Public NeueWorteDateiBitteLöschen As Boolean
    ''' <summary>
    ''' A String field, unlike most of the flags around it, and it holds Nothing until assigned.
    ''' </summary>
    Public NichtDieAbbildDatei As String
    Public NichtFormatieren As Boolean
    Public NMailschreiben As Boolean
    Public NTerminEintrag As Boolean
    Public NTBSAnlegen As Boolean
    Public NurAktDokument As Boolean
    Public NurFürEditorPrüfen As Boolean
    Public NurExeMp3PdfZipMöglich As Boolean
    Public NurOrdnerZeigen As Boolean

    Public OrdnerLöschenBool As Boolean
    Public OrdnerSammeln As Boolean


    Public PauseIstAktiv As Boolean
    Public Programmierungläuftgerade As Boolean
    Public ProFensterAktiv As Boolean
    Public Puste As String ' für blankAngehängterZeile

    Public RskLäuftGerade As Boolean
    Public RskStoppen As Boolean
    Public RskVonVorne As Boolean
    Public RskWorteSenden As Boolean
    Public RtfAktiv As Boolean


    Public ScanErfolg As Boolean
    Public SatzAnfangstreffer As Boolean
    Public SerienBriefIstAktiv As Boolean
    Public SerienMailAktiv As Boolean
    Public SFIstSichtbar As Boolean
    Public SpalteLöschenIstAktiv As Boolean
    Public SollWortInRsk As Boolean
    Public SpielMarkierungsSnd As Boolean
    Public Spielen As Boolean
    Public Spielen0 As Boolean

    ''' <summary>
    ''' An Integer starting at 0 like the other fields whose names end in I.
    ''' </summary>
    Public SsdUsbCountI As Integer
    Public SteheImProgFenster As Boolean
    Public SupressSound As Boolean

    Public TBSAufrufAusStart As Boolean
    Public TerminTextIstAktiv As Boolean
    Public TextBegrenzungI As Integer
    Public Tm As Array
    Public TuNix As Boolean
    ''' <summary>
    ''' A String field that stays Nothing until some code assigns a value.
    ''' </summary>
    Public TwainDatei As String
    Public TxtDruck As Boolean

    Private v As Array

    Public VonGeburtstagInKontakte As Boolean
    Public WarteAufsEnde As Boolean
    Public WaveMaxAktiv As Boolean

    ''' <summary>
    ''' The remaining flags also default to False and change only when code elsewhere in the program
    ''' assigns them.
    ''' </summary>
    Public ZahlenJa As Boolean
    Public ZeigDMSchalter As Boolean
    Public ZeilenAnfangssucheIstAktiv As Boolean
    Public ZeitJa As Boolean
    Public ZeitAnsageIstAktiv As Boolean

End Module
