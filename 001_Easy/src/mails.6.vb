' Drives the mail window's keyboard and list handling. Users browse mail folders and their topic
' subfolders, delete or open topics, create and rename folders, open attachments and start actions
' such as sending or voice notes. AktPfad is the current folder path and is shared by the
' handlers, and OrdnerAnsicht rebuilds the folder list after most changes. List item texts hold a
' name, then Chr(7), then a count, and the handlers cut at Chr(7) to get the folder name back.
' Prompt carries the text that the JaNein and mld dialogs show, and JaNein's DialogResult is reset
' before each ShowDialog.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports System.Net.Mail
Imports Ionic.Zip
Imports OpenPop.Mime
Imports S22.Imap

Partial Public Class mails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shift+Delete removes the selected topic folder without asking. Delete asks first and moves
    ''' the folder's files into PpmGelöscht. Both paths meet at label 99, which deletes the
    ''' directory and the list item. Right opens the topic and Escape or Left returns to the folder
    ''' list.
    ''' </summary>
    Private Sub LsvThemen_KeyDown(sender As Object, e As KeyEventArgs) Handles LsvThemen.KeyDown
        Dim X, Neu As String
        X = "" : Neu = ""
        Select Case e.KeyData
            Case Keys.Shift Or Keys.Delete   'endgültig löschen
                ' With a single item the index is forced to 0, even if no selection was ever
                ' recorded.
                If LsvThemen.Items.Count = 1 Then LsvThemenIndex = 0
                KommeVonThemenWahl = False
                If LsvThemenIndex = -1 Then Exit Sub
                ' An index equal to Count points one past the end, for example after the last item
                ' was removed, so it steps back: Count 3 and index 3 gives 2.
                If LsvThemenIndex = LsvThemen.Items.Count Then LsvThemenIndex -= 1
                If LsvThemen.Items.Count > 0 Then
                    Neu = LsvThemen.Items(LsvThemenIndex).Text
                    ' The item text must contain Chr(7); Remove keeps only the folder name before
                    ' it, so "Urlaub" & Chr(7) & "4 davon neu 1" yields AktPfad & "Urlaub\".
                    X = AktPfad & Neu.Remove(Neu.IndexOf(Chr(7))) & "\"
                    ' GoTo skips the Exit Sub after the Select and reaches the shared deletion
                    ' code.
                    GoTo 99
                End If
            Case Keys.Delete
                KommeVonThemenWahl = False
                If LsvThemenIndex = -1 Then Exit Sub
                If LsvThemen.Items.Count > 0 Then
                    ' Unlike Shift+Delete, this case only corrects an out-of-range index and
                    ' leaves, so the user must press Delete again on the corrected item.
                    If LsvThemenIndex = LsvThemen.Items.Count Then
                        LsvThemenIndex = LsvThemen.Items.Count - 1
                        Exit Sub
                    End If
                    Prompt = "Thema löschen?"
                    ' Resetting the result first keeps a Yes from an earlier use of JaNein from
                    ' counting as this answer.
                    JaNein.DialogResult = Windows.Forms.DialogResult.None
                    JaNein.ShowDialog()
                    If JaNein.DialogResult = Windows.Forms.DialogResult.Yes Then
                        Neu = LsvThemen.Items(LsvThemenIndex).Text
                        X = AktPfad & Neu.Remove(Neu.IndexOf(Chr(7))) & "\"
                        'Dateilöschen aus dem Ordner
                        For Each xo As String In My.Computer.FileSystem.GetFiles(X)
                            ' Only the folder's top-level files are moved, overwriting same-named
                            ' files in PpmGelöscht; subfolders are removed with the directory at
                            ' label 99.
                            My.Computer.FileSystem.MoveFile(xo, PpmGelöscht & My.Computer.FileSystem.GetFileInfo(xo).Name, True)
                        Next
                        GoTo 99
                    End If
                End If
            Case Keys.Right   'Ordner im Thema öffnen
                LsvMailIndex = -1
                If LsvThemen.Items.Count > 0 Then
                    If LsvThemenIndex > -1 Then
                        KommeVonThemenWahl = True
                        e.SuppressKeyPress = True
                        ' Saving the topic list's path lets the view return to this level after
                        ' the topic's mails are shown.
                        AktpfadDerThemen = AktPfad
                        If LsvThemenIndex >= LsvThemen.Items.Count Then LsvThemenIndex = LsvThemen.Items.Count - 1
                        Dim MerkePpm As String
                        MerkePpm = LsvThemen.Items(LsvThemenIndex).Text
                        ' Appends the topic name, so "...\Posteingang\" and "Urlaub" plus Chr(7)
                        ' and its count become "...\Posteingang\Urlaub\".
                        AktPfad += MerkePpm.Remove(MerkePpm.IndexOf(Chr(7))) & "\"
                        ZeigOrdnerInhalt(AktPfad)
                        Form1.TimerWartenBeep.Enabled = False
                    Else
                        xf()
                    End If
                End If
            Case Keys.Escape, Keys.Left   'zurück zur Ordnerliste
                KommeVonThemenWahl = False
                LsvThemen.Visible = False
                LsvThemenIndex = -1
                OrdnerAnsicht()
                lsvOrdner.Focus()
        End Select
        Exit Sub
