' Declares the state of a Windows Forms form: its list boxes, list view, rich text box, context
' menus, timers and a background worker with its status controls, a large set of string constants,
' and the flags and arrays its code shares. Most constants are German command keywords and user
' messages, and several are built with Chr(7), the BEL control character, which joins words inside
' one keyword. Every field is a class member, so all handlers of the form read and write the same
' flags, and a flag set in one event stays set until some code clears it. The Boolean fields start
' False and the System.Array fields start as Nothing.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Net
Imports System.Runtime.InteropServices
Imports CommonMark
Imports Ionic.Zip
Imports Microsoft.VisualBasic.Logging
Imports System.Threading
Imports S22.Imap
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports OpenPop.Pop3
Imports System.Net.NetworkInformation

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class db
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Container for designer components such as the timers and context menus; it stays Nothing
    ''' until it is assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets methods of this form attach to these controls' events through Handles
    ''' clauses, and assigning a new instance to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents LstKonten As ListBox
    Friend WithEvents LsvTab As ListView
    Friend WithEvents RDS As RichTextBox
    Friend WithEvents cm As ContextMenuStrip
    Friend WithEvents CmBlock As ContextMenuStrip
    Friend WithEvents CmBlockRPro As ContextMenuStrip
    Friend WithEvents CmBlockLsv As ContextMenuStrip
    Friend WithEvents LstSpalten As ListBox
    Friend WithEvents LstDSB As ListBox
    Friend WithEvents LstOrtsWahl As ListBox
    ''' <summary>
    ''' Both are Windows Forms timers, so their Tick events run on the UI thread and their handlers
    ''' can touch the controls directly.
    ''' </summary>
    Friend WithEvents TimerBalken As System.Windows.Forms.Timer
    Friend WithEvents TimerSpielProgrammierung As System.Windows.Forms.Timer
    Friend WithEvents TxtStatus As TextBox
    ''' <summary>
    ''' The BackgroundWorker runs DoWork on a pool thread, so updates to the three controls below
    ''' from that work must go through ReportProgress or Invoke. BGMailProgressbar is a Label, so
    ''' any progress shown there is text rather than a bar.
    ''' </summary>
    Friend WithEvents BGMail As ComponentModel.BackgroundWorker
    Friend WithEvents BGMailMld As TextBox
    Friend WithEvents BGMailCancel As Button
    Friend WithEvents BGMailProgressbar As Label

    ''' <summary>
    ''' BEL and BSP hold the control characters Chr(7) and Chr(8), and wahr and nein are German
    ''' aliases for True and False.
    ''' </summary>
    Private Const BEL = Chr(7), BSP = Chr(8), wahr = True, nein = False
    ''' <summary>
    ''' Dim at class level declares private fields, the same as Private.
    ''' </summary>
    Dim blSuccess As Boolean
    Dim result As Boolean
    ''' <summary>
    ''' t7 is the shared prefix "Taste" plus BEL. The three key constants below repeat that text
    ''' literally and do not reference t7, so changing t7 alone leaves them unchanged.
    ''' </summary>
    Private Const t7 = "Taste" & Chr(7)
    Private Const TasteEnter = "Taste" & Chr(7) & "Enter"
    Private Const TasteEsc = "Taste" & Chr(7) & "Escape"
    Private Const TasteSpace = "Taste" & Chr(7) & "Space"
    ''' <summary>
    ''' Warns that the user has programmed an endless loop and that saving with Ctrl+S will make the
    ''' PC hang. vbCrLf splits the warning into two lines.
    ''' </summary>
    Private Const AchtungEndlosSchleifeC = "Achtung, Du hast eine EndlosSchleife programmiert!" + vbCrLf + "Beim Speichern mit Strg+S hängt sich Dein PC auf!"
    Private Const AFVonDsBisDsC = "AddiereFeldwerteVonDsnBisDsn"
    Private Const AmiDatum = "Datum.KonvertInsAmiFormat"
    Private Const AmiDatumZurück = "Datum.KonvertAmiFormatNachEasys"
    ''' <summary>
    ''' A fixed run of one repeated character, so its length alone sets how wide the text is.
    ''' </summary>
    Private Const Balken = "ŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸŸ"
    Private Const DaHinterEinF = " = Dahinter einfügen?"
    Private Const DavorEinF = " = Davor einfügen?"
    ''' <summary>
    ''' Both messages begin with vbCrLf, so when appended to a preceding message, the reason and the
    ''' notice that the programming run ends start on their own lines.
    ''' </summary>
    Private Const DENM = vbCrLf + "Der Datenexport ist daher nicht möglich!" + vbCrLf + "Der Programmierlauf wird beendet!"
    Private Const DINM = vbCrLf + "Der Datenimport ist daher nicht möglich!" + vbCrLf + "Der Programmierlauf wird beendet!"
    Private Const eB = "EingabeBox"
    Private Const eBMld = "EingabeBoxMeldung"
    Private Const EDKNachProgC = "EasysDoppelklickNachProgrammierlauf"
    Private Const EtikettenfelderC = " Zuname C.O Vorname Anrede Straße Ort "
    ''' <summary>
    ''' The names are separated and framed by single spaces, so searching for " Addieren " matches
    ''' only that whole name.
    ''' </summary>
    Private Const ExParam = " Addieren Ersetzen Felderweiterung FügeAn Dividieren Multiplizieren Subtrahieren "
    Private Const ExpInDB = "ExportiereInDieDatenbank"
    Private Const FeldOderVariablenZuweisung = "weisung)"
    ''' <summary>
    ''' Help text for the filter syntax. A plain word means identical, a trailing * means "begins
    ''' with", a leading * means "contains", ? means any entry, # means empty, and &lt; and &gt;
    ''' compare. A leading ) means "does not contain", and bisDatum, vomDatum and v-bDatum set date
    ''' bounds. The number of underscores gives the required length, so "___" asks for exactly three
    ''' characters.
    ''' </summary>
    Private Const FilterC = "Folgende Filterkriterien stehen zur Verfügung:" + vbCrLf +
        "Das Filterwort soll mit dem FeldInhalt identisch sein!" + vbCrLf + vbCrLf +
        "Der FeldInhalt soll mit dem Filterwort beginnen," + vbCrLf +
        "schreibe hinter das Filterwort direkt einen Stern!" + vbCrLf + vbCrLf +
        "Der FeldInhalt soll irgendwo das Filterwort enthalten," + vbCrLf +
        "schreibe direkt vor das Filterwort einen Stern!" + vbCrLf + vbCrLf +
        "Der FeldInhalt soll irgend einen Eintrag haben," + vbCrLf +
        "schreibe ins Feld ein Fragezeichen." + vbCrLf + vbCrLf +
        "Das Feld soll leer sein," + vbCrLf +
        "schreibe ins Feld ein Nummernzeichen!" + vbCrLf + vbCrLf +
        "Der FeldInhalt soll kleiner als das Filterwort sein," + vbCrLf +
        "schreibe direkt vor das Filterwort ein Kleinerzeichen!" + vbCrLf + vbCrLf +
        "Der FeldInhalt soll größer als das Filterwort sein," + vbCrLf +
        "schreibe direkt vor das Filterwort ein Größerzeichen!" + vbCrLf + vbCrLf +
        "Der FeldInhalt soll das Filterwort nicht enthalten," + vbCrLf +
        "schreibe direkt vor das Filterwort eine KlammerZu!" + vbCrLf + vbCrLf +
        "Der FeldInhalt soll früher oder gleich mit dem Filterdatum sein," + vbCrLf +
        "schreibe vor das Filterdatum ""bisDatum ""!" + vbCrLf + vbCrLf +
        "Der FeldInhalt soll später oder gleich mit dem Filterdatum sein," + vbCrLf +
        "schreibe vor das Filterdatum ""vomDatum ""!" + vbCrLf + vbCrLf +
        "Der FeldInhalt soll zwischen zwei Filterdaten liegen," + vbCrLf +
        "schreibe vor die 2 Datumsangaben ""v-bDatum ""!" + vbCrLf + vbCrLf +
        "Der Feldinhalt soll eine bestimmte Länge haben," + vbCrLf +
        "schreibe ins Feld so viele ""_"", wie Zeichen gewünscht sind!"
    Private Const FInhalteÄndern = "FeldinhalteÄndern"
    Private Const FSchleife = "Feld.Schleife"
    Private Const FNameSchleife = "FeldName.Schleife"
    Private Const FügeAnVar = "FügeAnDieVariable"
    Private Const FZähler = "Feld.Zähler"
    Private Const FNameZähler = "FeldName.Zähler"
    ''' <summary>
    ''' BEL joins "SF.AktionLinieUndSpalte" to the words that follow, and the keyword ends in "
    ''' then" like the other If keywords.
    ''' </summary>
    Private Const IfAktionLinieSpaltec = "If SF.AktionLinieUndSpalte" & Chr(7) & "sind erfüllt then"
    Private Const IfEndeC = " gedrückt then"
    ''' <summary>
    ''' IfEnterC equals "If " &amp; TasteEnter &amp; IfEndeC: "If ", then "Taste" + BEL + "Enter",
    ''' then " gedrückt then". IfEscC and IfLeerC follow the same pattern with Escape and Space,
    ''' matching TasteEsc and TasteSpace.
    ''' </summary>
    Private Const IfEnterC = "If Taste" & Chr(7) & "Enter gedrückt then"
    Private Const IfEscC = "If Taste" & Chr(7) & "Escape gedrückt then"
    Private Const IfLeerC = "If Taste" & Chr(7) & "Space gedrückt then"
    Private Const IgnoriereNummernzeichenZeilen = "IgnoriereDieNummernzeichenZeilen"
    Private Const ImpAusDB = "ImportiereAusDerDatenbank"
    Private Const JahresAbstandC = "Datum.Jahresabstand"
    Private Const J6PTE = "Jaws6PunkteCursor"
    Private Const J78PTE = "Jaws78PunkteCursor"
    Private Const JSA = "JawsSpracheAusschalten"
    Private Const JSE = "JawsSpracheEinschalten"
    Private Const KDSAlleLinksbündig = "Konvert.Alle.Felder.Linksbündig"
    Private Const KDsGroß = "Konvert.Datensatz.Groß"
    Private Const KDsKlein = "Konvert.Datensatz.Klein"
    ''' <summary>
    ''' Every tone name is framed by spaces. Searching for " Pc " therefore finds only Pc and not
    ''' Pcis or PcHoch, because in those names the text continues after "Pc" instead of hitting a
    ''' space.
    ''' </summary>
    Private Const Klaviertöne = " Pa PaDreiklang Pais Pc PcDreiklang PcDreiklangHoch PcHoch Pcis Pd PdDreiklang Pdis Pe PeDreiklang Pf PfDreiklang Pfis Pg PgDreiklang Pgis Ph PhDreiklang PTusch PTusch1 PTusch2 PTusch3 "
    Private Const KonZeichZuVar = "Konvert.Zeichenkette.in.Variable"
    ''' <summary>
    ''' Holds "Keine" + BEL + "Zahl then", which ends in " then" like the If keywords above.
    ''' </summary>
    Private Const kZ = "Keine" + Chr(7) + "Zahl then"
    Private Const KZahlInDatum = "Konvert.ZahlInEinDatum"
    Private Const LadeauswahlDateiC = "LadeAuswahlDatei"
    Private Const LadeUndZeigeDatei = "LadeUndZeigeDieDatei"
    Private Const LöschFE = "LöscheDieFelderweiterungZumFeld"
    Private Const LVAL = "LadeVariableAlsListe"
    Private Const lddConst = "LadeDieDatei"
    Private Const LöschDieDatei = "LöscheDieDatei"
    Private Const lZAlsWort = "Leerzeichen"
    Private Const MathNKW = "Math.NachkommawertEntfernen"
    Private Const MathR2 = "Math.RundeZweistellig"
    Private Const Mathz1 = "Math.Zufallszahl1stellig"
    Private Const Mathz2 = "Math.Zufallszahl2stellig"
    Private Const Mathz3 = "Math.Zufallszahl3stellig"
    Private Const MonatsAbstandC = "Datum.Monatsabstand"
    ''' <summary>
    ''' MsgAutoCloseC and SFGC end in BEL followed by "=", so the keyword name, BEL and the equals
    ''' sign form one piece of text ahead of the value.
    ''' </summary>
    Private Const MsgAutoCloseC = "MsgBox.Millisekunden" + Chr(7) + "="
    Private Const NächsterText = " gehe zum nächsten Text   F4"
    Private Const NeuerFeldname = "    Neuer Feldname: "
    ''' <summary>
    ''' This list is also framed by single spaces, so each name can be found as a whole word, and "
    ''' Konvert.Groß " does not match inside " Konvert.Wortanfänge.Groß ".
    ''' </summary>
    Private Const NurDreiMembersZulässig = " EingabeBox Konvert.Anfang.Groß Konvert.EntferneLeerräume Konvert.Gesperrt Konvert.Groß Konvert.Klein Konvert.Wortanfänge.Groß Math.NachkommawertEntfernen Math.RundeZweistellig "
    Private Const OberstesFeld = "Oberstes Datenfeld   Strg+O"
    Private Const oRand = 0
    Private Const pAbbruch = "ProgrammierlaufAbbrechen"
    Private Const pFehlerton = "PlayFehlerton"
    Private Const pKontrollton = "PlayKontrollton"
    Private Const pEndezeichen = "*** ENDE ***"
    Private Const PSN = "Die Parameteranzahl stimmt nicht! "
    Private Const PSpielSoundC = "PlaySpieleSound"
    Private Const pWarnton = "PlayWarnton"
    Private Const pZeileLöschen = "Programmierzeile löschen   Strg+Y"
    Private Const SFAbPosZeichen = "SF.schreibAbPosDieVariable"
    Private Const SFAufPosZeich = "SF.schreibAufPosDasZeichen"
    Private Const SFFüllenMit = "SF.füllenMitDemZeichen"
    Private Const SFGC = "SF.Größe" + Chr(7) + "="
    Private Const SFLeeren = "SF.löschen"
    Private Const SfMsg = "SF.MsgBox"
    Private Const SFFokusAufPos = "SF.SetzeFokusAufPosition"
    Private Const SFLesePosZeich = "SF.LesevonPosDasZeichen"
    Private Const SMailNMöglich = vbCrLf + "Der Serienmailversand ist nicht möglich!"
    Private Const SICDatei = "SucheImComputerDieDatei"
    Private Const SpeicherInDS = "SpeicherIn.Datensatz"
    Private Const SpeicherMgnrDSInFE = "Speicher_MGNR_DS.InFelderweiterung"
    Private Const SpeicherMgnrImFeld = "Speicher_MGNR_DS.ImFeld"
    Private Const SpeicherFE = "SpeicherFelderweiterungInVariable"
    Private Const SpeicherInEZ = "SpeicherIn.einzeilig"
    Private Const SpeicherInMZ = "SpeicherIn.mehrzeilig"
    Private Const SpeicherInEZA = "SpeicherIn.einzeilig.anhängen"
    Private Const SpeicherInMZA = "SpeicherIn.mehrzeilig.anhängen"
    Private Const SpiegeleDS = "SpiegeleDsnAufDsn"
    Private Const SpielenC = "Spielprogrammierung"
    Private Const SuchFreieMGNR = "Suche_freie_MGNR"
    Private Const SuchMgnrDS = "Suche_MGNR_DS"
    Private Const TagesAbstandC = "Datum.Tagesabstand"
    Private Const TeilVarAus = "TeilVariableAus"
    Private Const UDatImFeld = "Ungültiges Datum im Feld "
    Private Const UnerlaubtAfü = "LadeDieDatei MsgBox "
    Private Const UnteresFeld = "Unterstes Datenfeld   Strg+U"
    ''' <summary>
    ''' Every extension is framed by dots. ".doc." matches only doc, because docx is listed as its
    ''' own ".docx." entry.
    ''' </summary>
    Private Const unzulässigeEndung = ".bmp.csv.dat.doc.docx.jpeg.jpg.htm.html.mp3.mp4.pdf.rtf.wav."
    Private Const VdF = "VerteileDasFeld"
    Private Const VdV = "VerteileDieVariable"
    Private Const VFEInFeld = "VerschiebefelderweiterungInFeld"
    Private Const VFeldinFE = "VerschiebeFeldinhaltInFelderweiterung"
    Private Const VglZweiVariablenC = "VergleicheZweiVariablen"
    Private Const WAbstandC = "Datum.Wochenabstand"
    Private Const WTagKurz = "Wochentag.Kurz"
    Private Const WTagLang = "Wochentag.Lang"
    Private Const ZidPrxDatei = vbCrLf + "PRX "
    Private Const ZVAL = "ZeigeVariableAlsListe"
    Private Const zHöhe = 4
    Private Const ZhZ = "Zähler.hochzählen"
    Private Const ZrZ = "Zähler.runterzählen"

    ''' <summary>
    ''' These switches are fields of the form, so each keeps its value across events and method
    ''' calls until code resets it.
    ''' </summary>
    Private AfüAktiv As Boolean
    Private AlleFeldinhalteLöschen As Boolean
    Private Analyse As Boolean
    Private AnhängenAnDatei As Boolean
    Private BefehleFelderVariablenSammeln As Boolean                                'Felder und Variablen werden in Activate.Befehle gesammelt.
    Private BitteEinfügen As Boolean
    Private BsFelder As Array                                                       'gibt den Bildschirm mit allen Felder und Variablen in der Reihnefolge des Bildschirms aus.

    Private DbIstKaputt As Boolean
    Private DSLöschen As Boolean
    Private DsnVorhanden As Boolean                                                 'wird nach ladeZeigeAuswahl(erg) auf .True gesetzt. Dann müssen die Datensatz bezogenen Buttons
    Private EhrenRunde As Boolean
    Private elseEinsErfüllt As Boolean
    Private Erfüllt As Boolean
    Private eSchrittAktiv As Boolean
    Private F4Gedrückt As Boolean
    Private F8Gedrückt As Boolean
    ''' <summary>
    ''' Fields declared As Array are System.Array, so their elements come back typed as Object. Each
    ''' field is Nothing until an array is assigned.
    ''' </summary>
    Private Feld As Array
    Private FeldSprung As Boolean
    Private FHGeändert As Boolean
    Private fHilfe As Array
    Private FügeZuExportliste As Boolean
    Private Geändert As Boolean
    Private GFelder As Array
    Private GFelderw As Array
    Private IfEinsErfüllt As Boolean
    Private IgnorSubAlleFelderSammeln As Boolean
    Private IstEinFeld As Boolean                                                   'gibt an, ob man sich aktuell in einem Feld befindet.
    Private jZ As Array                                                             'JumpZeilen = Sprungzeilen, also die Zeilen in denen gesprungen wird. Das wird zur Haltung festgehalten.
    Private KeineFelderSammeln As Boolean
    Private KommeVonF3 As Boolean
    Private KommeVonStrgA As Boolean
    Private KontaktUploadIstNötig As Boolean
    Private LadeVonPlatte As Boolean
    Private LdD As Array
    Private LinksStehtEasysVarName As Boolean
    Private LinksStehtFeld As Boolean
    Private LinksStehtFNameSchleife As Boolean
    Private LinksStehtFSchleife As Boolean
    Private LinksStehtVariable As Boolean
    Private MachDSTabelle As Boolean
    Private MannJa As Boolean
    Private NichtSpeichern As Boolean
    Private NichtVCountHochzählen As Boolean
    Private NurHinterOperatorZulässig As Boolean
    Private OrtsFeldAktiv As Boolean
    Private pArray As Array
    Private pL As Boolean                                                           'checkt, ob ein Programmierlauf aktiv ist.
    Private PGeändert As Boolean
    Private RechtsStehtEasyVarName As Boolean
    ''' <summary>
    ''' The only Integer among these flags; it sits beside the Boolean RechtsStehtEasyVarName of the
    ''' same base name.
    ''' </summary>
    Private RechtsStehtEasyVarNameI As Integer
    Private RechtsStehtFeld As Boolean
    Private RechtsStehtVariable As Boolean
    Private RTeile As Array
    Private SchleifeLäuft As Boolean
    Private SfMsgIstDa As Boolean
    Private ShiftPress As Boolean
    Private SsF As Array                                                            'sofortige Suche Felder
    Private VonDsnBisDsnIstAktiv As Boolean
    Private VornameFeldIstAktiv As Boolean
    Private ZeigDirektDSN As Boolean
    Private ZeigeNichtDateieinfügenDialog As Boolean
    Private ZurückZumStartmenü As Boolean

End Class
