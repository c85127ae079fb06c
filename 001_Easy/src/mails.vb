' Keeps the state of a Windows Forms mail window. The class is marked Partial and
' DesignerGenerated. It holds a message list, fixed German interface texts, flags and indexes for
' the current view, and IMAP folder names and message UIDs. The imports let POP3 (OpenPop), IMAP
' (S22.Imap), zip (Ionic.Zip) and System.Net.Mail types be used by short name. All fields are
' private and get their initial values when the form is constructed, before the constructor body
' calls InitializeComponent. Dispose releases the component container before the base form.
Imports Ionic.Zip
Imports OpenPop.Mime
Imports C = Microsoft.VisualBasic.ControlChars
Imports S22.Imap
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.ComponentModel
Imports System.Threading
Imports System.Text
Imports OpenPop.Pop3
Imports System.Diagnostics
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.ApplicationServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class mails
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

#Region "Felder"
    ''' <summary>
    ''' Created empty rather than left as Nothing, so it can be counted or added to without a null
    ''' check.
    ''' </summary>
    Private Messages As New List(Of Message)
    ''' <summary>
    ''' Menu and shortcut texts like this one put the visible label first and the key name after
    ''' three spaces, so both show in one entry.
    ''' </summary>
    Private Const ÄltesteMail As String = "Älteste Mail   Pos1"
    Private AbInMailListe, HtmlFensterIstAn, NurEinKonto As Boolean
    Private Const AnlÖffnen As String = " Anlage öffnen   Enter"
    Private Const AnlZufügen As String = "Anlage zufügen..."
    Private Const AnlAlleSpeichern As String = "Anlagen speichern   Strg+S"
    Private Const CmBodyGruppenAntwort As String = " Beantworten als Gruppenmail   Strg+Umschalt+B"
    Private Const CmBodyArchiviereMailInDM As String = "Speichere Mail in Dokumentmappe   Strg+Umschalt+S"
    Private Const CmBodySpeicherInBeliebigerDM As String = ". Speichere Mail in beliebiger Dokumentmappe   Strg+Punkt"
    Private Const CmBodyBeantworten As String = "Beantworten   Strg+B"
    Private Const CmBodyInfosZurMail As String = "Infos zur Mail - vollständig"
    Private Const CmBodyMailKopf As String = "Kopfdaten anzeigen"
    Private Const cmBodySendeMail As String = "Sende die Mail   Strg+Enter"
    Private Const cmBodySendeMailFremd As String = " Sende Mail über installiertes Mailprogramm   Alt+Enter"
    Private Const CmBodyWeiterleiten As String = "Weiterleiten   Strg+W"
    Private Const DeakC As String = " deaktiviert"
    Private Const EasysTmpDir As String = "estmp0778.tmp"
    ''' <summary>
    ''' Ends with ChrW(7), the ASCII BEL control character, so any text that searches for or splits
    ''' on this marker must include that character.
    ''' </summary>
    Private Const FAWB As String = "Folgende Anlagen waren beigefügt:" & ChrW(7)
    ''' <summary>
    ''' A MIME header block: UTF-8 plain text with 8bit transfer encoding. A tab separates the type
    ''' from its charset parameter, and the lines are joined by CRLF with no CRLF after the last
    ''' one.
    ''' </summary>
    Private Const GesendetesFormat As String = "Content-Type: text/plain;" & vbTab & "charset=utf-8" & vbCrLf & "Content-Transfer-Encoding: 8bit" & vbCrLf & "MIME-Version: 1.0"
    Private Const GrößerRaus As String = "Größerzeichen am Zeilenanfang entfernen"
    ''' <summary>
    ''' These header labels are each padded with spaces to 13 characters, e.g. "BCC:" (4) plus 9
    ''' spaces, so values written after them line up in a column.
    ''' </summary>
    Private Const HAnlagen As String = "Anlagen:     "
    Private Const HAntwortAn As String = "Antworten an:"
    Private Const HAntworten As String = "Antwort an:  "
    Private Const HBCC As String = "BCC:         "
    Private Const HCC As String = "CC:          "
    Private Const hTextBody As String = "Drücke TAB zur rückkehr in die Mailliste" & vbCrLf & "Die Kontext-Taste zur Auswahl weiterer Funktionen!"
    Private Const hTextMailliste As String = "Mail Lesen=TAB," & vbCrLf & "Themen- oder Ordneransicht=Pfeillinks!" & vbCrLf & "Mail löschen=Entf.Mail."
    Private Const hTextThemenliste As String = "Drücke Pfeilrechts für die Mails zu diesem Thema," & vbCrLf & "Ordneransicht=Pfeillinks - Thema löschen=Entf.!"
    Private Const hTextOrdnerebene As String = "Mail- oder Themenliste=Pfeilrechts" & vbCrLf & "Mailabruf=F9 - NeueMail=Strg+M"
    Private Const hTextWeb As String = "Drücke ESCAPE, um zur Mailliste zurück zu kehren." & vbCrLf & "Drücke die Kontexttaste für weitere Funktionen!"
    Private Const iHthmNichtVerfügbarC As String = "In HTML Mails nicht verfügbar!"
    Private Const JüngsteMail As String = "Jüngste Mail   End"
    Private Const KeinBetreffC As String = "kein Betreff"
    Private Const KeineNeuenMailsDa As String = "Du hast keine neuen Nachrichten erhalten!"
    Private Const KeinMailTextC As String = " Kein Mailtext vorhanden"
    Private Const LeseModusC As String = "Lesemodus für Braillezeile"
    Private Const LöschenEndgültig As String = " Element endgültig löschen   Umschalt+Entf."
    Private Const MAdresseInKontakteC As String = "Mailadresse in der Kontakte-DB speichern"
    Private Const MailEntwurf As String = "Mailentwurf speichern   Strg+S"
    Private Const Mailsabrufen As String = "Mails abrufen   F9"
    Private Const mHtml As String = "mail.html"
    Private Const NurEinKontoAbrufenC As String = "1 Mailkonto abrufen"
    Private Const Regeln As String = "Regeln für Mails erstellen..."
    Private Const RegelnAnwenden As String = "A Regeln anwenden"
    Private Const RWA As String = "Die Regeln werden jetzt angewendet"
    Private Const SolltenLinksNichtGehnC As String = "Sollten vorhandene Links nicht funktionieren"
    ''' <summary>
    ''' Includes its own trailing CRLF, so text added after it starts on a new line.
    ''' </summary>
    Private Const uN As String = "--- Ursprüngliche Nachricht ---" & vbCrLf
    Private Const VMP As String = "Verwendetes Mailprogramm: "
    Private Const WähleMailKontenC As String = "Wähle die abzurufenden Mailkonten..."
    Private Const WichtigHoch As String = "Wichtigkeit Hoch"
    Private Const WichtigNormal As String = "Wichtigkeit Normal"
    Private Const WichtigLow As String = "Wichtigkeit Niedrig"
    Private Const XMarkiertesElementAusschneiden As String = "X Markiertes Element ausschneiden   Strg+X"
    Private Const YSpamC As String = "Y Alle Mails dieser Webseite immer löschen?"
    Private AktFeld As Integer = 0
    Private AktPfad As String = ""
    ''' <summary>
    ''' Each Boolean declared without an initializer starts as False.
    ''' </summary>
    Private AktionNeueMailSchreiben, PfeilHochGedrückt, BitteanWindows, BittePosteingangZeigen,
            WartenAufLeertastendruck, LBImmerOhneAnlagen,
            KommeVonThemenWahl, KommeVonF3, KeineAdressenWahl As Boolean
    Private AktpfadDerThemen As String = ""
    Private SFile As String = ""
    Private AlleFiles As String = ""
    Private InReplyString As String = ""
    Private ReplyAdresse As String = ""
    Private AktpfadDerThemenI As Integer = 0
    Private TbsOffset As Integer = 0
    Private Rr As Integer = 0
    Private AlleLöschen, AllenAntworten, BitteWeiterLeiten, Sonderfall, ThemenWahl As Boolean
    Private AnlagenKette As String = ""
    Private AnlagenName As String = ""
    Private EinzelAnlagenName As String = ""
    Private AnlagenSpeichern, AnlagenVorhanden As Boolean
    Private DirektAlsEntwurfSpeichern, SendeLeseBestätigung As Boolean
    ''' <summary>
    ''' The only flag here that starts True; every other Boolean field defaults to False.
    ''' </summary>
    Private EineMinuteGewartet As Boolean = True
    Private iHoleSchleife As Integer = 0
    Private AmiDatum As String = ""
    Private B As String = ""
    Private BEins As Integer = 0
    Private betreff As String = ""
    Private BetreffFürDm As String = ""
    Private Bisher As String = ""
    Private BlockEnde As Integer = 0
    Private BZwei As Integer = 0
    Private DmListenIndex As Integer = 0
    ''' <summary>
    ''' PpVerschiedenes is joined directly to the file name with no separator added, so the result
    ''' names a file in that folder only if the prefix already ends with one.
    ''' </summary>
    Private DomäneKillen As String = PpVerschiedenes & "Domänelöschen.txt"
    Private EingepackteMailadresse As String = ""
    Private EinzelKonto As String = ""
    Private GefundeneAdresse As String = ""
    Private GesendetAn As String = ""
    Private GesendetCC As String = ""
    Private HierZurück As Boolean
    Private hotkeyTrotzHtmlAnsicht As Boolean
    Private iL As Integer = 0
    Private Kopfdaten As String = ""
    Private lb As New System.Reflection.Emit.Label
    Private LBAnf As String = ""
    Private lBestätAdresse As String = ""
    Private LeseBestätigung As Integer
    Private LetzteÄnderungGelöscht As String = ""
    Private LetzteÄnderungGesendet As String = ""
    Private LinksGehenNicht As Boolean
    Private LöschDieMail As Boolean
    Private NurÖffnen As Boolean
    Private x As Integer = 0
    Private ZeigKopfdaten As Boolean
    Private ZTo As String = ""
    Private ÜString As String = ""

    Private LstSuchWort As String = ""
    Private LsvAdrIndex As Integer = 0
    Private LsvOrdIndex As Integer = 0
    Private LsvMailIndex As Integer = 0
    ''' <summary>
    ''' Starts at -1 instead of 0, like MeinAbsenderKotnoI and MerkDirIndex, so the initial value
    ''' differs from the first valid list position.
    ''' </summary>
    Private LsvThemenIndex As Integer = -1
    ''' <summary>
    ''' "Easys".ToString returns the same text. The title is "Mails", two spaces, "Easys", then the
    ''' text of ProgId.
    ''' </summary>
    Private MailFensterTitel As String = "Mails  " & "Easys".ToString & ProgId.ToString
    Private MeinAbsenderKotnoI As Integer = -1
    Private MerkDirIndex As Integer = -1
    Private MerkDirLblHilfeText As String = ""
    Private MsgIdDerAngekommenenMail As String = ""
    Private NeueMailsCount As Integer = 0
    Private Passennoch As Integer = 0
    ''' <summary>
    ''' Not initialized, so it stays Nothing until assigned, and calling a member on it before then
    ''' throws NullReferenceException; AnlListe and SvrOrdner behave the same way.
    ''' </summary>
    Private PopUid As List(Of String)
    ''' <summary>
    ''' Built by the same direct concatenation as DomäneKillen, so the same separator rule applies.
    ''' </summary>
    Private PpVSpamOrdner As String = PpVerschiedenes & "Mails mit externen Dateizugriffen"
    Private RefString As String = ""
    Private Rein As String = ""
    Private ShiftEntf As Boolean
    Private SuchMailAdr As String = ""
    ''' <summary>
    ''' Starts as two characters: a space followed by one double quote.
    ''' </summary>
    Private SendeDatum As String = " """
    Private SvrOrdner As Array
    ''' <summary>
    ''' New String(100) gives upper bound 100, i.e. 101 slots indexed 0 to 100, all initially
    ''' Nothing.
    ''' </summary>
    Private SvrView() As String = New String(100) {}
    Private TeilEinsDerMail As String = ""
    Private Von As String = ""
    Private WähleMailkontoI As Boolean
    Private WeiterSuchen As Boolean
    Private AnlListe As List(Of Attachment)
    Private KommeVonTv As Boolean
    Private KommeVonLstImap As Boolean
    ''' <summary>
    ''' IMAP UIDs are unsigned 32-bit values, so this field, ImapUid and the two UID lists use
    ''' UInt32 rather than Integer.
    ''' </summary>
    Private lI As UInt32 = 0
    Private HeaderKomplett As String = ""
    Private IDl As New List(Of UInt32)
    Private IDlKill As New List(Of UInt32)
    Private ImapEntwurfsOrdner As String = ""
    Private ImapGesendetOrdner As String = ""
    Private ImapPapierkorbOrdner As String = ""
    Private ImapPosteingangsOrdner As String = ""
    Private ImapKonto As String = ""
    Private ImapMailname As String = ""
    Private ImapUid As UInt32 = 0
    ''' <summary>
    ''' Four lines joined by CRLF, with no CRLF after the last line.
    ''' </summary>
    Private Const ImapGesperrteOrdner As String = "Ordner für den Posteingang (Inbox)" & vbCrLf &
                "Ordner für Deine Entwürfe (DRAFTS)" & vbCrLf &
                "Ordner für die gelöschten Mails (Papierkorb, Trash, Deleted Messages)" & vbCrLf &
                "Ordner für deine gesendeten Mails (GesendeteMails, Sent, Gesendete Objekte"
    ''' <summary>
    ''' Both status texts end with two spaces, so text appended directly after them stays separated.
    ''' </summary>
    Private Const DBN As String = "Offline  "
    Private Const DBO As String = "Online  "
    Private QuellOrdnerImap As String = ""
    Private Const RausAusMailliste As String = "Schließe die Mailliste   Pfeil-links"
    Private Const ReinInOrdner As String = "Öffne den Ordner   Pfeil-rechts"
    Private Const MMEinfügen As String = "Markierte Mails einfügen   Strg+V"
    Private Nummer As Long = 0
    Private StatusA As String = ""
    Private StatusB As String = ""
    Private StatusC As String = ""
    Private Gesperrt As Integer = 0
    Private Const ZeigGelöschteMails As String = "Zeige Deine gelöschten Mails   Strg+Z"
    Private Const KZugriff As String = "Aktuell hast Du keinen Zugriff auf Dein Imap-Konto!"
    Private PopOderImap As String = ""
    Private OnlineStatus As Boolean
#End Region

    ''' <summary>
    ''' Field initializers above run before this body, so values such as DomäneKillen are already
    ''' set when InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The attribute makes the debugger step over this method as non-user code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures the base form is disposed even if disposing the container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose (disposing True) and only if
            ' it was created; finalizer-time calls skip managed components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