99:     'weiter hier

        Try
            ' If the folder cannot be deleted, the error is shown and the list item stays.
            My.Computer.FileSystem.DeleteDirectory(X, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
            xf()
            MessageBox.Show(ErrorToString())
            Exit Sub
        End Try
        ' After removal LsvThemenIndex may equal Count; the next key press corrects that.
        LsvThemen.Update()
        LsvThemen.Items(LsvThemenIndex).Remove()
        LsvThemen.EndUpdate()
        ' OrdnerAnsicht rebuilds the folder counts and shows lsvOrdner, which is hidden again so
        ' the topic list stays in front while it still has items.
        OrdnerAnsicht()
        lsvOrdner.Visible = False
        If LsvThemen.Items.Count > 0 Then
            LsvThemen.Focus()
        Else
            LsvThemen.Visible = False
            lsvOrdner.Visible = True
            lsvOrdner.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Only a non-empty selection updates the index, so clearing the selection keeps the last index
    ''' for the key handler.
    ''' </summary>
    Private Sub LsvThemen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LsvThemen.SelectedIndexChanged
        Dim MeinLv = CType(sender, ListView)
        If MeinLv.SelectedIndices.Count > 0 Then LsvThemenIndex = MeinLv.SelectedIndices.Item(0)
    End Sub

    ''' <summary>
    ''' Undoes what Load and Shown set up: stops the online timer, clears the attachment-view and
    ''' macro state, and shows the main form that Load hid.
    ''' </summary>
    Private Sub mails_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        TimerOnline.Enabled = False
        AnlagenAnsichtIstAktiv = False
        StartMakro = ""
        Form1.Visible = True
    End Sub
    ''' <summary>
    ''' Form-wide shortcuts that work whichever list or text box has focus, such as voice recording,
    ''' sending, help and tool windows.
    ''' </summary>
    Private Sub mails_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Control Or Keys.F11   'aufnehmen
                e.SuppressKeyPress = True
                Form1.AufnahmeStart()
            Case Keys.Control Or Keys.F12   'aufnahme stoppen
                e.SuppressKeyPress = True
                Form1.AufnahmeEnde()
                ' A voice note is offered only while a mail is being edited, and not when Prompt
                ' holds a running-operation message starting with "Aktuell läuft".
                If RtfBody.ReadOnly = False And Prompt.StartsWith("Aktuell läuft") = False Then
                    JaNein.DialogResult = Windows.Forms.DialogResult.None
                    Prompt = "Sprachnotiz als Anlage zufügen?"
                    JaNein.ShowDialog()
                    ' 6 is the numeric value of DialogResult.Yes.
                    If JaNein.DialogResult = 6 Then
                        ' The attachment list gets the recording's name with the .mp3 extension in
                        ' place of .wav.
                        SoundDateiES = SoundDateiES.Replace(".wav", ".mp3")
                        LstAnlagen.Items.Add(SoundDateiES)
                        LstAnlagen.Visible = True
                        Prompt = "Diese Mail enthält eine Sprachnotiz als Anlage. Bitte anhören."
                        ' For a new mail the note goes into the subject; for a reply or forward it
                        ' is put in front of the existing body.
                        If AktionNeueMailSchreiben Then RtfBetreff.Text = Prompt Else RtfBody.Text = Prompt & vbNewLine & RtfBody.Text
                        xk()
                    End If
                End If
                ' Prompt is cleared on every path so later dialogs do not show the voice-note
                ' text.
                Prompt = ""
            Case Keys.Control Or Keys.Space    'Lernmodus
                e.SuppressKeyPress = True
                ' The help topic depends on what is visible, and later checks win: a visible body
                ' overrides the mail list, and its ReadOnly flag picks reading or editing.
                Prompt = "## Mails"
                If LsvMails.Visible Then Prompt = "## Mails Listenfeld"
                If RtfBody.Visible Then
                    If RtfBody.ReadOnly Then Prompt = "## Mails lesen" Else Prompt = "## Mails bearbeiten"
                End If
                mld.ShowDialog()
                ' DialogResult is used as a Boolean here, so any result other than None closes the
                ' dialog.
                If mld.DialogResult Then mld.Close()
                Exit Sub
            Case Keys.Control Or Keys.Shift Or Keys.L   'Lautstärkeprogramm
                Process.Start(LautstärkeProgramm)
            Case Keys.Control Or Keys.Enter   'senden
                e.SuppressKeyPress = True
                If RtfBody.ReadOnly = False Then
                    SupressSound = True
                    SendeMail()
                End If
            Case Keys.F5
                ' Closing first lets ShowDialog open the notes window even if it is already shown
                ' modelessly.
                notizen.Close()
                notizen.ShowDialog()
            Case Keys.Control Or Keys.Q   'Quickie
                e.SuppressKeyPress = True
                ' Disposing the default instance makes the next access create a fresh quickies
                ' form, so its state starts anew each time.
                quickies.Dispose()
                quickies.ShowDialog()
            Case Keys.Control Or Keys.T
                Termin.Show()
            Case Keys.Control Or Keys.Shift Or Keys.H
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
            Case Keys.Control Or Keys.Shift Or Keys.J
                e.SuppressKeyPress = True
                JawsBefehl("BrailleMarkingOnOff()")
                xk()
            Case Keys.Control Or Keys.Shift Or Keys.W   'Wissen
                Wissen.Show()
            Case Keys.Control Or Keys.Shift Or Keys.R   'Regelskript
                RskSwitsch()
            Case Keys.Control Or Keys.Shift Or Keys.T   'toggle Töne
                e.SuppressKeyPress = True
                TöneAnAus()
            Case Keys.Control Or Keys.Shift Or Keys.U  'Uhr
                e.SuppressKeyPress = True
                ZeitAnsageSwitch()
            Case Keys.Alt Or Keys.Enter   'über fremdes Mailprogramm senden
                e.SuppressKeyPress = True
                If RtfBody.ReadOnly = False Then SendeMailÜberFremdMailer()
            Case Keys.Alt Or Keys.Z
                e.SuppressKeyPress = True
                ZWLeeren()
        End Select
    End Sub

    ''' <summary>
    ''' Hides the main form, makes sure the spam folder exists and ends in a backslash, and fills
    ''' each context menu only when it is empty, so reloading the form adds no duplicate entries. It
    ''' then resets AktPfad to the inbox and loads addresses and rules.
    ''' </summary>
    Private Sub mails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Form1.Visible = False
        If Directory.Exists(PpVSpamOrdner) = False Then
            Directory.CreateDirectory(PpVSpamOrdner)
        End If
        If PpVSpamOrdner.EndsWith("\") = False Then PpVSpamOrdner += "\"
        If Cm.Items.Count = 0 Then
            Cm.Items.Add("Programme / FAQs")
            Cm.Items.Add(Mailsabrufen)
            Cm.Items.Add(WähleMailKontenC)
            Cm.Items.Add(NurEinKontoAbrufenC)
            Cm.Items.Add(RegelnAnwenden)
            Cm.Items.Add(Regeln)
            Cm.Items.Add("Mail schreiben   Strg+M")
            Cm.Items.Add("Ordner anlegen   Strg+N")
            Cm.Items.Add("Ordner löschen   Entf.")
            Cm.Items.Add("Ordner umbenennen   F2")
            Cm.Items.Add("V Markierte Elemente einfügen   Strg+V")
        End If
        If CmBlock.Items.Count = 0 Then
            CmBlock.Items.Add("C Kopieren")
            CmBlock.Items.Add("Drucken   Strg+P")
            CmBlock.Items.Add("EDK auslösen")
            CmBlock.Items.Add("Kurzschriftausgabe")
            CmBlock.Items.Add("Rückübersetzung von Kurzschrift")
            CmBlock.Items.Add("Speichere Block")
            CmBlock.Items.Add("X Ausschneiden")
            CmBlock.Items.Add("Y Löschen   Entf.")
        End If
        If CmBody.Items.Count = 0 Then
            CmBody.Items.Add("Programme / FAQs")
            CmBody.Items.Add(CmBodyArchiviereMailInDM)
            CmBody.Items.Add(CmBodySpeicherInBeliebigerDM)
            CmBody.Items.Add("öffnen mit ...   Strg+Ö")
            CmBody.Items.Add(CmBodyBeantworten)
            CmBody.Items.Add(CmBodyGruppenAntwort)
            CmBody.Items.Add("HTML-Ansicht")
            CmBody.Items.Add(LeseModusC)
            CmBody.Items.Add(SolltenLinksNichtGehnC)
            CmBody.Items.Add(CmBodyInfosZurMail)
            CmBody.Items.Add(CmBodyMailKopf)
            CmBody.Items.Add(MAdresseInKontakteC)
            CmBody.Items.Add("Globale Websuche für Fokuswort oder markierten Text  Strg+G")
            CmBody.Items.Add("Speichern unter    Strg+U")
            CmBody.Items.Add(CmBodyWeiterleiten)
            CmBody.Items.Add("Drucken   Strg+P")
            CmBody.Items.Add(YSpamC)
        End If
        If cMBBearbeiten.Items.Count = 0 Then
            cMBBearbeiten.Items.Add("Programme / FAQs")
            cMBBearbeiten.Items.Add(AnlZufügen)
            cMBBearbeiten.Items.Add("Kurzschriftausgabe")
            cMBBearbeiten.Items.Add("Rückübersetzung von Kurzschrift")
            cMBBearbeiten.Items.Add("öffnen mit ...   Strg+Ö")
            cMBBearbeiten.Items.Add("Formatiert ab Fokuszeile den Absatz   Alt+F / AltGr+F")
            ' BreiteImText is read only when the menu is first filled, so later width changes do
            ' not appear in this entry.
            cMBBearbeiten.Items.Add("Formatiere das Dokument auf " & BreiteImText.ToString & " Zeichen")
            cMBBearbeiten.Items.Add(GrößerRaus)
            cMBBearbeiten.Items.Add(" Prüfung auf guten Schreibstil   Strg+Umschalt+G")
            cMBBearbeiten.Items.Add(MailEntwurf)
            cMBBearbeiten.Items.Add(cmBodySendeMail)
            cMBBearbeiten.Items.Add(cmBodySendeMailFremd)
            cMBBearbeiten.Items.Add("Globale Websuche für Fokuswort oder markierten Text  Strg+G")
            cMBBearbeiten.Items.Add("1. Marke Strg+Umschalt+1 - Setzen mit Strg+1")
            cMBBearbeiten.Items.Add("2. Marke Strg+Umschalt+2 - Setzen mit Strg+2")
            cMBBearbeiten.Items.Add("3. Marke Strg+Umschalt+3 - Setzen mit Strg+3")
            cMBBearbeiten.Items.Add("4. Marke Strg+Umschalt+4 - Setzen mit Strg+4")
            cMBBearbeiten.Items.Add("5. Marke Strg+Umschalt+5 - Setzen mit Strg+5")
            cMBBearbeiten.Items.Add("6. Marke Strg+Umschalt+6 - Setzen mit Strg+6")
            cMBBearbeiten.Items.Add("7. Marke Strg+Umschalt+7 - Setzen mit Strg+7")
            cMBBearbeiten.Items.Add("8. Marke Strg+Umschalt+8 - Setzen mit Strg+8")
        End If
        If CmImapLst.Items.Count = 0 Then
            CmImapLst.Items.Add(ÄltesteMail)
            CmImapLst.Items.Add(JüngsteMail)
            CmImapLst.Items.Add("Element löschen   Entf.")
            CmImapLst.Items.Add("C Markieren und Kopieren   Leertaste")
            CmImapLst.Items.Add("Alle Elemente kopieren   Strg+A")
        End If
        If CmMailListe.Items.Count = 0 Then
            CmMailListe.Items.Add(ÄltesteMail)
            CmMailListe.Items.Add(JüngsteMail)
            CmMailListe.Items.Add("Element löschen   Entf.")
            CmMailListe.Items.Add(LöschenEndgültig)
            CmMailListe.Items.Add("C Markieren und Kopieren   Leertaste")
            CmMailListe.Items.Add("Alle Elemente kopieren   Strg+A")
            CmMailListe.Items.Add(XMarkiertesElementAusschneiden)
        End If
        If LstWichtig.Items.Count = 0 Then
            LstWichtig.Items.Add(WichtigLow)
            LstWichtig.Items.Add(WichtigNormal)
            LstWichtig.Items.Add(WichtigHoch)
        End If
        AktPfad = PpM & "Posteingang\"
        LadeMailadressen()
        LadeRegeln()
        ' MailAnsichtI 2 or 3 turns on the topic view that OrdnerAnsicht uses to count subfolders
        ' instead of mails.
        If MailAnsichtI > 1 Then ThemenWahl = True Else ThemenWahl = False
        ' Makes the next OrdnerAnsicht select the inbox once, after which that call clears the
        ' flag.
        BittePosteingangZeigen = True
        OrdnerSammeln = False
        ' XX starts with a tab, so the split gives ten elements: an empty string followed by nine
        ' "0".
        Dim XX = vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0"
        Tm = XX.ToString.Split(New Char() {vbTab})
    End Sub
    ''' <summary>
    ''' Chooses between the IMAP account list and the local folder view, with a smaller attachment
    ''' menu for IMAP. It then runs a start macro or begins a new mail if another part of the
    ''' program asked for one.
    ''' </summary>
    Private Sub mails_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Delname = ""
        TxtStatus.Text = ""
        If SprechblasenI = 1 Then LblHilfe.Visible = True
        Text = MailFensterTitel
        AccessibleName = ""
        If ImapKontenzeigen = True Then
            CmAnlagen.Items.Clear() : CmAnlagen.Items.Add(AnlAlleSpeichern)
            ZeigeImapKontenListe()
        Else
            CmAnlagen.Items.Clear() : CmAnlagen.Items.Add(AnlÖffnen) : CmAnlagen.Items.Add(AnlAlleSpeichern)
            CmAnlagen.Items.Add("Element löschen   Entf.")
            OrdnerAnsicht()
        End If
        ' The macro is cleared before Abruf so that fetching all accounts runs only once per
        ' request; the comparison ignores case.
        If StartMakro.ToLower = "mf9" Then  'alle mailen abrufen
            StartMakro = ""
            NurEinKonto = False
            Abruf()
        End If
        If TuDirektWas <> "" Then
            Prompt = DruckES
            NeueMailSchreiben()
        End If
    End Sub
    ''' <summary>
    ''' Restores the window after mail retrieval: title, help label, view mode and folder list. It
    ''' then restarts the waiting timer with its one-minute flag reset and stops the main form's
    ''' waiting beep.
    ''' </summary>
    Private Sub NachMailabruf()

        Text = MailFensterTitel
        If SprechblasenI = 1 Then
            LblHilfe.Text = MerkDirLblHilfeText
            LblHilfe.Visible = True
        End If
        If MailAnsichtI > 1 Then ThemenWahl = True Else ThemenWahl = False
        LblProgress.Text = ""
        LblProgress.Visible = False
        lsvOrdner.Visible = True
        lsvOrdner.Focus() : Refresh()
        EineMinuteGewartet = False
        TimerWarten.Enabled = True
        Form1.TimerWartenBeep.Enabled = False
    End Sub
    ''' <summary>
    ''' Switches the form into compose mode. If TuDirektWas is set, the recipient, and for mails
    ''' started from a form also the body or an attachment and the subject, come from shared fields
    ''' that are cleared once they have been used.
    ''' </summary>
    Private Sub NeueMailSchreiben()


        FelderFürDasMailschreibenEinschalten()
        LstAnlagen.Items.Clear()
        LstAnlagen.Visible = False : LblAnlagen.Visible = False
        AktionNeueMailSchreiben = True
        If ImapAktiv = False Then
            ' Without IMAP and with no account configured the method stops here, after the compose
            ' fields are on and AktionNeueMailSchreiben is already True.
            If LstKonten.Items.Count = 0 Then Exit Sub
            LstKonten.SelectedIndex = 0
        End If
        If TuDirektWas <> "" Then 'Neue Mail aus einer anderen TU heraus
            RtfBetreff.Focus()
            RtfAn.Text = TuDirektWas
            ' "@" requests an empty recipient field with the cursor in it, instead of a prefilled
            ' address.
            If TuDirektWas = "@" Then
                RtfAn.Text = "" : RtfAn.Focus()
            End If
            ' Cleared so that Shown does not start another new mail.
            TuDirektWas = ""
            If MailenAusFE = True Then
                FETextMitFeldinhalten = FETextMitFeldinhalten.Replace("*X20*", "")
                ' In this case EingabeES holds the document's path, which becomes the only
                ' attachment, and the body stays empty.
                If DokumentAlsAnlageInMail = True Then
                    LblAnlagen.Text = HAnlagen
                    LblAnlagen.Visible = True
                    LstAnlagen.Items.Add(EingabeES.ToString)
                    LstAnlagen.Visible = True
                    RtfBody.Text = ""
                Else
                    RtfBody.Text = FETextMitFeldinhalten
                End If
                RtfBetreff.Text = BetreffAusDM
                BetreffAusDM = ""
            End If
        Else
            MsgIdDerAngekommenenMail = ""
            RtfAn.Focus()
        End If
        db.Close() : db.Visible = False
        DateiEinfügen.Close() : DateiEinfügen.Visible = False
        If MailenAusFE = True Then
            ' On Windows the focus brings this window back over the start menu that closing the
            ' file list showed; under Mono only Activate does.
            Activate()
            RtfAn.Focus()
        End If
        ' Reset on every path that gets here, so the next compose starts without the form-mail
        ' handling.
        MailenAusFE = False
    End Sub
    ''' <summary>
    ''' WortEingabe takes its prompt from EingabeES and returns the typed text in it. An empty name
    ''' or Cancel does nothing. Otherwise the folder is created directly under PpM and the list is
    ''' rebuilt, and any error is shown in a message box.
    ''' </summary>
    Private Sub NeuenOrdnerAnlegen()

        EingabeES = "        Ordnername: "
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        If EingabeES <> "" And WortEingabe.DialogResult <> Windows.Forms.DialogResult.Cancel Then
            Try  'Verzeichnisanlage
                My.Computer.FileSystem.CreateDirectory(PpM & EingabeES)
                OrdnerAnsicht()
            Catch
                xf()
                MessageBox.Show(ErrorToString())
            End Try
        End If
    End Sub
    Private Sub OrdnerAnsicht()

        LstAnlagen.Visible = False : LblAnlagen.Visible = False
        ' The mail shown beside the list goes first: hiding the focused list would otherwise hand the
        ' focus on to it, and the HTML view's GotFocus marks an unread mail read.
        WebBrowser1.Visible = False : RtfBody.Visible = False
        Lsv.Visible = False : LsvMails.Visible = False
        ' x will hold the inbox's position in the list; it stays 0 if no subfolder matches.
        x = 0
        lsvOrdner.Clear()
        If ImapAktiv = False Then
            lsvOrdner.Update()
            For Each FoundDir As String In Unterordner(PpM)
                ' Unterordner's paths are compared without a trailing backslash, so one is added
                ' before the case-insensitive match against PpMPostEingang.
                If FoundDir.ToLower & "\" = PpMPostEingang.ToLower Then x = lsvOrdner.Items.Count
                Dim MailAnzahl As Integer = 0
                Dim Gesamtzahl As String = "" : Dim Neu As Integer = 0
                'ThemenAnzeige 
                Dim Weiter As Boolean
                Dim SpezialOrdnerNullAnzeigen As String = ""
                ' In view 3 the inbox joins the special folders, so it shows mail counts; in view
                ' 2 the inbox shows its topic count instead.
                If MailAnsichtI = 3 Then SpezialOrdnerNullAnzeigen = PpMPostEingang
                ' This is a substring test on the joined special paths, so a folder counts as
                ' special when its lower-case path occurs anywhere in that text.
                Weiter = (SpezialOrdnerNullAnzeigen & PpmEntwürfe.ToString & PpmGelöscht.ToString & PpmGesendet.ToString).ToLower.ToString.Contains(FoundDir.ToLower.ToString)
                If ThemenWahl = False Then Weiter = True
                If Weiter = True Then
                    ' "*.eml*" counts both .eml and .emlu files, and .emlu files are the new ones:
                    ' 5 files with 2 .emlu give "5 davon neu 2".
                    MailAnzahl = My.Computer.FileSystem.GetDirectoryInfo(FoundDir).EnumerateFiles("*.eml*").Count
                    Neu = My.Computer.FileSystem.GetDirectoryInfo(FoundDir).GetFiles("*.emlu").Count
                    Gesamtzahl = MailAnzahl.ToString
                    If MailAnzahl > 0 Then Gesamtzahl += " davon neu " & Neu.ToString
                Else
                    Gesamtzahl = ""
                    MailAnzahl = My.Computer.FileSystem.GetDirectoryInfo(FoundDir).EnumerateDirectories.Count
                    Gesamtzahl = MailAnzahl.ToString & " Themen"
                    ' Gives the singular form for exactly one topic; zero shows "0 Themen".
                    If MailAnzahl = 1 Then Gesamtzahl = "1 Thema"
                End If
                ' The label is the folder's last path segment, then Chr(7), then the count text,
                ' the layout that the delete and rename handlers rely on.
                lsvOrdner.Items.Add(FoundDir.Substring(FoundDir.LastIndexOf("\") + 1) & Chr(7) & Gesamtzahl)
            Next
            lsvOrdner.EndUpdate()
            ' On the first display the inbox is selected; later the previous index is kept unless
            ' it no longer exists, and then the inbox is selected.
            If BittePosteingangZeigen = True Then LsvOrdIndex = x
            If LsvOrdIndex >= lsvOrdner.Items.Count Then LsvOrdIndex = x
            BittePosteingangZeigen = False
            lsvOrdner.Visible = True
            ' The PpM folder needs at least one subfolder, because Items(LsvOrdIndex) is read
            ' without a count check.
            lsvOrdner.Items(LsvOrdIndex).EnsureVisible()
            lsvOrdner.Items(LsvOrdIndex).Focused = True
            lsvOrdner.Items(LsvOrdIndex).Checked = True : lsvOrdner.Items(LsvOrdIndex).Selected = True
            lsvOrdner.Focus()
        End If
        If SprechblasenI = 1 Then
            LblHilfe.Text = hTextOrdnerebene
            LblHilfe.Refresh()
        Else
            LblHilfe.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Sets the flags that DateiEinfügen.OrdnerLöschenSub reads: OrdnerSammeln is True only when
    ''' Dateiliste has entries. The list is rebuilt after the deletion.
    ''' </summary>
    Private Sub OrdnerKillen()

        OrdnerSammeln = False
        If Dateiliste.Count > 0 Then OrdnerSammeln = True
        MailOrdnerLöschen = True
        ' OrdnerLöschenSub deletes the module's AktPfad, which this form's own AktPfad hides.
        Module1.AktPfad = AktPfad
        DateiEinfügen.OrdnerLöschenSub()
        OrdnerAnsicht()
    End Sub
    ''' <summary>
    ''' Renames the folder at AktPfad to the typed name. A rename that changes only letter case goes
    ''' through EasysTmpDir: "...\post\" renamed to "Post" first becomes the temporary name and then
    ''' "Post".
    ''' </summary>
    Private Sub OrdnerUmbenennenSub()

        EingabeES = "        Ordnername: "
        WortEingabe.ShowDialog() : EingabeES = EingabeES.Trim
        Dim Ordner As String = ""
        If EingabeES <> "" And WortEingabe.DialogResult <> DialogResult.Cancel Then
            With My.Computer.FileSystem
                Try
                    If AktPfad.ToLower.EndsWith("\" & EingabeES.ToLower & "\") = True Then
                        .RenameDirectory(AktPfad, EasysTmpDir)
                        ' The temporary folder sits in AktPfad's parent, found by trimming the
                        ' trailing backslash before GetDirectoryName.
                        .RenameDirectory(Path.Combine(Path.GetDirectoryName(AktPfad.TrimEnd("\"c)), EasysTmpDir), EingabeES)
                    Else
                        .RenameDirectory(AktPfad, EingabeES)
                    End If
                    OrdnerAnsicht()
                Catch
                    xf()
                    MessageBox.Show(ErrorToString())
                End Try
            End With
        End If
    End Sub
    ''' <summary>
    ''' An existing full path with a drive colon is opened as it is. A name with a colon that is not
    ''' an existing file only produces a message. Any other name is first handled by DisplayMessage
    ''' with the save and open flags set. The file then opens by type: HTML in the browser, Office
    ''' or PDF through explorer, ZIP through unpacking, and anything else through the main form.
    ''' </summary>
    Private Sub ÖffneDieAnlage()

        MerkDirIndex = LstAnlagen.SelectedIndex
        AnlagenName = LstAnlagen.SelectedItem.ToString()
        If File.Exists(AnlagenName) = True And AnlagenName.Contains(":") = True Then
            TxtName = AnlagenName.ToString
        Else
            If AnlagenName.Contains(":") Then
                Prompt = "Der Dateiname der Anlage entspricht nicht den Windows-Konventionen!" & vbNewLine &
                    "Das Öffnen oder Speichern dieser Anlage ist nicht möglich. Ihr Name lautet:" & vbNewLine &
                    AnlagenName & vbNewLine
                mld.ShowDialog()
                Exit Sub
            End If
            AnlagenSpeichern = True : NurÖffnen = True
            ' Both flags are set only around this call and reset right after, so no other
            ' DisplayMessage call sees them.
            DisplayMessage(Messages(LsvMailIndex))
            AnlagenSpeichern = False : NurÖffnen = False
            ' Restores the remembered selection before its name is read again.
            LstAnlagen.SelectedIndex = MerkDirIndex
            ' A read-only body means a received mail, whose attachment is under PppTmp; while
            ' editing, the list entry is used as it stands.
            If RtfBody.ReadOnly Then TxtName = PppTmp & LstAnlagen.SelectedItem.ToString Else TxtName = LstAnlagen.SelectedItem.ToString
            ' A bare file name without a backslash is taken from the attachments folder
            ' PpAAnlagen.
            If TxtName.Contains("\") = False Then TxtName = PpAAnlagen & TxtName
        End If
        ' HTML files return here without setting AnlagenAnsichtIstAktiv and leave the attachment
        ' list hidden.
        If TxtName.ToLower.EndsWith(".html") = True Or TxtName.ToLower.EndsWith(".htm") = True Then
            LstAnlagen.Visible = False
            LblAnlagen.Visible = False
            With WebBrowser1
                .Navigate(TxtName)
                .Visible = True
                .Show()
                .Focus()
            End With
            HtmlFensterIstAn = True
            Exit Sub
        End If

        AnlagenAnsichtIstAktiv = True   'Taste a,s und l werden hier genauer behandelt

        ' BitteanWindows may already be True from elsewhere, which also sends other file types to
        ' explorer; it is reset after use.
        If TxtName.ToLower.EndsWith(".doc") = True Or TxtName.ToLower.EndsWith(".docx") = True Or
            TxtName.ToLower.EndsWith(".pdf") = True Or TxtName.ToLower.EndsWith(".xls") = True Or
            TxtName.ToLower.EndsWith(".xlsx") = True Then BitteanWindows = True
        If BitteanWindows = True Then
            ' The path is quoted so that names with spaces reach explorer as one argument.
            Process.Start("explorer.exe", """" & TxtName & """") : BitteanWindows = False
        Else
            If TxtName.ToLower.EndsWith(".zip") Then
                ' ZIP files are handed over through Delname, and the method leaves before the
                ' attachment list is shown again.
                Delname = TxtName : DateiEinfügen.EntzippeArchiv() : Exit Sub
            End If
            Form1.ÖffneDatei(TxtName)
        End If
        DateiEinfügen.Close()
        LstAnlagen.Visible = True
        LblAnlagen.Text = HAnlagen
        LblAnlagen.Visible = True
        LstAnlagen.Focus()
    End Sub
    ''' <summary>
    ''' When the subject contains "??", it is taken again from the raw header text ZTo. POS + 9
    ''' skips "Subject:" and the space after it, and the subject runs up to, but not including, the
    ''' next line feed.
    ''' </summary>
    Private Sub PrüfeBetreff()

        If betreff.Contains("??") = True Then 'manchmal sendet der Server diese Abkkürzung wenn kodiert ist
            Dim POS = ZTo.IndexOf("Subject:")
            betreff = ZTo.Substring(POS + 9, ZTo.Substring(POS + 9).IndexOf(vbLf))
        End If
    End Sub
End Class
