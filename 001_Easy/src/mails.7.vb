' Fills the mail list from the loaded Messages collection and can sort each mail file on disk into
' a folder named after its cleaned subject, then shows a topic list with per-folder counts. It
' also applies the numbered filter rules, which move or delete inbox files, and handles focus and
' keys in the To, BCC and subject fields. When an unread file is opened, it can send a read
' receipt. LSVShadow runs in parallel with Messages: the item at the same index holds that
' message's file name, and a trailing "u" marks it unread. Shared fields such as Rein, betreff,
' ZTo, Delname and Prompt pass values between these routines and their helpers.
Imports OpenPop.Mime
Imports S22.Imap
Imports OpenPop.Pop3
Imports System.ComponentModel


Partial Public Class mails
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds LsvMails with one row per message: sender, subject, a third column chosen by
    ''' MailAnsichtI, and the date. In topic mode it also moves each file into a subject folder and
    ''' then lists those folders in LsvThemen.
    ''' </summary>
    Private Sub RefreshMessageList()
        ' i counts messages from 1 so the final error message can name the failing mail; it is the
        ' 0-based index into LSVShadow.
        Dim i As Integer = 0

        Dim it As Integer = -1
        Try
            Dim Nachricht As Message
            LsvThemen.Visible = False
            LsvMails.Items.Clear()

            Dim verweigert As String = ""
            Dim mwSender As String = ""

            For Each Nachricht In Messages
                i += 1
                it += 1

                mwSender = Nachricht.Headers.From.ToString()
                If mwSender.LastIndexOf("<") > 3 Then
                    mwSender = mwSender.Remove(mwSender.LastIndexOf("<"))
                End If
                ' LSVShadow at the same index holds this message's file name; a name ending in "u"
                ' marks it unread.
                If LSVShadow.Items(it).Text.EndsWith("u") Then
                    mwSender = "Neu " & mwSender
                End If

                Dim LI As ListViewItem = New ListViewItem(mwSender)
                Dim July As String

                Try
                    ' betreff and ZTo, the raw file text or empty if the file is missing, must be
                    ' set before PrüfeBetreff runs. The last character of its result is then
                    ' dropped.
                    If Nachricht.Headers.Subject.ToString.Contains("??") Then
                        betreff = Nachricht.Headers.Subject.ToString

                        ZTo = ""
                        If IO.File.Exists(AktPfad & LSVShadow.Items(it).Text) Then
                            ZTo = IO.File.ReadAllText(AktPfad & LSVShadow.Items(it).Text)
                        End If

                        PrüfeBetreff()
                        betreff = betreff.Remove(betreff.Length - 1)
                        LI.SubItems.Add(betreff)
                    Else
                        LI.SubItems.Add(Nachricht.Headers.Subject.ToString)
                    End If
                Catch ex As Exception
                    ' An empty subitem keeps the later columns in their positions when the subject
                    ' cannot be read.
                    LI.SubItems.Add("")
                End Try

                Try
                    ' Topic mode moves the file into a folder named after the cleaned subject. It
                    ' is skipped when the refresh comes from the topic choice itself.
                    If ThemenWahl And Not KommeVonThemenWahl Then
                        Rein = If(Nachricht.Headers.Subject, "")
                        BetreffBereinigen()

                        If Rein = "" Then Rein = "Mails ohne Betreff"
                        ' Folder names are capped at 100 characters; a 130-character subject keeps
                        ' its first 100, trimmed.
                        If Rein.Length > 100 Then
                            Rein = Rein.Remove(100).Trim
                        End If
                        Err.Number = -1

                        If Not My.Computer.FileSystem.DirectoryExists(AktPfad & Rein) Then
                            Try
                                My.Computer.FileSystem.CreateDirectory(AktPfad & Rein)
                            Catch
                                ' A folder that cannot be created is collected for one report
                                ' after the loop, and the jump skips the move but still fills the
                                ' remaining columns of the row.
                                verweigert &= AktPfad & Rein & vbCrLf
                                GoTo WeiterGehts
                            End Try
                        End If
                        If Err.Number > 0 Then
                            verweigert &= AktPfad & Rein & vbCrLf
                            GoTo WeiterGehts
                        End If
                        SFile = LSVShadow.Items(it).Text
                        ' The move happens only when no file of that name is already in the
                        ' subject folder; otherwise the source file stays where it is.
                        If Not IO.File.Exists(AktPfad & Rein & "\" & SFile.ToString) Then
                            My.Computer.FileSystem.MoveFile(AktPfad & SFile.ToString, AktPfad & Rein & "\" & SFile.ToString)
                        End If
                    End If

                Catch ex As Exception
                    MsgBox("In Refreshmessage hinter Themenwahl")
                End Try
WeiterGehts:

                July = ""

                ' With MailAnsichtI = 0 the third column shows the first To address, else text
                ' such as "Anlagen 2", or empty when there are no attachments.
                If MailAnsichtI = 0 Then
                    LI.SubItems.Add(If(Nachricht.Headers.To.Count > 0, Nachricht.Headers.To(0).ToString, ""))
                Else
                    Dim anh As Integer = Nachricht.FindAllAttachments().Count

                    If anh > 0 Then July = "Anlagen " & anh.ToString
                    LI.SubItems.Add(July)
                End If

                ' The date is shown without leading zeros and with a two-digit year.
                LI.SubItems.Add(Nachricht.Headers.DateSent.ToString("d.M.yy"))
                LsvMails.Items.Add(LI)

            Next
            If ThemenWahl And Not KommeVonThemenWahl Then
                LsvThemen.Clear()
                Dim Ordner As String
                ' Each subfolder line shows its name, Chr(7) as separator, the count of all files,
                ' and the count of "*.emlu" files when above zero, e.g. "12 davon ungelesen 3".
                For Each Ordner In Unterordner(AktPfad)
                    Dim anzMails As Integer = My.Computer.FileSystem.GetDirectoryInfo(Ordner).EnumerateFiles().Count
                    Dim anzUngeles As Integer = 0
                    anzUngeles = My.Computer.FileSystem.GetDirectoryInfo(Ordner).GetFiles("*.emlu").Count
                    Dim anzUng As String = ""
                    If anzUngeles > 0 Then anzUng = " davon ungelesen " & anzUngeles.ToString
                    LsvThemen.Items.Add(Ordner.Substring(Ordner.LastIndexOf("\") + 1) & Chr(7) & anzMails.ToString & anzUng & Space(300))
                Next

                If verweigert <> "" Then
                    Prompt = "Folgende Ordner konnten nicht erstellt werden:" & vbCrLf &
                        verweigert
                    mld.ShowDialog()
                End If
                ' With no folders the topic list stays hidden and the method ends without moving
                ' focus.
                If LsvThemen.Items.Count = 0 Then
                    Exit Sub
                End If
                LsvThemen.Visible = True
                LsvThemen.Focus()
            Else

                If LsvMails.Items.Count = 0 Then
                    Exit Sub
                End If
                LsvThemen.Visible = False
                LsvMails.Visible = True
                LsvMails.Focus()

            End If

        Catch ex As Exception
            ' Any error not caught above shows the message number and then ends the whole
            ' application.
            MsgBox(ErrorToString & vbCrLf & "Mailnummer: " & i.ToString)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Runs every rule from 0 to RegelMax against each listed mail. RFeld picks the field,
    ''' RFilterWort is matched case-insensitively as a substring, and RAktion "0" moves the file to
    ''' ROrdner while "1" deletes it. Afterwards it plays a sound, may list the target folders,
    ''' flags a module restart and closes the form.
    ''' </summary>
    Private Sub Regelanwenden()
        Dim MailverschiebungsOrdner As String = ""
        Dim Beteiligter As String = ""
        Dim MailBetreff As String = ""
        Dim Empfänger As String
        Dim Zustellempfänger As String
        Dim Header As String
        Dim Header2 As String
        Dim GefilterterWert As String

        For LsvMailIndex = 0 To LsvMails.Items.Count - 1
            MailBetreff = ""
            Empfänger = ""
            Zustellempfänger = ""
            Beteiligter = ""
            Header2 = ""

            Try
                ' Stays empty when the message has no To address.
                Empfänger = Messages(LsvMailIndex).Headers.To(0).ToString.ToLower
            Catch
            End Try

            HolDateinamen()
            ' The file read uses Delname as left by HolDateinamen for the current row.
            Header = My.Computer.FileSystem.ReadAllText(PpMPostEingang & Delname)

            Zustellempfänger = ""
            Zustellempfänger = Header.ToString.ToLower.Substring(Header.ToLower.IndexOf("delivered-to:") + 14, 100) & vbCrLf
            Zustellempfänger = Zustellempfänger.ToString.Substring(0, Zustellempfänger.IndexOf(vbCrLf))
            ' The delivered-to value replaces the To address only when the raw text contains an
            ' envelope-to header.
            If Header.ToLower.Contains("envelope-to:") Then
                Empfänger = Zustellempfänger
            End If

            Try
                Beteiligter = Messages(LsvMailIndex).Headers.From.ToString
            Catch
            End Try

            Try
                MailBetreff = Messages(LsvMailIndex).Headers.Subject.ToString.ToLower
            Catch
                MailBetreff = KeinBetreffC
            End Try
            If MailBetreff = "" Then MailBetreff = KeinBetreffC

            Try
                Header2 = Header
            Catch
            End Try

            ' Field codes: "0" sender, "1" recipient, "2" lower-cased subject, "3" whole raw file
            ' text. Any other code leaves the value empty, which matches only an empty filter
            ' word.
            For i As Integer = 0 To RegelMax
                GefilterterWert = ""

                Dim TextZumVerschieben As String = RFeld(i).ToString
                Select Case TextZumVerschieben
                    Case "0"
                        GefilterterWert = Beteiligter
                    Case "1"
                        GefilterterWert = Empfänger
                    Case "2"
                        GefilterterWert = MailBetreff
                    Case "3"
                        GefilterterWert = Header2
                End Select

                If GefilterterWert.ToString.ToLower.Contains(RFilterWort(i).ToLower) Then
                    With My.Computer.FileSystem
                        If RAktion(i).ToString = "0" Then
                            ' Once a rule has moved or deleted the file, later matching rules find
                            ' no file and do nothing, so the first matching rule decides.
                            If IO.File.Exists(PpMPostEingang & Delname) Then

                                Rein = ""
                                ' Above view 1 the file goes into a cleaned-subject subfolder of
                                ' the rule folder; otherwise Rein stays empty and the file lands
                                ' in the rule folder itself.
                                If MailAnsichtI > 1 Then
                                    Rein = MailBetreff
                                    BetreffBereinigen()
                                    If Not .DirectoryExists(PpM & ROrdner(i).ToString & "\" & Rein) Then
                                        .CreateDirectory(PpM & ROrdner(i).ToString & "\" & Rein)
                                    End If
                                End If

                                ' The move overwrites a file of the same name at the target.
                                .MoveFile(PpMPostEingang & Delname, PpM & ROrdner(i).ToString & "\" & Rein & "\" & Delname, True)
                                If Not MailverschiebungsOrdner.ToString.Contains(ROrdner(i).ToString) Then
                                    MailverschiebungsOrdner &= ROrdner(i).ToString & vbCrLf
                                End If
                            End If
                        End If
                        If RAktion(i) = "1" Then
                            If IO.File.Exists(PpMPostEingang & Delname) Then
                                Kill(PpMPostEingang & Delname)
                            End If
                        End If
                    End With
                End If
            Next
        Next LsvMailIndex
        Form1.Snd("Ruheton.wav")
        ' The summary of target folders is shown only when GefüllteMailOrdnerI is 1 and at least
        ' one file was moved.
        If GefüllteMailOrdnerI = 1 And MailverschiebungsOrdner <> "" Then
            Prompt = "Deine Mails wurden auf folgende Ordner verteilt:" & vbCrLf & MailverschiebungsOrdner
            mld.ShowDialog()
        End If
        MailModulNeuStarten = True
        Close()

    End Sub

    ''' <summary>
    ''' Sets the text for the timed announcement. When the field holds addresses, quotes are removed
    ''' from them and the whole is wrapped in quotes after "An".
    ''' </summary>
    Private Sub RtfAn_Enter(sender As Object, e As EventArgs) Handles RtfAn.Enter
        jQuassel = "An"
        Form1.TimerSay.Enabled = True
        If RtfAn.Text <> "" Then
            jQuassel = """An " & RtfAn.Text.Replace("""", "") & """"
            Form1.TimerSay.Enabled = True
        End If
    End Sub

    Private Sub RtfAn_KeyDown(sender As Object, e As KeyEventArgs) Handles RtfAn.KeyDown
        Select Case e.KeyData
            Case Keys.Escape
                ZurückInMailListe()
            ' Space opens the address list Lsv only when it has entries. AktFeld 1 marks the To
            ' field as target, and Bisher keeps the text typed so far.
            Case Keys.Space
                KeineAdressenWahl = False
                If Lsv.Items.Count > 0 Then
                    AktFeld = 1
                    Bisher = RtfAn.Text.Trim
                    Lsv.Visible = True
                    Lsv.Focus()
                End If

            Case Keys.Control Or Keys.Shift Or Keys.M
                e.SuppressKeyPress = True
                HolFokuswort(RtfAn.Text, RtfAn.SelectionStart)
                memo.ShowDialog()
            ' The caret is saved in TbsOffset before Tbs runs. InsertBlock is then inserted at
            ' that position, and the caret is placed right after it using InsertBlockLänge.
            Case Keys.F2
                TbsOffset = RtfAn.SelectionStart
                Tbs()
                RtfAn.Text = RtfAn.Text.Insert(TbsOffset, InsertBlock)
                RtfAn.SelectionStart = TbsOffset + InsertBlockLänge
            Case Else
                Return
        End Select

    End Sub

    Private Sub RtfBcc_Enter(sender As Object, e As EventArgs) Handles RtfBcc.Enter
        jQuassel = "BCC"
        Form1.TimerSay.Enabled = True
        If RtfBcc.Text <> "" Then
            jQuassel = """Bcc " & RtfBcc.Text.Replace("""", "") & """"
            Form1.TimerSay.Enabled = True
        End If
    End Sub

    Private Sub RtfBcc_KeyDown(sender As Object, e As KeyEventArgs) Handles RtfBcc.KeyDown
        Select Case e.KeyData
            Case Keys.Escape
                ZurückInMailListe()
            Case Keys.Space
                KeineAdressenWahl = False
                If Lsv.Items.Count > 0 Then
                    ' AktFeld 3 marks the BCC field as target of the address list.
                    AktFeld = 3
                    Bisher = RtfBcc.Text.Trim
                    Lsv.Visible = True
                    Lsv.Focus()
                End If

            Case Keys.Control Or Keys.Shift Or Keys.M
                e.SuppressKeyPress = True
                HolFokuswort(RtfBcc.Text, RtfBcc.SelectionStart)
                memo.ShowDialog()
            Case Keys.F2
                TbsOffset = RtfBcc.SelectionStart
                Tbs()
                RtfBcc.Text = RtfBcc.Text.Insert(TbsOffset, InsertBlock)
                RtfBcc.SelectionStart = TbsOffset + InsertBlockLänge
            Case Else
                Return
        End Select

    End Sub

    Private Sub RtfBetreff_Enter(sender As Object, e As EventArgs) Handles RtfBetreff.Enter
        jQuassel = "Betreff"
        Form1.TimerSay.Enabled = True
    End Sub

    ''' <summary>
    ''' Unlike the address fields, Space is not handled here, so it types normally in the subject.
    ''' </summary>
    Private Sub RtfBetreff_KeyDown(sender As Object, e As KeyEventArgs) Handles RtfBetreff.KeyDown
        Select Case e.KeyData
            Case Keys.F2
                TbsOffset = RtfBetreff.SelectionStart
                Tbs()
                RtfBetreff.Text = RtfBetreff.Text.Insert(TbsOffset, InsertBlock)
                RtfBetreff.SelectionStart = TbsOffset + InsertBlockLänge
                Return
            Case Keys.Control Or Keys.Shift Or Keys.M
                e.SuppressKeyPress = True
                HolFokuswort(RtfBetreff.Text, RtfBetreff.SelectionStart)
                memo.ShowDialog()
                Return
            Case Keys.Escape
                ZurückInMailListe()
                Return

        End Select
    End Sub

    ''' <summary>
    ''' For an unread file, renames it if needed and may send a requested read receipt; in every
    ''' case it then hides the header view.
    ''' </summary>
    Private Sub LandeImBody()

        If LCase(Delname).ToLower.EndsWith("u") Then
            UmbenennenWennNötig()

            If lBestätAdresse <> "" Then
                ' Reset first so a Yes left over from an earlier dialog cannot trigger a receipt.
                ' When LBSendenI is not 0 no dialog is shown and nothing is sent.
                JaNein.DialogResult = DialogResult.None
                If LBSendenI = 0 Then
                    Prompt = "Angeforderte Lesebestätigung senden?"
                    JaNein.ShowDialog()
                End If
                If JaNein.DialogResult = DialogResult.Yes Then
                    LBImmerOhneAnlagen = True
                    With My.Computer.FileSystem
                        ' Accounts are loaded one by one until one whose own address appears in
                        ' GesendetAn. Exit For ensures at most one receipt is sent.
                        For Each Konto As String In Kontodateien("*.konto")
                            LadeKonto(Konto)
                            If GesendetAn.ToLower.Contains(mEigeneMailadresse.ToLower) Then
                                SendeLeseBestätigung = True
                                RtfAn.Text = lBestätAdresse
                                RtfBcc.Text = ""
                                RtfCc.Text = ""
                                RtfBetreff.Text = "Deine angeforderte Lesebestätigung ist da."
                                ' The receipt temporarily overwrites the compose fields. The body
                                ' is saved here and restored after SendeMail, while the address
                                ' and subject fields stay cleared.
                                Dim LBody As String = RtfBody.Text
                                RtfBody.Text = "Deine Mail wurde am " & Date.Now & " gelesen." & vbCrLf & vbCrLf &
                                "Kopfdaten Deiner Mail:" & vbCrLf & Kopfdaten
                                SendeMail()

                                LBImmerOhneAnlagen = False
                                lBestätAdresse = ""

                                SendeLeseBestätigung = False
                                RtfBody.Text = LBody

                                Exit For
                            End If
                        Next
                    End With
                End If
            End If

        End If

        If SprechblasenI = 1 Then LblHilfe.Text = hTextBody
        RtfHeader.Visible = False
        ZeigKopfdaten = False
        Xk()

    End Sub

    Private Sub RtfBody_Enter(sender As Object, e As EventArgs) Handles RtfBody.Enter
        ' A read-only body that starts with "???" and is shorter than 10 characters triggers a
        ' hint to open the mail in HTML view.
        If RtfBody.ReadOnly And RtfBody.Text.StartsWith("???") And RtfBody.Text.Length < 10 Then
            Prompt = "Diese Mail zeigt nur einige Fragezeichen. Vermutlich ist es eine HTML Mail." & vbCrLf
            Prompt &= "Nutze den Befehl Ktx gefolgt von H zur Anzeige im HTML-Format!"
            mld.ShowDialog()
        End If

    End Sub

End Class
