Imports System.IO
Imports System.Net.Mail

Partial Public Class mails
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sends the mail being composed over SMTP and then records it: in IMAP mode it stores a copy
    ''' in the sent folder, otherwise it writes an .eml file. In both modes it appends a record to
    ''' the sent-mail archive and resets the window. When SendeLeseBestätigung is set, the account
    ''' is not reloaded, the priority is forced to Normal, and the method returns right after
    ''' sending without archiving.
    ''' </summary>
    Private Sub SendeMail()
        ' Falls gerade noch eine mail von popeasy abgeholt wird - 29.5.17
        LblProgress.Text = "Moment bitte"
        ' The label is shown and focused before the account is loaded, so it is visible during any
        ' password dialog or account load.
        LblProgress.Visible = True
        LblProgress.Focus()
        ' The IMAP account takes precedence; otherwise the account chosen in LstKonten is loaded,
        ' unless a read receipt is being sent with the account already loaded.
        If ImapAktiv Then
            LadeKonto(ImapKonto)
        Else
            If Not SendeLeseBestätigung Then
                ' With no selection, the first account in the list is used.
                If LstKonten.SelectedIndex = -1 Then LstKonten.SelectedIndex = 0
                LadeKonto(PpMKonten + LstKonten.SelectedItem.ToString)
                ' An empty password is asked for through WortEingabe: EingabeES carries the prompt
                ' text in and the typed answer out.
                If mPasswort = "" Then
                    IgnorEnter = True
                    EingabeES = "Passwort für Konto: " & LstKonten.SelectedItem.ToString
                    WortEingabe.ShowDialog()
                    mPasswort = EingabeES
                End If
                LstKonten.Focus()
            End If
        End If

        ' This is an exact string comparison on the sender address; answering No hides the
        ' progress label and returns before any message is built.
        If mEigeneMailadresse = "privat@musterfirma.example" Or mEigeneMailadresse = "chef@musterfirma.example" Then
            Form1.Snd("janein.wav")
            Dim result As DialogResult =
                MessageBox.Show("Achtung: Privat@ oder Chef@ verwendet. Okay?", "Abfrage", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button2)
            If result = DialogResult.No Then
                LblProgress.Visible = False
                Exit Sub
            End If
        End If

        If LstAnlagen.Items.Count > 0 Then xW()
        Try
            Dim SMTP As New SmtpClient
            Dim Nachricht As New MailMessage

            ' Only whether mSSL is blank matters: any non-blank value enables SSL, and its content
            ' is never used.
            SMTP.UseDefaultCredentials = False
            SMTP.Credentials = New System.Net.NetworkCredential(mBenutzername, mPasswort)
            SMTP.Port = mSMTPPort
            If mSSL.Trim = "" Then SMTP.EnableSsl = False Else SMTP.EnableSsl = True
            SMTP.Host = mSMTP


            Nachricht = New MailMessage
            ' The display name and address are joined with a single space and handed to
            ' MailAddress as one string to parse.
            Nachricht.From = New MailAddress(mVorZuname.ToString & " " & mEigeneMailadresse)
            ' AnlagenMerker collects the attachment paths separated by Chr(7); these are later
            ' turned into line breaks for the body prefix, the .eml file and the archive record.
            Dim AnlagenMerker$ = ""
            If LstAnlagen.Items.Count > 0 Then
                ' With LBImmerOhneAnlagen set, nothing is attached and AnlagenMerker stays empty,
                ' even though the list has entries.
                If Not LBImmerOhneAnlagen Then
                    For i = 0 To LstAnlagen.Items.Count - 1
                        Dim SLin$ = LstAnlagen.Items.Item(i).ToString
                        ' A bare file name without a backslash is resolved against PpAAnlagen,
                        ' e.g. "brief.pdf" becomes PpAAnlagen & "brief.pdf"; full paths are used
                        ' as they are.
                        If Not SLin.Contains("\") Then SLin = PpAAnlagen & SLin
                        AnlagenMerker += SLin & Chr(7)
                        ' Every attachment is sent with the generic octet-stream media type,
                        ' whatever its file type.
                        Dim DateiAnlage As New Attachment(SLin, Net.Mime.MediaTypeNames.Application.Octet)
                        Nachricht.Attachments.Add(DateiAnlage)
                    Next
                    AnlagenMerker = "Folgende Anlagen hast Du mitgesendet:" & Chr(7) & AnlagenMerker & Chr(7)
                End If
            End If

            ' Each pair of line feeds becomes one in a single pass, so three in a row become two;
            ' the cleaned text is written back into the field before AdresseVorbereiten parses it.
            RtfAn.Text = RtfAn.Text.Replace(vbLf & vbLf, vbLf)
            ' AdresseVorbereiten fills the shared AdressenSchwung array and MaxAdr; the loop adds
            ' indices 0 through MaxAdr inclusive, so each list must be consumed before the next
            ' call overwrites that state for CC and BCC.
            AdresseVorbereiten(RtfAn.Text)
            For i = 0 To MaxAdr ' Anzahl an den Empfänger in der 3 Unzeilen (Unze)
                Nachricht.To.Add(AdressenSchwung(i))
            Next

            RtfCc.Text = RtfCc.Text.Replace(vbLf & vbLf, vbLf)
            AdresseVorbereiten(RtfCc.Text)
            For i = 0 To MaxAdr ' Anzahl an den Empfänger in der 3 Unzeilen (Unze)
                Nachricht.CC.Add(AdressenSchwung(i))
            Next

            RtfBcc.Text = RtfBcc.Text.Replace(vbLf & vbLf, vbLf)

            Dim bccText$ = RtfBcc.Text
            AdresseVorbereiten(bccText)
            For i = 0 To MaxAdr ' Anzahl an den Empfänger in der 3 Unzeilen (Unze)
                Nachricht.Bcc.Add(AdressenSchwung(i))
            Next

            If ImapAktiv Then
            End If
1000:       Nachricht.IsBodyHtml = False
            Dim MResult$ = ""
            Nachricht.Subject = RtfBetreff.Text.Trim
            MResult = RtfBody.Text.ToString
            ' The subject and the body both use ISO-8859-1, which has no euro sign; that is why
            ' the sign is spelled out below.
            Nachricht.SubjectEncoding = System.Text.Encoding.GetEncoding("ISO-8859-1")

            ' Line endings are normalised in two steps: CRLF first becomes LF, then every LF
            ' becomes CRLF. For example "a\r\nb\nc" turns into "a\r\nb\r\nc" without doubling any
            ' CR.
            MResult = MResult.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            MResult = MResult.Replace("€", "EUR")


            Nachricht.Body = MResult
            Nachricht.BodyEncoding = System.Text.Encoding.GetEncoding("ISO-8859-1")

            ' LBAnf is reused after sending: its text goes into the archive record, and a
            ' substring test on it decides whether the .eml gets a receipt header.
            LBAnf = "Keine Lesebestätigung angefordert"
            If Not SendeLeseBestätigung Then
                If ChkLesBestätigung.Checked Then
                    LBAnf = "Lesebestätigung wurde angefordert"
                    ' A receipt is requested only for normal sends with the checkbox ticked: it
                    ' adds a Disposition-Notification-To header and asks for delivery
                    ' notifications on success and on failure.
                    Nachricht.Headers.Add("Disposition-Notification-To", mEigeneMailadresse)
                    Nachricht.DeliveryNotificationOptions = Net.Mail.DeliveryNotificationOptions.OnSuccess Or Net.Mail.DeliveryNotificationOptions.OnFailure
                End If
            End If
            Nachricht.Headers.Add("X-Mailer", "Easys Version " & Application.ProductVersion.ToString)
            ' For replies, the incoming message id is set as In-Reply-To in angle brackets and
            ' appended to the shared RefString. An empty RefString starts with a leading space,
            ' and every further call appends the id again.
            If MsgIdDerAngekommenenMail <> "" Then
                Nachricht.Headers.Add("In-Reply-To", "<" & MsgIdDerAngekommenenMail & ">")

                If RefString <> "" Then
                    RefString += " <" & MsgIdDerAngekommenenMail & ">"
                Else
                    RefString = " <" & MsgIdDerAngekommenenMail.Trim & ">"
                End If
                Nachricht.Headers.Add("References", RefString)
            End If

            If Not SendeLeseBestätigung Then
                ' Index 0 gives Low and index 2 gives High; any other index leaves the MailMessage
                ' default of Normal.
                If LstWichtig.SelectedIndex = 0 Then Nachricht.Priority = MailPriority.Low
                If LstWichtig.SelectedIndex = 2 Then Nachricht.Priority = MailPriority.High
            Else
                Nachricht.Priority = MailPriority.Normal
            End If
            ' 300000 ms gives the server up to five minutes before Send times out.
            SMTP.Timeout = 300000
            SMTP.Send(Nachricht)
            ' In IMAP mode the attachment list is prepended to the body text box itself, because
            ' ImapMailAufServerSpeichern stores what the form currently shows.
            If ImapAktiv Then
                AnlagenMerker = AnlagenMerker.Replace(Chr(7), vbCrLf)
                RtfBody.Text = AnlagenMerker & RtfBody.Text
                ImapMailAufServerSpeichern(ImapGesendetOrdner)
            End If
            LblProgress.Visible = False
            ' Read-receipt sends end here: no success prompt, no .eml file, no archive entry and
            ' no UI reset.
            If SendeLeseBestätigung Then
                Form1.TimerWartenBeep.Enabled = False
                Exit Sub
            End If
            Prompt = "Mailversand erfolgreich."

            ' The neueworte.txt file is deleted at most once, after the first successful send
            ' while the flag is set.
            If NeueWorteDateiBitteLöschen Then
                NeueWorteDateiBitteLöschen = False
                My.Computer.FileSystem.DeleteFile(PpVerschiedenes & "neueworte.txt")
            End If
            ' Without IMAP, a hand-built .eml copy is written to PpmGesendet; its file name is the
            ' current time as an OLE Automation date number.
            If Not ImapAktiv Then
                Dim bet$ = RtfBetreff.Text
                AmiDatumErstellen(Format(Now, "ddd, dd MMM yyyy HH:mm:ss "))
                Dim vonT$ = AnlagenMerker.ToString.Replace(Chr(7), vbCrLf)
                Dim EmlName$ = Now.ToOADate.ToString & ".eml"
                Dim refe$ = RefString
                ' RefString gets a trailing CRLF here that stays in the shared field; refe then
                ' holds the complete References and In-Reply-To header lines.
                If RefString <> "" Then
                    If Not RefString.EndsWith(vbCrLf) Then
                        RefString += vbCrLf
                    End If
                    refe = "References: " & RefString & "In-Reply-To: <" & MsgIdDerAngekommenenMail & ">" & vbCrLf
                End If

                Dim LBString$ = ""
                ' The receipt header is included only when LBAnf still holds the "requested" text
                ' set above.
                If LBAnf.Contains("tätigung wurde ange") Then LBString = "Disposition-Notification-To: " & mEigeneMailadresse & vbCrLf

                ' The header block declares utf-8 with 8bit transfer encoding, which matches
                ' File.WriteAllText's default UTF-8 output. The date comes from AmiDatum, filled
                ' by AmiDatumErstellen, with a fixed +0200 offset. After the blank line come the
                ' attachment list, then the body as sent.
                Dim eml$ = "Return-Path: <" & mEigeneMailadresse.ToString & ">" & vbCrLf &
                        "To: " & RtfAn.Text.Trim & vbCrLf &
                        "Cc: " & RtfCc.Text.Trim & vbCrLf &
                        "From: <" & mEigeneMailadresse.ToString & ">" & vbCrLf &
                        "Date: " & AmiDatum & " +0200" & vbCrLf &
                        "Content-Type: text/plain;" & vbTab & "charset=utf-8" & vbCrLf &
                        "Content-Transfer-Encoding: 8bit" & vbCrLf &
                        "MIME-Version: 1.0" & vbCrLf &
                        "X-Mailer: Easys Version " & Application.ProductVersion.ToString & vbCrLf &
                        refe & LBString & "Subject: " & bet & vbCrLf & vbCrLf & vonT.ToString & vbCrLf & Nachricht.Body.ToString
                File.WriteAllText(PpmGesendet & EmlName, eml)
            End If

            ' The archive record has fields separated by Chr(7) and ends with Chr(6);
            ' NeuenStringInDmSpeichern appends it to gesendeteMails.esd.
            BetreffFürDm = RtfBetreff.Text.Trim & Chr(7) &
                           "Von:         " & mEigeneMailadresse & Chr(7) &
                           "Gesendet am: " & Format(Now, "ddd. dd. MMM yyyy HH:mm:ss ").ToString & Chr(7) &
                           "An:          " & RtfAn.Text & Chr(7) & LBAnf & Chr(7) &
                           "CC:          " & RtfCc.Text & Chr(7) &
                           "BCC:         " & RtfBcc.Text & Chr(7) & AnlagenMerker & RtfBody.Text & Chr(6)
            SupressSound = True
            NeuenStringInDmSpeichern(PpDokumente & "gesendeteMails.esd", BetreffFürDm)
            Form1.TimerWartenBeep.Enabled = False
            SupressSound = True
            ' The window is restored by mode. Without IMAP it either returns to the mail list or
            ' disables the compose fields. With IMAP it disables the fields and then refocuses
            ' where the user came from, with LstImap checked before the tree view.
            If Not ImapAktiv Then
                If AbInMailListe Then
                    RtfBody.ReadOnly = True
                    ZurückInMailListe()
                Else
                    FelderFürDasMailschreibenAusschalten()
                End If
            Else
                FelderFürDasMailschreibenAusschalten()
                If KommeVonLstImap Then
                    KommeVonLstImap = False
                    LstImap.Visible = True
                    LstImap.Focus()
                    Exit Sub
                End If
                If KommeVonTv Then
                    KommeVonTv = False
                    tv.Visible = True
                    tv.Focus()
                End If
            End If
        Catch ex As Exception
            ' During serial mailing a failure shows no dialog; otherwise the full exception text
            ' plus a retry hint is passed through Prompt to mld.
            If Not SerienMailAktiv Then
                Form1.TimerWartenBeep.Enabled = False
                Prompt = ex.ToString & vbCrLf & "Versuche den Mailversand später bitte noch einmal!" & vbCrLf & "Der Mailversand wurde abgebrochen!"
                mld.ShowDialog()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sends a test mail with a fixed sender, fixed recipients and a fixed server on port 25
    ''' without SSL; only the subject and body come from the form. The result or the error text is
    ''' shown through Prompt and mld.
    ''' </summary>
    Private Sub SendMailNew()
        Dim mx = New MailMessage
        mx.From = New MailAddress("Max Muster muster@musterfirma.example")
        mx.To.Add("privat@musterfirma.example")
        mx.CC.Add("muster@nebenfirma.example")
        mx.Subject = RtfBetreff.Text
        mx.Body = RtfBody.Text
        Dim SmtpServer As New System.Net.Mail.SmtpClient("mail.musterfirma.example", 25)
        Try
            SmtpServer.Credentials = New System.Net.NetworkCredential("muster@musterfirma.example", "YOUR_PASSWORD")
            SmtpServer.EnableSsl = False
            SmtpServer.Send(mx)
            Prompt = "E-Mail wurde versendet"
            mld.ShowDialog()
        Catch
            ' ErrorToString with no argument returns the message of the error that was just
            ' caught.
            Prompt = ErrorToString() & vbCrLf & "Fehler beim Senden der E-Mail!"
            mld.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Hands the mail to the system's default mail program by starting a mailto URI; nothing is
    ''' sent or archived by this program itself.
    ''' </summary>
    Private Sub SendeMailÜberFremdMailer()
        '  Fremdmailer mailto:empfaenger@beispiel.de?subject=test&body=Hallo
        If ImapAktiv Then LadeKonto(ImapKonto)
        Dim ss As String = "Mailto:" & RtfAn.Text.Trim
        ' An empty subject is replaced in the text box as well, not only in the URI.
        If RtfBetreff.Text.Trim = "" Then RtfBetreff.Text = " ohne Betreff"
        ss += "?subject=" & RtfBetreff.Text
        If RtfCc.Text.Trim <> "" Then ss += "&cc=" & RtfCc.Text.Trim
        If RtfBcc.Text.Trim <> "" Then ss += "&bcc=" & RtfBcc.Text.Trim
        ' Line feeds become "%0D" and no other characters are escaped. For example, a body
        ' "L1\nL2" with recipient "a@x" and subject "Hi" gives
        ' "Mailto:a@x?subject=Hi&body=L1%0DL2".
        Dim bmerker$ = RtfBody.Text.Replace(vbLf, "%0D")
        ss += "&body=" & bmerker
        Process.Start(ss)
        If AbInMailListe Then
            RtfBody.ReadOnly = True
            ZurückInMailListe()
        Else
            FelderFürDasMailschreibenAusschalten()
        End If
    End Sub

    ''' <summary>
    ''' Searches the body from just after the caret. After F3 with a stored term no dialog appears,
    ''' and EingabeES is used as it still stands from the last input.
    ''' </summary>
    Private Sub SuchLauf()
        If KommeVonF3 And SuchWort <> Nothing Then
            ' nix - mit Suchwort weitermachen
        Else
            EingabeES = "        Suche nach: " & SuchWort
            WortEingabe.ShowDialog()
        End If
        KommeVonF3 = False
        Dim stelle% = 0
        ' Empty input cancels the search and leaves SuchWort unchanged.
        If EingabeES.Length > 0 Then
            SuchWort = EingabeES
            ' An all-lowercase term searches without regard to case, and any capital letter
            ' switches to an exact-case search. For example, "mail" finds "Mail", while "Mail"
            ' does not find "mail".
            If SuchWort = SuchWort.ToLower Then
                ' Starting at SelectionStart + 1 skips the hit at the caret, so repeated searches
                ' move on to the next occurrence.
                stelle = Finde(RtfBody, EingabeES, RtfBody.SelectionStart + 1, RtfBody.Text.Length, RichTextBoxFinds.None)
            Else
                stelle = Finde(RtfBody, EingabeES, RtfBody.SelectionStart + 1, RtfBody.Text.Length, RichTextBoxFinds.MatchCase)
            End If

            If stelle = -1 Then
                xf()
            Else
                Form1.TimerSayAbFokus.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the open mail as a text file, prefixed with sender, date and subject lines; when the
    ''' browser is showing, the HTML view's text is used instead of the body box.
    ''' </summary>
    Private Sub SpeicherdieMailUnter()
        'Previewkeydown
        Dim MText$ = RtfBody.Text
        If WebBrowser1.Visible Then
            MText = HtmlText()
        End If
        MText = "Von:         " & Von & vbCrLf &
                "Gesendet am: " & SendeDatum & vbCrLf &
                "Betreff:     " & BetreffFürDm & vbCrLf & vbCrLf & MText
        texte.SichernUnter()
        ' The name is normalised after the save dialog: a bare name goes under ppEditor, and
        ' ".txt" is appended unless already present in any case. For example, "notiz" becomes
        ' ppEditor & "notiz.txt".
        If Not TxtName.Contains("\") Then TxtName = ppEditor & TxtName
        If Not TxtName.ToLower.EndsWith(".txt") Then TxtName += ".txt"
        ' Append is False, so an existing file of that name is overwritten.
        My.Computer.FileSystem.WriteAllText(TxtName, MText, False)
        Xk()
    End Sub

    Private Sub Tbs()
        ' Bausteine only opens while the body is editable.
        If Not RtfBody.ReadOnly Then
            Bausteine.ShowDialog()
            If Bausteine.DialogResult = DialogResult.OK Then
                Exit Sub
            End If
        Else
            xf()
        End If
    End Sub

    ' Benachrichtigungssystem
    Public Sub Notify()
        ' Checks the POP3 account for waiting mail and stores the count in NotifyMailMengeI. It
        ' returns silently when there is no network or password, or when connecting,
        ' authenticating or disconnecting fails; the count is then left as it was.
        Try
            If Not My.Computer.Network.IsAvailable Then
                Exit Sub
            End If
            If mPasswort = "" Then
                Exit Sub
            End If

            ' Using disposes the client on every exit path, including the early Exit Sub calls
            ' inside.
            Using client As New OpenPop.Pop3.Pop3Client()
                Dim sSPL As Boolean
                If mSSL = "" Then sSPL = False Else sSPL = True
                Try
                    client.Connect(mPop, mPopPort, sSPL)
                Catch
                    Exit Sub
                End Try
                Try
                    client.Authenticate(mBenutzername, mPasswort)
                Catch
                    Exit Sub
                End Try
                NotifyMailMengeI = client.GetMessageCount
                Try
                    client.Disconnect()
                Catch
                    Exit Sub
                End Try
                If NotifyMailMengeI > 0 Then
                    Exit Sub
                End If
            End Using

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Acts as a one-shot timer: it sets the flag and switches itself off, so it fires once each
    ''' time it is enabled.
    ''' </summary>
    Private Sub TimerWarten_Tick(sender As Object, e As EventArgs) Handles TimerWarten.Tick
        EineMinuteGewartet = True
        TimerWarten.Enabled = False

    End Sub

    ''' <summary>
    ''' Renames a mail file whose name ends in "u" by dropping that last character, e.g. "x.emlu" to
    ''' "x.eml", and updates both list views to match. Any error is ignored; nothing happens while a
    ''' new mail is being composed.
    ''' </summary>
    Private Sub UmbenennenWennNötig()
        If AktionNeueMailSchreiben Then Exit Sub
        HolDateinamen()
        If LCase$(Delname).ToLower.EndsWith("u") Then
            Try

                ' An existing file with the target name is deleted first, because Rename fails
                ' when the target exists.
                If File.Exists(AktPfad & Delname.Substring(0, Delname.Length - 1)) Then
                    Kill(AktPfad & Delname.Substring(0, Delname.Length - 1))
                End If
                Rename(AktPfad & Delname, AktPfad & Delname.Substring(0, Delname.Length - 1))
                ' The visible entry loses its first four characters, and the shadow list's file
                ' name drops the "u" from "emlu".
                LsvMails.Items.Item(LsvMailIndex).Text = LsvMails.Items.Item(LsvMailIndex).Text.Substring(4)
                LSVShadow.Items.Item(LsvMailIndex).Text = LSVShadow.Items.Item(LsvMailIndex).Text.Replace("emlu", "eml")
            Catch
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Cleans the shared string B in place. It turns tabs into spaces, replaces HTML entities and
    ''' some quoted-printable codes, and maps known two-character sequences to umlauts and
    ''' punctuation. After that it converts line-break tags and strips tags.
    ''' </summary>
    Private Sub UmlauteUndTags()
        'Zuerst Umlaute« umwandeln
        'tabulator aus dem box-Drawing-Charakter
        B = B.Replace(Chr(9), " ")

        B = B.Replace("=A7", "§")
        B = B.Replace("=B0", "Grad")
        B = B.Replace("&auml;", "ä")
        B = B.Replace("&ouml;", "ö")
        B = B.Replace("&uuml;", "ü")
        B = B.Replace("&Auml;", "Ä")
        B = B.Replace("&Ouml;", "Ö")
        B = B.Replace("&Uuml;", "Ü")
        B = B.Replace("&szlig;", "ß")
        ' "&nbsp;" is removed entirely, whereas "&#160;" below becomes a space.
        B = B.Replace("&nbsp;", "")
        B = B.Replace("&quot;", Chr(34))
        B = B.Replace("&szlig;", "ß")
        B = B.Replace("&#39;", "'")
        B = B.Replace("&#8364;", "Euro")
        B = B.Replace("&#223;", "ß")
        B = B.Replace("&#160;", " ")
        B = B.Replace("&#228;", "ä")
        B = B.Replace("&#196;", "Ä")
        B = B.Replace("&#246;", "ö")
        B = B.Replace("&#214;", "Ö")
        B = B.Replace("&#252;", "ü")
        B = B.Replace("&#220;", "Ü")

        B = B.Replace("Ã©", "é")
        B = B.Replace("â€ž", Chr(34))
        B = B.Replace("â€œ", Chr(34))
        B = B.Replace("â€š", "‚")
        B = B.Replace("â€˜", "‘")
        B = B.Replace("â€¦", "…")
        B = B.Replace("â‚¬", "€")
        B = B.Replace("Ã¤", "ä")
        B = B.Replace("Ã¥", "ä")
        B = B.Replace("Ã¶", "ö")
        B = B.Replace("Ã¼", "ü")
        B = B.Replace("Ã„", "Ä")
        B = B.Replace("Ã–", "Ö")
        B = B.Replace("Ãœ", "Ü")
        B = B.Replace("Ã" & ChrW(&H9C), "Ü")
        B = B.Replace("ÃŸ", "ß")
        B = B.Replace("Ã" & ChrW(&H9F), "ß")
        B = B.Replace("Ãª", "€")
        ' HierZurück is a one-shot flag: when set, tag handling is skipped and the flag is
        ' cleared, so the next call processes tags again.
        If HierZurück Then
            HierZurück = False
        Else
            B = B.Replace("<br />", Chr(13) & Chr(10))
            B = B.Replace("<br>", Chr(13) & Chr(10))
            ' TagsRaus returns its result through Prompt, which must be copied back into B
            ' straight away.
            If B.Contains("<div ") Then
                TagsRaus(B)
                B = Prompt ' Tags raus
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the caret back to the previous "##" section marker, or to the start of the text when
    ''' none lies before the caret. Reaching the start plays a sound if ErstesElementI is 1.
    ''' </summary>
    Private Sub VorherigenAbschnittAnspringen()
        Dim fi As Boolean
        If RtfBody.Text.Contains(vbLf & "##") Then

            ' Finde searches in reverse, from 0 up to the caret, so the nearest marker before the
            ' caret is found.
            Dim Ursche_Punkt = Finde(RtfBody, vbCr & "##", 0, RtfBody.SelectionStart, RichTextBoxFinds.Reverse)
            If Ursche_Punkt = -1 Then
                RtfBody.ScrollToCaret()
                RtfBody.SelectionStart = 0
                fi = True

                GoTo weiter
            End If
            RtfBody.ScrollToCaret()
            RtfBody.SelectionStart += 1
            Form1.TimerSayAbFokus.Enabled = True
            Xk()

weiter:
            If fi Then
                fi = False
                If ErstesElementI = 1 Then
                    Form1.Snd("erstesdatenfeld.wav")
                End If
            End If

        Else
            ' Without any marker in the body, only a message is shown and the caret stays where it
            ' is.
            Prompt = "Das Texttrennzeichen " & Chr(34) & "##" & Chr(34) & " ist nicht vorhanden!"
            mld.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Focusing the browser hides the header box, shows the web help text when SprechblasenI is 1,
    ''' and renames the mail file via UmbenennenWennNötig.
    ''' </summary>
    Private Sub WebBrowser1_GotFocus(sender As Object, e As EventArgs) Handles WebBrowser1.GotFocus
        Xk()
        If SprechblasenI = 1 Then LblHilfe.Text = hTextWeb
        RtfHeader.Visible = False
        ZeigKopfdaten = False
        UmbenennenWennNötig()
    End Sub

    Private Sub WebBrowser1_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles WebBrowser1.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Control Or Keys.U     ' Mail unter
                SpeicherdieMailUnter()

            Case Keys.Escape
                If HtmlFensterIstAn Then
                    With WebBrowser1

                        If .Url Is Nothing OrElse .Url.ToString.ToLower = "file:///" & Ppp.Replace("\", "/").ToLower & mHtml Then
                            HtmlFensterIstAn = False

                            RtfBody.ReadOnly = True

                            ZurückInMailListe()
                            Exit Sub
                        End If

                        .Navigate(Ppp & mHtml)
                        .Visible = True
                        .Show()
                    End With

                    HtmlFensterIstAn = True
                    Exit Sub
                End If
                ' With the HTML view off, Escape hides the browser, the body and the header, and
                ' shows the attachment list if there are attachments.
                WebBrowser1.Visible = False
                RtfBody.Visible = False
                RtfHeader.Visible = False
                If LstAnlagen.Items.Count > 0 Then
                    LstAnlagen.Visible = True
                    LblAnlagen.Text = HAnlagen
                    LblAnlagen.Visible = True
                End If


            Case Keys.Control Or Keys.P
                ' Without a loaded document the mail is printed through AusDruck; otherwise the
                ' browser's own print dialog is used.
                If WebBrowser1.Document Is Nothing Then AusDruck() Else WebBrowser1.ShowPrintDialog()
            Case Keys.Control Or Keys.W, Keys.Control Or Keys.B
                CmBody.Show()
            Case Keys.Control Or Keys.Shift Or Keys.S
                ArchiviereMailInDm()
            Case Keys.Control Or Keys.OemPeriod
                ArchiviereMailInEinerDm()
        End Select

    End Sub

    ''' <summary>
    ''' Shows the stored mail file in the browser. It drops the header block, decodes entities and
    ''' quoted-printable codes into a local HTML file, then navigates to it. This is not available
    ''' in IMAP mode.
    ''' </summary>
    Private Sub ZeigMailAlsHtmlAn()
        If ImapAktiv Then
            xf()
        Else
            RtfBody.Visible = False
            HolDateinamen()
            Dim MailString As String
            ' The file is read with a single-byte code page, so each byte maps to one character
            ' and the byte sequences matched by UmlauteUndTags stay intact.
            MailString = My.Computer.FileSystem.ReadAllText(AktPfad & Delname, System.Text.Encoding.GetEncoding(28591))
            ' Everything before the first blank line is removed; the blank line itself is kept. If
            ' the blank line is at position 0 or missing, the whole text is kept.
            Dim MPos% = MailString.ToString.IndexOf(vbCrLf & vbCrLf)
            If MPos > 0 Then
                MailString = MailString.ToString.Remove(0, MPos)
            End If

            B = MailString
            ZweiGleichheitszeichen()
            ' HierZurück makes UmlauteUndTags skip its line-break and tag step for this call, so
            ' the HTML tags survive into the file.
            HierZurück = True
            UmlauteUndTags()
            MailString = B
            ' This runs before the single-code replacements: an "=" ending a line followed by "="
            ' on the next collapses to one "=", so the following code can still be matched.
            MailString = MailString.Replace("=" & vbCrLf & "=", "=")
            MailString = MailString.Replace("Ã" & ChrW(&H9F), "ss")
            MailString = MailString.Replace("=09", "")
            MailString = MailString.Replace("=0A", "")

            ' "=0D" and "=20" become "<br>", so these codes produce visible line breaks in the
            ' HTML view.
            MailString = MailString.Replace("=0D", "<br>")
            MailString = MailString.Replace("=20", "<br>")
            MailString = MailString.Replace("= 20", "<br>")
            MailString = MailString.Replace("=2E", ".")
            MailString = MailString.Replace("=E4", "ä")
            MailString = MailString.Replace("=F6", "ö")
            MailString = MailString.Replace("=21", "!")
            MailString = MailString.Replace("=93", "")

            MailString = MailString.Replace("=94", "")
            MailString = MailString.Replace("=FC", "ü")

            MailString = MailString.Replace("=3D", " ")
            MailString = MailString.Replace("=F3", "ó")
            MailString = MailString.Replace("=D4", "Ä")
            MailString = MailString.Replace("=D6", "Ö")
            MailString = MailString.Replace("=DC", "Ü")

            MailString = MailString.Replace("=DF", "ß")
            MailString = MailString.Replace("=E2", "â")
            MailString = MailString.Replace("=80", "")
            MailString = MailString.Replace("=9C", "")
            MailString = MailString.Replace("=9E", "")
            MailString = MailString.Replace("=2C", ",")
            MailString = MailString.Replace(" = ", " ")

            ' Any remaining soft line breaks are removed last, after the codes have been decoded.
            MailString = MailString.Replace("=" & vbCrLf, "")
            ' The HTML file uses the system default encoding; HtmlFensterIstAn tells the Escape
            ' handler that this local file is being shown.
            File.WriteAllText(Ppp & mHtml, MailString.ToString, System.Text.Encoding.Default)
            With WebBrowser1
                .Navigate(Ppp & mHtml)
                .Visible = True
                .Show()
            End With

            WebBrowser1.Focus()
            HtmlFensterIstAn = True
        End If
    End Sub

    ' ShowHeader
    Private Sub ZeigMailKopf()
        ' The stored header data uses "<br>" separators, which become line feeds for the message
        ' dialog.
        Prompt = Kopfdaten.Replace("<br>", vbLf)
        mld.ShowDialog()
    End Sub

End Class
