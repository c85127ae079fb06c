' Runs the mail window's folder views, both for local folders of message files and for IMAP server
' folders. ZeigOrdnerInhalt tidies a local folder, lists the folders beside it, and loads each
' message into Messages. It puts the file name in LSVShadow at the same index, and
' ZurückInMailListe later relies on that index to show the current mail again.
' SvrErstelleBaumansicht builds the tree tv from the server folder names in SvrOrdner and records
' which folders serve as inbox, drafts, sent and trash. tv_KeyDown maps the tree's shortcuts and
' rebuilds the tree after a folder is renamed, deleted or created.
Imports System.IO
Imports Ionic.Zip

Partial Public Class mails
    Inherits Form

    ''' <summary>
    ''' Inh is joined directly with file names, so it must end with a path separator. The method
    ''' first cleans the folder, then fills lsvOrdner, then loads every message.
    ''' </summary>
    Sub ZeigOrdnerInhalt(ByVal Inh As String)
        Dim MailZumSpam As Integer
        Dim DirInfo As New System.IO.DirectoryInfo(Inh)
        MailZumSpam = 0
        ' "*.eml*" matches both .eml and .emlu files.
        For Each File As FileInfo In DirInfo.GetFiles("*.eml*")
            ' Files under 100 bytes are deleted without being read. Files from 100 to 4999 bytes
            ' are searched for the return path. Larger files are left alone.
            If My.Computer.FileSystem.GetFileInfo(Inh & File.Name).Length < 100 Then
                My.Computer.FileSystem.DeleteFile(Inh & File.Name)
            ElseIf My.Computer.FileSystem.GetFileInfo(Inh & File.Name).Length < 5000 Then
                Dim Text As String = System.IO.File.ReadAllText(DirInfo.ToString & File.Name)
                If Text.Contains("Return-Path: <noreply-dmarc-support@google.com>") Then
                    ' A file of the same name is removed from the spam folder first, so the Move
                    ' can't fail on an existing target.
                    If System.IO.File.Exists(PpVSpamOrdner & File.Name & ".txt") Then Kill(PpVSpamOrdner & File.Name & ".txt")
                    System.IO.File.Move(DirInfo.ToString & File.Name, PpVSpamOrdner & File.Name & ".txt")
                    MailZumSpam += 1
                End If
            End If
        Next
        ' The dialog appears only when at least one mail was moved.
        If MailZumSpam > 0 Then
            Prompt = "Anzahl verschobener unlesbarer Mails:" & MailZumSpam.ToString & vbCrLf & "Du findest sie im Ordner:" & vbCrLf & PpVSpamOrdner & vbCrLf & "Das sind Mails mit externen Inhalten, die Deinem PC schaden könnten!" & vbCrLf & "Easys kann solche Mails nur als Textdatei öffnen, nicht als Mail!"
            MailZumSpam = 0
            mld.ShowDialog()
        End If
        lsvOrdner.Items.Clear()
        For Each Ordner As String In Unterordner(PpM)
            LeereUnterordnerLöschen(Ordner)
            ' A backslash is appended and both sides are lower-cased, because the comparison must
            ' match PpMPostEingang exactly. At the inbox folder, x takes LsvOrdIndex.
            If Ordner.ToLower & "\" = PpMPostEingang.ToLower Then x = LsvOrdIndex
            Dim myFiles As Integer = 0
            Dim MailText As String = ""
            Dim MailNeu As Integer = 0
            myFiles = System.Linq.Enumerable.Count(My.Computer.FileSystem.GetDirectoryInfo(Ordner).EnumerateFiles)
            MailNeu = System.Linq.Enumerable.Count(My.Computer.FileSystem.GetDirectoryInfo(Ordner).GetFiles("*.emlu"))
            MailText = myFiles.ToString
            If MailNeu > 0 Then MailText = MailText & " davon neu " & MailNeu.ToString
            ' ChrW(7) separates the folder name from the counts within one item text. Example: a
            ' folder with 12 files, 3 of them .emlu, gives "Posteingang" & ChrW(7) & "12 davon neu
            ' 3".
            lsvOrdner.Items.Add(Ordner.Substring(Ordner.LastIndexOf("\") + 1) & ChrW(7) & MailText)
        Next
' After a file's charset is rewritten below, control jumps back here and the whole load starts
' again from empty lists.
Endtry:
        LSVShadow.Clear()
        Messages.Clear()

        Dim p As Integer = 0
        ' With more than 50 files, p starts at 49, so xW runs at the 51st file and then after
        ' every further 100. With 50 or fewer files, p never reaches 100, so xW is not called.
        If System.Linq.Enumerable.Count(DirInfo.GetFiles("*.eml*")) > 50 Then
            p = 49
        End If
        ' In name order, as Windows lists them (the names are dates); Linux keeps the folder's order.
        For Each File As FileInfo In DirInfo.GetFiles("*.eml*").OrderBy(Function(d) d.Name)
            p += 1
            If p = 100 Then
                xW()
                p = 0
            End If
            Try
                ' A message is added to Messages and LSVShadow together, or to neither. This keeps
                ' both lists aligned index for index.
                Dim Nachricht As OpenPop.Mime.Message = OpenPop.Mime.Message.Load(File)
                Messages.Add(Nachricht)
                LSVShadow.Items.Add(File.Name)
            Catch
                Dim Text As String = My.Computer.FileSystem.ReadAllText(Inh & File.Name)
                ' The rewritten text no longer contains "ISO8859-15", so the restart can't loop on
                ' the same file. A file that fails for any other reason is simply left out of both
                ' lists.
                If Text.Contains("ISO8859-15") Then
                    Text = Text.Replace("ISO8859-15", "ISO8859-1")
                    My.Computer.FileSystem.WriteAllText(Inh & File.Name, Text.ToString, False)
                    GoTo Endtry
                End If
            End Try
        Next
        RefreshMessageList()
    End Sub
    ''' <summary>
    ''' Builds in EingabeES a text listing every entry in the archive Delname with its modification
    ''' time, headed by the entry count.
    ''' </summary>
    Sub ZipZeigeMails()
        EingabeES = ""

        Using zip As ZipFile = ZipFile.Read(Delname)
            For Each E As ZipEntry In zip
                EingabeES = EingabeES & E.FileName & "  " & E.LastModified.ToString & vbCrLf
            Next
            EingabeES = "Anzahl Dateien im Archiv: " & zip.Count.ToString & vbCrLf & EingabeES
            ' The replacement runs over the whole text, so a slash inside a date string also
            ' becomes a backslash.
            EingabeES = EingabeES.Replace("/", "\")
        End Using
    End Sub
    ''' <summary>
    ''' Leaves the read or compose view and returns to the list the user came from. A mail being
    ''' written is first saved as a draft, discarded, or kept open.
    ''' </summary>
    Sub ZurückInMailListe()
        ' The dialog result is cleared first, so a result left over from an earlier dialog can't
        ' be read as this answer.
        sna.DialogResult = DialogResult.None
        StatusB = ""
        If RtfBody.ReadOnly = False Then 'Neue Mail
            ' When direct saving is set, the question is skipped and the draft is saved at once.
            If DirektAlsEntwurfSpeichern = True Then GoTo 108
            Prompt = "MailEntwurf"
            sna.ShowDialog()
            Prompt = ""
            If sna.DialogResult = DialogResult.Cancel Then
                sna.DialogResult = DialogResult.None
                Exit Sub
            ElseIf sna.DialogResult = DialogResult.No Then
                RtfBody.Visible = False
                ' "No" discards the draft: the body is hidden and the jump goes straight to the
                ' reset of the view.
                GoTo 111
            ElseIf sna.DialogResult = DialogResult.OK Then
108:            AlsEntwurfSpeichern()
                ' Xk runs only on the direct-save path. The Exit Sub below returns before the
                ' reset that follows.
                If DirektAlsEntwurfSpeichern = True Then Xk()
                DirektAlsEntwurfSpeichern = False
                RtfBody.Text = ""
                RtfBody.Visible = False
                Exit Sub
            End If
        End If
111:
        ' Resets the editor state and hides every list and editor control before the right one is
        ' shown again.
        DirektAlsEntwurfSpeichern = False
        RtfBody.ReadOnly = True
        AbInMailListe = False
        ChkLesBestätigung.Visible = False
        LblProgress.Visible = False
        LstAnlagen.Items.Clear()
        LstAnlagen.Visible = False
        LblAnlagen.Text = ""
        LblAnlagen.Visible = False
        lsvOrdner.Visible = False
        LstWichtig.Visible = False
        LsvMails.Visible = False
        RtfHeader.Visible = False
        WebBrowser1.Visible = False
        LstKonten.Visible = False
        TxtAn.Visible = False
        TxtBcc.Visible = False
        TxtCc.Visible = False
        TxtBetreff.Visible = False
        Refresh()
        RtfAn.Text = ""
        RtfAn.Visible = False
        RtfBetreff.Text = ""
        RtfBetreff.Visible = False
        RtfBcc.Text = ""
        RtfBcc.Visible = False
        RtfCc.Text = ""
        RtfCc.Visible = False
        ' When a new mail was being written, control returns to the folder view instead of a mail
        ' list.
        If AktionNeueMailSchreiben = True Then
            AktionNeueMailSchreiben = False
            RtfBody.Visible = False
            RtfBody.Text = ""
            OrdnerAnsicht()
            lsvOrdner.Focus()
            Form1.TimerWartenBeep.Enabled = False
            Exit Sub
        End If
        ' For IMAP, focus returns to whichever control the compose started from. tv_KeyDown sets
        ' KommeVonTv for Ctrl+M in the tree.
        If ImapAktiv = True Then
            CmAnlagen.Items.Clear()
            CmAnlagen.Items.Add(AnlAlleSpeichern)
            If KommeVonTv = True Then
                KommeVonTv = False
                tv.Visible = True
                tv.Focus()
            End If
            If KommeVonLstImap = True Then
                KommeVonLstImap = False
                LstImap.Visible = True
                LstImap.Focus()
            End If
        Else
            LsvMails.Visible = True
            LsvMails.Focus()
            SupressSound = True
            ' LsvMailIndex indexes Messages directly, which depends on the aligned lists built in
            ' ZeigOrdnerInhalt.
            DisplayMessage(Messages.Item(LsvMailIndex))
        End If
        Form1.TimerWartenBeep.Enabled = False
    End Sub
    ''' <summary>
    ''' Replaces the escape sequences in the shared string B with the characters written beside
    ''' them; the replacements run in the order shown.
    ''' </summary>
    Sub ZweiGleichheitszeichen()
        ' "=0A" is replaced first, so a "=E2=80=BA=0A" sequence becomes the "=E2=80=BA" & vbCrLf
        ' form that the replacement near the end expects.
        B = B.Replace("=0A", vbCrLf)
        B = B.Replace("=C2=A0", "")
        B = B.Replace("=C2=A9", "C")
        B = B.Replace("=C2=BB", "")

        B = B.Replace("=C3=84", "Ä")
        B = B.Replace("=C3=96", "Ö")
        B = B.Replace("=C3=9C", "Ü")
        B = B.Replace("=C3=9F", "ß")

        B = B.Replace("=C3=A4", "ä")
        B = B.Replace("=C3=A9", "é")
        B = B.Replace("=C3=AD", "í")
        B = B.Replace("=C3=B6", "ö")
        B = B.Replace("=C3=BC", "ü")
        B = B.Replace("=C4=85", "ä")
        B = B.Replace("=C5=82", "l")
        B = B.Replace("=E2=80=BA" & vbCrLf, "->")
        B = B.Replace("=E2=82=AC", "Euro")
    End Sub
    Function Decode(ByVal Text As String) As String
        ' Text whose UTF-8 bytes were read as Windows-1252 characters is turned back into those
        ' bytes, which are then read as UTF-8. Example: "Ã¤" comes back as "ä".
        Dim UniEn As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim WanEn As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
        Dim Bytes() As Byte = WanEn.GetBytes(Text)
        Return UniEn.GetString(Bytes)
    End Function
    ''' <summary>
    ''' One-shot timer: it disables itself, clears AktuellerMailOrdner and sends Right. If the tree
    ''' has focus, Right opens the selected folder's mails through tv_KeyDown.
    ''' </summary>
    Private Sub TimernachEDK_Tick(sender As Object, e As EventArgs) Handles TimernachEDK.Tick
        TimernachEDK.Enabled = False
        AktuellerMailOrdner = ""
        SendKeys.Send("{RIGHT}")
    End Sub
    ''' <summary>
    ''' One-shot timer that sends a single Enter to the focused control.
    ''' </summary>
    Private Sub TimerInDieMail_Tick(sender As Object, e As EventArgs) Handles TimerInDieMail.Tick
        TimerInDieMail.Enabled = False
        SendKeys.Send("{ENTER}")
    End Sub
    ''' <summary>
    ''' Disabling the timer before the modal dialog keeps it from firing again while the message is
    ''' shown, and then the application ends.
    ''' </summary>
    Private Sub TimerBreak_Tick(sender As Object, e As EventArgs) Handles TimerBreak.Tick
        TimerBreak.Enabled = False
        Prompt = "Innerhalb von 5 Sekunden konnte die Mail nicht geöffnet werden!"
        mld.ShowDialog()
        Application.Exit()
    End Sub
    ''' <summary>
    ''' Does nothing when offline. Rebuilding always starts from an empty tree and empty
    ''' special-folder names, so folders removed from the server disappear.
    ''' </summary>
    Sub SvrErstelleBaumansicht()
        If OnlineStatus = False Then Exit Sub
        ShiftEntf = False
        Dim im1 As Integer = -1
        Dim im2 As Integer = -1
        Dim im3 As Integer = -1
        Dim im4 As Integer = -1
        ' Gesperrt counts the names that match one of the special-folder cases. Below 4, a warning
        ' is shown.
        Gesperrt = 0
        ImapEntwurfsOrdner = ""
        ImapGesendetOrdner = ""
        ImapPapierkorbOrdner = ""
        ImapPosteingangsOrdner = ""
        Dim x As Integer = 0
        Dim strPrefix As String = ""
        tv.Update()
        tv.Nodes.Clear()
        For z As Integer = 0 To SvrOrdner.Length - 1
            SvrView(z) = SvrOrdner(z).ToString
            ' In Visual Basic, "\\" is a two-character string, so each doubled backslash in a
            ' server name becomes one dot.
            SvrView(z) = SvrView(z).Replace("\\", ".")
            ' Substring(6) removes exactly the "INBOX." prefix. The folder then counts one level
            ' higher, beside INBOX rather than below it.
            If SvrOrdner(z).ToString.StartsWith("INBOX.") Then SvrView(z) = SvrView(z).ToString.Substring(6)
            Select Case SvrView(z).ToString.ToUpper
                Case "DRAFTS", "ENTWUERFE", "ENTWÜRFE", "ENTWURF"
                    ImapEntwurfsOrdner = SvrOrdner(z).ToString
                    Gesperrt += 1
                Case "INBOX", "POSTEINGANG"
                    ImapPosteingangsOrdner = SvrOrdner(z).ToString
                    Gesperrt += 1
                Case "SENT", "SENT MESSAGES", "GESENDETEMAILS", "GESENDETE OBJEKTE"
                    ImapGesendetOrdner = SvrOrdner(z).ToString
                    Gesperrt += 1
                Case "TRASH", "GELÖSCHTEMAILS", "PAPIERKORB", "DELETED MESSAGES"
                    ImapPapierkorbOrdner = SvrOrdner(z).ToString
                    Gesperrt += 1
            End Select
            ' AnzahlTreffer plus one is used as the tree level of the display name. im1 to im4
            ' hold the index of the last node added at each level, and adding a node at one level
            ' resets the counter of the level below.
            AnzahlTrefferinEinemString(SvrView(z).ToString, ".")
            AnzahlTreffer += 1
            ' A folder whose parent level has no node yet leaves the counter at -1. The indexing
            ' then throws, and the empty Catch drops that folder. Names deeper than five levels
            ' match no case and are not shown.
            Try
                ' Example: after "Arbeit" at level 1 (im1 = 0), "Arbeit.Projekt" is level 2,
                ' labelled "Projekt", and is added under tv.Nodes(0) with im2 = 0.
                Select Case AnzahlTreffer
                    Case 1
                        im1 = im1 + 1
                        im2 = -1
                        ' Each node's key is the full server name, which lets the inbox node be
                        ' found by key at the end.
                        tv.Nodes.Add(SvrOrdner(z).ToString, SvrView(z).ToString)
                    Case 2
                        im2 = im2 + 1
                        im3 = -1
                        x = SvrView(z).ToString.LastIndexOf(".") + 1
                        tv.Nodes(im1).Nodes.Add(SvrOrdner(z).ToString, SvrView(z).ToString.Substring(x))
                    Case 3
                        im3 = im3 + 1
                        im4 = -1
                        x = SvrView(z).ToString.LastIndexOf(".") + 1
                        tv.Nodes(im1).Nodes(im2).Nodes.Add(SvrOrdner(z).ToString, SvrView(z).ToString.Substring(x))
                    Case 4
                        im4 = im4 + 1
                        x = SvrView(z).ToString.LastIndexOf(".") + 1
                        tv.Nodes(im1).Nodes(im2).Nodes(im3).Nodes.Add(SvrOrdner(z).ToString, SvrView(z).ToString.Substring(x))
                    Case 5
                        tv.Nodes(im1).Nodes(im2).Nodes(im3).Nodes(im4).Nodes.Add(SvrOrdner(z).ToString, SvrView(z).ToString.Substring(SvrView(z).ToString.LastIndexOf(".") + 1))
                End Select
            Catch
            End Try
        Next
        If Gesperrt < 4 Then
            Prompt = "Folgende Ordner muss Dein Imap-Konto enthalten:" & vbCrLf & "Ordner für den Posteingang (Inbox)" & vbCrLf & "Ordner für Deine Entwürfe (DRAFTS)" & vbCrLf & "Ordner für die gelöschten Mails (Papierkorb, Trash, Deleted Messages)" & vbCrLf & "Ordner für deine gesendeten Mails (GesendeteMails, Sent, Gesendete Objekte" & vbCrLf & "Anderenfalls ist ein sicherer Mailverkehr nicht garantiert!" & vbCrLf & "Bitte erstelle die nötigenOrdner!"
            mld.ShowDialog()
        End If
        tv.EndUpdate()
        lsvOrdner.Visible = False
        tv.Visible = True
        tv.Focus()
        ' Selects the inbox, as typing its server name into the focused tree does on Windows (the
        ' name is empty if no inbox was recognised). Mono's SendKeys types into the active window,
        ' and right after a dialog (folder name, delete question) there is none yet.
        If ImapPosteingangsOrdner <> "" Then tv.SelectedNode = tv.Nodes(ImapPosteingangsOrdner)
    End Sub
    Private Sub tv_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tv.AfterSelect
        ' Plays the marking sound when the newly selected folder is in Dateiliste and
        ' DateiMarkierungI is 1.
        If Dateiliste.Contains(tv.SelectedNode.Name) Then
            If DateiMarkierungI = 1 Then Form1.Snd("DateiMarkierung.wav")
        End If
    End Sub
    Private Sub tv_KeyDown(sender As Object, e As KeyEventArgs) Handles tv.KeyDown
        Dim Name As String
        ' KeyData includes modifiers, so Asc("M") + Keys.Control matches only Ctrl+M.
        Select Case e.KeyData
            Case Asc("M") + Keys.Control
                e.SuppressKeyPress = True
                KommeVonTv = True
                KommeVonLstImap = False
                tv.Visible = False
                NeueMailSchreiben()
            Case Keys.F2
                e.SuppressKeyPress = True
                ' Rebuilding right after renaming, deleting or creating a folder keeps the tree in
                ' line with the server.
                SvrOrdnerUmbenennen() : SvrErstelleBaumansicht()
                Exit Sub
            Case Keys.Apps, Keys.F10 + Keys.Shift 'Menüspruch
                e.SuppressKeyPress = True
                CmTv.Show()
            Case Keys.F9
                e.SuppressKeyPress = True
                If OnlineStatus = False Then Exit Sub

                ' F9 clears the IMAP list and fetches new mail for INBOX, but only when online.
                LstImap.Items.Clear()
                ImapOrdnerEasy = "INBOX"
                ImapNeueMailsAbholen()
                Exit Sub
            Case Asc("V") + Keys.Control
                e.SuppressKeyPress = True
                ImapMailEinfügen()
                Exit Sub

            Case Keys.Delete
                e.SuppressKeyPress = True
                SvrLöschOrdner()
                SvrErstelleBaumansicht()
                Exit Sub
            Case Asc("N") + Keys.Control
                e.SuppressKeyPress = True
                ImapErstelleOrdner()
                tv.Visible = False
                SvrErstelleBaumansicht()
                Exit Sub
            Case Keys.Right
                e.SuppressKeyPress = True
                ZeigeImapMails()
                Exit Sub
            Case Keys.Space
                e.SuppressKeyPress = True
                ' Space toggles marking on the folder's server name. Adding one puts the whole
                ' list on the clipboard as a file drop list; removing one hands the list to
                ' DateilisteAblegen.
                Name = tv.SelectedNode.Name
                If Dateiliste.Contains(Name) = False Then
                    Dateiliste.Add(Name)
                    My.Computer.Clipboard.SetFileDropList(Dateiliste)
                    If DateiMarkierungI = 1 Then Form1.Snd("DateiMarkierung.wav")
                Else
                    Dateiliste.Remove(Name)
                    DateilisteAblegen()
                End If
                Exit Sub
            ' Up and Down leave SuppressKeyPress unset, so the tree still moves its selection as
            ' usual.
            Case Keys.Up
                Exit Sub
            Case Keys.Down
                Exit Sub
            Case Keys.Escape 'In Konten wechseln
                e.SuppressKeyPress = True
                ZeigeImapKontenListe()
                Exit Sub
        End Select
    End Sub
End Class
