' Fetches new POP3 mail for each configured account into the inbox folder, saves attachments
' either from a loaded message or straight from an IMAP server, and builds replies and drafts. It
' also archives a shown mail into a document file and offers small helpers for address search,
' clipboard file lists, subject cleanup and printing. The methods share form-level state rather
' than parameters. Prompt collects the text that mld.ShowDialog displays afterwards, and LadeKonto
' fills the account fields (mPop, mPopPort, mBenutzername, mPasswort, MailId, Konto). The current
' message lives in Von, betreff, Kopfdaten and SendeDatum, while flags such as ImapAktiv and
' ThemenWahl choose between the POP folder view and the IMAP or topic views.
Imports OpenPop
Imports OpenPop.Pop3
Imports S22.Imap
Imports System.Net.Mail
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.Text
Partial Public Class mails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches mail from every account file, or only from EinzelKonto when NurEinKonto is set, and
    ''' saves each message as a .emlu file in PpMPostEingang. A connect or login failure ends the
    ''' whole run after NachMailabruf, so later accounts are not fetched in that run.
    ''' </summary>
    Private Sub Abruf()
        If My.Computer.Network.IsAvailable = False Then
            Prompt = "Derzeit besteht keine Internetverbindung." & vbCrLf & "Mails können daher nicht abgeholt werden!"
            mld.ShowDialog()
            Exit Sub
        End If
        ' Both checks return before any UI state is changed, so a refused fetch leaves the form as
        ' it was.
        If EineMinuteGewartet = False Then
            Prompt = "Der Mindestabstand zwischen Mailabrufen beträgt eine Minute!"
            mld.ShowDialog()
            Exit Sub
        End If
        ThemenWahl = False
        Dim MerkKonto As String = ""
        ' The help text is kept in MerkDirLblHilfeText before the label is cleared.
        MerkDirLblHilfeText = LblHilfe.Text
        NotifyMailMengeI = 0
        Dim MailMenge As Integer = 0
        Dim MailMengeGesamt As Integer = 0
        Prompt = ""
        LöschDieMail = False
        Dim xy_Text As String = ""
        Dim x As String = ""
        LblHilfe.Text = "" : LblHilfe.Visible = False
        lsvOrdner.Visible = False
        Me.Update()
        LblProgress.Text = "Verbindungsaufbau"
        LblProgress.Visible = True
        LblProgress.Focus()

        For Each xKonto In Kontodateien("*.konto")
            If NurEinKonto = True Then
                ' Backslashes and slashes are made equal on both sides so the two spellings of one
                ' path still match.
                If EinzelKonto.Replace("\", "/") <> xKonto.Replace("\", "/") Then GoTo Überspringen
            End If
            LadeKonto(xKonto)
            ' An empty stored password is asked for on every fetch and is only held in mPasswort,
            ' not written back here.
            If mPasswort = "" Then
                IgnorEnter = True
                EingabeES = "Passwort für Konto: " & My.Computer.FileSystem.GetFileInfo(xKonto).Name
                WortEingabe.ShowDialog()
                mPasswort = EingabeES
            End If
            MerkKonto = xKonto
            ' Messages holds only the current account's mail, so the save loop below writes just
            ' what this account fetched.
            Messages.Clear()
            Dim bSSL As Boolean
            Using client As New Pop3Client()
                ' Any non-empty mSSL value turns SSL on.
                If mSSL = "" Then
                    bSSL = False
                Else
                    bSSL = True
                End If
                Try
                    client.Connect(mPop, CInt(mPopPort), bSSL)
                Catch
                    Prompt = "Der Servername " & mPop & " ist unbekannt oder es besteht" & vbCrLf & "keine Internetverbindung oder das Netzwerk hat den Zugriff verweigert!"
                    NachMailabruf()
                    mld.ShowDialog() : Exit Sub
                End Try
                Try
                    client.Authenticate(mBenutzername, mPasswort)
                Catch
                    Prompt = "Die Anmeldung an " & mPop & " ist fehlgeschlagen!"
                    NachMailabruf()
                    mld.ShowDialog() : Exit Sub
                End Try
                MailMenge = client.GetMessageCount()
                If MailMenge > 0 Then
                    Text = "Mailabruf läuft "
                    ' POP3 message numbers start at 1, so a MailId below 1 is raised to 1 before
                    ' it is used as the loop's lower bound.
                    If MailId < 1 Then MailId = 1
                    jQuassel = "AbrufVonKonto" & xKonto.Substring(xKonto.LastIndexOf("\") + 1)
                    Form1.TimerSay.Enabled = True
                    ' Runs from the newest message number down to MailId. With 10 messages and
                    ' MailId 4, messages 10 to 4 are fetched, seven in all, and the progress text
                    ' starts at "Abruf 0 von 10".
                    For iHoleSchleife = MailMenge To MailId Step -1
                        Xk()
                        x = "Abruf " & (MailMenge - iHoleSchleife).ToString & " von " & MailMenge.ToString
                        LblProgress.Update()
                        LblProgress.Text = x
                        LblProgress.Focus()
                        Try
                            Messages.Add(client.GetMessage(iHoleSchleife))
                        Catch
                            ' A message that cannot be downloaded stays on the server and is
                            ' skipped, so it is not marked for deletion.
                            Continue For
                        End Try
                        Try
                            ' A message is deleted only after it was downloaded, and only when
                            ' mail is not to be kept on the server.
                            If MailAufServerLassen = "0" Then client.DeleteMessage(iHoleSchleife)
                        Catch
                        End Try
                        x = ""
                        LblProgress.Text = ""
                    Next
                    If MailAufServerLassen = "1" Then
                        ' When mail stays on the server, the last tab-separated field of the
                        ' account text is replaced by MailMenge + 1 and written back to the
                        ' account file. In the example of 10 messages this stores 11.
                        Konto = Konto.ToString.Remove(Konto.LastIndexOf(vbTab) + 1)
                        Konto = Konto & (MailMenge + 1).ToString
                        File.WriteAllText(xKonto, Konto.ToString) : End If
                    LblProgress.Update()
                    LblProgress.Text = "Speichern"
                    LblProgress.Focus()
                    Dim iEmlU As Integer = -1
                    For Each emlu In Messages
                        iEmlU += 1
Doppelt:
                        ' The file name is the sent time as an OLE date number followed by a
                        ' running index. If that name already exists, the index goes up and the
                        ' name is built again, and the raised index carries on to the following
                        ' messages.
                        Dim str As String = PpMPostEingang & emlu.Headers.DateSent.ToLocalTime.ToOADate.ToString & iEmlU.ToString & ".emlu"
                        If File.Exists(str) Then
                            iEmlU += 1
                            GoTo Doppelt
                        End If
                        emlu.Save(New FileInfo(str))
                    Next
                    If MailAufServerLassen = "1" Then
                        ' Turns the server total into the number of messages actually fetched for
                        ' the report. For 10 messages and MailId 4 this gives 10 - 3 = 7.
                        MailMenge -= MailId - 1
                    End If
                End If
                x = ""
                LblProgress.Text = ""
                MailMengeGesamt += MailMenge
                ' Each handled account adds one line, so an empty xy_Text after the loop means no
                ' account was processed at all.
                xy_Text = xy_Text & "Auf dem " & My.Computer.FileSystem.GetFileInfo(xKonto).Name & " sind " & MailMenge.ToString & " neue Nachrichten." & vbCrLf
                Try
                    client.Disconnect()
                Catch
                End Try
            End Using
            ' Lets the form repaint and handle input between accounts.
            Application.DoEvents()
Überspringen:
        Next
        x = ""
        LblProgress.Text = ""
        LblProgress.Visible = False
        NachMailabruf()

        If xy_Text = "" Then
            Prompt = "Entweder hast Du noch kein Mailkonto eingerichtet oder" & vbCrLf & "mit diesem Konto ist kein Mailabruf möglich!"
            mld.ShowDialog() : Exit Sub
        End If
        If MailMengeGesamt = 0 Then
            Form1.TimerWartenBeep.Enabled = False
            Prompt = KeineNeuenMailsDa
            mld.ShowDialog() : Exit Sub
        End If
        ' Rules run only when at least one rule exists and rule processing is switched on. The
        ' inbox is shown first and the summary displayed before Regelanwenden.
        If Regel(0) <> "" Then
            If MailRegelnI = 1 Then
                ThemenWahl = False
                ZeigOrdnerInhalt(PpMPostEingang)
                Prompt = xy_Text & vbCrLf & "Im nächsten Schritt werden die Regeln verarbeitet."
                mld.ShowDialog()
                Regelanwenden()
                If MailAnsichtI > 1 Then ThemenWahl = True Else ThemenWahl = False
                Xk() : Exit Sub
            End If
        End If
        Prompt = xy_Text
        mld.ShowDialog()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Saves every attachment of the current mail into PpAAnlagen. Outside IMAP this is done by
    ''' DisplayMessage with the AnlagenSpeichern flag set, and the renamed files come back in
    ''' Prompt.
    ''' </summary>
    Private Sub AlleAnlagenSpeichern()

        If ImapAktiv = False Then
            AnlagenSpeichern = True
            DisplayMessage(Messages(LsvMailIndex))
            LstAnlagen.SelectedIndex = MerkDirIndex
            AnlagenSpeichern = False
            LstAnlagen.Focus()
            ' A Prompt without any dot holds no file name, so it is dropped and only the success
            ' line is shown.
            If Prompt.Contains(".") = False Then Prompt = ""
            If Prompt <> "" Then Prompt = "Folgende Dateien erhielten neue Namen, weil es sie schon gab:" & vbCrLf & Prompt
            Prompt = "Alle Anlagen wurden gespeichert." & vbCrLf & Prompt
            mld.ShowDialog()
            Exit Sub
        End If

        Try
            Dim iPort As Integer = CInt(Val(mPopPort))
            ' The IMAP connection reuses the POP host and port fields of the loaded account and
            ' always connects with SSL.
            Using client As New ImapClient(mPop, iPort, mBenutzername, mPasswort, AuthMethod.Auto, True)
                Prompt = ""
                IstOkay = False
                For a As Integer = 0 To AnlListe.Count - 1
                    Xk()
                    AnlagenName = AnlListe(a).Name
                    ' Colons become dots and any directory part is removed, so the attachment name
                    ' cannot point outside PpAAnlagen.
                    AnlagenName = AnlagenName.Replace(":", ".")
                    AnlagenName = Path.GetFileName(AnlagenName)
                    Dim z As Integer = 0
                    ' Adds a counter before the extension until the name is free. "bild.jpg"
                    ' becomes "bild.1.jpg", and if that also exists, "bild.1.2.jpg". A name
                    ' without a dot first gets a trailing dot, so "readme" becomes "readme.1.".
                    While File.Exists(PpAAnlagen & AnlagenName)
                        z += 1
                        If AnlagenName.Contains(".") = False Then AnlagenName &= "."
                        Dim ic As String = AnlagenName.Substring(AnlagenName.LastIndexOf("."))
                        AnlagenName = AnlagenName.Substring(0, AnlagenName.LastIndexOf(".")) & "." & z.ToString & ic
                        IstOkay = True
                    End While
                    If AnlagenName <> AnlListe(a).Name Then Prompt &= AnlagenName.ToString & vbCrLf
                    ' The message lI is fetched from ImapOrdnerEasy to read the attachment length,
                    ' and the buffer is sized to exactly that many bytes.
                    Dim attSize As UInt32 = client.GetMessage(lI, True, ImapOrdnerEasy).Attachments(a).ContentStream.Length
                    Dim ByteArray(CInt(attSize) - 1) As Byte
                    client.GetMessage(lI, True, ImapOrdnerEasy).Attachments(a).ContentStream.Read(ByteArray, 0, attSize)
                    My.Computer.FileSystem.WriteAllBytes(PpAAnlagen & AnlagenName, ByteArray, False)
                Next
            End Using
            Prompt = "Alle Anlagen wurden heruntergeladen und gespeichert." & vbCrLf & Prompt
            mld.ShowDialog()
        Catch
            ' Any failure while connecting, fetching or writing ends up here, and files already
            ' written stay in place.
            xf()
            Prompt = "Das Speichern ist fehlgeschlagen. Mögliche Ursachen:" & vbCrLf &
                "- Die Codierung der Mail ist unbekannt." & vbCrLf &
                "- Es handelt sich um eine Mail von einem Apple-Gerät" & vbCrLf &
                "- Im Dateinamen der Anlage sind ungültige Zeichen vorhanden." & vbCrLf &
                "Lösung: Versuche diese Anlagen mit einem anderen Mailer zu speichern." & vbCrLf &
                "Sorry, dass Dir Easys hier nicht helfen kann!"
            mld.ShowDialog() : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Searches the address list case-insensitively, starting at LsvAdrIndex itself. A new search
    ''' term is asked for only when WeiterSuchen is false, otherwise the stored LstSuchWort is
    ''' reused.
    ''' </summary>
    Private Sub AdressenSuche()
        If WeiterSuchen = False Then
            EingabeES = "        Suche nach: " & LstSuchWort
            WortEingabe.ShowDialog()
            LstSuchWort = EingabeES.ToLower
        End If
        For index As Integer = LsvAdrIndex To Lsv.Items.Count - 1
            If Lsv.Items(index).ToString.ToLower.Contains(LstSuchWort) Then
                LsvAdrIndex = index
                Lsv.Items(index).Focused = True
                Lsv.Items(index).EnsureVisible()
                Lsv.Items(index).Checked = True
                Exit Sub
            End If
        Next
        xf()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Puts every file of AktPfad on the clipboard as a file drop list and sets AlleLöschen, so a
    ''' later action can treat the whole folder as selected.
    ''' </summary>
    Private Sub AlleElementeMarkieren()
        Clipboard.Clear()
        Dateiliste.Clear()
        For Each xDatei In My.Computer.FileSystem.GetFiles(AktPfad) : Dateiliste.Add(xDatei) : Next
        AlleLöschen = True
        My.Computer.Clipboard.SetFileDropList(Dateiliste)
        If BESoundI = 1 Then Form1.Snd("Blockende.wav")
    End Sub

    ''' <summary>
    ''' Stores the mail being written as a draft. With IMAP it goes to the server's draft folder;
    ''' otherwise it becomes a plain-text .eml file in PpmEntwürfe, named after the current time as
    ''' an OLE date number.
    ''' </summary>
    Private Sub AlsEntwurfSpeichern()
        If ImapAktiv = True Then
            ImapMailAufServerSpeichern(ImapEntwurfsOrdner)
        Else
            Dim A As String = ""
            ' When the draft answers a received mail, that mail's Message-ID and References are
            ' carried into the header block.
            If MsgIdDerAngekommenenMail <> "" Then
                A = "Message-ID: " & MsgIdDerAngekommenenMail
                If RefString <> "" Then A &= vbCrLf & "References: " & RefString
                If Not A.EndsWith(vbCrLf) Then A &= vbCrLf
            End If
            ' The date is formatted in the current culture and then turned into English day and
            ' month names by AmiDatumErstellen, which sets AmiDatum.
            AmiDatumErstellen(Format(Now, "ddd, dd MMM yyyy HH:mm:ss "))
            Dim rein = "From: " & mEigeneMailadresse & vbCrLf &
                    "To: " & RtfAn.Text.Trim & vbCrLf &
                    "Date: " & AmiDatum & vbCrLf &
                    "Content-Type: text/plain;" & vbTab & "charset=utf-8" & vbCrLf &
                    "Content-Transfer-Encoding: 8bit" & vbCrLf &
                    "MIME-Version: 1.0" & vbCrLf & A &
                    "Subject: " & RtfBetreff.Text.Trim & vbCrLf & vbCrLf & RtfBody.Text.Trim.Replace(vbLf, vbCrLf)

            Dim SafeFile As String = PpmEntwürfe & DateTime.Now.ToOADate.ToString & ".eml"
            File.WriteAllText(SafeFile, rein)
            ' The caret position is stored in Tm(9) before SpeicherTextMarken saves the marks for
            ' the draft file.
            Tm(9) = RtfBody.SelectionStart
            SpeicherTextMarken(SafeFile)
        End If
        If AbInMailListe = True Then
            RtfBody.ReadOnly = True
            ZurückInMailListe()
        Else
            FelderFürDasMailschreibenAusschalten()
        End If
        AktionNeueMailSchreiben = False
        RtfBody.ReadOnly = True
        FelderFürDasMailschreibenAusschalten() : If ImapAktiv = True Then ZurückInMailListe()
    End Sub

    ''' <summary>
    ''' Swaps German day and month abbreviations for English ones in the given date text and stores
    ''' the result in AmiDatum, for example "Mo" becomes "Mon" and "Mrz" becomes "Mar". Months
    ''' spelled alike in both languages need no entry.
    ''' </summary>
    Private Sub AmiDatumErstellen(ByVal rein As String)
        rein = rein.Replace("So", "Sun")
        rein = rein.Replace("Mo", "Mon")
        rein = rein.Replace("Di", "Tue")
        rein = rein.Replace("Mi", "Wed")
        rein = rein.Replace("Do", "Thu")
        rein = rein.Replace("Fr", "Fri")
        rein = rein.Replace("Sa", "Sat")
        rein = rein.Replace("Mrz", "Mar")
        rein = rein.Replace("Mai", "May")
        rein = rein.Replace("Okt", "Oct")
        rein = rein.Replace("Dez", "Dec")
        AmiDatum = rein
    End Sub

    Private Sub AnlagenAusZWZufügen()
        ' Files gathered in Dateiliste are put on the clipboard first, so they are added together
        ' with any files already copied there.
        If Dateiliste.Count > 0 Then My.Computer.Clipboard.SetFileDropList(Dateiliste)
        If Clipboard.ContainsFileDropList = True Then
            For Each xDatei As String In Clipboard.GetFileDropList
                LstAnlagen.Items.Add(xDatei)
            Next
            Dateiliste.Clear()
            LstAnlagen.Visible = True : LblAnlagen.Text = HAnlagen : LblAnlagen.Visible = True
            Clipboard.Clear() : Form1.Snd("hoch.wav")
        End If
    End Sub

    ''' <summary>
    ''' Appends the shown mail to a .esd file in PpDokumente named after the parent folder of
    ''' AktPfad. For "...\Eingang\Thema\" in topic view, one more level is removed, so the target is
    ''' "Eingang.esd".
    ''' </summary>
    Private Sub ArchiviereMailInDm()
        If WebBrowser1.Visible Then
            RtfBody.Text = HtmlText()
        End If
        Dim x As String = AktPfad.Remove(AktPfad.LastIndexOf("\"))
        If ThemenWahl = True Then x = x.Remove(x.LastIndexOf("\"))
        x = PpDokumente & My.Computer.FileSystem.GetFileInfo(x).Name & ".esd"
        GibtEsAnlagen()
        ' In the record, Chr(7) separates the subject and each header line, and Chr(6) ends the
        ' whole record.
        Dim y As String = Kopfdaten.Replace(vbCrLf, Chr(7))
        y = y.Replace("<br>", Chr(7))
        BetreffFürDm = betreff & Chr(7) & y & AnlagenKette & RtfBody.Text & Chr(6)
        NeuenStringInDmSpeichern(x, BetreffFürDm)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds the same Chr(7)/Chr(6) record as ArchiviereMailInDm into TextStringFürDm and lets the
    ''' SpeicherInEinerDM dialog pick the target. BetreffBereinigen is run on the subject first.
    ''' </summary>
    Private Sub ArchiviereMailInEinerDm()
        If WebBrowser1.Visible Then
            RtfBody.Text = HtmlText()
        End If
        GibtEsAnlagen()
        Rein = betreff : BetreffBereinigen()
        Dim y As String = Kopfdaten.Replace(vbCrLf, Chr(7))
        y = y.Replace("<br>", Chr(7))
        TextStringFürDm = betreff & Chr(7) & y & AnlagenKette & RtfBody.Text & Chr(6)
        SpeicherInEinerDM.ShowDialog()
        If WebBrowser1.Visible Then RtfBody.Text = ""
        If AnlagenVorhanden = True Then
            AnlagenVorhanden = False
            Application.DoEvents()
            Prompt = "Denke daran, auch die Anlagen zu speichern!"
            mld.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Outside topic view it returns to the folder view. Otherwise it rebuilds AktPfad from the
    ''' selected folder's name (the text before Chr(7)) and shows the topic list, or the folder view
    ''' when no topics remain.
    ''' </summary>
    Private Sub AuchNachAlleslöschen()
        If ThemenWahl = False Then
            RtfBody.Visible = False
            OrdnerAnsicht() : Exit Sub
        End If

        LstAnlagen.Visible = False
        LblAnlagen.Visible = False
        RtfBody.Visible = False
        WebBrowser1.Visible = False
        If AktPfad = "" Then
            AktPfad = PpM & lsvOrdner.Items(LsvOrdIndex).Text.Split(Chr(7))(0) & "\"
            AktpfadDerThemen = AktPfad
        End If
        Dim meineFilesAnz As Integer = My.Computer.FileSystem.GetDirectoryInfo(AktPfad).EnumerateFiles.Count
        AktPfad = AktpfadDerThemen
        If LsvThemen.Items.Count = 0 Then
            KommeVonThemenWahl = False
            LsvThemen.Visible = False : LsvThemenIndex = -1 : OrdnerAnsicht() : Exit Sub
        End If
        LsvThemen.Visible = True
        LsvThemen.Focus()
        LsvMails.Visible = False
    End Sub

    ''' <summary>
    ''' Builds the print text in DruckES from the current mail fields. When the HTML view is shown,
    ''' the text comes from HtmlText instead of the text box.
    ''' </summary>
    Private Sub AusDruck()
        DruckES = vbCrLf & "Von:         " & Von & vbCrLf &
            "Gesendet am: " & SendeDatum & vbCrLf &
            "An:          " & GesendetAn & "Betreff:     " & betreff & vbCrLf & vbCrLf & If(WebBrowser1.Visible, HtmlText(), RtfBody.Text)
        TauscheEasysDruckbefehle()
        Form1.Druck()
    End Sub

    ''' <summary>
    ''' Fills the reply header template AWSignatur, replacing each placeholder in either
    ''' capitalization. With an empty template, Kopfdaten is left as it is.
    ''' </summary>
    Private Sub aWDesigner()
        If AWSignatur <> "" Then
            Kopfdaten = AWSignatur
            Kopfdaten = Kopfdaten.Replace("*Von*", Von)
            Kopfdaten = Kopfdaten.Replace("*von*", Von)
            Kopfdaten = Kopfdaten.Replace("*Betreff*", betreff)
            Kopfdaten = Kopfdaten.Replace("*betreff*", betreff)
            Kopfdaten = Kopfdaten.Replace("*Sendedatum*", SendeDatum)
            Kopfdaten = Kopfdaten.Replace("*sendedatum*", SendeDatum)
        End If
    End Sub

    ''' <summary>
    ''' Sets up the compose fields as a reply or forward to the shown mail. This happens only while
    ''' the body is read-only, which means a received mail is being viewed.
    ''' </summary>
    Private Sub BeantworteMail()
        CmAnlagen.Items.Clear()
        CmAnlagen.Items.Add(AnlÖffnen)
        CmAnlagen.Items.Add(AnlAlleSpeichern)
        CmAnlagen.Items.Add("Element löschen   Entf.")
        If RtfBody.ReadOnly = True Then
            If LstAnlagen.Visible Then
                If ImapAktiv = True Then
                    Prompt = "Wenn Du die Anlagen mitsenden möchtest, musst Du sie zuerst" & vbCrLf & "herunterladen und dann in die Mail wieder einfügen!"
                    mld.ShowDialog()
                    LstAnlagen.Items.Clear() : LstAnlagen.Visible = False
                Else
                    ' The question is singular for one attachment and plural otherwise.
                    Prompt = "Sollen die " & LstAnlagen.Items.Count.ToString & " Anlagen"
                    If LstAnlagen.Items.Count = 1 Then Prompt = "Soll die eine Anlage"
                    Prompt &= " mitgesendet werden?"
                    Dim A As DialogResult = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNo)
                    If A = DialogResult.No Then
                        LstAnlagen.Items.Clear()
                        LstAnlagen.Visible = False
                        LblAnlagen.Visible = False
                    Else
                        AnlagenSpeichern = True
                        DisplayMessage(Messages(LsvMailIndex))
                        AnlagenSpeichern = False
                    End If
                End If
            End If
            aWDesigner()
            ' Paragraph breaks become line breaks and single <br> marks are dropped before the
            ' header is put above the quoted text.
            Kopfdaten = Kopfdaten.Replace("<br><br>", vbCrLf)
            Kopfdaten = Kopfdaten.Replace("<br>", "")
            Dim Antwort = Kopfdaten & RtfBody.Text
            LsvMails.Visible = False
            RtfBody.Text = "" : AbInMailListe = True
            FelderFürDasMailschreibenEinschalten()
            LadeTextMarkenZurDatei("keineneuemail")
            Dim Adr As String = ""
            GesendetAn = GesendetAn.Replace(vbCrLf, "")
            If AllenAntworten = True Then
                Adr = "; " & GesendetAn
                RtfCc.Text = GesendetCC
            End If
            Dim i As Integer = -1
            Dim ii As Integer = -1
            ' Records in ii the position of the last account whose address matches the packed
            ' address or appears among the recipients. This position is used later to preselect
            ' the sending account.
            For Each zKonto In Kontodateien("*.konto")
                If ImapAktiv = True Then Exit For
                i += 1 : LadeKonto(zKonto)
                If mEigeneMailadresse.ToLower = EingepackteMailadresse.ToLower Or GesendetAn.ToLower.Contains(mEigeneMailadresse.ToLower) Then ii = i
            Next
            AllenAntworten = False
            ReplyAdresse = ReplyAdresse.Trim
            ' A reply address of five characters or fewer counts as missing, and the sender in Von
            ' is used instead; IMAP always uses Von.
            If ReplyAdresse.Length > 5 Then
                RtfAn.Text = ReplyAdresse & Adr
                If ImapAktiv = True Then GoTo Imap
                Dim xP As String = ""
                For Kz = 0 To kTotal
                    ' kMail entries that start with the reply address and ":überdas:" name, after
                    ' their last colon, the account file to answer from. That account is loaded
                    ' directly.
                    If kMail(Kz).StartsWith(ReplyAdresse & ":überdas:") Then
                        xP = kMail(Kz).Substring(kMail(Kz).ToLower.LastIndexOf(":") + 1)
                        ii = -1
                        For Each yKonto In Kontodateien("*.konto")
                            ii += 1
                            If yKonto.ToLower = PpMKonten.ToLower & xP Then Call LadeKonto(yKonto) : Exit For
                        Next
                        Exit For
                    End If
                Next
            Else
Imap:
                RtfAn.Text = Von & Adr
            End If
            ' An old "Re:" or "Wg:" is cut off before the new prefix is added, so "Re: Hallo" does
            ' not become "Re: Re: Hallo".
            If betreff.ToLower.StartsWith("wg:") Or betreff.ToLower.StartsWith("re:") Then betreff = betreff.Remove(0, 3)
            If BitteWeiterLeiten = True Then
                betreff = "Wg: " & betreff
            Else
                betreff = "Re: " & betreff
            End If
            RtfBetreff.Text = betreff
            If AWSignatur = "" Then Antwort = uN & Antwort
            ' With quoting on, a "> " is put after every line feed, which marks each following
            ' line of the quoted text.
            If QuotingI = 1 Then Antwort = Antwort.ToString.Replace(vbLf, vbLf & "> ")
            LstKonten.Visible = False
            If ImapAktiv = False Then
                If ii = -1 Then ii = 0
                ' Assumes LstKonten lists the .konto files in the same order as the loop above (Kontodateien).
                LstKonten.SelectedIndex = ii
                LstKonten.Visible = True
                Call LadeKonto(PpMKonten & LstKonten.SelectedItem.ToString)
            End If
            RtfBody.Text = vbLf & vbLf & Antwort
        End If
        JawsBefehl("UIARefresh(true, 200)")
        If ImapAktiv = False Then
            Call UmbenennenWennNötig()
        Else
            LadeKonto(ImapKonto)
        End If
        If BitteWeiterLeiten = False Then
            RtfAn.Focus()
            RtfBody.Focus()
        Else
            BitteWeiterLeiten = False
            RtfAn.Text = ""
            RtfAn.Focus()
            jQuassel = "An"
        End If
    End Sub

    ''' <summary>
    ''' Cleans Rein for use as a subject key. It keeps only listed letters, digits and a few signs
    ''' from at most the first 101 characters. Leading "aw", "re" and "wg" are removed and trailing
    ''' dots trimmed.
    ''' </summary>
    Private Sub BetreffBereinigen()
        Rein = Rein.Replace("/", "-")
        Rein = Rein.Replace("Ã¶", "oe")
        Rein = Rein.Replace("ãƒâ¶", "oe") : Rein = Rein.Replace(" & ", "")
        Rein = Rein.Replace("–", "-")
        Rein = Rein.Replace(" .", "")
        Rein = Rein.Replace("  ", " ")
        Dim uwe As String = ""
        Dim arno As Integer = Rein.Length - 1
        If arno > 100 Then arno = 100
        ' arno is capped at 100, so indexes 0 to 100 are examined.
        For Jiro As Integer = 0 To arno
            If "ABCDEFGHIJKLMNOPQRSTUVWXYZÄÖÜabcdefghijklmnopqrstuvwxyzäöüß 0123456789 ()-+=,.!§$%&".Contains(Rein.Substring(Jiro, 1)) Then uwe &= Rein.Substring(Jiro, 1)
        Next
        Rein = uwe
        ' Colons were already dropped, so "Re: AW: Test" has become "Re AW Test" and ends as
        ' "Test" after two passes.
        Do While Rein.ToLower.StartsWith("aw ") Or Rein.ToLower.StartsWith("re ") Or Rein.ToLower.StartsWith("wg ")
            Rein = Rein.Remove(0, 3).Trim
        Loop
        Do
            Rein = Rein.Trim
            If Rein.EndsWith(".") Then Rein = Rein.Substring(0, Rein.Length - 1) Else Exit Do
        Loop
        ' The readable form goes to BetreffFürDm and the lowercase form stays in Rein, so an empty
        ' subject still gives a usable name.
        If Rein = "" Then Rein = "Mails ohne Betreff"
        BetreffFürDm = Rein
        Rein = Rein.ToLower
    End Sub

    ''' <summary>
    ''' Removes MIME part blocks from B. A line with a part boundary or starting with "Content-T"
    ''' begins skipping, and the next empty line ends it. The kept lines are joined again with
    ''' &lt;br&gt;.
    ''' </summary>
    Private Sub BindeStrichAbsätzeRaus()
        B = B.Replace("<br>", vbLf)
        Dim Wo As Array = B.Split(vbLf)
        Dim A As Integer = 0
        B = ""
        Dim Check As String = ""
        Dim FlipFlop As Boolean
        For A = 0 To Wo.Length - 1
            Check = Wo(A).ToString
            ' The empty-line check comes before the marker check, so a blank line ends a skipped
            ' block and is itself kept.
            If Check = "" Then FlipFlop = False
            If Check.Contains("_NextPart_") Or Check.Contains("==_mimepart") Or Check.StartsWith("Content-T") Then FlipFlop = True : Check = ""
            If FlipFlop = False Then B &= Check & "<br>"
        Next
    End Sub

    Private Sub BlockanfangMarkieren()
        ' The caret position becomes the start of the block that is marked next.
        BlockAnfang = RtfBody.SelectionStart
        If BASoundI = 1 Then Form1.Snd("blockanfang.wav")
    End Sub

End Class
