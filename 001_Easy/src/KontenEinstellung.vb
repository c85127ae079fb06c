' Lets the user create, edit, test, save and delete mail account files, each one tab-separated
' line stored under PpMKonten with a name ending in .konto (POP3) or .imap. Selecting a list entry
' loads its file and copies the m* values into the text boxes and two checkbox captions, and
' saving rebuilds the line from those controls in the same field order. New accounts start from
' the LeeresKonto template. Hiding CmdNeuesKonto marks that a new account was just created, which
' CmdAbbrechen and LsvKonten_Enter check. Connection tests use OpenPop for POP3, S22.Imap for IMAP
' and System.Net.Mail for sending.
Imports System.Net.Mail
Imports OpenPop.Pop3

Public Class KontenEinstellung

    Dim KontoGewählt As Boolean
    ''' <summary>
    ''' The two checkboxes keep their setting in their Text, not in Checked: load, save and the
    ''' Space handlers compare against these exact captions, so changing a caption string changes
    ''' how saved files are read and written.
    ''' </summary>
    Const MailLassenJa = "Mails auf Server lassen nur für Pop3-Konten"
    Const MailLassenNein = "Mails vom Server löschen nur für Pop3-Konten"
    Const ServerJa = "Server erfordert Authentifikation (Leertaste)"
    Const ServerNein = "Server erfordert keine Authentifikation (Leertaste)"
    ''' <summary>
    ''' Template for a new account file: twelve tab-separated fields in the same order
    ''' CmdSpeichern_Click writes them: file name, own address, user name, password, full name, SMTP
    ''' host, SMTP port, auth flag, encryption, POP/IMAP host, POP/IMAP port, leave-on-server flag.
    ''' </summary>
    Const LeeresKonto = "NeuesKonto" & vbTab & "peter.mustermann@web.de" & vbTab & "Benutzername" & vbTab & "1234567" & vbTab & "Peter Mustermann" & vbTab & "smtp.web.de" & vbTab & "587" & vbTab & "1" & vbTab & "TLS" & vbTab & "pop.web.de" & vbTab & "995" & vbTab & "0"

    ''' <summary>
    ''' Space flips the caption between ServerJa and ServerNein. Any other caption is replaced by
    ''' ServerJa.
    ''' </summary>
    Private Sub chkAuthentification_KeyDown(sender As Object, e As KeyEventArgs) Handles chkAuthentification.KeyDown
        Select Case e.KeyData
            Case Keys.Space
                If chkAuthentification.Text = ServerJa Then
                    chkAuthentification.Text = ServerNein
                Else
                    chkAuthentification.Text = ServerJa
                End If
        End Select
    End Sub

    Private Sub chkAufServerLassen_KeyDown(sender As Object, e As KeyEventArgs) Handles chkAufServerLassen.KeyDown
        Select Case e.KeyData
            Case Keys.Space
                If chkAufServerLassen.Text = MailLassenJa Then
                    chkAufServerLassen.Text = MailLassenNein
                Else
                    chkAufServerLassen.Text = MailLassenJa
                End If
        End Select
    End Sub

    ''' <summary>
    ''' While CmdNeuesKonto is hidden, a freshly created account is pending, so closing asks first.
    ''' MsgBoxResult.No.ToString gives "No", and DefaultButton2 makes No the default answer.
    ''' </summary>
    Private Sub CmdAbbrechen_Click(sender As Object, e As EventArgs) Handles CmdAbbrechen.Click
        If Not CmdNeuesKonto.Visible Then

            Prompt = "Möchtest Du das Anlegen des neuen Kontos wirklich abbrechen?"
            If WarnTonI = 1 Then Form1.Snd("janein.wav")
            Dim antw = MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2
            Dim JN = MsgBox(Prompt, antw, "Abfrage").ToString
            If JN = "No" Then
                Exit Sub
            End If
        End If
        Me.Close()
    End Sub

    Private Sub CmdNeuesKonto_KeyDown1(sender As Object, e As KeyEventArgs) Handles CmdNeuesKonto.KeyDown
        Select Case e.KeyData
            Case Keys.Space, Keys.Enter
                NeuesKontoanlegen()
        End Select
    End Sub

    Private Sub CmdPopT_KeyDown(sender As Object, e As KeyEventArgs) Handles CmdPopT.KeyDown
        Select Case e.KeyData
            Case Keys.Space, Keys.Enter
                ' The account type follows the file extension of the selected entry: ".imap" runs
                ' the IMAP test, any other name runs the POP3 test.
                If LsvKonten.SelectedItems(0).Text.ToLower.EndsWith(".imap") Then
                    ImapTest()
                Else
                    Poptest()
                End If
        End Select
    End Sub

    Private Sub CmdSmtpT_KeyDown(sender As Object, e As KeyEventArgs) Handles CmdSmtpT.KeyDown
        Select Case e.KeyData
            Case Keys.Space, Keys.Enter
                SmtpTest()
        End Select
    End Sub

    Private Sub CmdSpeichern_Click(sender As Object, e As EventArgs) Handles CmdSpeichern.Click
        ' The display value "<ohne>" is stored as an empty field, mirroring the load path, which
        ' turns an empty value back into "<ohne>".
        If RtfSsl.Text = "<ohne>" Then RtfSsl.Text = ""

        Try
            ' The first field is the list entry's name, which is also the file name under
            ' PpMKonten. Example: a selected "privat.konto" with authentication on and "TLS"
            ' yields "privat.konto<TAB>...<TAB>1<TAB>TLS<TAB>...".
            Dim WriteMe = LsvKonten.SelectedItems(0).Text.Trim & vbTab &
            RtfEigeneMailadresse.Text.Trim & vbTab &
            RtfUsername.Text.Trim & vbTab &
            RtfPasswort.Text.Trim & vbTab &
            RtfVorundZuname.Text.Trim & vbTab &
            RtfSmtp.Text.Trim & vbTab &
            RtfSmtpPort.Text.Trim & vbTab
            If chkAuthentification.Text = ServerJa Then
                WriteMe &= "1" & vbTab
            Else
                WriteMe &= "0" & vbTab
            End If
            WriteMe &= RtfSsl.Text.Trim & vbTab &
            RtfPop.Text.Trim & vbTab &
            RtfPopPort.Text.Trim & vbTab
            If chkAufServerLassen.Text = MailLassenJa Then
                WriteMe &= "1"
            Else
                WriteMe &= "0"
            End If

            ' Overwrites the whole file (append False) with the single rebuilt line.
            My.Computer.FileSystem.WriteAllText(PpMKonten & LsvKonten.SelectedItems(0).Text, WriteMe, False)
            Xk()
            Me.Close()
        Catch
            xf()
            MessageBox.Show(ErrorToString(), "Information")
        End Try
    End Sub

    Private Sub GoogleCheck(Prüfstring As String)
        If Prüfstring.ToLower.Contains("@gmail.") Then
            IstOkay = False
            Prompt = "Die Einrichtung eines Gmail Kontos ist seit dem 30.05.2022 nicht mehr möglich." & vbNewLine &
                     "Hierzu schreibt Google:" & vbNewLine &
                     "Zum Schutz Ihres Kontos unterstützt Google keine Drittanbieter-Apps oder" & vbNewLine &
                     "-Geräte mehr, bei denen Ihr Nutzernamen und Passwort ausreichen, um sich in" & vbNewLine &
                     "Ihrem Google-Konto anzumelden." & vbNewLine &
                     "Stattdessen muss die Anmeldung mit ""über Google anmelden"" erfolgen!"
            mld.ShowDialog()
        End If
    End Sub

    Private Sub ImapTest()
        Try
            ' Uses the m* values from the loaded file, not the text boxes, so unsaved edits are
            ' not tested. Val returns 0 for a non-numeric port. The final True requests an SSL
            ' connection.
            Using client As New S22.Imap.ImapClient(mPop, Val(mPopPort), mBenutzername, mPasswort _
                                                               , S22.Imap.AuthMethod.Auto, True)

                Dim ZwA As UInt32 = 0
                Prompt = ""
                Dim uids = client.Search(S22.Imap.SearchCondition.All())
                ' Passing False asks the library not to mark the fetched messages as seen; the
                ' count reported is the number of UIDs matched by SearchCondition.All.
                Dim messages = client.GetMessages(uids, False)
                Prompt = "Die Verbindung zu diesem Imap-Konto ist in Ordnung." & vbNewLine &
                    "Aktuell befinden sich " & messages.Count.ToString & " Nachrichten im Posteingang."
                mld.ShowDialog()
            End Using
        Catch ex As Exception
            xf() : MessageBox.Show(ErrorToString(), "Information")
        End Try

    End Sub

    Private Sub KontenEinstellung_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            ' Ctrl+Space shows the help topic marker through mld. Ctrl+Shift+T, Ctrl+Shift+L and
            ' Ctrl+Shift+H toggle tones, start the volume program and open the manual. T and H
            ' suppress the key press so the character does not reach the focused control.
            Case Keys.Control + Keys.Space
                Prompt = "## Mails Konteneinstellung"
                mld.ShowDialog()
            Case Keys.Escape
                CmdAbbrechen.PerformClick()
            Case Keys.T Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                TöneAnAus()
            Case Keys.L Or Keys.Shift Or Keys.Control
                Process.Start(LautstärkeProgramm)
            Case Keys.H Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
        End Select
    End Sub


    Private Sub KontenEinstellung_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Visible True means no new account is pending, which CmdAbbrechen_Click and
        ' LsvKonten_Enter rely on.
        CmdNeuesKonto.Visible = True
        Text = "KontenEinstellung  " & "Easys".ToString & " " & ProgId.ToString
        RefreshKontenListe()
    End Sub

    Private Sub KontenEinstellung_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        BereinigeTextInZWA()

        If LsvKonten.Items.Count > 0 Then
            LsvKonten.Focus()
        End If


    End Sub

    Private Sub LsvKonten_Enter(sender As Object, e As EventArgs) Handles LsvKonten.Enter
        ' Runs only after NeuesKontoanlegen, whose EingabeES holds the full path of the new file.
        ' The loop checks and focuses the entry whose name equals that path's file-name part.
        If CmdNeuesKonto.Visible Then Exit Sub
        Dim ZwA = -1
        For Each itm As ListViewItem In LsvKonten.Items
            ZwA += 1
            If itm.Text = My.Computer.FileSystem.GetFileInfo(EingabeES).Name Then
                itm.EnsureVisible()
                itm.Checked = True
                itm.Focused = True
                Exit Sub
            End If
        Next
    End Sub

    Private Sub LsvKonten_KeyDown(sender As Object, e As KeyEventArgs) Handles LsvKonten.KeyDown
        Select Case e.KeyData
            Case Keys.Delete
                If LsvKonten.Items.Count > 0 Then
                    Dim Antwort As Integer = 6
                    Dim nt = Text
                    ' The window title is blanked while the confirmation box is open and restored
                    ' afterwards. Antwort is overwritten by the MsgBox result and compared with
                    ' vbYes.
                    Text = ""
                    Antwort = MsgBox("Das Konto " & LsvKonten.FocusedItem.Text & " löschen?", MsgBoxStyle.YesNo, "Abfrage")
                    Text = nt
                    If Antwort = vbYes Then
                        My.Computer.FileSystem.DeleteFile(PpMKonten & LsvKonten.FocusedItem.Text)
                        RefreshKontenListe()
                    End If
                End If
        End Select

    End Sub

    Private Sub LsvKonten_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LsvKonten.SelectedIndexChanged
        Dim liste As ListView = CType(sender, ListView)

        If liste.SelectedIndices.Count > 0 Then
            ' After LadeKonto has run, the m* values are checked and copied. An address containing
            ' "@gmail." makes the file be deleted and the list rebuilt instead of shown.
            LadeKonto(PpMKonten & LsvKonten.SelectedItems(0).Text)
            GoogleCheck(mEigeneMailadresse)
            If Not IstOkay Then
                My.Computer.FileSystem.DeleteFile(PpMKonten & LsvKonten.SelectedItems(0).Text)
                RefreshKontenListe()
                Prompt = "Das gewählte Konto ist ungültig und wurde gelöscht!"
                mld.ShowDialog()
            Else
                RtfEigeneMailadresse.Text = mEigeneMailadresse
                RtfUsername.Text = mBenutzername
                RtfPasswort.Text = mPasswort
                RtfVorundZuname.Text = mVorZuname
                RtfSmtp.Text = mSMTP
                RtfSmtpPort.Text = mSMTPPort
                If mServerAuth = "1" Then
                    chkAuthentification.Text = ServerJa
                Else
                    chkAuthentification.Text = ServerNein
                End If
                RtfSsl.Text = mSSL
                ' An empty encryption field is shown as "<ohne>", the value the RtfSsl Space cycle
                ' and the tests expect.
                If RtfSsl.Text = "" Then RtfSsl.Text = "<ohne>"
                RtfPop.Text = mPop
                RtfPopPort.Text = mPopPort
                If MailAufServerLassen = "1" Then
                    chkAufServerLassen.Text = MailLassenJa
                Else
                    chkAufServerLassen.Text = MailLassenNein
                End If
                KontoGewählt = True
                CmdPopT.Enabled = True
                CmdSmtpT.Enabled = True
                CmdSpeichern.Enabled = True
            End If

        Else
            ' With no selection, such as after RefreshKontenListe clears the list, the test and
            ' save buttons are disabled so they never read SelectedItems(0) on an empty selection.
            KontoGewählt = False
            CmdPopT.Enabled = False
            CmdSmtpT.Enabled = False
            CmdSpeichern.Enabled = False
        End If

    End Sub

    Private Sub NeuesKontoanlegen()
        Try
            ' Repeats until the name ends in ".konto" or ".imap" (case-insensitive). An empty or
            ' blank name ends the method without creating anything.
            Do
                IgnorEnter = True
                EingabeES = "Name für das Konto: "
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.Trim

                If EingabeES.Length > 0 Then
                    If EingabeES.ToLower.EndsWith(".konto") Then
                        Exit Do
                    ElseIf EingabeES.ToLower.EndsWith(".imap") Then
                        Exit Do
                    End If
                    Prompt = "Der Kontoname muss für ein Pop3-Konto mit "".konto"" und für ein" & vbNewLine &
            "Imap-Konto mit "".imap"" enden!"
                    mld.ShowDialog()
                Else
                    Prompt = "Du hast keinen Kontennamen vergeben!"
                    mld.ShowDialog()
                    Exit Sub
                End If

            Loop

            ' GetFileInfo(...).Name drops any directory part, so "x\neu.konto" becomes "neu.konto"
            ' before PpMKonten is prepended. An existing file with that name is overwritten by the
            ' template.
            EingabeES = My.Computer.FileSystem.GetFileInfo(EingabeES).Name
            EingabeES = PpMKonten & EingabeES


            My.Computer.FileSystem.WriteAllText((EingabeES), LeeresKonto, False)
            ' Hiding the button marks the new account as pending for CmdAbbrechen_Click and
            ' LsvKonten_Enter.
            CmdNeuesKonto.Visible = False
            RefreshKontenListe()
        Catch
            MessageBox.Show(ErrorToString(), "Information")
        End Try

    End Sub

    Private Sub Poptest()
        Dim Anzahl As Integer
        Anzahl = 0
        Try
            Using pop3Client As New OpenPop.Pop3.Pop3Client()
                Dim SSL As Boolean

                ' Anything other than "<ohne>", including "SSL" and "TLS", connects with SSL. The
                ' port text is converted to a number by the call, so a non-numeric port lands in
                ' the Catch.
                If RtfSsl.Text.Trim = "<ohne>" Then
                    SSL = False
                Else
                    SSL = True
                End If
                'hostname, port, usessl
                pop3Client.Connect(RtfPop.Text.Trim, RtfPopPort.Text, SSL)
                pop3Client.Authenticate(RtfUsername.Text.Trim, RtfPasswort.Text.Trim)
                Anzahl = pop3Client.GetMessageCount
                pop3Client.Disconnect()
            End Using
            Prompt = "Die Verbindung zum Mailserver für den Mailabruf ist in Ordnung." & vbNewLine &
                "Aktuell sind " & Anzahl.ToString & " Nachrichten vorhanden. Betreibst Du" & vbNewLine &
                "dieses Konto auch als IMAP-Konto, so ist die Anzahl vorhandener Mails nicht" & vbNewLine &
                "richtig, weil die gelöschten Mails mitgezählt werden."
            mld.ShowDialog()
        Catch
            xf()
            MessageBox.Show(ErrorToString(), "Information")
        End Try
    End Sub

    Private Sub RefreshKontenListe()
        LsvKonten.Clear()
        ' Windows raises SelectedIndexChanged when Clear removes a selected item, Mono does not.
        LsvKonten_SelectedIndexChanged(LsvKonten, EventArgs.Empty)
        For Each Element In Kontodateien()
            ' Only files ending in ".konto" or ".imap" (case-insensitive) become list entries;
            ' other files returned by Kontodateien are ignored.
            If Element.ToLower.EndsWith(".konto") Or Element.ToLower.EndsWith(".imap") Then
                LsvKonten.Items.Add(My.Computer.FileSystem.GetFileInfo(Element).Name)
            End If
        Next
        LsvKonten.Focus()

    End Sub

    Private Sub RtfSsl_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RtfSsl.KeyPress
        ' Space (32) cycles "<ohne>" → "SSL" → "TLS" → "<ohne>", updating AccessibleName too. Any
        ' other text, such as a typed "ssl", is left unchanged.
        Select Case Asc(e.KeyChar)
            Case 32
                RtfSsl.Refresh()
                If RtfSsl.Text = "<ohne>" Then
                    RtfSsl.AccessibleName = "SSL"
                    RtfSsl.Text = "SSL"


                ElseIf RtfSsl.Text = "SSL" Then
                    RtfSsl.AccessibleName = "TLS"
                    RtfSsl.Text = "TLS"


                ElseIf RtfSsl.Text = "TLS" Then
                    RtfSsl.AccessibleName = "ohne"
                    RtfSsl.Text = "<ohne>"
                End If
                RtfSsl.Refresh()

        End Select

    End Sub

    Private Sub SmtpTest()

        Try
            Dim SmtpTestmail As New SmtpClient
            Dim Mail As New MailMessage

            SmtpTestmail.UseDefaultCredentials = False
            SmtpTestmail.Credentials = New System.Net.NetworkCredential(RtfUsername.Text.Trim, RtfPasswort.Text.Trim)
            ' The port text is converted implicitly to an integer, so an empty or non-numeric port
            ' throws and is reported by the Catch.
            SmtpTestmail.Port = RtfSmtpPort.Text.Trim

            ' Both "ssl" and "tls" (case-insensitive) enable encryption; "<ohne>" or anything else
            ' sends without it.
            If RtfSsl.Text.ToLower.Trim = "ssl" Or RtfSsl.Text.ToLower.Trim = "tls" Then
                SmtpTestmail.EnableSsl = True
            Else
                SmtpTestmail.EnableSsl = False
            End If
            SmtpTestmail.Host = RtfSmtp.Text.Trim

            Mail = New MailMessage
            Mail.From = New MailAddress(RtfEigeneMailadresse.Text.ToString) 'Sender
            ' The test mail is sent from and to the account's own address, so success shows up in
            ' that same mailbox.
            Mail.To.Add(RtfEigeneMailadresse.Text.ToString)     'Empfänger
            Mail.Subject = "Testmail für Deinen Mailversand"             'Betreff
            Mail.IsBodyHtml = False                                                 'Ansi-Text
            Mail.Body = "Testmailversand OKAY"
            ' 8000 milliseconds. A server that does not answer in time makes Send throw, and the
            ' full exception text is shown through mld.
            SmtpTestmail.Timeout = 8000                                            'Zeitlimit: 8 Sekunden

            SmtpTestmail.Send(Mail)
            Prompt = "Eine Testmail wurde erfolgreich über dieses Konto versendet."
            mld.ShowDialog()
        Catch ex As Exception
            Prompt = ex.ToString
            mld.ShowDialog()
        End Try

    End Sub

    Private Sub RtfEigeneMailadresse_Enter(sender As Object, e As EventArgs) Handles RtfEigeneMailadresse.Enter
        GoogleCheck(RtfEigeneMailadresse.Text)
        ' Each field's Enter handler sends a command string such as "Say(DeineMailadresse,0,0)"
        ' through JawsBefehl to announce the field. The address field also runs GoogleCheck on its
        ' current text first.
        jQuassel = "DeineMailadresse"
        JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub

    Private Sub RtfPasswort_Enter(sender As Object, e As EventArgs) Handles RtfPasswort.Enter
        jQuassel = "Passwort"
        JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub

    Private Sub RtfPop_Enter(sender As Object, e As EventArgs) Handles RtfPop.Enter
        jQuassel = "Pop3_ImapServernameFürMailempfang"
        JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub

    Private Sub RtfPopPort_Enter(sender As Object, e As EventArgs) Handles RtfPopPort.Enter
        jQuassel = "Pop3ImapPortnummerFürMailempfang"
        JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub

    Private Sub RtfSmtpPort_Enter(sender As Object, e As EventArgs) Handles RtfSmtpPort.Enter
        jQuassel = "PortnummerFürMailversand"
        JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub

    Private Sub RtfSmtp_Enter(sender As Object, e As EventArgs) Handles RtfSmtp.Enter
        jQuassel = "smtpServername"
        JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub

    Private Sub RtfUsername_Enter(sender As Object, e As EventArgs) Handles RtfUsername.Enter
        jQuassel = "Benutzername"
        JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub

    Private Sub RtfVorundZuname_Enter(sender As Object, e As EventArgs) Handles RtfVorundZuname.Enter
        jQuassel = "DeinVorUndZuname"
        JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub

    Private Sub RtfSsl_Enter(sender As Object, e As EventArgs) Handles RtfSsl.Enter
        ' Same pattern as the other Enter handlers: the label in jQuassel becomes the first
        ' argument of the Say command.
        jQuassel = "Verschlüsselung"
        JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub
End Class
