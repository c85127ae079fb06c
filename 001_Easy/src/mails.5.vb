' Handles the keyboard and focus events of the mail form's lists: the folder list, the mail list,
' the thread list (LsvThemen), the attachment list, the account list and the address-suggestion
' list. Each folder row holds the folder name and its file count joined by Chr(7), and the current
' row sets AktPfad. Enter, Tab or Right on a folder fills LsvMails or LsvThemen through
' ZeigOrdnerInhalt. LsvMailIndex indexes Messages, LsvMails and LSVShadow together, so deleting a
' mail removes the same index from all three. Dateiliste collects marked paths and is copied to
' the clipboard as a file-drop list; with ImapAktiv, the account list logs on with S22.Imap and
' builds a server folder tree instead.
Imports S22.Imap

Partial Public Class mails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has two modes. With AlleLöschen set, it asks once and then wipes the whole current folder.
    ''' Otherwise it deletes or moves only the mail at LsvMailIndex.
    ''' </summary>
    Private Sub LöschinLsvMail()
        ' The flag is cleared at once, so the bulk mode lasts for this one call even if the user
        ' answers No.
        If AlleLöschen Then
            AlleLöschen = False
            Prompt = "Sollen alle markierten Elemente endgültig gelöscht werden?"
            ' The shared dialog's result is reset before it is shown, so a Yes left over from an
            ' earlier use cannot count as consent.
            JaNein.DialogResult = DialogResult.None
            JaNein.ShowDialog()
            If JaNein.DialogResult = DialogResult.Yes Then
                ' Every file GetFiles returns for AktPfad is deleted, whether it is marked in the
                ' list or not.
                For Each Item As String In My.Computer.FileSystem.GetFiles(AktPfad)
                    My.Computer.FileSystem.DeleteFile(Item)
                Next
                LstAnlagen.Visible = False
                LblAnlagen.Visible = False
                Clipboard.Clear()
                Dateiliste.Clear()
                If ThemenWahl Then
                    ' In thread view AktPfad ends in "\", so cutting at the last backslash gives
                    ' the thread folder itself, e.g. "…\Thema\" becomes "…\Thema", which is then
                    ' deleted with its contents.
                    AktPfad = AktPfad.Remove(AktPfad.LastIndexOf("\"))
                    My.Computer.FileSystem.DeleteDirectory(AktPfad, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    AktPfad = AktpfadDerThemen
                    LsvThemen.Items(LsvThemenIndex).Remove()
                    ' If the removed thread was the last row, the index now equals the count and
                    ' steps back one: with 3 threads and index 2, the count drops to 2 and the
                    ' index becomes 1.
                    If LsvThemenIndex = LsvThemen.Items.Count Then LsvThemenIndex -= 1
                End If
                AuchNachAlleslöschen()
            End If
            Exit Sub
        End If
        LstAnlagen.Visible = False
        LblAnlagen.Visible = False
        LblProgress.Visible = False

        Try
            If LsvMails.Items.Count = 0 Then
                AuchNachAlleslöschen()
            Else
            End If
            ' -1 means no mail is selected, so there is nothing to delete.
            If LsvMailIndex = -1 Then Exit Sub
            If LsvMailIndex >= LsvMails.Items.Count Then LsvMailIndex = LsvMails.Items.Count - 1
            LsvMails.Focus()
            ' Delname is read right after this call, as in the other handlers that call
            ' HolDateinamen before using Delname.
            HolDateinamen()

            ' Mails already in the deleted-items folder, or deleted with Shift+Del, are removed
            ' for good. Any other mail is moved there, and the True overwrites a file of the same
            ' name.
            If AktPfad.ToLower = PpmGelöscht.ToLower Or ShiftEntf Then
                ShiftEntf = False
                My.Computer.FileSystem.DeleteFile(AktPfad & Delname)
            Else
                My.Computer.FileSystem.MoveFile(AktPfad & Delname, PpmGelöscht & Delname, True)
            End If
            ' Messages, LsvMails and LSVShadow must stay index-aligned, so the same index is
            ' removed from each.
            Messages.Remove(Messages(LsvMailIndex))
            LsvMails.Update()
            LsvMails.Items(LsvMailIndex).Remove()
            Lsv.EndUpdate()
            LSVShadow.Items(LsvMailIndex).Remove()
            LSVShadow.Refresh()
            ' When the last mail of a thread is gone, the thread folder is deleted the same way as
            ' in the bulk branch.
            If LsvMails.Items.Count = 0 Then
                If ThemenWahl Then
                    AktPfad = AktPfad.Remove(AktPfad.LastIndexOf("\"))
                    My.Computer.FileSystem.DeleteDirectory(AktPfad, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    AktPfad = AktpfadDerThemen
                    LsvThemen.Items(LsvThemenIndex).Remove()
                    If LsvThemenIndex = LsvThemen.Items.Count Then LsvThemenIndex -= 1
                End If
                AuchNachAlleslöschen()
                Exit Sub
            Else
            End If
            ' The folder list is rebuilt so the counts reflect the file that was just moved or
            ' deleted.
            lsvOrdner.Update()
            lsvOrdner.Clear()
            For Each Ordner In Unterordner(PpM)
                ' A "\" is appended because PpMPostEingang ends in a backslash. x receives the row
                ' index of the inbox.
                If Ordner.ToLower & "\" = PpMPostEingang.ToLower Then x = lsvOrdner.Items.Count
                Dim MaxIn = My.Computer.FileSystem.GetDirectoryInfo(Ordner).EnumerateFiles.Count
                ' Row text is name, Chr(7) and count, e.g. "Gesendet" & Chr(7) & "5". Other
                ' handlers split at Chr(7) to get the name back.
                lsvOrdner.Items.Add(Ordner.Substring(Ordner.LastIndexOf("\") + 1) & Chr(7) & MaxIn.ToString)
            Next
            lsvOrdner.EndUpdate()
            ' After the removal the next mail has moved up to the same index. If the last mail was
            ' deleted, the clamp selects the new last one instead.
            If LsvMailIndex >= LsvMails.Items.Count Then LsvMailIndex = LsvMails.Items.Count - 1
            Xk() : LsvMails.Refresh() : LsvMails.Items(LsvMailIndex).Selected = True : LsvMails.Focus()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Routes keys in the attachment list. KeyData carries the modifiers, so "Or" builds one key
    ''' combination and a comma separates alternatives.
    ''' </summary>
    Private Sub LstAnlagen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LstAnlagen.KeyDown
        AnlagenAnsichtIstAktiv = False
        ' An index is forced before it is read, so the keys below always act on a valid row when
        ' the list has items.
        If LstAnlagen.SelectedIndex = -1 Then LstAnlagen.SelectedIndex = 0
        If LstAnlagen.Items.Count = 1 Then LstAnlagen.SelectedIndex = 0
        Dim Index As Integer = LstAnlagen.SelectedIndex
        Select Case e.KeyData
            Case Keys.Apps, Keys.F10 Or Keys.Shift
                e.SuppressKeyPress = True : CmAnlagen.Show()
            Case Keys.Enter Or Keys.Control Or Keys.Shift
                ' In IMAP mode the attachments are not on disk, so opening them with Windows is
                ' skipped.
                If ImapAktiv Then xf() : Exit Sub
                BitteanWindows = True : ÖffneDieAnlage()
            Case Keys.Control Or Keys.S : AlleAnlagenSpeichern()
            Case Keys.Delete
                e.SuppressKeyPress = True : LöscheDieAnlage()
            Case Keys.Enter
                e.SuppressKeyPress = True
                If ImapAktiv Then
                    Prompt = "Die Anlagen müssen zuerst vom Server heruntergeladen werden." & vbNewLine & "Anschließend kannst Du sie im Ordner ""AnlagenAusMails"" öffnen!" : mld.ShowDialog() : Exit Sub
                Else
                    ÖffneDieAnlage()
                End If
            Case Keys.Escape : Form1.mp3Stop(TxtName) : ZurückInMailListe()
        End Select
    End Sub
    ''' <summary>
    ''' Enter opens the chosen account, either by POP retrieval or by an IMAP logon. Escape leaves
    ''' the list. Space toggles an account's deactivation suffix while WähleMailkontoI is set.
    ''' </summary>
    Private Sub LstKonten_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles LstKonten.KeyDown
        Select Case e.KeyData
            Case Keys.Enter
                If WähleMailkontoI = False Then
                    EinzelKonto = PpMKonten & LstKonten.SelectedItem.ToString
                    If ImapAktiv = False Then
                        Abruf()
                    Else  'ImapInbox ausfindig machen
                        ' The account file path is built from PpMKonten plus the listed file name;
                        ' LadeKonto fills mPop, mPopPort and the credentials from it.
                        ImapKonto = PpMKonten & LstKonten.SelectedItem
                        'die Logindaten aus der anzusteuernden Datei laden
                        LadeKonto(ImapKonto)
                        LstKonten.Visible = False
                        Try
                            ' Val turns the stored port text into a number. The final True selects
                            ' SSL in S22's constructor. The client is disposed at End Using, so
                            ' this connection only serves to read the mailbox list.
                            Using ImapClient As New ImapClient(mPop, Val(mPopPort), mBenutzername, mPasswort, AuthMethod.Auto, True)
                                Dim MsgId As UInteger = 0
                                Prompt = ""

                                ' The server's mailbox names are kept in SvrOrdner for
                                ' SvrErstelleBaumansicht below.
                                SvrOrdner = ImapClient.ListMailboxes.ToArray

                                ImapOrdnerEasy = "INBOX"
                                StatusA = DBO
                                StatusB = ""
                                timerImapStatus.Enabled = True
                                Form1.Snd("hoch.wav")
                                OnlineStatus = True
                                TimerOnline.Enabled = True
                            End Using

                            ' The context menu is filled only once; later logons reuse the
                            ' existing entries.
                            If CmTv.Items.Count = 0 Then
                                CmTv.Items.Add("Programme / FAQs")
                                CmTv.Items.Add(Mailsabrufen)
                                CmTv.Items.Add("Mail schreiben   Strg+M")
                                CmTv.Items.Add("Ordner anlegen   Strg+N")
                                CmTv.Items.Add("Ordner löschen   Entf.")
                                CmTv.Items.Add("Ordner umbenennen   F2")
                                CmTv.Items.Add(ReinInOrdner)
                                CmTv.Items.Add(MMEinfügen)
                            End If
                        Catch
                            ' Any failure while connecting, logging on or listing mailboxes ends
                            ' in this message and closes the form.
                            StatusA = DBN : Prompt = "Der Server ist unbekannt oder keine Internetverbindung da!"
                            mld.ShowDialog()
                            Close() : Exit Sub
                        End Try
                        SvrErstelleBaumansicht()
                    End If
                Else
                End If
            Case Keys.Escape
                ' In a single-line If, both statements after Then depend on the condition. The
                ' lines after it still run after Close.
                If ImapAktiv Then RtfBody.ReadOnly = True : Close()
                WähleMailkontoI = False
                LstKonten.Visible = False
                If NurEinKonto = False Then
                    ZurückInMailListe()
                Else
                    lsvOrdner.Visible = True : lsvOrdner.Focus()
                End If
            Case Keys.Space
                If WähleMailkontoI Then
                    EinzelKonto = PpMKonten & LstKonten.SelectedItem.ToString
                    EinzelKonto = PpMKonten & LstKonten.SelectedItem.ToString
                    ' A name ending in DeakC is renamed to the listed name with its trailing
                    ' characters cut off; any other name gets DeakC appended.
                    If EinzelKonto.EndsWith(DeakC) Then
                        My.Computer.FileSystem.RenameFile(EinzelKonto, LstKonten.SelectedItem.ToString.Substring(0, LstKonten.SelectedItem.ToString.Length - 12))
                    Else
                        My.Computer.FileSystem.RenameFile(EinzelKonto, LstKonten.SelectedItem.ToString & DeakC)
                    End If
                    ' The list is reread because the file names changed, and the selection is
                    ' restored to the same position.
                    Dim k = LstKonten.SelectedIndex
                    LstKonten.Items.Clear()
                    For Each FND As String In Kontodateien()
                        LstKonten.Items.Add(My.Computer.FileSystem.GetFileInfo(FND).Name)
                    Next
                    LstKonten.SelectedIndex = k
                    Xk()
                End If
        End Select
    End Sub
    Private Sub lsvOrdner_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvOrdner.Enter
        SupressSound = False
        ' A pending new-mail request is carried out once the folder list has focus, and the flag
        ' is cleared first so it runs once.
        If NMailschreiben Then NMailschreiben = False : NeueMailSchreiben()
    End Sub
    Private Sub lsvOrdner_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lsvOrdner.KeyDown
        ' Locally, AktPfad is rebuilt from the current row before any key is handled. For example,
        ' row "Gesendet" & Chr(7) & "5" gives PpM & "Gesendet\".
        If ImapAktiv = False Then
            AktPfad = lsvOrdner.Items(LsvOrdIndex).Text
            AktPfad = PpM & AktPfad.Remove(AktPfad.ToString.IndexOf(Chr(7))) & "\"
        End If

        Select Case e.KeyData
            Case Keys.Control Or Keys.M Or Keys.Shift
                ' FokusWort gets only the folder name, without the Chr(7) count.
                e.SuppressKeyPress = True : FokusWort = lsvOrdner.Items(LsvOrdIndex).Text.Split(Chr(7))(0) : memo.ShowDialog()
            Case Keys.Apps, Keys.F10 Or Keys.Shift : e.SuppressKeyPress = True : Cm.Show()
            Case Keys.F2 : e.SuppressKeyPress = True : OrdnerUmbenennenSub()
            Case Keys.Control Or Keys.V : e.SuppressKeyPress = True : DateienEinfügenAufOrdnerEbene()
            Case Keys.Escape : e.SuppressKeyPress = True : Me.Close()
            Case Keys.Tab, Keys.Enter, Keys.Right
                e.SuppressKeyPress = True
                ' Sent, deleted and draft folders, and the inbox when MailAnsichtI is 3, are
                ' always shown flat. Other folders use thread view only when MailAnsichtI is above
                ' 1.
                If AktPfad = PpmGesendet Or AktPfad = PpmGelöscht Or AktPfad = PpmEntwürfe Or (AktPfad = PpMPostEingang And MailAnsichtI = 3) Then
                    ThemenWahl = False
                Else
                    If MailAnsichtI > 1 Then ThemenWahl = True
                End If
                ' z keeps the folder position so focus can return to it when the folder turns out
                ' to be empty. LsvMailIndex is reset so LsvMails_GotFocus selects the first mail.
                Dim z = LsvOrdIndex : LsvMailIndex = -1 : ZeigOrdnerInhalt(AktPfad) : Form1.TimerWartenBeep.Enabled = False
                ' If the chosen view came up empty, the folder list stays visible; otherwise it is
                ' hidden so the mail or thread list takes over.
                If ThemenWahl Then
                    If LsvThemen.Items.Count = 0 Then
                        OrdnerAnsicht()
                        xf()
                        Exit Sub
                    Else
                        lsvOrdner.Visible = False : Exit Sub
                    End If
                Else
                    If LsvMails.Items.Count = 0 Then
                        lsvOrdner.Items(z).Focused = True : xf() : Exit Sub
                    Else
                        lsvOrdner.Visible = False : Exit Sub
                    End If
                End If
            Case Keys.Control Or Keys.M : e.SuppressKeyPress = True : NeueMailSchreiben()
            Case Keys.Control Or Keys.N : e.SuppressKeyPress = True : NeuenOrdnerAnlegen()
            Case Keys.Delete : e.SuppressKeyPress = True : OrdnerKillen()
            Case Keys.Space
                e.SuppressKeyPress = True
                ' The trailing "\" is dropped, so the stored path matches the one
                ' lsvOrdner_SelectedIndexChanged builds from PpM and the folder name.
                Dim Ordner As String = AktPfad.Substring(0, AktPfad.Length - 1)
                ' Space toggles the mark: a new path is added and the clipboard updated, while a
                ' path already present is removed.
                If Dateiliste.Contains(Ordner) = False Then
                    Dateiliste.Add(Ordner)
                    My.Computer.Clipboard.SetFileDropList(Dateiliste)
                    If DateiMarkierungI = 1 Then Form1.Snd("DateiMarkierung.wav")
                Else
                    Dateiliste.Remove(Ordner)
                    DateilisteAblegen()
                End If
            Case Keys.F9 : e.SuppressKeyPress = True : NurEinKonto = False : Abruf()
            ' Shift+F9 switches to IMAP only if at least one *.imap account file exists; otherwise
            ' it shows a message and stays local.
            Case Keys.Shift Or Keys.F9
                e.SuppressKeyPress = True
                LstKonten.Items.Clear()
                With My.Computer.FileSystem
                    For Each imap As String In Kontodateien("*.imap")
                        LstKonten.Items.Add(.GetFileInfo(imap).Name)
                    Next

                    If LstKonten.Items.Count = 0 Then
                        Prompt = "Du hast noch kein Imap-Konto eingerichtet!"
                        mld.ShowDialog()
                        Exit Sub
                    Else
                        ImapAktiv = True : lsvOrdner.Visible = False : LstKonten.SelectedIndex = 0 : LstKonten.Visible = True : LstKonten.Focus()
                    End If
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Keeps LsvOrdIndex in step with the selection and plays the marking sound when the folder is
    ''' in Dateiliste.
    ''' </summary>
    Private Sub lsvOrdner_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvOrdner.SelectedIndexChanged
        Dim Elements = CType(sender, ListView)
        If Elements.SelectedIndices.Count > 0 Then
            LsvOrdIndex = Elements.SelectedIndices(0)
            lsvOrdner.Items(LsvOrdIndex).EnsureVisible()

            If Dateiliste.Count > 0 Then
                Dim DM = PpM & lsvOrdner.Items(LsvOrdIndex).Text
                ' Cutting at Chr(7) leaves PpM plus the bare folder name, the same form that Space
                ' stores.
                DM = DM.Remove(DM.IndexOf(Chr(7)))
                If Dateiliste.Contains(DM) Then
                    If DateiMarkierungI = 1 Then Form1.Snd("DateiMarkierung.wav")
                End If
            End If
        End If
    End Sub
    Private Sub LstWichtig_KeyDown(sender As Object, e As KeyEventArgs) Handles LstWichtig.KeyDown
        Select Case e.KeyData
            Case Keys.Escape : ZurückInMailListe()
        End Select
    End Sub
    Private Sub Lsv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Lsv.KeyDown
        Select Case e.KeyData
            ' Mono raises no LostFocus for a focused control that is hidden, so the focus leaves Lsv
            ' first; Lsv_LostFocus then fills the field and focuses it.
            Case Keys.Enter, Keys.Space : RtfBody.Focus() : Lsv.Visible = False
            ' Adding 10 to AktFeld marks a cancelled choice. Lsv_LostFocus subtracts it again and
            ' inserts the typed SuchMailAdr instead of the list entry.
            Case Keys.Escape : AktFeld += 10 : KeineAdressenWahl = True : RtfBody.Focus() : Lsv.Visible = False
            ' Advancing LsvAdrIndex first makes AdressenSuche continue past the current hit.
            Case Keys.F3 : WeiterSuchen = True : LsvAdrIndex += 1 : AdressenSuche()
            Case (Keys.Control Or Keys.F) : e.SuppressKeyPress = True : LsvAdrIndex += 1 : AdressenSuche()
        End Select
    End Sub
    ''' <summary>
    ''' Builds the recipient text for the field numbered by AktFeld: 1 is To, 2 is Cc, 3 is Bcc. The
    ''' chosen address is appended to Bisher, what the field held before.
    ''' </summary>
    Private Sub Lsv_LostFocus(sender As Object, e As EventArgs) Handles Lsv.LostFocus
        GefundeneAdresse = Lsv.Items(LsvAdrIndex).Text
        Dim Pos As Integer
        ' Entries with ":überdas:" name an account after their last colon. That account is
        ' selected in LstKonten, and the text is cut at the first colon.
        If GefundeneAdresse.Contains(":überdas:") Then
            Dim Konto = GefundeneAdresse.Substring(GefundeneAdresse.LastIndexOf(":") + 1)
            LstKonten.SelectedIndex = LstKonten.FindString(Konto)
            GefundeneAdresse = GefundeneAdresse.Remove(GefundeneAdresse.IndexOf(":"))
        End If
        Pos = 0
        GefundeneAdresse = GefundeneAdresse.ToString.Substring(GefundeneAdresse.ToString.LastIndexOf(" "))
        If GefundeneAdresse.EndsWith(";") = False Then GefundeneAdresse &= ";"
        ' A result without "@" is dropped, so only Bisher is written back.
        If GefundeneAdresse.ToString.Contains("@") = False Then GefundeneAdresse = ""
        Bisher = Bisher.Trim
        If Not Bisher.EndsWith(";") And Bisher.Length > 0 Then Bisher &= ";"
        If Bisher.Length > 0 Then Bisher &= " "
        ÜString = Bisher & GefundeneAdresse
        If AktFeld > 10 Then
            AktFeld -= 10
            ÜString = Bisher & SuchMailAdr
        End If
        Select Case AktFeld
            Case 1
                RtfAn.Text = ÜString : RtfAn.SelectionStart = RtfAn.Text.Length : RtfAn.Focus()
            Case 2
                RtfCc.Text = ÜString : RtfCc.SelectionStart = RtfCc.Text.Length : RtfCc.Focus()
            Case 3
                RtfBcc.Text = ÜString : RtfBcc.SelectionStart = RtfBcc.Text.Length : RtfBcc.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' PreviewKeyDown runs before KeyDown, so Ctrl+F calls AdressenSuche here first and again in
    ''' Lsv_KeyDown after LsvAdrIndex is advanced.
    ''' </summary>
    Private Sub Lsv_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Lsv.PreviewKeyDown
        Select Case e.KeyData
            Case (Keys.Control Or Keys.F) : AdressenSuche()
        End Select
    End Sub
    Private Sub Lsv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lsv.SelectedIndexChanged
        Dim Elements = CType(sender, ListView)
        If Elements.SelectedIndices.Count > 0 Then LsvAdrIndex = Elements.SelectedIndices(0)
    End Sub
    ''' <summary>
    ''' AktuellermailLsvIndex is a one-time target. It is selected, reset to -1, and TimerInDieMail
    ''' is started.
    ''' </summary>
    Private Sub LsvMails_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles LsvMails.GotFocus
        If SprechblasenI = 1 Then LblHilfe.Text = hTextMailliste
        If AktuellermailLsvIndex <> -1 Then
            LsvMailIndex = AktuellermailLsvIndex
            LsvMails.Items(AktuellermailLsvIndex).Focused = True
            LsvMails.Items(AktuellermailLsvIndex).EnsureVisible()
            LsvMails.Items(AktuellermailLsvIndex).Checked = True
            LsvMails.Items(AktuellermailLsvIndex).Selected = True
            AktuellermailLsvIndex = -1
            TimerInDieMail.Enabled = True
        Else
            If LsvMails.Items.Count > 0 Then
                ' LsvMailIndex is below 1 after a folder was opened (it is set to -1), so the
                ' first mail gets selected then.
                If LsvMailIndex < 1 Then
                    LsvMailIndex = 0 : LsvMails.Items(0).Checked = True : LsvMails.Items(0).Selected = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter in the drafts folder turns the draft back into a mail being written; in other folders
    ''' it moves into the open mail's body or web view.
    ''' </summary>
    Private Sub LsvMails_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LsvMails.KeyDown
        Select Case e.KeyData
            Case Keys.Oemtilde Or Keys.Control, Keys.Oem1 Or Keys.Control : HolDateinamen()
                If Delname = "" Then Exit Sub
                ÖffneDieDatei = AktPfad & Delname : öffnen.ShowDialog()
            Case Keys.Apps, Keys.F10 Or Keys.Shift : e.SuppressKeyPress = True : CmMailListe.Show() : CmMailListe.Focus()
            Case Keys.Enter
                If AktPfad.ToLower = PpmEntwürfe.ToLower Then '... Mailtext , Empfänger aus Datei holen!
                    ' The body and recipient are read before the draft file is loaded and deleted.
                    ' The recipient is the first line of ZTo, without its first six characters.
                    Dim Text = RtfBody.Text, Anempfänger = ZTo.Substring(6, ZTo.IndexOf(vbCr) - 6)
                    HolDateinamen()
                    LadeTextMarkenZurDatei(AktPfad & Delname)
                    Kill(AktPfad & Delname)
                    OrdnerAnsicht()
                    AktionNeueMailSchreiben = True
                    LstAnlagen.Visible = False : LblAnlagen.Visible = False
                    FelderFürDasMailschreibenEinschalten()
                    RtfAn.Text = GesendetAn : RtfBetreff.Text = betreff : RtfBody.Text = Text
                    Dim mein As Integer = -1
                    ' mein counts the enumerated account files, so it selects the right row only
                    ' when LstKonten lists the same *.konto files in the same order.
                    For Each FND As String In Kontodateien("*.konto")
                        mein += 1 : LadeKonto(FND)
                        If mEigeneMailadresse.ToLower = Anempfänger.ToLower Then LstKonten.SelectedIndex = mein : Exit For
                    Next

                    RtfBody.SelectionStart = Tm(9) : RtfBody.Focus()
                Else
                    If RtfBody.Visible Then
                        If AktuellerMailOffset <> -1 Then RtfBody.SelectionStart = AktuellerMailOffset : AktuellerMailOffset = -1
                        Form1.TimerSayAll.Enabled = True : RtfBody.Focus() : LandeImBody()
                    End If
                    If WebBrowser1.Visible Then
                        RtfBody.Visible = False : UmbenennenWennNötig() : WebBrowser1.Focus()
                    End If
                End If

            Case Keys.Shift Or Keys.Delete : ShiftEntf = True : LöschinLsvMail()
            ' The flag lets LsvMails_SelectedIndexChanged play the first-item sound only when the
            ' top was reached with Up.
            Case Keys.Up : PfeilHochGedrückt = True
            Case Keys.Control Or Keys.A : AlleElementeMarkieren()
            ' Space or Ctrl+C toggles the mail's full path in Dateiliste, as Space does for
            ' folders.
            Case Keys.Space, Keys.Control Or Keys.C
                HolDateinamen()
                If Dateiliste.Contains(AktPfad & Delname) = False Then
                    Dateiliste.Add(AktPfad & Delname)
                    My.Computer.Clipboard.SetFileDropList(Dateiliste) : xM()
                Else
                    Dateiliste.Remove(AktPfad & Delname)
                    DateilisteAblegen()
                End If

            Case Keys.Control Or Keys.X : e.SuppressKeyPress = True : AusSchneidenUmschalter()
            Case Keys.Delete : e.SuppressKeyPress = True : LöschinLsvMail()
            Case Keys.Left : AuchNachAlleslöschen()
            Case Keys.Escape : AuchNachAlleslöschen()
        End Select
    End Sub
    ''' <summary>
    ''' Both views are hidden before DisplayMessage, which decides which one to show for the mail at
    ''' LsvMailIndex.
    ''' </summary>
    Private Sub LsvMails_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LsvMails.SelectedIndexChanged
        Dim Elements = CType(sender, ListView)
        If Elements.SelectedIndices.Count > 0 Then
            RtfBody.Visible = False
            WebBrowser1.Visible = False
            LsvMailIndex = Elements.SelectedIndices(0)
            LsvMails.Items(LsvMailIndex).EnsureVisible()

            ' The flag is cleared on every change, so the sound plays only when Up was the key
            ' that caused it.
            If LsvMailIndex = 0 And PfeilHochGedrückt Then
                If ErstesElementI = 1 Then Form1.Snd("erstesdatenfeld.wav")
            End If
            PfeilHochGedrückt = False
            HolDateinamen()
            If Dateiliste.Contains(AktPfad & Delname) Then
                If DateiMarkierungI = 1 Then Form1.Snd("DateiMarkierung.wav")
            End If
            DisplayMessage(Messages(LsvMailIndex))
        Else
            WebBrowser1.Visible = False : RtfBody.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' A lone thread becomes the current one. AktuellerMailOrdner is a one-time target cleared
    ''' after use.
    ''' </summary>
    Private Sub LsvThemen_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles LsvThemen.GotFocus
        If LsvThemen.Items.Count = 1 Then LsvThemenIndex = 0
        If LsvThemenIndex = -1 Then LsvThemen.Items(0).Selected = True
        If SprechblasenI = 1 Then LblHilfe.Text = hTextThemenliste
        If AktuellerMailOrdner <> "" Then
            For Each it As ListViewItem In LsvThemen.Items
                ' The match is a case-insensitive prefix test. Every matching thread is focused
                ' and selected, and each match starts TimernachEDK.
                If it.Text.ToLower.StartsWith(AktuellerMailOrdner.ToLower) Then
                    it.Focused = True
                    it.EnsureVisible()
                    it.Checked = True
                    it.Selected = True
                    TimernachEDK.Enabled = True
                End If
            Next
            AktuellerMailOrdner = ""
            FokusWort = ""
        End If
    End Sub
End Class
