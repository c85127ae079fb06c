Partial Public Class einstellungen
    'Dieses Modul ist zu Verwaltung sämtlicher Einstellungen gedacht
    'Ein Wechsel bei jeder Einstellung von nein auf ja schaltet die Einstellung um

    Private Const Allg As String = "Allgemein "
    ''' <summary>
    ''' A setting is found only by its node text. Tv_KeyPress matches the selected node's text
    ''' against these constants and arrays, so changing a text here means changing every Case label
    ''' that spells it out.
    ''' </summary>
    Private Const AWSignaturc As String = "Antwort- und Weiterleitungsdesigner"
    ''' <summary>
    ''' Input prefixes are padded to 20 characters because Tv_KeyPress compares only the first 20
    ''' characters of the node text. A prefix of any other length never opens its prompt.
    ''' </summary>
    Private Const BrlBreiteC As String = "Zeichen pro Zeile   "
    Private Const BrlSchnittStelleC As String = "aktuell unbelegt"
    ''' <summary>
    ''' Same 20-character rule as BrlBreiteC. With BrlSeiteI at 30 the node reads "Zeilen pro Seite
    ''' 30", and cutting that to 20 characters gives back exactly this prefix.
    ''' </summary>
    Private Const BrlSeiteC As String = "Zeilen pro Seite    "
    Private Const bM As String = "Blitzmeldungen "
    Private Const BZeilenBreiteC As String = "BraillezeilenBreite "
    Private Const DNE As String = "Dateinamen automatisch ergänzen "
    Private Const FE As String = "DB Felderweiterung"
    Private Const FestplattenWarnungC As String = "Warnung, wenn Festplatte zu klein ist"
    Private Const FTS As String = "Termine Festtagssound"
    Private Const ImapAnlZeigenC As String = "Anlagen bei Imap-Konto anzeigen"
    ''' <summary>
    ''' These are two-state texts. Index 0 holds the "nicht aktiviert" form and index 1 the
    ''' "aktiviert" form, chosen by the matching global flag, which must therefore be 0 or 1.
    ''' </summary>
    Private ImapZeigeAnlagenAn(1) As String
    Private Const MailordnerC As String = "Nach den Regeln die gefüllten Ordner zeigen"
    ''' <summary>
    ''' InitializeTreeView picks the text by GefüllteMailOrdnerI, and the Mailordner toggle flips
    ''' that flag. The flag's name differs from this array's, so when renaming, follow the index and
    ''' not the name.
    ''' </summary>
    Private Mailordner(1) As String
    Private Const NotifyC As String = "Automatische Prüfung auf neue Mails"
    ''' <summary>
    ''' NotifyI picks the text in InitializeTreeView, and the Notify case in Tv_KeyPress flips it.
    ''' </summary>
    Private Notify(1) As String
    Private Const GStilC As String = "Guten Schreibstil beachten"
    Private GStilJaNein(1) As String
    Private Const HAF As String = "DB Hilfstext für aktuelles Feld"
    Private Const HSS As String = "Zeitsignal zur halben Stunde"
    ''' <summary>
    ''' Written into LblHilfe when the form loads and again after a node collapses. In both places
    ''' this happens only while SprechblasenI is 1.
    ''' </summary>
    Private Const hTextHauptknoten As String = "Zum Öffnen Doppelklick oder Pfeilrechts"
    Private Const KalenderOnlineC As String = "Terminkalender in Deiner Cloud speichern"
    ''' <summary>
    ''' KalenderOnlineI picks the text. The node sits under the cloud root together with
    ''' KontakteOnline and NotizenOnline.
    ''' </summary>
    Private KalOnline(1) As String
    Private Const KontaktC As String = "Kontakte in Deiner Cloud speichern"
    Private KontakteOnline(1) As String
    Private Const LZAmZeilenEndeC As String = "Leerzeichen am Zeilenende löschen"
    ''' <summary>
    ''' LZAmZeilenEndeI picks the text. The node sits under the general root, not under the text
    ''' root.
    ''' </summary>
    Private lzZeilenende(1) As String
    Private Const nA As String = " nicht aktiviert"
    Private Const NotizenOnlineC As String = "Notizen in Deiner Cloud speichern"
    Private NotizenOnline(1) As String
    Private Const NotizOhneRspC As String = "Notizen mit Rechtschreibprüfung erstellen"
    ''' <summary>
    ''' NotizenOhneRSPI picks the text. Despite the flag's name, index 1 is the text saying notes
    ''' are created with spell checking.
    ''' </summary>
    Private NotizenOhneRsp(1) As String
    Private Const NTC As String = "Namenstage im Terminkalender anzeigen"
    ''' <summary>
    ''' NamenstagI picks the text. The short array name is used as it stands in both the tree
    ''' builder and the toggle.
    ''' </summary>
    Private nt(1) As String
    ''' <summary>
    ''' RspOhneGroßschreibungI picks the text, not a flag named after this array.
    ''' </summary>
    Private RSPOG(1) As String
    Private Const PauC As String = "Automatische Prüfung auf Updates"
    ''' <summary>
    ''' Ends in a blank, so each Randton text has a space before its number. Example: index 3 gives
    ''' "Editor Ranton auf Position 15".
    ''' </summary>
    Private Const RAP As String = "Editor Ranton auf Position "
    Private Const RspOhneGroßC As String = "Rechtschreibprüfung ohne Groß-Klein-Schreibung"
    Private Const SAnsage As String = "Editor Seitenansage"
    Private Const SS As String = "Zeitsignal zur vollen Stunde"
    Private Const WBRO As String = "Allgemein Warnton bei wichtigen Operationen"
    Private Const AnsageHalbC As String = "Zeitansage zur halben Stunde"
    Private AnsageHalb(1) As String
    Private Const AnsageVollC As String = "Zeitansage zur vollen Stunde"
    Private AnsageVoll(1) As String
    ''' <summary>
    ''' Text of root node 0. Like every root text it matches no Case label in Tv_KeyPress, so
    ''' pressing space on a root changes nothing, while Enter still saves.
    ''' </summary>
    Private Const ÜAllgemein As String = "Allgemeine Einstellungen"
    Private Const AKTW As String = "Autokorrektur -texte -wortanfänge"
    ''' <summary>
    ''' AutoTextI picks the text. A separate array, AutoKorTextWortAnfang, holds the texts of the
    ''' sound toggle, whose wording is similar.
    ''' </summary>
    Private AutoTextJaNein(1) As String
    Private SatzAnfang(1) As String
    Private NimmInstallBrowser(1) As String
    ''' <summary>
    ''' NotizI picks the text.
    ''' </summary>
    Private NotizAufruf(1) As String
    Private Const RSKC As String = "Rechtschreibprüfung"
    ''' <summary>
    ''' RskAktiv picks the text. Its toggle case spells the two texts out as literals instead of
    ''' reading them from this array.
    ''' </summary>
    Private RskJaNein(1) As String
    ''' <summary>
    ''' RskHotkeySound picks the text. This node is the first child of the sounds root.
    ''' </summary>
    Private RskHotKey(1) As String
    Private Const SIG As String = "Satzanfänge in Großbuchstaben"
    Private Const SilbTrennungC As String = "Silbentrennung"
    Private SilbTrenn(1) As String
    ''' <summary>
    ''' UpdatecheckI picks the text, and its node is the first child of the general root.
    ''' </summary>
    Private Updatecheck(1) As String
    Private Const SoundSchemaC As String = "Soundschema "
    ''' <summary>
    ''' Five schemes, indices 0 to 4, matching the wrap at 5 in the sound scheme toggle.
    ''' SoundSchemaI must stay in that range when the tree is built.
    ''' </summary>
    Private SoundSchema(4) As String
    ''' <summary>
    ''' StartInfoI picks the text.
    ''' </summary>
    Private Startinfo(1) As String
    Private Const StartinfoC As String = "Startinformation anzeigen"
    ''' <summary>
    ''' Ends in a blank. The node text is this prefix plus the SMaschine entry at the index that
    ''' SuchmaschineStr holds as text, and the cycle in Tv_KeyPress rebuilds it in the same form.
    ''' </summary>
    Private Const SmC As String = "Suchmaschine wählen "
    Private Const TagesSpruch As String = "Tagesspruch beim Programmstart anzeigen"
    ''' <summary>
    ''' SpruchI picks the text.
    ''' </summary>
    Private TSpruch(1) As String
    ''' <summary>
    ''' Root 1 of the tree. Its children are found through the padded prefixes BrlBreiteC and
    ''' BrlSeiteC, not through two-state arrays.
    ''' </summary>
    Private Const ÜBrl As String = "Brailledruckeinstellungen"
    Private Const ÜDB As String = "Datenbanken"
    ''' <summary>
    ''' DBFokusI picks the text. Its toggle case lists both texts as literals, so they must change
    ''' together with the texts set in einstellungen_Load.
    ''' </summary>
    Private DBFokus(1) As String
    Private Const FBWB As String = "Fokusposition beim DS-Wechsel beibehalten"
    Private DbSFB(1) As String
    Private Const DBFbC As String = "Feldbezogene Suche"
    Private DbSFE(1) As String
    Private Const DBFeC As String = "Felderweiterungssuche"
    Private DbSGG(1) As String
    Private Const DbSGGC As String = "GroßKleinschreibung bei Suche beachten"
    Private Const ÜDrucken As String = "DruckschriftAuswahl und Größe"
    ''' <summary>
    ''' Holds bare font names, so the node text is just "Arial" or "Courier". DruckFontI also
    ''' indexes this array in the width warning of EinstellungenSpeichern, so it must be 0 or 1
    ''' there as well.
    ''' </summary>
    Private DruckFont(1) As String
    Private Const ÜFtp As String = "FTP Einstellungen"
    ''' <summary>
    ''' FTP prefixes padded to 20 characters. The node text is the prefix plus the stored value, and
    ''' a new entry replaces only the value part.
    ''' </summary>
    Private Const FtpBenutzername As String = "Benutzername        "
    Private Const FTPPasswort As String = "Passwort            "
    Private Const FTPDomäne As String = "Domäne              "
    Private Const üMail As String = "Mails"
    ''' <summary>
    ''' QuotingI picks the text.
    ''' </summary>
    Private Quoten(1) As String
    Private Const QZJaNein As String = "Antwort und weitergeleitete Mail mit Größer-Zeichen versehen"
    ''' <summary>
    ''' Ends in a blank. The mail view node is this prefix plus one MailAnsicht entry. Example:
    ''' MailAnsichtI 2 gives "Geordnet nach Themen".
    ''' </summary>
    Private Const mD As String = "Geordnet nach "
    Private Const LBA As String = "Immer eine Lesebestätigung anfordern"
    ''' <summary>
    ''' LBAnfordernI picks the text.
    ''' </summary>
    Private LBAnfordern(1) As String
    Private Const LBS As String = "Immer eine Lesebestätigung versenden"
    ''' <summary>
    ''' LBSendenI picks the text.
    ''' </summary>
    Private LBSenden(1) As String
    ''' <summary>
    ''' Order matters here. Indices 2 and 3 are the topic views, which EinstellungenSpeichern
    ''' recognises as values above 1.
    ''' </summary>
    Private MailAnsicht(3) As String
    ''' <summary>
    ''' einstellungen_Load copies these four texts into MailAnsicht in this order, so the stored
    ''' MailAnsichtI values 0 to 3 map to them in turn.
    ''' </summary>
    Private Const WerWasAnWann As String = "Von Betreff An Datum"
    Private Const WerWasDatumnAnl As String = "Von Betreff Datum Anlagen"
    Private Const Thema As String = "Themen"
    Private Const ThemaOhnePostEingang As String = "Themen ohne Posteingang"
    ''' <summary>
    ''' Stays -1 until the form is shown, so the topic-view check in EinstellungenSpeichern cannot
    ''' fire before then.
    ''' </summary>
    Private BisherigeEinstellung As Integer = -1
    Private Const RAnwendenC As String = "Regeln direkt beim Mailabruf anwenden"
    ''' <summary>
    ''' MailRegelnI picks the text.
    ''' </summary>
    Private MailRegeln(1) As String
    Private Const ÜOKZAngabe As String = "Ordnerkurzangaben festlegen für"
    ''' <summary>
    ''' Folder shortcut prefixes, each exactly 20 characters long. Example: with OKAKomma holding
    ''' "D:\Daten" the node reads "Für Komma           D:\Daten", and cutting it to 20 characters
    ''' yields this prefix again.
    ''' </summary>
    Private Const oKurzKomma As String = "Für Komma           "
    Private Const OKurzSemikolon As String = "Für Semikolon       "
    Private Const OKurzPunkt As String = "Für Punkt           "
    Private Const OKurzUnterstrich As String = "Für Unterstrich     "
    Private Const OKurzBindestrich As String = "Für Bindestrich     "
    Private Const okurzKlammerZu As String = "Für Klammer zu      "
    Private Const okurzKlammerAuf As String = "Für Klammer auf     "
    ''' <summary>
    ''' Root 8. Its children are the six folder prefixes below.
    ''' </summary>
    Private Const ÜUsr As String = "OrdnerVoreinstellungen ändern für"
    ''' <summary>
    ''' Each prefix is a name, a colon and blanks up to 20 characters. Each of the six has its own
    ''' Case in Tv_KeyPress that runs the entry through Ordnercheck.
    ''' </summary>
    Private Const UsrDBOrdner As String = "Datenbanken:        "
    Private Const UsrDKOrdner As String = "DokumentMappen:     "
    Private Const UsrEDITOrdner As String = "Editor:             "
    Private Const UsrMailOrdner As String = "Mails:              "
    Private Const UsrOCROrdner As String = "OCR-:               "
    Private Const UsrVerOrdner As String = "Verschiedenes:      "
    Private Const ÜScanner As String = "Scanneinstellungen"
    ''' <summary>
    ''' DrehAktion picks the text. The four entries cover the values 0 to 3 that its toggle cycles
    ''' through.
    ''' </summary>
    Private Scanner(3) As String
    ''' <summary>
    ''' scannerZugriffI picks the text: 0 shows the WIA line and 1 the TWAIN line.
    ''' </summary>
    Private ScannerZugriff(1) As String
    Private Const ÜScreenreader As String = "Braillezeilenbreite"
    Private Sicherheit(1) As String
    Private Const LiP As String = "Löschen im Papierkorb zulassen"
    Private Const SBlasenC As String = "Sprechblasen einblenden"
    ''' <summary>
    ''' SprechblasenI picks the text. The same flag decides whether LblHilfe is filled on load,
    ''' expand and collapse.
    ''' </summary>
    Private Sprechblasen(1) As String
    Private Const ÜSounds As String = "Sounds"
    ''' <summary>
    ''' AutoKTWSoundI picks the text. This is the toggle under the sounds root, separate from
    ''' AutoTextJaNein under the general root.
    ''' </summary>
    Private AutoKorTextWortAnfang(1) As String
    Private Const AKTWMenü As String = "Editor Autokorrektur -text -wortanfänge"
    ''' <summary>
    ''' BASoundI picks the text.
    ''' </summary>
    Private blockA(1) As String
    ''' <summary>
    ''' BESoundI picks the text.
    ''' </summary>
    Private blockE(1) As String
    Private DateiMarkierung(1) As String
    Private ErstesElement(1) As String
    ''' <summary>
    ''' FehlertonI picks the text.
    ''' </summary>
    Private Fehlerton(1) As String
    Private Felderweiterung(1) As String
    ''' <summary>
    ''' FestplatteZuKleinI picks the text.
    ''' </summary>
    Private FestplattenWarnung(1) As String
    ''' <summary>
    ''' GeburtstagI picks the text, although its texts speak of a Festtagssound.
    ''' </summary>
    Private Geburtstag(1) As String
    Private HalbStunde(1) As String
    ''' <summary>
    ''' HilfstextfüraktuellesfeldI picks the text.
    ''' </summary>
    Private Hilfstextfüraktuellesfeld(1) As String
    ''' <summary>
    ''' KontrolltonI picks the text.
    ''' </summary>
    Private Kontrollton(1) As String
    ''' <summary>
    ''' MehrTermineI picks the text.
    ''' </summary>
    Private MehrTermin(1) As String
    ''' <summary>
    ''' Holds 17 positions, indices 0 to 16, matching the cycle in Tv_KeyPress.
    ''' </summary>
    Private Randton(16) As String
    Private Const RskHotkeySoundC As String = "Allgemein Aktivierung und Deaktivierung von Funktionen"
    ''' <summary>
    ''' SeitenAnsageI picks the text.
    ''' </summary>
    Private SeitenAnsage(1) As String
    Private SicherheitsSound(1) As String
    ''' <summary>
    ''' startbildschirmI picks the text.
    ''' </summary>
    Private StartBildschirm(1) As String
    ''' <summary>
    ''' StartMelodieI picks the text.
    ''' </summary>
    Private StartMelodie(1) As String
    ''' <summary>
    ''' StundeI picks the text.
    ''' </summary>
    Private Stunde(1) As String
    ''' <summary>
    ''' False for every new instance of the form. OK therefore leaves AWSignatur alone until the
    ''' signature node has opened Rtf in this session.
    ''' </summary>
    Private AWSignaturIstAktiv As Boolean
    ''' <summary>
    ''' TerminSoundI picks the text.
    ''' </summary>
    Private TerminSound(1) As String
    ''' <summary>
    ''' TextBegrenzungI picks the text.
    ''' </summary>
    Private TextBegrenzung(1) As String
    Private Const DTÜC As String = "USB Datenträger überwachen"
    ''' <summary>
    ''' Five texts picked by SicherheitSndI, not by a flag named after USB. Index 0 is the off
    ''' state, and 1 to 4 each name a starting drive.
    ''' </summary>
    Private USBCheck(4) As String
    ''' <summary>
    ''' WarnTonI picks the text. It is the same flag that decides whether cmdGrund_Click plays its
    ''' question tone.
    ''' </summary>
    Private WarnTon(1) As String
    ''' <summary>
    ''' WartetonI picks the text.
    ''' </summary>
    Private WarteTon(1) As String
    Private Const ÜText As String = "Texte"
    Private Const FPosMerken As String = "Fokusposition beim Verlassen merken"
    ''' <summary>
    ''' BootMarkI picks the text. The node sits under the text root.
    ''' </summary>
    Private Bootmark(1) As String
    ''' <summary>
    ''' Four entries for SuffixI 0 to 3: the off state and then three file extensions.
    ''' </summary>
    Private Suffix(3) As String
    ''' <summary>
    ''' Exactly 20 characters, counting the leading and trailing blank. It therefore serves both as
    ''' the node prefix and as a Case label after padding and cutting. Example: " Autom. Wortumbruch
    ''' 80" cuts back to this text.
    ''' </summary>
    Private Const Breite As String = " Autom. Wortumbruch "

    ''' <summary>
    ''' Cancel works in two stages. From the signature editor it returns to the tree and keeps the
    ''' dialog open. From the tree it drops unsaved changes and closes.
    ''' </summary>
    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles CmdAbbruch.Click
        ' When the form is shown with ShowDialog, the button's DialogResult of Cancel closes it,
        ' even in the editor branch.
        If Rtf.Visible Then
            ' Hiding the editor and then showing the tree restores the layout that the signature
            ' node had swapped.
            Rtf.Visible = False
            ' Leaving the editor with cancel keeps AWSignatur as it was; OK and Enter then save the
            ' old signature.
            AWSignaturIstAktiv = False
            Tv.Visible = True
            ' Focus goes back to the tree, so the keyboard user lands on the settings list again
            ' instead of on a hidden control.
            Tv.Focus()
        Else
            ' The toggles write the global settings directly, not on save. LadeVoreinstellungen
            ' runs here before closing so that unsaved changes are not left in them.
            LadeVoreinstellungen()
            Xk()
            ' Close is reached only after the settings have been reloaded, so no toggled value
            ' outlives the dialog.
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Restores factory defaults, but only after a Yes answer. No answer writes anything, and both
    ''' answers end with focus on the tree.
    ''' </summary>
    Private Sub cmdGrund_Click(sender As Object, e As EventArgs) Handles cmdGrund.Click
        ' The question tone plays only when WarnTonI is 1.
        If WarnTonI = 1 Then Form1.Snd("janein.wav")
        ' Prompt is a shared variable that other prompts in this form also fill. It is set right
        ' before each use, so nothing earlier leaks into this question.
        Prompt = "Möchtest Du die Werkseinstellungen wieder herstellen?"
        Dim YesOrNo As DialogResult
        ' Button2 is the default, so pressing Enter answers No and keeps the current settings.
        YesOrNo = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
        If YesOrNo = DialogResult.Yes Then
            ' The whole Easys.ini is replaced with DefaultIni, after which the settings are
            ' reloaded and the dialog closes without a further save.
            My.Computer.FileSystem.WriteAllText(Ppp & "Easys.ini", DefaultIni, False) 'Rettendes Backup der ini-Datei. Ist sie erst mal kaputt, lässt sie sich mit Easy nicht mehr regenerieren
            ' Reloading straight after the write brings the global flags in line with the new file
            ' before the form closes.
            LadeVoreinstellungen()
            Me.Close()
        End If
        ' Also runs after Close when Yes was chosen. On No it returns focus to the tree.
        Tv.Focus()
    End Sub
    ''' <summary>
    ''' OK saves everything. EinstellungenSpeichern closes the form itself, except when the user
    ''' declines the topic-view question, in which case the dialog stays open.
    ''' </summary>
    Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles CmdOk.Click
        ' AWSignaturIstAktiv is set when the editor is opened and reset when it is left with
        ' cancel, so OK copies Rtf.Text only from an editor that was not cancelled.
        If AWSignaturIstAktiv Then AWSignatur = Rtf.Text
        ' Values toggled in the tree already sit in the globals, so this call only writes them
        ' out. A declined question leaves them changed in memory, and Cancel later discards them.
        EinstellungenSpeichern()
    End Sub
    ''' <summary>
    ''' Form-level shortcuts that work while the tree or the signature editor has focus.
    ''' </summary>
    Private Sub einstellungen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyData combines the key with its modifiers, so each Case matches only that exact
        ' combination. Example: Ctrl+Shift+T with Alt also held matches nothing.
        Select Case e.KeyData
            ' KeyPreview is set, so these keys reach the form before the focused tree or editor.
            Case Keys.Control Or Keys.Space
                ' The prompt depends on whether the signature editor or the tree is showing.
                Prompt = "## Einstellungsverwaltung"
                If Rtf.Visible Then Prompt = "## Mails Antwort-"
                mld.ShowDialog()
                ' Close is called only when mld reports a DialogResult other than None after
                ' ShowDialog returns.
                If mld.DialogResult <> System.Windows.Forms.DialogResult.None Then mld.Close()
            Case Keys.Control Or Keys.Shift Or Keys.T
                ' Suppressed so that no character reaches Tv_KeyPress.
                e.SuppressKeyPress = True
                TöneAnAus()
            Case Keys.Control Or Keys.Shift Or Keys.L
                ' Starts the program whose path LautstärkeProgramm holds. The settings dialog
                ' stays open.
                Process.Start(LautstärkeProgramm)
            Case Keys.Escape
                ' As with the cancel button, LadeVoreinstellungen drops the values toggled in this
                ' session and not saved.
                LadeVoreinstellungen()
                ' Setting DialogResult on a form shown with ShowDialog ends its modal loop. From
                ' the signature editor this leaves without copying Rtf.Text into AWSignatur.
                DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Select
    End Sub
    ''' <summary>
    ''' Fills every text array first and builds the tree last, because each node text is read from
    ''' an array by index.
    ''' </summary>
    Private Sub einstellungen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' ProgId is appended to the window title.
        Text = "Einstellungsverwaltung  Easys " & ProgId.ToString
        If SprechblasenI = 1 Then
            LblHilfe.Text = hTextHauptknoten
            LblHilfe.Visible = True
        End If
        ' Every text set here must differ from every other text in the tree. Tv_KeyPress picks a
        ' toggle by the first Case label equal to the node text, so two equal texts would always
        ' run the earlier case.
        AutoTextJaNein(0) = "Autokorrektur -texte -wortanfänge nicht aktiviert"
        AutoTextJaNein(1) = "Autokorrektur -texte -wortanfänge aktiviert"
        ImapZeigeAnlagenAn(0) = "Anlagen bei Imap-Konto anzeigen nicht aktiviert"
        ImapZeigeAnlagenAn(1) = "Anlagen bei Imap-Konto anzeigen aktiviert"
        FestplattenWarnung(0) = "Warnung, wenn Festplatte zu klein ist nicht aktiviert"
        FestplattenWarnung(1) = "Warnung, wenn Festplatte zu klein ist aktiviert"
        GStilJaNein(0) = "Guten Schreibstil beachten nicht aktiviert"
        GStilJaNein(1) = "Guten Schreibstil beachten aktiviert"
        NotizAufruf(0) = "Notizen mit Datum und Uhrzeit erstellen nicht aktiviert"
        NotizAufruf(1) = "Notizen mit Datum und Uhrzeit erstellen aktiviert"
        NotizenOhneRsp(0) = "Notizen mit Rechtschreibprüfung erstellen nicht aktiviert"
        NotizenOhneRsp(1) = "Notizen mit Rechtschreibprüfung erstellen aktiviert"
        nt(0) = "Namenstage im Terminkalender anzeigen nicht aktiviert"
        nt(1) = "Namenstage im Terminkalender anzeigen aktiviert"
        RskJaNein(0) = "Rechtschreibprüfung nicht aktiviert"
        RskJaNein(1) = "Rechtschreibprüfung aktiviert"
        RSPOG(0) = "Rechtschreibprüfung ohne Groß-Klein-Schreibung nicht aktiviert"
        RSPOG(1) = "Rechtschreibprüfung ohne Groß-Klein-Schreibung aktiviert"
        RskHotKey(0) = "Allgemein Aktivierung und Deaktivierung von Funktionen nicht aktiviert"
        RskHotKey(1) = "Allgemein Aktivierung und Deaktivierung von Funktionen aktiviert"
        SilbTrenn(0) = "Silbentrennung nicht aktiviert"
        SilbTrenn(1) = "Silbentrennung aktiviert"
        Updatecheck(0) = "Automatische Prüfung auf Updates nicht aktiviert"
        Updatecheck(1) = "Automatische Prüfung auf Updates aktiviert"
        ' Index 0 is the off state. Indices 1 to 4 each name one drive, D to G.
        USBCheck(0) = "USB Datenträger überwachen nicht aktiviert"
        USBCheck(1) = "USB Datenträger überwachen ab Laufwerk D:\" 'Gibt es Probleme, dann mal auf Laufwerk C:\ schalten
        USBCheck(2) = "USB Datenträger überwachen ab Laufwerk E:\" 'Gibt es Probleme, dann mal auf Laufwerk C:\ schalten
        USBCheck(3) = "USB Datenträger überwachen ab Laufwerk F:\" 'Gibt es Probleme, dann mal auf Laufwerk C:\ schalten
        USBCheck(4) = "USB Datenträger überwachen ab Laufwerk G:\" 'Gibt es Probleme, dann mal auf Laufwerk C:\ schalten
        SatzAnfang(0) = "Satzanfänge in Großbuchstaben nicht aktiviert"
        SatzAnfang(1) = "Satzanfänge in Großbuchstaben aktiviert"
        ' The scheme texts follow the order of the values SoundSchemaI stores. Changing the order
        ' changes what values already in the ini file mean.
        SoundSchema(0) = "Soundschema StandardSounds"
        SoundSchema(1) = "Soundschema Kölsche Mundart"
        SoundSchema(2) = "Soundschema Morsezeichen"
        SoundSchema(3) = "Plattdeutsche Mundart"
        SoundSchema(4) = "Soundschema Ruhe"
        Startinfo(0) = "Startinformation anzeigen nicht aktiviert"
        Startinfo(1) = "Startinformation anzeigen aktiviert"
        TSpruch(0) = "Tagesspruch beim Programmstart anzeigen nicht aktiviert"
        TSpruch(1) = "Tagesspruch beim Programmstart anzeigen aktiviert"
        DBFokus(0) = "Fokusposition beim DS-Wechsel beibehalten nicht aktiviert"
        DBFokus(1) = "Fokusposition beim DS-Wechsel beibehalten aktiviert"
        DbSFB(0) = "Feldbezogene Suche nicht aktiviert"
        DbSFB(1) = "Feldbezogene Suche aktiviert"
        DbSFE(0) = "Felderweiterungssuche nicht aktiviert"
        DbSFE(1) = "Felderweiterungssuche aktiviert"
        DbSGG(0) = "GroßKleinschreibung bei Suche beachten nicht aktiviert"
        DbSGG(1) = "GroßKleinschreibung bei Suche beachten aktiviert"
        ' Only the font name lives here. The print size has its own node, whose text is just the
        ' number.
        DruckFont(0) = "Arial"
        DruckFont(1) = "Courier"
        Quoten(0) = "Antwort und weitergeleitete Mail mit Größer-Zeichen versehen nicht aktiviert"
        Quoten(1) = "Antwort und weitergeleitete Mail mit Größer-Zeichen versehen aktiviert"
        ' The texts come from the constants WerWasAnWann to ThemaOhnePostEingang, which keeps the
        ' Case labels built from mD and MailAnsicht in step with the node text.
        MailAnsicht(0) = WerWasAnWann
        MailAnsicht(1) = WerWasDatumnAnl
        MailAnsicht(2) = Thema
        MailAnsicht(3) = ThemaOhnePostEingang
        LBAnfordern(0) = "Immer eine Lesebestätigung anfordern nicht aktiviert"
        LBAnfordern(1) = "Immer eine Lesebestätigung anfordern aktiviert"
        LBSenden(0) = "Immer eine Lesebestätigung versenden nicht aktiviert"
        LBSenden(1) = "Immer eine Lesebestätigung versenden aktiviert"
        MailRegeln(0) = "Regeln direkt beim Mailabruf anwenden nicht aktiviert"
        MailRegeln(1) = "Regeln direkt beim Mailabruf anwenden aktiviert"
        Scanner(0) = "Blatt- und Spaltenerkennung" & nA(0)
        ' Each index of Scanner is a value of DrehAktion, and that value is written to the ini
        ' file as a number.
        Scanner(1) = "Blatt einmalig um 180 Grad drehen"
        Scanner(2) = "Blatt dreimal um je 90 Grad drehen"
        Scanner(3) = "Blattlagen- und Spaltenerkennung aktiviert"
        ' The driver choice has its own two-state array, picked by scannerZugriffI.
        ScannerZugriff(0) = "Scannertreiber WIA verwenden"
        ScannerZugriff(1) = "Scannertreiber TWAIN verwenden"
        Sprechblasen(0) = "Sprechblasen einblenden nicht aktiviert"
        Sprechblasen(1) = "Sprechblasen einblenden aktiviert"
        AnsageHalb(0) = "Zeitansage zur halben Stunde nicht aktiviert"
        AnsageHalb(1) = "Zeitansage zur halben Stunde aktiviert"
        AnsageVoll(0) = "Zeitansage zur vollen Stunde nicht aktiviert"
        AnsageVoll(1) = "Zeitansage zur vollen Stunde aktiviert"
        AutoKorTextWortAnfang(0) = "Editor Autokorrektur -text -wortanfänge nicht aktiviert"
        AutoKorTextWortAnfang(1) = "Editor Autokorrektur -text -wortanfänge aktiviert"
        blockA(0) = "Editor Blockanfang nicht aktiviert"
        blockA(1) = "Editor Blockanfang aktiviert"
        blockE(0) = "Editor BlockEnde nicht aktiviert"
        blockE(1) = "Editor BlockEnde aktiviert"
        DateiMarkierung(0) = "Allgemein Dateimarkierung nicht aktiviert"
        DateiMarkierung(1) = "Allgemein Dateimarkierung aktiviert"
        ErstesElement(0) = "Allgemein Erstes Listenelement nicht aktiviert"
        ErstesElement(1) = "Allgemein Erstes Listenelement aktiviert"
        Fehlerton(0) = "Allgemein Fehlerton nicht aktiviert"
        Fehlerton(1) = "Allgemein Fehlerton aktiviert"
        Felderweiterung(0) = "DB Felderweiterung nicht aktiviert"
        Felderweiterung(1) = "DB Felderweiterung aktiviert"
        Geburtstag(0) = "Termine Festtagssound nicht aktiviert"
        Geburtstag(1) = "Termine Festtagssound aktiviert"
        HalbStunde(0) = "Zeitsignal zur halben Stunde nicht aktiviert"
        HalbStunde(1) = "Zeitsignal zur halben Stunde aktiviert"
        Hilfstextfüraktuellesfeld(0) = "DB Hilfstext für aktuelles Feld nicht aktiviert"
        Hilfstextfüraktuellesfeld(1) = "DB Hilfstext für aktuelles Feld aktiviert"
        MehrTermin(0) = "Termine mehrere am Tag nicht aktiviert"
        MehrTermin(1) = "Termine mehrere am Tag aktiviert"
        Kontrollton(0) = "Allgemein Kontrollton nicht aktiviert"
        Kontrollton(1) = "Allgemein Kontrollton aktiviert"
        Dim i As Integer
        ' Seventeen passes fill indices 0 to 16, so every Randton entry holds a text before the
        ' tree is built and before the Case labels read them.
        For i = 0 To 16
            ' Each text ends in a position in steps of 5. Example: i = 16 gives "Editor Ranton auf
            ' Position 80".
            Randton(i) = RAP & (i * 5).ToString
        Next
        SeitenAnsage(0) = "Editor Seitenansage nicht aktiviert"
        SeitenAnsage(1) = "Editor Seitenansage aktiviert"
        SicherheitsSound(0) = "Allgemein Sicherheitsabfrage nicht aktiviert"
        SicherheitsSound(1) = "Allgemein Sicherheitsabfrage aktiviert"
        StartBildschirm(0) = "Allgemein Startbildschirm nicht aktiviert"
        StartBildschirm(1) = "Allgemein Startbildschirm aktiviert"
        StartMelodie(0) = "Allgemein Startmelodie nicht aktiviert"
        StartMelodie(1) = "Allgemein Startmelodie aktiviert"
        Stunde(0) = "Zeitsignal zur vollen Stunde nicht aktiviert"
        Stunde(1) = "Zeitsignal zur vollen Stunde aktiviert"
        TerminSound(0) = "Termine Sound nicht aktiviert"
        TerminSound(1) = "Termine Sound aktiviert"
        TextBegrenzung(0) = "Editor Textbegrenzung nicht aktiviert"
        TextBegrenzung(1) = "Editor Textbegrenzung aktiviert"
        WarnTon(0) = "Allgemein Warnton bei wichtigen Operationen nicht aktiviert"
        WarnTon(1) = "Allgemein Warnton bei wichtigen Operationen aktiviert"
        WarteTon(0) = "Allgemein Warteton nicht aktiviert"
        WarteTon(1) = "Allgemein Warteton aktiviert"
        Bootmark(0) = "Fokusposition beim Verlassen merken nicht aktiviert"
        Bootmark(1) = "Fokusposition beim Verlassen merken aktiviert"
        Mailordner(0) = "Nach den Regeln die gefüllten Ordner zeigen nicht aktiviert"
        Mailordner(1) = "Nach den Regeln die gefüllten Ordner zeigen aktiviert"
        Notify(0) = "Automatische Prüfung auf neue Mails nicht aktiviert"
        Notify(1) = "Automatische Prüfung auf neue Mails aktiviert"
        KalOnline(0) = "Terminkalender in Deiner Cloud speichern nicht aktiviert"
        KalOnline(1) = "Terminkalender in Deiner Cloud speichern aktiviert"
        KontakteOnline(0) = "Kontakte in Deiner Cloud speichern nicht aktiviert"
        KontakteOnline(1) = "Kontakte in Deiner Cloud speichern aktiviert"
        lzZeilenende(0) = "Leerzeichen am Zeilenende löschen nicht aktiviert"
        lzZeilenende(1) = "Leerzeichen am Zeilenende löschen aktiviert"
        NotizenOnline(0) = "Notizen in Deiner Cloud speichern nicht aktiviert"
        NotizenOnline(1) = "Notizen in Deiner Cloud speichern aktiviert"
        ' This text equals DNE followed by nA, which is why two blanks stand before "nicht".
        Suffix(0) = "Dateinamen automatisch ergänzen  nicht aktiviert"
        ' The doubled quotes put literal quotes into the text, and a trailing blank follows. The
        ' Case label in Tv_KeyPress must repeat this exactly.
        Suffix(1) = "Dateinamen automatisch ergänzen "".RTF"" "
        ' Same pattern as index 1: the extension sits between literal quotes and is followed by a
        ' blank.
        Suffix(2) = "Dateinamen automatisch ergänzen "".TXT"" "
        ' Last entry. When SuffixI moves past 3, the toggle wraps it back to 0.
        Suffix(3) = "Dateinamen automatisch ergänzen "".MD"" "
        ' This must come after all the text arrays above are filled, because every node text is
        ' taken from them by index.
        InitializeTreeView()
    End Sub
    ''' <summary>
    ''' Shown fires after Load has finished, once per showing of the form.
    ''' </summary>
    Private Sub einstellungen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Taken in Shown because Load has already run InitializeTreeView. This is therefore the
        ' mail view the dialog started with, before any change, and EinstellungenSpeichern
        ' compares against it.
        BisherigeEinstellung = MailAnsichtI
        ' The tree is hidden in the designer and is only made visible and focused once the form is
        ' shown.
        Tv.Visible = True
        ' Because KeyPreview is set, the form shortcuts keep firing first even while the tree has
        ' focus.
        Tv.Focus()
    End Sub
    ''' <summary>
    ''' Saving runs in a fixed order. First an optional, confirmed flattening of topic folders, then
    ''' clamping of print size and wrap width, a width warning, writing the ini record, reloading,
    ''' and closing.
    ''' </summary>
    Private Sub EinstellungenSpeichern()
        ' The whole ini record is built in memory before anything is written, so an exception
        ' while building it leaves the file as it was.
        Dim inhalt As String
        Dim r As DialogResult
        ' Mail views 2 and 3 are the topic views. Only a change from one of them to view 0 or 1
        ' flattens the topic folders below; switching into a topic view moves nothing.
        If BisherigeEinstellung > 1 And MailAnsichtI < 2 Then
            ' The message lines are joined with vbCrLf into one prompt.
            Prompt = "Bei abgeschalteter Themenansicht bei den Mails muss Easys" & vbCrLf & "alle Mails aller Themen umkopieren." & vbCrLf &
            "Das kann je nach PC ein paar Augenblicke dauern." & vbCrLf & "Bist Du sicher, dass Du die Themenansicht deaktivieren möchtest?"
            ' Button2, No, is the default, so pressing Enter declines the flattening and ends the
            ' save.
            r = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
            ' Answering No returns before anything is moved or written, so the ini file stays as
            ' it was.
            If r = DialogResult.No Then
                ' Nothing is written and the form stays open. MailAnsichtI keeps its new value in
                ' memory until the user changes it back, saves again or cancels.
                Exit Sub
            End If
            ' Only the top level of PpM is walked, and each folder found there is treated as a
            ' topic folder.
            For Each pfad In My.Computer.FileSystem.GetDirectories(PpM) 'pfad entspricht dem Pfad zum Themaordner
                ' Exactly one level of subfolders below each topic folder is emptied. Folders
                ' deeper down are not walked.
                For Each pfad1 In My.Computer.FileSystem.GetDirectories(pfad)
                    ' GetFiles lists only the files directly inside pfad1, not those in its
                    ' subfolders.
                    For Each dat In My.Computer.FileSystem.GetFiles(pfad1)
                        ' Files from every subfolder of a topic folder go straight into the topic
                        ' folder. Because overwrite is set, a file whose name already exists
                        ' there, or that came earlier from another subfolder, is replaced.
                        My.Computer.FileSystem.MoveFile(dat, pfad & "\" & My.Computer.FileSystem.GetFileInfo(dat).Name, True)
                    Next
                    ' The subfolder must be empty by now. A folder nested inside it makes this
                    ' call throw, and nothing here catches that.
                    My.Computer.FileSystem.DeleteDirectory(pfad1, FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)
                Next
            Next
        End If
        'Vor dem Einstellen der Zeichen pro Zeile und Seite rechnen
        If DruckGrößeI < 8 Then DruckGrößeI = 8
        ' A wrap width under 20 is replaced by 80 before the check. Example: 12 is saved as 80.
        If BreiteImText < 20 Then BreiteImText = 80
        ' The check below reads zZ after this call. DruckGrößeI and BreiteImText have already been
        ' clamped at this point.
        ZumEmenüZeichenproZeileUndSeiteBerechnen()
        ' This is only a warning, and saving goes on. Example: BreiteImText 100 with zZ 80 reports
        ' "20 Zeichen zu breit".
        If BreiteImText > zZ Then
            ' Example: DruckFontI 1, DruckGrößeI 12, zZ 80 and BreiteImText 100 report 20
            ' characters too many at Courier 12, with at most 80 printable.
            Prompt = "Der Wortumbruch ist " & (BreiteImText - zZ).ToString & " Zeichen zu breit eingestellt." & vbCrLf & "Bei " _
            & DruckFont(DruckFontI).ToString & " " & DruckGrößeI.ToString & " können nur maximal " & zZ.ToString & " Zeichen gedruckt werden!" & vbCrLf & "Der Wortumbruch hilft aktuell nicht für einen guten Ausdruck!"
            ' The warning is shown modally, and saving carries on once it is closed.
            mld.ShowDialog()
        End If
        ' The ini record is one line of tab-separated fields whose meaning is their position.
        ' Inserting, removing or reordering a field shifts every later value.
        ' UsrMailOrdnerVariable is written at two positions, and the record ends with ten constant
        ' "0" fields followed by a tab.
        inhalt = AutoTextI.ToString & vbTab & SatzAnfangI.ToString & vbTab & SoundSchemaI.ToString & vbTab & SuchmaschineStr.ToString & vbTab &
                DBFokusI.ToString & vbTab & DruckFontI.ToString & vbTab & DruckGrößeI.ToString & vbTab & LinkerRandI.ToString & vbTab & ObererRandI.ToString & vbTab &
                FtpBenutzerVariable.ToString & vbTab & FtpPasswortVariable.ToString & vbTab & FtpDomänenVariable.ToString & vbTab &
                QuotingI.ToString & vbTab & MailAnsichtI.ToString & vbTab & UsrDBOrdnerVariable.ToString & vbTab &
                UsrDKOrdnerVariable.ToString & vbTab & UsrMailOrdnerVariable.ToString & vbTab &
                UsrEditorOrdnerVariable.ToString & vbTab & UsrOCROrdnerVariable.ToString & vbTab &
                UsrVerOrdnerVariable.ToString & vbTab & DrehAktion.ToString & vbTab & scannerZugriffI.ToString & vbTab &
                ImapAnlagenZeigenI.ToString & vbTab & SicherheitSndI.ToString & vbTab & LZAmZeilenEndeI.ToString & vbTab &
                LöschenImPapierkorbI.ToString & vbTab & AutoKTWSoundI.ToString & vbTab & ErstesElementI.ToString & vbTab & FehlertonI.ToString & vbTab &
                FelderweiterungI.ToString & vbTab & HilfstextfüraktuellesfeldI.ToString & vbTab & KontrolltonI.ToString & vbTab & MehrTermineI.ToString & vbTab & startbildschirmI.ToString & vbTab & StartMelodieI.ToString & vbTab &
                TerminSoundI.ToString & vbTab & TextBegrenzungI.ToString & vbTab & WarnTonI.ToString & vbTab & WartetonI.ToString & vbTab & SuffixI.ToString & vbTab & BreiteImText.ToString & vbTab &
                UsrMailOrdnerVariable.ToString & vbTab & RskAktiv.ToString & vbTab & DBSucheFeldbezogenI.ToString & vbTab &
                DBSucheFeldErweiterungI.ToString & vbTab & DBSucheGroßKleinI.ToString & vbTab & NimmInstallBrowserI.ToString & vbTab &
                StartInfoI.ToString & vbTab & BASoundI.ToString & vbTab & BESoundI.ToString & vbTab & GeburtstagI.ToString & vbTab & DateiMarkierungI.ToString & vbTab & MailRegelnI.ToString & vbTab & RandTonI.ToString & vbTab & BootMarkI.ToString & vbTab & LBAnfordernI.ToString & vbTab & LBSendenI.ToString & vbTab & HalbStundeI.ToString & vbTab & StundeI.ToString & vbTab &
                FestplatteZuKleinI.ToString & vbTab & Aufrüsten.ToString & vbTab & AnsageHalbI.ToString & vbTab & AnsageVollI.ToString & vbTab & SeitenAnsageI.ToString & vbTab & SprechblasenI.ToString & vbTab &
                OKAKomma & vbTab & OKASemikolon & vbTab & OKAPunkt & vbTab & OkaUnterStrich & vbTab & OkaBindestrich & vbTab & OkaKlammerZu & vbTab & OkaKlammerAuf & vbTab &
               AWSignatur.Replace(vbTab, " ") & vbTab & RskHotkeySound.ToString & vbTab & BrlZeileI.ToString & vbTab & BrlSeiteI.ToString & vbTab & BrlSchnittStelle & vbTab & BzbI.ToString & vbTab & NamenstagI.ToString & vbTab & GuterStilI.ToString & vbTab & SpruchI.ToString & vbTab & SilbTrennI.ToString & vbTab & UpdatecheckI.ToString & vbTab & RspOhneGroßschreibungI.ToString & vbTab & NotizI.ToString & vbTab & KalenderOnlineI.ToString & vbTab & NotizenOnlineI.ToString & vbTab & KontakteOnlineI.ToString & vbTab & GefüllteMailOrdnerI.ToString & vbTab & NotifyI.ToString & vbTab & NotizenOhneRSPI.ToString & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
        ' Append is False, so the whole file is replaced and nothing of its previous content is
        ' kept.
        My.Computer.FileSystem.WriteAllText(Ppp & "Easys.ini", inhalt, False)
        ' Called only after the file has been rewritten, in the same order as in cmdGrund_Click.
        LadeVoreinstellungen()
        Xk()
        ' Close is reached even when the width warning was shown, because that warning does not
        ' stop the save.
        Me.Close()
    End Sub
    '----------------------------------------------------------------------------
    Private Sub InitializeTreeView()
        ' Every flag used as an index below must lie within its array's bounds, or building the
        ' tree throws. Example: UpdatecheckI = 2 fails against Updatecheck(1).
        LadeVoreinstellungen()
        ' i counts root nodes. Twelve roots are added, indices 0 to 11, from the general settings
        ' through to the text settings.
        Dim i As Integer
        i = 0
        ' Clearing first lets this method run again without leaving duplicate roots.
        Tv.Nodes.Clear()
        ' BeginUpdate holds back redrawing until the matching EndUpdate, so the tree is painted
        ' once after all nodes are in place.
        Tv.BeginUpdate()
        ' Root 0 collects the general settings, in the order the children are added below.
        Tv.Nodes.Add(ÜAllgemein)
        ' Tv.Nodes(i) addresses the root added just before. i must therefore rise exactly once per
        ' new root, in the order the roots are added.
        Tv.Nodes(i).Nodes.Add((Updatecheck(UpdatecheckI)))
        Tv.Nodes(i).Nodes.Add((AutoTextJaNein(AutoTextI)))
        Tv.Nodes(i).Nodes.Add((GStilJaNein(GuterStilI)))
        Tv.Nodes(i).Nodes.Add((lzZeilenende(LZAmZeilenEndeI)))
        Tv.Nodes(i).Nodes.Add((nt(NamenstagI)))
        Tv.Nodes(i).Nodes.Add(NotizAufruf(NotizI))
        Tv.Nodes(i).Nodes.Add(NotizenOhneRsp(NotizenOhneRSPI))
        Tv.Nodes(i).Nodes.Add((RskJaNein(RskAktiv)))
        Tv.Nodes(i).Nodes.Add((RSPOG(RspOhneGroßschreibungI)))
        Tv.Nodes(i).Nodes.Add((SatzAnfang(SatzAnfangI)))
        Tv.Nodes(i).Nodes.Add((SilbTrenn(SilbTrennI)))
        ' SoundSchemaI must lie in 0 to 4 here, or indexing throws.
        Tv.Nodes(i).Nodes.Add((SoundSchema(SoundSchemaI)))

        Tv.Nodes(i).Nodes.Add((Sprechblasen(SprechblasenI)))
        Tv.Nodes(i).Nodes.Add(Startinfo(StartInfoI))
        ' Val turns a non-numeric SuchmaschineStr into 0. SMaschine needs entries 0 to 4, matching
        ' the cycle in Tv_KeyPress.
        Tv.Nodes(i).Nodes.Add(SmC & SMaschine(CInt(Val(SuchmaschineStr))))
        Tv.Nodes(i).Nodes.Add(TSpruch(SpruchI))
        ' The USB node is picked by SicherheitSndI, which must lie in 0 to 4.
        Tv.Nodes(i).Nodes.Add(USBCheck(SicherheitSndI))
        Tv.Nodes(i).Nodes.Add(FestplattenWarnung(FestplatteZuKleinI))

        'Neuer Hauptknoten Brailleeinstellungen
        i = i + 1
        ' Root 1, the Braille print settings.
        Tv.Nodes.Add(ÜBrl)
        ' Values below 10, such as 0, fall back to 30 before they are shown.
        If BrlZeileI < 10 Then BrlZeileI = 30
        If BrlSeiteI < 10 Then BrlSeiteI = 30
        ' Example: BrlZeileI 30 gives "Zeichen pro Zeile   30", whose first 20 characters match
        ' BrlBreiteC.
        Tv.Nodes(i).Nodes.Add(BrlBreiteC & BrlZeileI.ToString)
        Tv.Nodes(i).Nodes.Add(BrlSeiteC & BrlSeiteI)
        'Neuer Hauptknoten Clouddienste
        i = i + 1
        ' Root 2 takes a literal text that has no constant.
        Tv.Nodes.Add("Clouddienste wählen")
        Tv.Nodes(i).Nodes.Add((KontakteOnline(KontakteOnlineI)))
        Tv.Nodes(i).Nodes.Add((NotizenOnline(NotizenOnlineI)))
        Tv.Nodes(i).Nodes.Add((KalOnline(KalenderOnlineI)))
        'NeuerHauptknoten "Datenbanken" Easy 19 Start
        i = i + 1
        ' Root 3 holds the four database toggles.
        Tv.Nodes.Add(ÜDB)
        Tv.Nodes(i).Nodes.Add((DBFokus(DBFokusI)))
        Tv.Nodes(i).Nodes.Add((DbSFB(DBSucheFeldbezogenI)))
        Tv.Nodes(i).Nodes.Add((DbSFE(DBSucheFeldErweiterungI)))
        Tv.Nodes(i).Nodes.Add((DbSGG(DBSucheGroßKleinI)))
        'Neuer Hauptknoten Drucken
        i = i + 1
        ' Root 4 has two children: the font name and the bare size number.
        Tv.Nodes.Add(ÜDrucken)
        ' DruckFontI must be 0 or 1 here.
        Tv.Nodes(i).Nodes.Add((DruckFont(DruckFontI)))
        ' The node text is the bare number. Tv_KeyPress finds this node through the labels "8" to
        ' "20".
        Tv.Nodes(i).Nodes.Add(DruckGrößeI.ToString)
        'Neuer Hauptknoten FTP Easy 19 Ende
        i = i + 1
        ' Root 5. Each of the three FTP values appears after its padded prefix.
        Tv.Nodes.Add(ÜFtp)
        Tv.Nodes(i).Nodes.Add(FtpBenutzername & FtpBenutzerVariable)
        Tv.Nodes(i).Nodes.Add(FTPPasswort & FtpPasswortVariable)
        Tv.Nodes(i).Nodes.Add(FTPDomäne & FtpDomänenVariable)
        'Neuer Hauptknoten Mails
        i = i + 1
        ' Root 6 holds the mail settings, including the signature editor node.
        Tv.Nodes.Add(üMail)
        'Hier könnten generelle Einstellungen fürs Maileditor vorgenommen werden
        Tv.Nodes(i).Nodes.Add((ImapZeigeAnlagenAn(ImapAnlagenZeigenI)))
        ' This node carries no state. Tv_KeyPress opens the signature editor when this exact text
        ' is selected.
        Tv.Nodes(i).Nodes.Add(AWSignaturc)
        Tv.Nodes(i).Nodes.Add((Quoten(QuotingI)))
        Tv.Nodes(i).Nodes.Add((Notify(NotifyI)))
        ' MailAnsichtI must lie in 0 to 3. Example: 3 gives "Geordnet nach Themen ohne
        ' Posteingang".
        Tv.Nodes(i).Nodes.Add(mD & MailAnsicht(MailAnsichtI))
        Tv.Nodes(i).Nodes.Add(LBAnfordern(LBAnfordernI))
        Tv.Nodes(i).Nodes.Add(LBSenden(LBSendenI))
        Tv.Nodes(i).Nodes.Add(Mailordner(GefüllteMailOrdnerI))
        Tv.Nodes(i).Nodes.Add(MailRegeln(MailRegelnI))
        'Neuer Hauptknoten Ordnerkurzangaben
        i = i + 1
        ' Root 7 holds seven folder shortcuts, with KlammerAuf added before KlammerZu. Tv_KeyPress
        ' finds them by text, so their order here does not matter there.
        Tv.Nodes.Add(ÜOKZAngabe)
        Tv.Nodes(i).Nodes.Add(oKurzKomma & OKAKomma)
        Tv.Nodes(i).Nodes.Add(OKurzSemikolon & OKASemikolon)
        Tv.Nodes(i).Nodes.Add(OKurzPunkt & OKAPunkt)
        Tv.Nodes(i).Nodes.Add(OKurzUnterstrich & OkaUnterStrich)
        Tv.Nodes(i).Nodes.Add(OKurzBindestrich & OkaBindestrich)
        Tv.Nodes(i).Nodes.Add(okurzKlammerAuf & OkaKlammerAuf)
        Tv.Nodes(i).Nodes.Add(okurzKlammerZu & OkaKlammerZu)
        'Neuer Hauptknoten Voreinstellungen ändern
        i = i + 1
        ' Root 8 holds the six default folders.
        Tv.Nodes.Add(ÜUsr)
        Tv.Nodes(i).Nodes.Add(UsrDBOrdner & UsrDBOrdnerVariable)
        Tv.Nodes(i).Nodes.Add(UsrDKOrdner & UsrDKOrdnerVariable)
        Tv.Nodes(i).Nodes.Add(UsrEDITOrdner & UsrEditorOrdnerVariable)
        Tv.Nodes(i).Nodes.Add(UsrMailOrdner & UsrMailOrdnerVariable)
        Tv.Nodes(i).Nodes.Add(UsrOCROrdner & UsrOCROrdnerVariable)
        Tv.Nodes(i).Nodes.Add(UsrVerOrdner & UsrVerOrdnerVariable)
        'Neuer Hauptknoten Scannereinstellungen
        i = i + 1
        ' Root 9 holds the scanner rotation and driver choice.
        Tv.Nodes.Add(ÜScanner)
        ' DrehAktion must lie in 0 to 3 here.
        Tv.Nodes(i).Nodes.Add((Scanner(DrehAktion)))
        Tv.Nodes(i).Nodes.Add(ScannerZugriff(scannerZugriffI))
        ''Neuer Hauptknoten Sounds
        i = i + 1
        ' Root 10 is the longest list, with 24 sound and announcement toggles added below.
        Tv.Nodes.Add(ÜSounds)
        Tv.Nodes(i).Nodes.Add((RskHotKey(RskHotkeySound)))
        Tv.Nodes(i).Nodes.Add(DateiMarkierung(DateiMarkierungI))
        Tv.Nodes(i).Nodes.Add(ErstesElement(ErstesElementI))
        Tv.Nodes(i).Nodes.Add(Fehlerton(FehlertonI))
        Tv.Nodes(i).Nodes.Add(Kontrollton(KontrolltonI))
        Tv.Nodes(i).Nodes.Add(StartBildschirm(startbildschirmI))
        Tv.Nodes(i).Nodes.Add(StartMelodie(StartMelodieI))
        Tv.Nodes(i).Nodes.Add(WarnTon(WarnTonI))
        Tv.Nodes(i).Nodes.Add(WarteTon(WartetonI))
        Tv.Nodes(i).Nodes.Add(Felderweiterung(FelderweiterungI))
        Tv.Nodes(i).Nodes.Add(Hilfstextfüraktuellesfeld(HilfstextfüraktuellesfeldI))
        Tv.Nodes(i).Nodes.Add(AutoKorTextWortAnfang(AutoKTWSoundI))
        Tv.Nodes(i).Nodes.Add(blockA(BASoundI))
        Tv.Nodes(i).Nodes.Add(blockE(BESoundI))
        ' RandTonI must lie in 0 to 16 to index Randton.
        Tv.Nodes(i).Nodes.Add(Randton(RandTonI))
        Tv.Nodes(i).Nodes.Add(SeitenAnsage(SeitenAnsageI))
        Tv.Nodes(i).Nodes.Add(TextBegrenzung(TextBegrenzungI))
        Tv.Nodes(i).Nodes.Add(Geburtstag(GeburtstagI))
        Tv.Nodes(i).Nodes.Add(MehrTermin(MehrTermineI))
        Tv.Nodes(i).Nodes.Add(TerminSound(TerminSoundI))
        Tv.Nodes(i).Nodes.Add(AnsageHalb(AnsageHalbI))
        Tv.Nodes(i).Nodes.Add((AnsageVoll(AnsageVollI)))
        Tv.Nodes(i).Nodes.Add(HalbStunde(HalbStundeI))
        Tv.Nodes(i).Nodes.Add(Stunde(StundeI))
        ''Neuer Hauptknoten Texteinstellungen
        i = i + 1
        ' Root 11, the last one, holds the text settings.
        Tv.Nodes.Add(ÜText)
        ' Example: BreiteImText 80 gives " Autom. Wortumbruch 80", whose first 20 characters equal
        ' Breite.
        Tv.Nodes(i).Nodes.Add(Breite & BreiteImText.ToString)
        Tv.Nodes(i).Nodes.Add((Suffix(SuffixI)))
        Tv.Nodes(i).Nodes.Add((Bootmark(BootMarkI)))
        ' Pairs with BeginUpdate, and the tree repaints once here.
        Tv.EndUpdate()
    End Sub
    '----------------------------------------------------------------------------
    Private Sub Ordnercheck()
        'Erwartet einen Eingabe in EingabeES
        IstOkay = True
        ' Normalises EingabeES in place, creates a missing folder and reports the result in
        ' IstOkay. Trimming comes first so the checks below never see surrounding blanks.
        EingabeES = EingabeES.Trim()
        ' UsrTmp gets a copy of the trimmed entry before AufNetzWerkPrüfen is called.
        ' AlsNetzwerkModulVerfügbar is read after that call.
        UsrTmp = EingabeES
        AufNetzWerkPrüfen()
        With My.Computer.FileSystem
            ' When AlsNetzwerkModulVerfügbar is set, the network refusal below is skipped and any
            ' path goes on to the folder checks.
            If AlsNetzwerkModulVerfügbar Then
            Else
                ' Paths starting with "\\" are refused when AlsNetzwerkModulVerfügbar is False.
                If EingabeES.StartsWith("\\") Then
                    Prompt = "Das angegebene Netzwerkgerät ist nicht verfügbar!"
                    mld.ShowDialog()
                    ' IstOkay False makes the callers keep the old value, unless
                    ' AlsNetzwerkModulVerfügbar overrides it there.
                    IstOkay = False
                    Exit Sub
                End If
            End If
            If EingabeES.EndsWith("\") Then
                ' A trailing backslash is dropped except on a drive root. Example: "D:\Daten\"
                ' becomes "D:\Daten", while "D:\" stays as it is.
                If EingabeES.Length > 3 Then EingabeES = EingabeES.Substring(0, EingabeES.Length - 1)
            End If
            ' Every step that touches the file system sits inside this Try.
            Try
                ' A lone backslash counts as empty, which the callers store as no folder.
                If EingabeES = "\" Then
                    ' Example: the input "\" ends up as "", which callers then accept as an empty
                    ' value.
                    EingabeES = ""
                End If
                ' An empty entry skips the file system entirely and stays empty.
                If EingabeES <> "" Then
                    If Not .DirectoryExists(EingabeES) Then
                        ' CreateDirectory also creates any missing parent folders along the path.
                        .CreateDirectory(EingabeES)
                        ' Only a newly created folder gets its trailing backslash back. An
                        ' existing folder is returned without one.
                        EingabeES &= "\"
                    End If
                End If
            Catch
                ' Any failure while checking or creating the folder lands here. Callers then see
                ' IstOkay False and keep the old value unless AlsNetzwerkModulVerfügbar is set.
                IstOkay = False
                ' ErrorToString gives the message of the last error, and the fixed text is
                ' appended below it.
                Prompt = ErrorToString() & vbCrLf & "Der Zielordner kann nicht erstellt oder geöffnet werden!"
                mld.ShowDialog()
            End Try
        End With
    End Sub

    Private Sub Rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles Rtf.KeyDown

    End Sub

    ''' <summary>
    ''' Keeps the help label and the current-node label in step when a root is collapsed.
    ''' </summary>
    Private Sub Tv_AfterCollapse(sender As Object, e As TreeViewEventArgs) Handles Tv.AfterCollapse
        If SprechblasenI = 1 Then LblHilfe.Text = hTextHauptknoten
        ' LblThema shows whichever node is selected after the collapse.
        LblThema.Text = "aktuell: " & Tv.SelectedNode.Text
    End Sub
    ''' <summary>
    ''' Mirrors Tv_AfterCollapse, but with the help text for editing child nodes.
    ''' </summary>
    Private Sub Tv_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles Tv.AfterExpand
        ' The help text changes only when SprechblasenI is 1.
        If SprechblasenI = 1 Then LblHilfe.Text = "Ändern der Einstellung mit der Leertaste!" & vbCrLf & "Zurück zu den Hauptthemen mit Pfeillinks!"
        LblThema.Text = "aktuell: " & Tv.SelectedNode.Text
    End Sub
    ''' <summary>
    ''' All editing in the tree runs through this handler. Enter saves, space changes the selected
    ''' node, and any other character does nothing.
    ''' </summary>
    Private Sub Tv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tv.KeyPress
        Dim KnotenNummer As Integer
        KnotenNummer = Tv.SelectedNode.Index
        ' Asc of the typed character selects the action: 13 is Enter and 32 is space.
        Select Case Asc(e.KeyChar)
            ' Enter saves and closes the dialog like OK, but it does not copy the signature editor
            ' text.
            Case 13 'Veränderung sofort speichern
                EinstellungenSpeichern()
            Case 32
                ' The node text is padded with 20 blanks and then cut to its first 20 characters,
                ' so "Zeichen pro Zeile   32" becomes "Zeichen pro Zeile   " and matches
                ' BrlBreiteC. Every prefix used as a Case label in this Select must therefore be
                ' exactly 20 characters long, trailing blanks included.
                Dim welchekombo As String = Tv.SelectedNode.Text & "                    "
                ' Remove(20) keeps characters 0 to 19, which is the prefix the Case labels below
                ' are built from.
                welchekombo = welchekombo.Remove(20)
                ' The first Select handles text and number entries, found by their 20-character
                ' prefix.
                Select Case welchekombo
                    Case Breite
                        ' WortEingabe reads and returns its text through the shared EingabeES,
                        ' which is preset with the prefix and the current value.
                        EingabeES = Breite & BreiteImText.ToString
                        WortEingabe.ShowDialog()
                        ' Trimming before the checks means an entry of blanks only counts as
                        ' empty.
                        EingabeES = EingabeES.Trim
                        ' Empty or non-numeric input becomes 0 and is rejected by the range check.
                        If EingabeES = "" Then EingabeES = "0"
                        ' Example: "abc" becomes "0" and the range check below then rejects it.
                        If Not IsNumeric(EingabeES) Then EingabeES = "0"
                        ' Only 20 to 1024 is accepted. On rejection BreiteImText and the node text
                        ' keep the old value.
                        If CInt(EingabeES) < 20 Or (CInt(EingabeES) > 1024 And CInt(EingabeES) <> 0) Then
                            Prompt = "Hier sind nur Werte zwischen 20 und 1024 zulässig!"
                            mld.ShowDialog()
                            ' Exit Sub also skips the second Select, which would have matched
                            ' nothing for this node anyway.
                            Exit Sub
                        End If
                        BreiteImText = CInt(EingabeES)
                        ' welchekombo is the 20-character prefix, so the rebuilt node keeps the
                        ' form the next match needs.
                        Tv.SelectedNode.Text = welchekombo & BreiteImText.ToString
                    Case BrlBreiteC 'Easy 19 Start
                        EingabeES = welchekombo & BrlZeileI.ToString
                        WortEingabe.ShowDialog()
                        ' Accepts 10 to 59 characters per line. Val reads non-numeric text as 0,
                        ' which is rejected.
                        If Val(EingabeES) > 9 And Val(EingabeES) < 60 Then
                            ' Example: entry 45 is stored and shown, while 60 falls outside the
                            ' range and leaves BrlZeileI unchanged.
                            BrlZeileI = CInt(Val(EingabeES))
                            Tv.SelectedNode.Text = welchekombo & BrlZeileI.ToString
                        Else
                            xF()
                        End If
                    Case BrlSchnittStelleC 'Easy 19 Ende
                        EingabeES = welchekombo & BrlSchnittStelle
                        WortEingabe.ShowDialog()
                        BrlSchnittStelle = EingabeES.Trim.ToUpper
                        Tv.SelectedNode.Text = welchekombo & BrlSchnittStelle
                    Case BrlSeiteC '"Zeilen pro Seite"
                        EingabeES = welchekombo & BrlSeiteI.ToString
                        WortEingabe.ShowDialog()
                        ' Accepts 10 to 499 lines per page.
                        If Val(EingabeES) > 9 And Val(EingabeES) < 500 Then
                            ' Example: 499 is accepted and 500 is rejected.
                            BrlSeiteI = CInt(Val(EingabeES))
                            Tv.SelectedNode.Text = welchekombo & BrlSeiteI.ToString
                        Else
                            xF()
                        End If
                    Case BZeilenBreiteC '"BraillezeilenBreite"
                        EingabeES = welchekombo & BzbI.ToString
                        WortEingabe.ShowDialog()
                        ' Accepts 32 to 88. Anything else is dropped without a sound, and the old
                        ' value stays.
                        If Val(EingabeES) > 31 And Val(EingabeES) < 89 Then
                            ' Example: 40 is stored, while 31 or 89 leave BzbI and the node text
                            ' unchanged.
                            BzbI = CInt(Val(EingabeES))
                            Tv.SelectedNode.Text = welchekombo & BzbI.ToString
                        End If
                    Case oKurzKomma '"Für Komma           "
                        EingabeES = oKurzKomma & OKAKomma
                        WortEingabe.ShowDialog()
                        ' Ordnercheck edits EingabeES in place: it trims it, drops a trailing
                        ' backslash and creates a missing folder, then reports the result in
                        ' IstOkay.
                        Ordnercheck()
                        ' An empty entry clears the shortcut and is always accepted. When
                        ' AlsNetzwerkModulVerfügbar is set, the entry is stored whatever
                        ' Ordnercheck reported.
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            OKAKomma = EingabeES
                            ' The node is rebuilt from the prefix and the value as Ordnercheck
                            ' left it, which ends in a backslash if the folder was just created.
                            Tv.SelectedNode.Text = welchekombo & OKAKomma
                        End If
                    ' The other shortcut cases follow the same pattern as the comma: preset,
                    ' prompt, Ordnercheck, then store on success.
                    Case OKurzSemikolon
                        EingabeES = OKurzSemikolon & OKASemikolon
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            OKASemikolon = EingabeES
                            Tv.SelectedNode.Text = welchekombo & OKASemikolon
                        End If
                    Case OKurzPunkt
                        EingabeES = OKurzPunkt & OKAPunkt
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            OKAPunkt = EingabeES
                            Tv.SelectedNode.Text = welchekombo & OKAPunkt
                        End If
                    Case OKurzUnterstrich
                        EingabeES = OKurzUnterstrich & OkaUnterStrich
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            OkaUnterStrich = EingabeES
                            Tv.SelectedNode.Text = welchekombo & OkaUnterStrich
                        End If
                    Case OKurzBindestrich
                        EingabeES = OKurzBindestrich & OkaBindestrich
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            OkaBindestrich = EingabeES
                            Tv.SelectedNode.Text = welchekombo & OkaBindestrich
                        End If
                    Case okurzKlammerZu
                        EingabeES = okurzKlammerZu & OkaKlammerZu
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            OkaKlammerZu = EingabeES
                            Tv.SelectedNode.Text = welchekombo & OkaKlammerZu
                        End If
                    Case okurzKlammerAuf
                        EingabeES = okurzKlammerAuf & OkaKlammerAuf
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            OkaKlammerAuf = EingabeES
                            Tv.SelectedNode.Text = welchekombo & OkaKlammerAuf
                        End If
                    ' The mail folder goes through the same sequence as the shortcuts.
                    Case UsrMailOrdner
                        EingabeES = UsrMailOrdner & UsrMailOrdnerVariable
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            UsrMailOrdnerVariable = EingabeES
                            Tv.SelectedNode.Text = welchekombo & UsrMailOrdnerVariable
                        End If
                    ' The FTP values are only trimmed, with no further check, so an empty entry is
                    ' stored as empty.
                    Case FtpBenutzername
                        EingabeES = FtpBenutzername & FtpBenutzerVariable
                        WortEingabe.ShowDialog()
                        FtpBenutzerVariable = EingabeES.Trim
                        Tv.SelectedNode.Text = welchekombo & FtpBenutzerVariable
                    Case FTPDomäne
                        EingabeES = FTPDomäne & FtpDomänenVariable
                        WortEingabe.ShowDialog()
                        FtpDomänenVariable = EingabeES.Trim
                        Tv.SelectedNode.Text = welchekombo & FtpDomänenVariable
                    Case FTPPasswort
                        EingabeES = FTPPasswort & FtpPasswortVariable
                        WortEingabe.ShowDialog()
                        FtpPasswortVariable = EingabeES.Trim
                        Tv.SelectedNode.Text = welchekombo & FtpPasswortVariable
                    ' The remaining default folders follow the same pattern as the mail folder.
                    Case UsrDBOrdner
                        EingabeES = UsrDBOrdner & UsrDBOrdnerVariable
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            UsrDBOrdnerVariable = EingabeES
                            Tv.SelectedNode.Text = welchekombo & UsrDBOrdnerVariable
                        End If
                    Case UsrDKOrdner
                        EingabeES = UsrDKOrdner & UsrDKOrdnerVariable
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            UsrDKOrdnerVariable = EingabeES
                            Tv.SelectedNode.Text = welchekombo & UsrDKOrdnerVariable
                        End If
                    Case UsrEDITOrdner
                        EingabeES = UsrEDITOrdner & UsrEditorOrdnerVariable
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            UsrEditorOrdnerVariable = EingabeES
                            Tv.SelectedNode.Text = welchekombo & UsrEditorOrdnerVariable
                        End If
                    Case UsrOCROrdner
                        EingabeES = UsrOCROrdner & UsrOCROrdnerVariable
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            UsrOCROrdnerVariable = EingabeES
                            Tv.SelectedNode.Text = welchekombo & UsrOCROrdnerVariable
                        End If
                    Case UsrVerOrdner
                        EingabeES = UsrVerOrdner & UsrVerOrdnerVariable
                        WortEingabe.ShowDialog()
                        Ordnercheck()
                        If EingabeES = "" Then IstOkay = True
                        If AlsNetzwerkModulVerfügbar Or IstOkay Then
                            UsrVerOrdnerVariable = EingabeES
                            Tv.SelectedNode.Text = welchekombo & UsrVerOrdnerVariable
                        End If
                End Select
                ' This second Select runs on every space press, after the first one. Entries
                ' handled above rewrite the node text to prefix plus value, and that matches none
                ' of the labels below, so no node is handled twice.
                With Tv.SelectedNode
                    ' The Try covers only the toggle Select, not the prefix-based entries handled
                    ' above.
                    Try
                        ' The second Select compares the full node text, so each label must match
                        ' exactly, including case and blanks.
                        Select Case .Text
                            Case DruckFont(0), DruckFont(1)
                                ' Any value other than 1 becomes 1, so DruckFontI always ends as 0
                                ' or 1.
                                If DruckFontI = 1 Then DruckFontI = 0 Else DruckFontI = 1
                                Tv.SelectedNode.Text = DruckFont(DruckFontI)
                            ' Print size counts up from 8 to 20 in steps of 1 and then wraps, so
                            ' 20 becomes 8.
                            Case "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"
                                ' Example: 14 becomes 15, while 20 becomes 21 and then 8.
                                DruckGrößeI += 1
                                If DruckGrößeI > 20 Then DruckGrößeI = 8
                                Tv.SelectedNode.Text = DruckGrößeI.ToString
                            Case AWSignaturc
                                ' Shows Rtf in place of the tree so that AWSignatur can be edited.
                                Tv.Visible = False
                                Rtf.Text = AWSignatur.ToString
                                Rtf.Visible = True
                                Rtf.Focus()
                                ' Marks the editor as open, so that OK copies its text.
                                AWSignaturIstAktiv = True
                            Case AutoTextJaNein(0), AutoTextJaNein(1)
                                ' Same flip rule as the font: any value other than 1 becomes 1.
                                If AutoTextI = 1 Then AutoTextI = 0 Else AutoTextI = 1
                                Tv.SelectedNode.Text = AutoTextJaNein(AutoTextI)
                            Case Updatecheck(0), Updatecheck(1)
                                If UpdatecheckI = 1 Then UpdatecheckI = 0 Else UpdatecheckI = 1
                                Tv.SelectedNode.Text = Updatecheck(UpdatecheckI)
                            Case GStilJaNein(0), GStilJaNein(1)
                                If GuterStilI = 1 Then GuterStilI = 0 Else GuterStilI = 1
                                Tv.SelectedNode.Text = GStilJaNein(GuterStilI)
                            ' These literal labels repeat texts set in einstellungen_Load, so both
                            ' places must change together.
                            Case "Silbentrennung nicht aktiviert", "Silbentrennung aktiviert"
                                If SilbTrennI = 1 Then SilbTrennI = 0 Else SilbTrennI = 1
                                ' The text is still read from SilbTrenn, so the literal labels
                                ' above must equal its two entries.
                                Tv.SelectedNode.Text = SilbTrenn(SilbTrennI)
                            Case TSpruch(0), TSpruch(1)
                                If SpruchI = 1 Then SpruchI = 0 Else SpruchI = 1
                                Tv.SelectedNode.Text = TSpruch(SpruchI)
                            Case FestplattenWarnung(0), FestplattenWarnung(1)
                                If FestplatteZuKleinI = 1 Then FestplatteZuKleinI = 0 Else FestplatteZuKleinI = 1
                                Tv.SelectedNode.Text = FestplattenWarnung(FestplatteZuKleinI)
                            Case "Editor Autokorrektur -text -wortanfänge aktiviert", "Editor Autokorrektur -text -wortanfänge nicht aktiviert"
                                ' This toggle tests against 0 instead: any value other than 0
                                ' becomes 0.
                                If AutoKTWSoundI = 0 Then
                                    AutoKTWSoundI = 1
                                    ' Xa is called only when switching on.
                                    Xa()
                                Else
                                    AutoKTWSoundI = 0
                                End If
                                Tv.SelectedNode.Text = AutoKorTextWortAnfang(AutoKTWSoundI)
                            Case "Zeitansage zur halben Stunde nicht aktiviert", "Zeitansage zur halben Stunde aktiviert"
                                If AnsageHalbI = 0 Then
                                    AnsageHalbI = 1
                                    ' Example: at 14 o'clock Stun is "14", and the file played is
                                    ' "1430.wav".
                                    Dim Stun As String = TimeOfDay.Hour.ToString
                                    If Stun < "10" Then Stun = "0" & Stun
                                    Form1.Snd(Stun & "30.wav")
                                Else
                                    AnsageHalbI = 0
                                End If
                                Tv.SelectedNode.Text = AnsageHalb(AnsageHalbI)
                            Case "Zeitansage zur vollen Stunde nicht aktiviert", "Zeitansage zur vollen Stunde aktiviert"
                                If AnsageVollI = 0 Then
                                    AnsageVollI = 1
                                    Dim Stun As String = TimeOfDay.Hour.ToString
                                    If Stun < "10" Then Stun = "0" & Stun
                                    ' Example: at 14 o'clock the file played is "1400.wav".
                                    Form1.Snd(Stun & "00.wav")
                                Else
                                    AnsageVollI = 0
                                End If
                                Tv.SelectedNode.Text = AnsageVoll(AnsageVollI)
                            Case Bootmark(0), Bootmark(1)
                                ' Here any value other than 0 becomes 0.
                                If BootMarkI = 0 Then BootMarkI = 1 Else BootMarkI = 0
                                Tv.SelectedNode.Text = Bootmark(BootMarkI)
                            Case LBAnfordern(0), LBAnfordern(1)
                                If LBAnfordernI = 1 Then LBAnfordernI = 0 Else LBAnfordernI = 1
                                Tv.SelectedNode.Text = LBAnfordern(LBAnfordernI)
                            Case LBSenden(0), LBSenden(1)
                                If LBSendenI = 1 Then LBSendenI = 0 Else LBSendenI = 1
                                Tv.SelectedNode.Text = LBSenden(LBSendenI)
                            Case MailRegeln(0), MailRegeln(1)
                                If MailRegelnI = 1 Then MailRegelnI = 0 Else MailRegelnI = 1
                                Tv.SelectedNode.Text = MailRegeln(MailRegelnI)
                            Case Notify(0), Notify(1)
                                If NotifyI = 1 Then NotifyI = 0 Else NotifyI = 1
                                Tv.SelectedNode.Text = Notify(NotifyI)
                            Case NotizenOhneRsp(0), NotizenOhneRsp(1)
                                If NotizenOhneRSPI = 1 Then NotizenOhneRSPI = 0 Else NotizenOhneRSPI = 1
                                Tv.SelectedNode.Text = NotizenOhneRsp(NotizenOhneRSPI)
                            Case nt(0), nt(1)
                                If NamenstagI = 1 Then NamenstagI = 0 Else NamenstagI = 1
                                Tv.SelectedNode.Text = nt(NamenstagI)
                            Case NimmInstallBrowser(0), NimmInstallBrowser(1)
                                If NimmInstallBrowserI = 1 Then NimmInstallBrowserI = 0 Else NimmInstallBrowserI = 1
                                Tv.SelectedNode.Text = NimmInstallBrowser(NimmInstallBrowserI)
                            Case NotizAufruf(0), NotizAufruf(1)
                                If NotizI = 1 Then NotizI = 0 Else NotizI = 1
                                Tv.SelectedNode.Text = NotizAufruf(NotizI)
                            Case "Rechtschreibprüfung nicht aktiviert", "Rechtschreibprüfung aktiviert"
                                If RskAktiv = 1 Then RskAktiv = 0 Else RskAktiv = 1
                                Tv.SelectedNode.Text = RskJaNein(RskAktiv)
                            Case RSPOG(0), RSPOG(1)
                                If RspOhneGroßschreibungI = 1 Then RspOhneGroßschreibungI = 0 Else RspOhneGroßschreibungI = 1
                                Tv.SelectedNode.Text = RSPOG(RspOhneGroßschreibungI)
                            Case "Sprechblasen einblenden nicht aktiviert", "Sprechblasen einblenden aktiviert"
                                If SprechblasenI = 1 Then SprechblasenI = 0 Else SprechblasenI = 1
                                Tv.SelectedNode.Text = Sprechblasen(SprechblasenI)
                            Case "Startinformation anzeigen nicht aktiviert", "Startinformation anzeigen aktiviert"
                                If StartInfoI = 1 Then StartInfoI = 0 Else StartInfoI = 1
                                Tv.SelectedNode.Text = Startinfo(StartInfoI)
                            Case "Feldbezogene Suche nicht aktiviert", "Feldbezogene Suche aktiviert"
                                If DBSucheFeldbezogenI = 1 Then DBSucheFeldbezogenI = 0 Else DBSucheFeldbezogenI = 1
                                Tv.SelectedNode.Text = DbSFB(DBSucheFeldbezogenI)
                            Case "Felderweiterungssuche nicht aktiviert", "Felderweiterungssuche aktiviert"
                                If DBSucheFeldErweiterungI = 1 Then DBSucheFeldErweiterungI = 0 Else DBSucheFeldErweiterungI = 1
                                Tv.SelectedNode.Text = DbSFE(DBSucheFeldErweiterungI)
                            Case "GroßKleinschreibung bei Suche beachten nicht aktiviert", "GroßKleinschreibung bei Suche beachten aktiviert"
                                If DBSucheGroßKleinI = 1 Then DBSucheGroßKleinI = 0 Else DBSucheGroßKleinI = 1
                                Tv.SelectedNode.Text = DbSGG(DBSucheGroßKleinI)
                            ' Cycles 0, 1, 2, 3 and back to 0. The labels must match Suffix
                            ' exactly, including the two blanks in entry 0 and the trailing blank
                            ' in the others.
                            Case "Dateinamen automatisch ergänzen  nicht aktiviert", "Dateinamen automatisch ergänzen "".RTF"" ", "Dateinamen automatisch ergänzen "".TXT"" ", "Dateinamen automatisch ergänzen "".MD"" "
                                SuffixI += 1
                                If SuffixI = 4 Then SuffixI = 0
                                ' Example: 3 becomes 4 and then 0, which shows the off text.
                                Tv.SelectedNode.Text = Suffix(SuffixI)
                            Case blockA(0), blockA(1)
                                If BASoundI = 0 Then
                                    BASoundI = 1
                                    ' XBA is called only when switching on.
                                    XBA()
                                Else
                                    BASoundI = 0
                                End If
                                Tv.SelectedNode.Text = blockA(BASoundI)
                            Case blockE(0), blockE(1)
                                If BESoundI = 0 Then
                                    BESoundI = 1
                                    ' XBE is called only when switching on.
                                    XBE()
                                Else
                                    BESoundI = 0
                                End If
                                Tv.SelectedNode.Text = blockE(BESoundI)
                            Case DateiMarkierung(0), DateiMarkierung(1)
                                If DateiMarkierungI = 0 Then
                                    DateiMarkierungI = 1
                                    ' xM is called only when switching on.
                                    xM()
                                Else
                                    DateiMarkierungI = 0
                                End If
                                Tv.SelectedNode.Text = DateiMarkierung(DateiMarkierungI)
                            Case ErstesElement(0), ErstesElement(1)
                                If ErstesElementI = 0 Then
                                    ErstesElementI = 1
                                    ' Only switching on plays the sound. Switching off is silent,
                                    ' as in the other sound toggles here, except the function
                                    ' hotkey toggle, which plays a sound both ways.
                                    Form1.Snd("erstesdatenfeld.wav")
                                Else
                                    ErstesElementI = 0
                                End If
                                Tv.SelectedNode.Text = ErstesElement(ErstesElementI)
                            Case "Fokusposition beim DS-Wechsel beibehalten aktiviert", "Fokusposition beim DS-Wechsel beibehalten nicht aktiviert"
                                ' Any value other than 0 becomes 0, and the text is read from
                                ' DBFokus.
                                If DBFokusI = 0 Then DBFokusI = 1 Else DBFokusI = 0
                                Tv.SelectedNode.Text = DBFokus(DBFokusI)
                            Case Fehlerton(0), Fehlerton(1)
                                If FehlertonI = 0 Then
                                    FehlertonI = 1
                                    ' xF is called only when switching on.
                                    xF()
                                Else
                                    FehlertonI = 0
                                End If
                                Tv.SelectedNode.Text = Fehlerton(FehlertonI)
                            Case Felderweiterung(0), Felderweiterung(1)
                                If FelderweiterungI = 0 Then
                                    FelderweiterungI = 1
                                    ' Switching on plays Felderweiterung.wav, and Form1.Snd
                                    ' receives only the file name.
                                    Form1.Snd("Felderweiterung.wav")
                                Else
                                    FelderweiterungI = 0
                                End If
                                Tv.SelectedNode.Text = Felderweiterung(FelderweiterungI)
                            Case Geburtstag(0), Geburtstag(1)
                                If GeburtstagI = 0 Then
                                    GeburtstagI = 1
                                    Form1.Snd("geburtstag.wav")
                                Else
                                    GeburtstagI = 0
                                End If
                                Tv.SelectedNode.Text = Geburtstag(GeburtstagI)
                            Case HalbStunde(0), HalbStunde(1)
                                If HalbStundeI = 0 Then
                                    HalbStundeI = 1
                                    Form1.Snd("halbstunde.wav")
                                Else
                                    HalbStundeI = 0
                                End If
                                Tv.SelectedNode.Text = HalbStunde(HalbStundeI)
                            Case Hilfstextfüraktuellesfeld(0), Hilfstextfüraktuellesfeld(1)
                                If HilfstextfüraktuellesfeldI = 0 Then
                                    HilfstextfüraktuellesfeldI = 1
                                    Form1.Snd("Hilfstextzumaktuellenfeld.wav")
                                Else
                                    HilfstextfüraktuellesfeldI = 0
                                End If
                                Tv.SelectedNode.Text = Hilfstextfüraktuellesfeld(HilfstextfüraktuellesfeldI)
                            Case ImapZeigeAnlagenAn(0), ImapZeigeAnlagenAn(1)
                                ' Any value other than 0 becomes 0.
                                If ImapAnlagenZeigenI = 0 Then ImapAnlagenZeigenI = 1 Else ImapAnlagenZeigenI = 0
                                Tv.SelectedNode.Text = ImapZeigeAnlagenAn(ImapAnlagenZeigenI)
                            Case Kontrollton(0), Kontrollton(1)
                                If KontrolltonI = 0 Then
                                    KontrolltonI = 1
                                    ' Xk is called only when switching on.
                                    Xk()
                                Else
                                    KontrolltonI = 0
                                End If
                                Tv.SelectedNode.Text = Kontrollton(KontrolltonI)
                            Case Mailordner(0), Mailordner(1)
                                If GefüllteMailOrdnerI = 0 Then GefüllteMailOrdnerI = 1 Else GefüllteMailOrdnerI = 0
                                Tv.SelectedNode.Text = Mailordner(GefüllteMailOrdnerI)
                            Case MehrTermin(0), MehrTermin(1)
                                If MehrTermineI = 0 Then
                                    MehrTermineI = 1
                                    Form1.Snd("mehrtermine.wav")
                                Else
                                    MehrTermineI = 0
                                End If
                                Tv.SelectedNode.Text = MehrTermin(MehrTermineI)
                            Case "Satzanfänge in Großbuchstaben aktiviert", "Satzanfänge in Großbuchstaben nicht aktiviert"
                                If SatzAnfangI = 1 Then SatzAnfangI = 0 Else SatzAnfangI = 1
                                Tv.SelectedNode.Text = SatzAnfang(SatzAnfangI)
                            ' Cycles through five schemes, index 0 to 4, then back to 0.
                            Case SoundSchema(0), SoundSchema(1), SoundSchema(2), SoundSchema(3), SoundSchema(4)
                                SoundSchemaI = SoundSchemaI + 1
                                ' Example: 4 becomes 5 and then 0.
                                If SoundSchemaI = 5 Then SoundSchemaI = 0
                                Tv.SelectedNode.Text = SoundSchema(SoundSchemaI)
                            Case "Antwort und weitergeleitete Mail mit Größer-Zeichen versehen aktiviert", "Antwort und weitergeleitete Mail mit Größer-Zeichen versehen nicht aktiviert"
                                If QuotingI = 0 Then QuotingI = 1 Else QuotingI = 0
                                Tv.SelectedNode.Text = Quoten(QuotingI)
                            ' Cycles the four views 0 to 3. Moving from view 2 or 3 to view 0 or 1
                            ' makes the next save flatten the topic folders.
                            Case mD & MailAnsicht(0), mD & MailAnsicht(1), mD & MailAnsicht(2), mD & MailAnsicht(3)
                                MailAnsichtI += 1
                                ' Example: 3 becomes 4 and then 0. Going from 2 through 3 to 0 is
                                ' exactly the change that triggers the flattening question on
                                ' save.
                                If MailAnsichtI = 4 Then MailAnsichtI = 0
                                Tv.SelectedNode.Text = mD & MailAnsicht(MailAnsichtI)
                            Case KalOnline(0), KalOnline(1)
                                If KalenderOnlineI = 0 Then KalenderOnlineI = 1 Else KalenderOnlineI = 0
                                Tv.SelectedNode.Text = KalOnline(KalenderOnlineI)
                            Case lzZeilenende(0), lzZeilenende(1)
                                If LZAmZeilenEndeI = 0 Then LZAmZeilenEndeI = 1 Else LZAmZeilenEndeI = 0
                                Tv.SelectedNode.Text = lzZeilenende(LZAmZeilenEndeI)
                            Case KontakteOnline(0), KontakteOnline(1)
                                If KontakteOnlineI = 0 Then KontakteOnlineI = 1 Else KontakteOnlineI = 0
                                Tv.SelectedNode.Text = KontakteOnline(KontakteOnlineI)
                            Case NotizenOnline(0), NotizenOnline(1)
                                If NotizenOnlineI = 0 Then NotizenOnlineI = 1 Else NotizenOnlineI = 0
                                Tv.SelectedNode.Text = NotizenOnline(NotizenOnlineI)
                            ' DrehAktion cycles 0 to 3.
                            Case Scanner(0), Scanner(1), Scanner(2), Scanner(3)
                                DrehAktion = DrehAktion + 1
                                If DrehAktion = 4 Then DrehAktion = 0
                                ' Example: 3 becomes 4 and then 0.
                                Tv.SelectedNode.Text = Scanner(DrehAktion)
                            Case ScannerZugriff(0), ScannerZugriff(1)
                                If scannerZugriffI = 0 Then scannerZugriffI = 1 Else scannerZugriffI = 0
                                Tv.SelectedNode.Text = ScannerZugriff(scannerZugriffI)
                            Case SmC & SMaschine(0), SmC & SMaschine(1), SmC & SMaschine(2), SmC & SMaschine(3), SmC & SMaschine(4)
                                Dim i As Integer
                                ' SuchmaschineStr holds the index as text, and Val turns it back
                                ' into a number. Example: "4" becomes 5, wraps to 0, and is stored
                                ' as "0".
                                i = CInt(Val(SuchmaschineStr))
                                i += 1
                                If i > 4 Then i = 0
                                SuchmaschineStr = i.ToString
                                Tv.SelectedNode.Text = SmC & SMaschine(i)
                                SuchMaschinenHP = "https://" & SMaschine(i)
                            ' RandTonI cycles 0 to 16, which is positions 0 to 80 in steps of 5.
                            ' After 16 it wraps to 0.
                            Case Randton(0), Randton(1), Randton(2), Randton(3), Randton(4), Randton(5), Randton(6), Randton(7), Randton(8), Randton(9), Randton(10), Randton(11), Randton(12), Randton(13), Randton(14), Randton(15), Randton(16)
                                RandTonI += 1
                                If RandTonI = 17 Then
                                    RandTonI = 0

                                End If
                                ' Example: 16 becomes 17 and then 0, which shows "Editor Ranton
                                ' auf Position 0".
                                Tv.SelectedNode.Text = Randton(RandTonI)
                            Case "Allgemein Aktivierung und Deaktivierung von Funktionen nicht aktiviert", "Allgemein Aktivierung und Deaktivierung von Funktionen aktiviert"
                                ' Unlike the other sound toggles, this one plays a sound both when
                                ' switching on and when switching off.
                                If RskHotkeySound = 0 Then
                                    RskHotkeySound = 1
                                    ' hoch.wav plays on switching on and runter.wav on switching
                                    ' off.
                                    Form1.Snd("hoch.wav")
                                Else
                                    RskHotkeySound = 0
                                    Form1.Snd("runter.wav")
                                End If
                                Tv.SelectedNode.Text = RskHotKey(RskHotkeySound)
                            Case "Editor Seitenansage aktiviert", "Editor Seitenansage nicht aktiviert"
                                If SeitenAnsageI = 0 Then
                                    SeitenAnsageI = 1
                                    ' sei99.wav plays only on switching on.
                                    Form1.Snd("sei99.wav")
                                Else
                                    SeitenAnsageI = 0

                                End If
                                Tv.SelectedNode.Text = SeitenAnsage(SeitenAnsageI)
                            Case StartBildschirm(0), StartBildschirm(1)
                                If startbildschirmI = 0 Then
                                    startbildschirmI = 1
                                    ' startbildschirm.wav plays only on switching on.
                                    Form1.Snd("startbildschirm.wav")
                                Else
                                    startbildschirmI = 0
                                End If
                                Tv.SelectedNode.Text = StartBildschirm(startbildschirmI)
                            Case StartMelodie(0), StartMelodie(1)
                                If StartMelodieI = 0 Then
                                    StartMelodieI = 1
                                    Form1.Snd("Startmelodie.wav")
                                Else
                                    StartMelodieI = 0
                                End If
                                Tv.SelectedNode.Text = StartMelodie(StartMelodieI)
                            Case Stunde(0), Stunde(1)
                                If StundeI = 0 Then
                                    StundeI = 1
                                    ' stunde.wav plays only on switching on.
                                    Form1.Snd("stunde.wav")
                                Else
                                    StundeI = 0
                                End If
                                Tv.SelectedNode.Text = Stunde(StundeI)
                            Case TerminSound(0), TerminSound(1)
                                If TerminSoundI = 0 Then
                                    TerminSoundI = 1
                                    Form1.Snd("terminsound.wav")
                                Else
                                    TerminSoundI = 0
                                End If
                                Tv.SelectedNode.Text = TerminSound(TerminSoundI)
                            Case TextBegrenzung(0), TextBegrenzung(1)
                                If TextBegrenzungI = 0 Then
                                    TextBegrenzungI = 1
                                    Form1.Snd("textbegrenzung.wav")
                                Else
                                    TextBegrenzungI = 0
                                End If
                                Tv.SelectedNode.Text = TextBegrenzung(TextBegrenzungI)
                            ' Cycles SicherheitSndI through 0 to 3 only.
                            Case USBCheck(0), USBCheck(1), USBCheck(2), USBCheck(3)
                                SicherheitSndI += 1
                                If SicherheitSndI = 4 Then SicherheitSndI = 0
                                ' Example: 3 becomes 4 and then 0, so pressing space never reaches
                                ' index 4.
                                Tv.SelectedNode.Text = USBCheck(SicherheitSndI)
                            Case "Allgemein Warnton bei wichtigen Operationen aktiviert", "Allgemein Warnton bei wichtigen Operationen nicht aktiviert"
                                If WarnTonI = 0 Then
                                    WarnTonI = 1
                                    ' xWarn is called only on switching on.
                                    xWarn()
                                Else
                                    WarnTonI = 0

                                End If
                                Tv.SelectedNode.Text = WarnTon(WarnTonI)
                            Case WarteTon(0), WarteTon(1)
                                If WartetonI = 0 Then
                                    WartetonI = 1
                                    ' Xk is called only on switching on, the same call the
                                    ' Kontrollton toggle makes.
                                    Xk()
                                Else
                                    WartetonI = 0

                                End If
                                ' After the last toggle the text is written back, and any error
                                ' from the block above is caught by the Catch that follows.
                                Tv.SelectedNode.Text = WarteTon(WartetonI)
                        End Select
                    Catch
                        ' An error from any toggle is shown as a message instead of escaping the
                        ' key handler.
                        MessageBox.Show(ErrorToString(), "Information")
                    End Try
                End With
        End Select
    End Sub
    '-----------------------------------------------------------------------------
    Private Sub Tv_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Tv.KeyUp
        ' Runs after every key release, so LblThema follows the selection during navigation.
        LblThema.Text = "aktuell: " & Tv.SelectedNode.Text
    End Sub
    '----------------------------------------------------------------------------
End Class
