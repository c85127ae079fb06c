Imports System.Net.Mail
Imports S22.Imap

Partial Public Class mails
    Inherits System.Windows.Forms.Form

    ''' <summary>Logs in to the chosen IMAP account (ImapKonto); the caller disposes the client.</summary>
    Private Function ImapVerbinden() As ImapClient
        ' The client is built from mPop, mPopPort, mBenutzername and mPasswort, which serve as
        ' IMAP host, port and login; Val gives 0 for a port text that is not a number, and the
        ' last argument True asks S22.Imap for an SSL connection.
        LadeKonto(ImapKonto)
        Return New ImapClient(mPop, Val(mPopPort), mBenutzername, mPasswort, AuthMethod.Auto, True)
    End Function

    Private Sub ImapHoleMails()
        ImapListeFüllen(SearchCondition.All(), False)
    End Sub

    Private Sub ImapHoleMailsMitAnlagen()
        ImapListeFüllen(SearchCondition.All(), True)
    End Sub

    ''' <summary>
    ''' Fills LstImap and anzahlImap (same index) with the mails of ImapOrdnerEasy that match Bed,
    ''' oldest first, without marking them read: "Neu " for unread ones, the attachment count if asked.
    ''' </summary>
    Private Sub ImapListeFüllen(Bed As SearchCondition, MitAnlagen As Boolean)
        ' LstImap is cleared before the Try, so a failure part way leaves the list empty or only
        ' partly filled.
        LstImap.Items.Clear()
        Try
            Using client = ImapVerbinden()
                ' anzahlImap holds the UIDs of the matching mails; row i of LstImap always belongs
                ' to anzahlImap(i), and the open, mark and delete paths rely on that.
                anzahlImap = client.Search(Bed, ImapOrdnerEasy).ToList
                ' A second search just for the unread UIDs, used only to put the "Neu " prefix on
                ' rows.
                Dim neu = client.Search(SearchCondition.Unseen(), ImapOrdnerEasy).ToList
                Dim i = 0
                ' i counts along with the fetched messages, so each message is paired with the UID
                ' at the same position in anzahlImap; this assumes GetMessages returns them in the
                ' order of the UID list.
                For Each m In client.GetMessages(anzahlImap, False, ImapOrdnerEasy)
                    Dim z = If(m.From Is Nothing, "", m.From.ToString) & " - " & m.Subject & " - " & m.Headers("Date")
                    ' Example: if anzahlImap(3) is 42 and 42 is among the unread UIDs, the fourth
                    ' row starts with "Neu ".
                    If neu.Contains(anzahlImap(i)) Then z = "Neu " & z
                    If MitAnlagen And m.Attachments.Count > 0 Then z &= " - Anlagen " & m.Attachments.Count
                    LstImap.Items.Add(z) : i += 1
                Next
            End Using
            ' StatusB is the middle part of TxtStatus, which timerImapStatus rebuilds on every
            ' tick.
            StatusB = ImapOrdnerEasy & "  "
        Catch
            ' Any error from connecting, searching or fetching is shown as its text in the mld
            ' dialog.
            Prompt = ErrorToString() : mld.ShowDialog()
        End Try
    End Sub

    ''' <summary>F9 in the folder tree: the unread mails of the inbox.</summary>
    Private Sub ImapNeueMailsAbholen()
        ImapListeFüllen(SearchCondition.Unseen(), ImapAnlagenZeigenI <> 0)
        ' With no unread mail the tree stays visible and nothing is switched.
        If LstImap.Items.Count = 0 Then Prompt = KeineNeuenMailsDa : mld.ShowDialog() : Exit Sub
        tv.Visible = False : LstImap.Visible = True
        ' Setting index 0 raises SelectedIndexChanged, which writes "Mail 1 von n" into StatusC.
        LstImap.SelectedIndex = 0 : LstImap.Focus()
    End Sub

    ''' <summary>Enter in LstImap: fetches the mail (marks it read) and shows it like a local one.</summary>
    Private Sub ImapMailÖffnen()
        Dim i = LstImap.SelectedIndex
        ' lI is the UID of the chosen row, looked up by its index in anzahlImap.
        lI = anzahlImap(i)
        Dim m As MailMessage
        Try
            Using client = ImapVerbinden()
                m = client.GetMessage(lI, True, ImapOrdnerEasy)
            End Using
        Catch
            Prompt = ErrorToString() : mld.ShowDialog() : Exit Sub
        End Try
        ' The attachments are kept in AnlListe, so LstAnlagen shows only their names.
        AnlListe = m.Attachments.ToList
        HeaderKomplett = String.Join(vbCrLf, m.Headers.AllKeys.Select(Function(k) k & ": " & m.Headers(k)))
        ' A mail without From gives empty name and address, so Von becomes "<>" after KopfSetzen
        ' trims it; Message-ID is stripped of its angle brackets, and "" & turns a missing header
        ' into "".
        KopfSetzen(If(m.From Is Nothing, "", m.From.DisplayName), If(m.From Is Nothing, "", m.From.Address), m.Headers("Date"),
                   String.Join("; ", m.To.Select(Function(a) a.Address)), String.Join("; ", m.CC.Select(Function(a) a.Address)), m.Subject,
                   If(m.ReplyToList.Count > 0, m.ReplyToList(0).Address, ""), ("" & m.Headers("Message-ID")).Trim("<"c, ">"c), "" & m.Headers("References"))
        ' For an HTML body TagsRaus is called and its result is then read from Prompt.
        If m.IsBodyHtml Then TagsRaus(m.Body) : RtfBody.Text = Prompt Else RtfBody.Text = m.Body
        ' The mail was fetched as read, so its 4-character "Neu " prefix is dropped from the row.
        If LstImap.Items(i).ToString.StartsWith("Neu ") Then LstImap.Items(i) = LstImap.Items(i).ToString.Substring(4)
        LstAnlagen.Items.Clear()
        For Each Anl In AnlListe : LstAnlagen.Items.Add(Anl.Name) : Next
        LblAnlagen.Text = HAnlagen
        LstAnlagen.Visible = LstAnlagen.Items.Count > 0 : LblAnlagen.Visible = LstAnlagen.Visible
        ' KommeVonLstImap records that the mail view was opened from LstImap; ImapZurückZumBaum
        ' resets it.
        KommeVonLstImap = True
        LstImap.Visible = False
        RtfBody.ReadOnly = True : RtfBody.Visible = True : RtfBody.Focus()
    End Sub

    ''' <summary>Mails removed from LstImap (IDlKill) go to the trash; in the trash itself they are deleted for good.</summary>
    Private Sub ImapMailLöschen()
        ' Nothing was removed from the list, so no connection is made.
        If IDlKill.Count = 0 Then Exit Sub
        Try
            Using client = ImapVerbinden()
                ' With no trash folder set, or when the current folder is the trash, the mails are
                ' flagged deleted and expunged, which removes them for good; otherwise they are
                ' moved to the trash.
                If ImapPapierkorbOrdner = "" Or ImapOrdnerEasy = ImapPapierkorbOrdner Then
                    client.DeleteMessages(IDlKill, ImapOrdnerEasy) : client.Expunge(ImapOrdnerEasy)
                Else
                    client.MoveMessages(IDlKill, ImapPapierkorbOrdner, ImapOrdnerEasy)
                End If
            End Using
            ' IDlKill is cleared only after success, so after an error the same UIDs are tried
            ' again on the next call.
            IDlKill.Clear()
        Catch
            Prompt = ErrorToString() : mld.ShowDialog()
        End Try
    End Sub

    ''' <summary>Ctrl+V in the folder tree: copies the marked mails (IDl of QuellOrdnerImap) into the selected folder.</summary>
    Private Sub ImapMailEinfügen()
        If IDl.Count = 0 Or tv.SelectedNode Is Nothing Then xf() : Exit Sub
        Try
            Using client = ImapVerbinden()
                ' The selected tree node's Name is used as the target mailbox name; the mails keep
                ' their place in QuellOrdnerImap.
                client.CopyMessages(IDl, tv.SelectedNode.Name, QuellOrdnerImap)
            End Using
            ' IDl is emptied after a successful copy, so a second Ctrl+V copies nothing.
            IDl.Clear() : Xk()
        Catch
            Prompt = ErrorToString() : mld.ShowDialog()
        End Try
    End Sub

    Private Sub ImapErstelleOrdner()
        ' EingabeES carries the prompt text into WortEingabe, and the typed name is read back from
        ' it afterwards.
        EingabeES = "        Ordnername: "
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        ' An empty name or Cancel creates nothing.
        If EingabeES = "" Or WortEingabe.DialogResult = DialogResult.Cancel Then Exit Sub
        Try
            Using client = ImapVerbinden()
                client.CreateMailbox(EingabeES)
                ' SvrOrdner is refreshed from the server so it includes the new folder.
                SvrOrdner = client.ListMailboxes.ToArray
            End Using
        Catch
            Prompt = ErrorToString() : mld.ShowDialog()
        End Try
    End Sub

    Private Sub SvrLöschOrdner()
        If Not OnlineStatus Or tv.SelectedNode Is Nothing Then Exit Sub
        Dim n = tv.SelectedNode.Name
        ' The inbox, drafts, sent and trash folders are refused with a message listing
        ' ImapGesperrteOrdner.
        If {ImapPosteingangsOrdner, ImapEntwurfsOrdner, ImapGesendetOrdner, ImapPapierkorbOrdner}.Contains(n) Then
            Prompt = "Folgende Ordner können nicht gelöscht werden:" & vbCrLf & ImapGesperrteOrdner : mld.ShowDialog() : Exit Sub
        End If
        Prompt = "Ordner " & tv.SelectedNode.Text & " mit allen Mails löschen?"
        ' The result is reset first, so a Yes left over from an earlier use of JaNein cannot
        ' confirm this deletion.
        JaNein.DialogResult = DialogResult.None
        JaNein.ShowDialog()
        If JaNein.DialogResult <> DialogResult.Yes Then Exit Sub
        Try
            Using client = ImapVerbinden()
                client.DeleteMailbox(n)
                SvrOrdner = client.ListMailboxes.ToArray
            End Using
        Catch
            Prompt = ErrorToString() : mld.ShowDialog()
        End Try
    End Sub

    Private Sub ImapZurückZumBaum()
        ' Mails removed from the list are sent to the trash or deleted before the tree is shown
        ' again.
        ImapMailLöschen()
        KommeVonLstImap = False : StatusB = "" : StatusC = ""
        LstImap.Visible = False : tv.Visible = True : tv.Focus()
    End Sub

    Private Sub LstImap_KeyDown(sender As Object, e As KeyEventArgs) Handles LstImap.KeyDown
        Select Case e.KeyData
            Case Keys.Escape, Keys.Left : e.SuppressKeyPress = True : ImapZurückZumBaum()
            Case Keys.Apps, Keys.F10 Or Keys.Shift : e.SuppressKeyPress = True : CmImapLst.Show()
            ' Ctrl+A marks every mail of the list: the source folder is the tree's selected node
            ' and IDl gets a copy of all UIDs; this works before the check below, even with no row
            ' selected.
            Case Keys.Control Or Keys.A : QuellOrdnerImap = tv.SelectedNode.Name : IDl = anzahlImap.ToList : Xk()
        End Select
        ' The keys below need a selected row.
        If LstImap.SelectedIndex < 0 Then Exit Sub
        Select Case e.KeyData
            Case Keys.Enter : e.SuppressKeyPress = True : ImapMailÖffnen()
            Case Keys.Space : e.SuppressKeyPress = True : ImapMarkiereMail()
            Case Keys.Delete
                e.SuppressKeyPress = True : ImapMailOptischLöschen()
                ' Once the last row is gone the view goes back to the tree, which also carries out
                ' the pending deletions.
                If LstImap.Items.Count = 0 Then ImapZurückZumBaum()
        End Select
    End Sub

    Private Sub LstImap_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstImap.SelectedIndexChanged
        Dim i = LstImap.SelectedIndex
        If i < 0 Then Exit Sub
        ' Example: index 2 of 10 rows gives "Mail 3 von 10".
        StatusC = "Mail " & (i + 1) & " von " & LstImap.Items.Count
        ' A sound plays on reaching a marked mail, but only when DateiMarkierungI is 1.
        If IDl.Contains(anzahlImap(i)) And DateiMarkierungI = 1 Then Form1.Snd("DateiMarkierung.wav")
    End Sub

    ''' <summary>CmTv's items do what their keys do in the folder tree.</summary>
    Private Sub CmTv_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmTv.ItemClicked
        CmTv.Close()
        Dim k As Keys
        ' An item matching no case leaves k as Keys.None, which is still passed on to tv_KeyDown.
        Select Case e.ClickedItem.ToString
            Case "Programme / FAQs" : MyApps.ShowDialog() : Exit Sub
            Case Mailsabrufen : k = Keys.F9
            Case "Mail schreiben   Strg+M" : k = Keys.Control Or Keys.M
            Case "Ordner anlegen   Strg+N" : k = Keys.Control Or Keys.N
            Case "Ordner löschen   Entf." : k = Keys.Delete
            Case "Ordner umbenennen   F2" : k = Keys.F2
            Case ReinInOrdner : k = Keys.Right
            Case MMEinfügen : k = Keys.Control Or Keys.V
        End Select
        ' The chosen item is passed to the tree's key handler as a made-up key press, so menu and
        ' keys take the same path.
        tv_KeyDown(tv, New KeyEventArgs(k))
    End Sub

    Private Sub TimerOnline_Tick(sender As Object, e As EventArgs) Handles TimerOnline.Tick
        ' Network availability is polled on each tick; StatusA shows DBO when online and DBN when
        ' offline.
        OnlineStatus = My.Computer.Network.IsAvailable
        StatusA = If(OnlineStatus, DBO, DBN)
    End Sub

    Private Sub timerImapStatus_Tick(sender As Object, e As EventArgs) Handles timerImapStatus.Tick
        ' TxtStatus is rebuilt from its three parts on every tick, so changes to StatusA, StatusB
        ' or StatusC appear at the next tick.
        TxtStatus.Text = StatusA & StatusB & StatusC
    End Sub
End Class
