Imports System.Reflection
Imports MailKit
Imports MailKit.Net.Imap
Imports MailKit.Search
Imports MimeKit
Imports Easy

' J25 accounts (KontenEinstellung), J26 POP3 fetch, J27 local folders, J28 write/reply/send/drafts, J29 IMAP,
' against the local servers of stubs/servers.sh (user easystest; every recipient lands in its mailbox).
' The mailbox is shared: each test works with mails of its own unique subject and removes them.
Public Class MailTests
    ''' <summary>
    ''' Sender account, login mailbox and recipient at once: every mail the tests send or reply to
    ''' is addressed here, so it ends up in the same mailbox that Imap() and AufServer read.
    ''' </summary>
    Const Adr = "easystest@mail.example"

    ''' <summary>
    ''' The forms come from the VB default-instance collection, so asking it again for a form that
    ''' was closed yields a fresh instance; that is why tests read F.KontenEinstellung anew after a
    ''' window has been closed.
    ''' </summary>
    Private Shared Function F() As Global.Easy.My.MyProject.MyForms
        Return Global.Easy.My.MyProject.Forms
    End Function

    ''' <summary>Raises the control's KeyDown as a key press does.</summary>
    Private Shared Sub Taste(c As Control, k As Keys)
        ' Every simulated key goes through here, so each key press is followed by the same 200 ms
        ' pause before the test looks at the window again.
        Ui.Taste(c, k)
        Ui.Warte(200)
    End Sub

    ''' <summary>Chooses the folder list's menu item with this text.</summary>
    Private Shared Sub Menü(m As mails, text As String)
        ' First throws when no item carries exactly this text, so a renamed menu entry fails the
        ' test at this point rather than later.
        Dim it = m.Cm.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = text)
        ' OnItemClicked is protected on ToolStrip, so it is reached by reflection; calling it
        ' raises the menu's ItemClicked event with the chosen item without the menu ever being
        ' opened.
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m.Cm, {New ToolStripItemClickedEventArgs(it)})
    End Sub

    Private Shared Function Feld(Of T)(o As Object, name As String) As T
        ' GetField returns Nothing for a wrong or renamed field name, and the GetValue call then
        ' throws, so a misspelt name fails the test here.
        Return CType(o.GetType.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o), T)
    End Function

    ''' <summary>An account file as KontenEinstellung writes it: twelve tab-separated fields.</summary>
    Private Shared Function Konto(name As String, Optional pw As String = "easystest", Optional behalten As String = "1") As String
        ' Started before Module1.PpMKonten is read, as Eml does before it reads
        ' Module1.PpMPostEingang.
        Ui.Starte()
        ' A name ending in ".imap" gets receive port 993; any other name gets the POP3 port 995.
        Dim imap = name.EndsWith(".imap")
        Dim p = Module1.PpMKonten & name
        ' Field order as J25 checks it: name, address, user, password, full name, SMTP host, SMTP
        ' port 587, "1", "TLS", receive host, receive port, behalten; for "j29test.imap" the
        ' eleventh field is 993 and the twelfth "1".
        File.WriteAllText(p, String.Join(vbTab, {name, Adr, "easystest", pw, "Easys Test", "mail.example", "587", "1", "TLS",
                                                  "mail.example", If(imap, "993", "995"), behalten}))
        Return p
    End Function

    Private Shared Function Imap() As ImapClient
        Dim c As New ImapClient
        ' Connects to port 993 with TLS from the first byte and logs in as the shared test user;
        ' callers wrap the client in Using, so each call is a separate connection that is closed
        ' again.
        c.Connect("mail.example", 993, Security.SecureSocketOptions.SslOnConnect)
        c.Authenticate("easystest", "easystest")
        Return c
    End Function

    ''' <summary>Subjects of the mails in a server folder that contain tag.</summary>
    Private Shared Function AufServer(tag As String, Optional ordner As String = "INBOX", Optional sekunden As Integer = 0) As List(Of MimeMessage)
        ' The deadline is the start time plus sekunden; with the default 0 it has normally passed
        ' by the first check, so a single search is made and its result, even an empty one, is
        ' returned.
        Dim ende = Now.AddSeconds(sekunden)
        Do
            Using c = Imap()
                ' The folder is opened read-only, so searching and fetching never change or
                ' expunge anything in it.
                Dim f = c.GetFolder(ordner) : f.Open(FolderAccess.ReadOnly)
                ' The subject match is done by the server; each matching UID is then fetched as a
                ' full MimeMessage, so callers can inspect headers, body and attachments.
                Dim l = f.Search(SearchQuery.SubjectContains(tag)).Select(Function(u) f.GetMessage(u)).ToList
                ' Returns as soon as one mail matches or once the deadline has passed; with
                ' sekunden = 20 this polls about every half second for up to roughly 20 s and then
                ' returns the empty list rather than failing.
                If l.Count > 0 Or Now > ende Then Return l
            End Using
            ' The pause comes after the Using block, so the connection is already closed while
            ' waiting and each round logs in afresh.
            Threading.Thread.Sleep(500)
        Loop
    End Function

    ''' <summary>A mail from absender@mail.example with subject tag, a text body and anlage.txt.</summary>
    Private Shared Function Mail(tag As String) As MimeMessage
        Dim m As New MimeMessage
        m.From.Add(New MailboxAddress("Absender Test", "absender@mail.example")) : m.To.Add(MailboxAddress.Parse(Adr))
        m.Subject = tag : m.MessageId = tag & "@mail.example" : m.Date = Now
        Dim b As New BodyBuilder With {.TextBody = "Hallo aus " & tag}
        ' The attachment content carries the tag as well, so J27 can find its saved copy among
        ' other files by content alone.
        b.Attachments.Add("anlage.txt", System.Text.Encoding.UTF8.GetBytes("Inhalt " & tag))
        m.Body = b.ToMessageBody
        Return m
    End Function

    Private Shared Sub Senden(tag As String, Optional ordner As String = Nothing)
        Dim m = Mail(tag)
        ' With a folder given, the mail is appended straight into that IMAP folder: no SMTP and no
        ' waiting, and the mail is present as soon as Append returns.
        If ordner IsNot Nothing Then
            Using c = Imap() : c.GetFolder(ordner).Append(m) : End Using
            Return
        End If
        Using s As New MailKit.Net.Smtp.SmtpClient
            ' Plain SMTP on port 25 without TLS; delivery is asynchronous, so the next line polls
            ' INBOX for up to 20 s and asserts that the mail arrived before the test goes on.
            s.Connect("mail.example", 25, Security.SecureSocketOptions.None) : s.Send(m) : s.Disconnect(True)
        End Using
        Assert.NotEmpty(AufServer(tag, , 20))
    End Sub

    Private Shared Sub Aufräumen(tag As String)
        ' Removes the tag's mails from the four standard folders; folders a test creates itself
        ' are not searched, so such tests delete their own folder.
        Using c = Imap()
            For Each n In {"INBOX", "Sent", "Drafts", "Trash"}
                Dim f = c.GetFolder(n) : f.Open(FolderAccess.ReadWrite)
                Dim u = f.Search(SearchQuery.SubjectContains(tag))
                ' Both statements after Then belong to the single-line If, so Expunge runs only
                ' when something was flagged; passing True for silent skips returning the new
                ' flags.
                If u.Count > 0 Then f.AddFlags(u, MessageFlags.Deleted, True) : f.Expunge()
            Next
        End Using
    End Sub

    Private Shared Function Eml(tag As String) As String
        Ui.Starte()
        Dim m = Mail(tag)
        ' The ".emlu" suffix marks an unread mail: once shown, the program renames it to ".eml",
        ' as J27 checks.
        Dim p = Module1.PpMPostEingang & tag & ".emlu"
        m.WriteTo(p)
        Return p
    End Function

    Private Shared Function Tag(job As String) As String
        ' The job name plus the first 8 hex digits of a new GUID, e.g. "J27d-1a2b3c4d"; since the
        ' job names used with Substring(5) have four characters, Substring(5) drops "J27d-" and
        ' leaves only the 8 hex digits.
        Return job & "-" & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    ''' <summary>Opens the mail window from the main tree (M, or J for IMAP) as the program does.</summary>
    Private Shared Function MailsÖffnen(Optional imap As Boolean = False) As mails
        Ui.Starte()
        ' The key goes to the main window's tree: M opens the local mail window, J the IMAP one.
        Taste(F.Form1.tv, If(imap, Keys.J, Keys.M))
        Ui.Warte(500)
        ' Returns the default mails instance, the same one the key press opened.
        Return F.mails
    End Function

    ''' <summary>Enter on the named local folder; the mail list shows.</summary>
    Private Shared Sub OrdnerÖffnen(m As mails, name As String)
        ' Folder rows start with the folder name followed by ChrW(7); matching up to that
        ' character keeps "Posteingang" from also hitting a folder such as "PosteingangAlt".
        Dim it = m.lsvOrdner.Items.Cast(Of ListViewItem).First(Function(i) i.Text.StartsWith(name & ChrW(7)))
        ' Focused and Selected are both set, so the Enter that follows acts on this row.
        it.Focused = True : it.Selected = True
        Taste(m.lsvOrdner, Keys.Enter)
    End Sub

    Private Shared Sub MailWählen(m As mails, tag As String)
        ' Column 1 holds the subject; FirstOrDefault rather than First lets the assertion below
        ' report what the list held.
        Dim it = m.LsvMails.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.SubItems(1).Text = tag)
        ' On failure the message lists every row as its columns joined by commas, rows separated
        ' by " | ", plus whether the list is visible and how many threads LsvThemen holds.
        Assert.True(it IsNot Nothing, tag & " fehlt in: " & String.Join(" | ", m.LsvMails.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(",", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(x) x.Text)))) & " sichtbar " & m.LsvMails.Visible & " Themen " & m.LsvThemen.Items.Count)
        it.Focused = True : it.Selected = True
        Ui.Warte(200)
    End Sub

    Private Shared Sub Schließen(ParamArray dateien As String())
        For Each fo In {"mails", "KontenEinstellung"}
            Dim x = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.Name = fo)
            ' Only the two mail-related windows are looked up by form Name; each one found is
            ' closed and given 100 ms.
            If x IsNot Nothing Then x.Close() : Ui.Warte(100)
        Next
        For Each d In dateien
            ' File.Exists is false for an empty string, so paths still "" because setup failed
            ' before they were assigned are skipped.
            If File.Exists(d) Then File.Delete(d)
        Next
        ' Reset on every cleanup, whether or not the test used IMAP, so the next test begins with
        ' the flag off.
        Module1.ImapAktiv = False
    End Sub

    ''' <summary>Opens the mail window in IMAP mode and logs in to the account (Enter in LstKonten): the folder tree shows.</summary>
    Private Shared Function ImapÖffnen(konto As String) As mails
        Dim m = MailsÖffnen(True)
        ' IndexOf gives -1 for an account not in the list, which leaves nothing selected, and the
        ' Enter then logs in to nothing.
        m.LstKonten.SelectedIndex = m.LstKonten.Items.IndexOf(konto)
        Taste(m.LstKonten, Keys.Enter)
        Return m
    End Function

    <Fact>
    Public Sub J25_KontoAnlegenMitEmpfangsUndSendetest()
        ' The path is computed before Ui.Run, so Finally can delete it even when the window never
        ' got as far as creating the file.
        Dim p = Module1.PpMKonten & "j25test.konto"
        Ui.Run(Sub()
                   Try
                       Ui.Starte()
                       Dim k = F.KontenEinstellung
                       k.Show() : Ui.Warte(300)
                       ' Prepared answer for the name prompt that the new-account button opens.
                       Ui.Eingabe = "j25test.konto"
                       Taste(k.CmdNeuesKonto, Keys.Space)
                       ' The account file exists as soon as the name is given, before anything is
                       ' saved.
                       Assert.True(File.Exists(p))
                       Dim it = k.LsvKonten.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "j25test.konto")
                       it.Focused = True : it.Selected = True : Ui.Warte(200)
                       k.RtfEigeneMailadresse.Text = Adr : k.RtfUsername.Text = "easystest" : k.RtfPasswort.Text = "easystest"
                       k.RtfSmtp.Text = "mail.example" : k.RtfSmtpPort.Text = "587" : k.RtfPop.Text = "mail.example" : k.RtfPopPort.Text = "995"
                       k.CmdSpeichern.PerformClick() : Ui.Warte(200)
                       ' Fields that were never typed are filled by the window: full name "Peter
                       ' Mustermann", "1", "TLS", and "0" as the last field, while Konto writes
                       ' "1" there by default.
                       Assert.Equal(String.Join(vbTab, {"j25test.konto", Adr, "easystest", "easystest", "Peter Mustermann", "mail.example", "587", "1", "TLS", "mail.example", "995", "0"}), File.ReadAllText(p))
                       ' The form is taken again from the default instances and shown again before
                       ' the server tests.
                       k = F.KontenEinstellung
                       k.Show() : Ui.Warte(300)
                       it = k.LsvKonten.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "j25test.konto")
                       it.Focused = True : it.Selected = True : Ui.Warte(200)
                       ' Cleared so that Gezeigt.Last below is the message of this button and not
                       ' one left from saving.
                       Ui.Gezeigt.Clear()
                       Taste(k.CmdPopT, Keys.Enter)
                       ' Only the start is compared, since the POP test's message may carry more
                       ' text after this sentence.
                       Assert.StartsWith("Die Verbindung zum Mailserver für den Mailabruf ist in Ordnung.", Ui.Gezeigt.Last)
                       Taste(k.CmdSmtpT, Keys.Enter)
                       Assert.Equal("Eine Testmail wurde erfolgreich über dieses Konto versendet.", Ui.Gezeigt.Last)
                   Finally
                       Schließen(p)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub J25_PfeiltasteZeigtUndSpeichertDasGewählteKonto()
        ' Both start as "" so that Schließen skips whichever account file was never written.
        Dim a = "", b = ""
        Ui.Run(Sub()
                   Try
                       a = Konto("j25a.konto") : b = Konto("j25b.konto")
                       ' Only the second account gets a different full name, so the shown field
                       ' tells which account the window loaded.
                       File.WriteAllText(b, File.ReadAllText(b).Replace("Easys Test", "Zweites Konto"))
                       Dim k = F.KontenEinstellung
                       k.Show() : Ui.Warte(300)
                       Dim it = k.LsvKonten.Items.Cast(Of ListViewItem).ToList
                       ' Mono's arrow key selects the next entry before it moves the focus there
                       it.First(Function(i) i.Text = "j25a.konto").Focused = True
                       it.First(Function(i) i.Text = "j25b.konto").Selected = True : Ui.Warte(200)
                       ' The shown data follow the selected row (b), not the focused one (a).
                       Assert.Equal("Zweites Konto", k.RtfVorundZuname.Text)
                       k.CmdSpeichern.PerformClick() : Ui.Warte(200)
                       ' Saving writes to the selected account only; the next line checks that a
                       ' keeps its old full name.
                       Assert.Contains("Zweites Konto", File.ReadAllText(b))
                       Assert.Contains("Easys Test", File.ReadAllText(a))
                   Finally
                       Schließen(a, b)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub J26_F9HoltZweiMailsInDenPosteingang()
        ' p starts as "" so that cleanup is harmless if Konto is never reached.
        Dim t = Tag("J26"), p = ""
        Ui.Run(Sub()
                   Try
                       Ui.Starte()
                       ' Senden waits for each mail to reach INBOX, so both are on the server
                       ' before the count is taken.
                       Senden(t & " eins") : Senden(t & " zwei")
                       Dim n As Integer
                       Using c As New MailKit.Net.Pop3.Pop3Client
                           ' n counts every mail in the shared mailbox, not just this test's two.
                           c.Connect("mail.example", 995, True) : c.Authenticate("easystest", "easystest") : n = c.Count
                       End Using
                       ' The last account field gets n - 1, e.g. "6" when the server holds 7
                       ' mails; the value depends on the mailbox at this moment, which other tests
                       ' share.
                       p = Konto("j26test.konto", , (n - 1).ToString)
                       Dim m = MailsÖffnen()
                       Ui.Gezeigt.Clear()
                       Taste(m.lsvOrdner, Keys.F9)
                       ' \d+ because the count may include mails that other tests left on the
                       ' server.
                       Assert.Matches("Auf dem j26test.konto sind \d+ neue Nachrichten.", Ui.Gezeigt.Last)
                       ' Fetched files are found by content holding the tag, as their names are
                       ' chosen by the program.
                       Dim neu = Directory.GetFiles(Module1.PpMPostEingang, "*.emlu").Where(Function(d) File.ReadAllText(d).Contains(t)).ToList
                       Assert.Equal(2, neu.Count)
                       OrdnerÖffnen(m, "Posteingang")
                       ' The " zwei" row must exist and its first column must start with "Neu ";
                       ' And evaluates both sides.
                       Assert.Contains(m.LsvMails.Items.Cast(Of ListViewItem), Function(i) i.SubItems(1).Text = t & " zwei" And i.Text.StartsWith("Neu "))
                       ' Only the local copies are removed here; the server copies go in Finally
                       ' through Aufräumen.
                       neu.ForEach(Sub(d) File.Delete(d))
                   Finally
                       Schließen(p)
                       Aufräumen(t)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub J26_EinMailkontoAbrufenHoltDasGewählteKonto()
        Dim t = Tag("J26e"), p = ""
        Ui.Run(Sub()
                   Try
                       Ui.Starte()
                       Senden(t)
                       Dim n As Integer
                       Using c As New MailKit.Net.Pop3.Pop3Client
                           c.Connect("mail.example", 995, True) : c.Authenticate("easystest", "easystest") : n = c.Count
                       End Using
                       p = Konto("j26eins.konto", , (n - 1).ToString)
                       Dim m = MailsÖffnen()
                       ' This menu entry brings up the account list, and the Enter below fetches
                       ' only the selected account.
                       Menü(m, "1 Mailkonto abrufen")
                       Assert.True(m.LstKonten.Visible)
                       m.LstKonten.SelectedIndex = m.LstKonten.Items.IndexOf("j26eins.konto")
                       Taste(m.LstKonten, Keys.Enter)
                       Assert.Matches("Auf dem j26eins.konto sind \d+ neue Nachrichten.", Ui.Gezeigt.Last)
                       Dim neu = Directory.GetFiles(Module1.PpMPostEingang, "*.emlu").Where(Function(d) File.ReadAllText(d).Contains(t)).ToList
                       ' Exactly one fetched file holds this tag, because this test sent only one
                       ' mail.
                       Assert.Single(neu)
                       File.Delete(neu(0))
                   Finally
                       Schließen(p)
                       Aufräumen(t)
                   End Try
               End Sub)
    End Sub

    ''' <summary>Space in "Wähle die abzurufenden Mailkonten..." switches the selected account off and on again: the list
    ''' stays in name order, as on Windows, so the selection stays on the renamed account.</summary>
    <Fact>
    Public Sub J26_KontoAbschaltenBehältDieAuswahl()
        ' For each account both its file and its "<name> deaktiviert" form go into the cleanup
        ' list, so the file is removed whatever state the test leaves it in.
        Dim namen = {"j26k1.konto", "j26k2.konto", "j26k3.konto", "j26k4.imap", "j26k5.konto"}, d As New List(Of String)
        Ui.Run(Sub()
                   Try
                       For Each n In namen : d.Add(Konto(n)) : d.Add(Module1.PpMKonten & n & " deaktiviert") : Next
                       Dim m = MailsÖffnen()
                       Menü(m, "Wähle die abzurufenden Mailkonten...")
                       ' A function, not a list, so each call reads the items as they are after
                       ' the last key press.
                       Dim l = Function() m.LstKonten.Items.Cast(Of String).ToList
                       ' The list must already be in the order OrderBy gives.
                       Assert.Equal(l().OrderBy(Function(x) x), l())
                       For Each n In {"j26k2.konto", "j26k4.imap"}
                           m.LstKonten.SelectedIndex = l().IndexOf(n)
                           Taste(m.LstKonten, Keys.Space)
                           ' After Space the selected entry is the renamed one; "j26k2.konto
                           ' deaktiviert" sorts between "j26k2.konto" and "j26k3.konto", so it
                           ' keeps its place and the selection with it.
                           Assert.Equal(n & " deaktiviert", m.LstKonten.SelectedItem)
                           Taste(m.LstKonten, Keys.Space)
                           ' A second Space gives the plain name back at the same position.
                           Assert.Equal(n, m.LstKonten.SelectedItem)
                       Next
                       Assert.Equal(l().OrderBy(Function(x) x), l())
                   Finally
                       Schließen(d.ToArray)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub J27_LokaleMailLesenAnlageSpeichernUndLöschen()
        Dim t = Tag("J27"), p = ""
        Ui.Run(Sub()
                   Try
                       p = Eml(t)
                       ' The file now holds "1+1=2" in its body, which the HTML view below has to
                       ' keep.
                       File.WriteAllText(p, File.ReadAllText(p).Replace("Hallo aus " & t, "Hallo aus " & t & " 1+1=2"))
                       Dim m = MailsÖffnen()
                       OrdnerÖffnen(m, "Posteingang")
                       MailWählen(m, t)
                       Assert.Contains("Hallo aus " & t, m.RtfBody.Text)
                       Assert.Equal({"anlage.txt"}, m.LstAnlagen.Items.Cast(Of String).ToArray)
                       ' Kopfdaten is a private field, read through Feld; it must contain the
                       ' sender's display name and address.
                       Assert.Contains("Absender Test <absender@mail.example>", Feld(Of String)(m, "Kopfdaten"))
                       ' The HTML view of the stored mail keeps "1+1=2" (read as UTF-7, "+1" was taken for base64).
                       GetType(mails).GetMethod("CmBody_ItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, {m.CmBody, New ToolStripItemClickedEventArgs(New ToolStripMenuItem("HTML-Ansicht"))})
                       Assert.Contains("1+1=2", CStr(GetType(mails).GetMethod("HtmlText", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, Nothing)))
                       ' TrimEnd removes the trailing "u", e.g. "J27-1a2b3c4d.emlu" becomes
                       ' "J27-1a2b3c4d.eml".
                       p = p.TrimEnd("u"c)   ' shown, the mail counts as read: .emlu became .eml
                       Assert.True(File.Exists(p))
                       m.LstAnlagen.SelectedIndex = 0
                       ' Ctrl+S on the attachment list saves the selected attachment into
                       ' PpAAnlagen.
                       Taste(m.LstAnlagen, Keys.Control Or Keys.S)
                       ' The pattern "anlage*.txt" also matches a name the program gives to avoid
                       ' an existing file; the content picks this test's copy.
                       Dim gespeichert = Directory.GetFiles(Module1.PpAAnlagen, "anlage*.txt").Where(Function(d) File.ReadAllText(d) = "Inhalt " & t).ToList
                       Assert.Single(gespeichert)
                       File.Delete(gespeichert(0))
                       ' The mail is selected again so that Delete acts on it.
                       MailWählen(m, t)
                       Taste(m.LsvMails, Keys.Delete)
                       Assert.False(File.Exists(p))
                       ' Deleting moves the file into PpmGelöscht under the same name, and p is
                       ' pointed there so that Finally removes the moved copy.
                       Assert.True(File.Exists(Module1.PpmGelöscht & Path.GetFileName(p)))
                       p = Module1.PpmGelöscht & Path.GetFileName(p)
                   Finally
                       Schließen(p)
                   End Try
               End Sub)
    End Sub

    ''' <summary>A mail with no To (only Bcc) is listed and shown in the view with the recipient column.</summary>
    <Fact>
    Public Sub J27_MailOhneEmpfängerInDerEmpfängeransicht()
        ' The current view setting is kept and restored in Finally, so later tests see it
        ' unchanged.
        Dim t = Tag("J27o"), p = "", ansicht = Module1.MailAnsichtI
        Ui.Run(Sub()
                   Try
                       p = Eml(t)
                       ' The To list is emptied and the file rewritten, so the stored mail has no
                       ' To header.
                       Dim ohne = MimeMessage.Load(p) : ohne.To.Clear() : ohne.WriteTo(p)
                       ' 0 selects the view this test is about; it is set before the window opens.
                       Module1.MailAnsichtI = 0
                       Dim m = MailsÖffnen()
                       OrdnerÖffnen(m, "Posteingang")
                       MailWählen(m, t)
                       Assert.Contains("Hallo aus " & t, m.RtfBody.Text)
                   Finally
                       Module1.MailAnsichtI = ansicht
                       Schließen(p)
                   End Try
               End Sub)
    End Sub

    ''' <summary>Down to a later mail, Escape, Enter on the same folder: the first mail is selected and shown, and Entf takes that one.</summary>
    <Fact>
    Public Sub J27_EntfNachWiederöffnenNimmtDieGezeigteMail()
        ' Two tags from the same job name; the GUID part keeps them apart.
        Dim t = {Tag("J27e"), Tag("J27e")}
        Ui.Run(Sub()
                   Try
                       Eml(t(0)) : Eml(t(1))
                       Dim m = MailsÖffnen()
                       OrdnerÖffnen(m, "Posteingang")
                       ' The lower of the two rows in the list is the one selected before leaving.
                       Dim später = m.LsvMails.Items.Cast(Of ListViewItem).Last(Function(i) t.Contains(i.SubItems(1).Text))
                       später.Focused = True : später.Selected = True : Ui.Warte(200)
                       ' Escape leaves the mail list; opening the folder again must not bring back
                       ' the row that was selected before.
                       Taste(m.LsvMails, Keys.Escape)
                       OrdnerÖffnen(m, "Posteingang")
                       Dim gezeigt = m.LsvMails.SelectedItems(0)
                       ' After reopening, the first row is selected and its body shown.
                       Assert.Equal(0, gezeigt.Index)
                       Assert.Contains("Hallo aus " & gezeigt.SubItems(1).Text, m.RtfBody.Text)
                       Taste(m.LsvMails, Keys.Delete)
                       ' The later mail is still in the inbox as ".emlu", so Delete took the shown
                       ' mail and not the one selected earlier.
                       Assert.True(File.Exists(Module1.PpMPostEingang & später.SubItems(1).Text & ".emlu"))
                       Assert.DoesNotContain(gezeigt, m.LsvMails.Items.Cast(Of ListViewItem))
                   Finally
                       ' Two tags times two folders give four paths; those not present are skipped
                       ' by Schließen.
                       Schließen(t.SelectMany(Function(x) {Module1.PpMPostEingang, Module1.PpmGelöscht}.Select(Function(o) o & x & ".emlu")).ToArray)
                   End Try
               End Sub)
    End Sub

    ''' <summary>The inbox lists the mails in name order, as Windows lists the files (the names are dates: oldest first).</summary>
    <Fact>
    Public Sub J27_PosteingangInNamensfolge()
        ' Five tags sharing one prefix and ending in 1 to 5, so name order equals the order of t.
        Dim b = Tag("J27n"), t = {b & "1", b & "2", b & "3", b & "4", b & "5"}
        Ui.Run(Sub()
                   Try
                       For Each x In t : Eml(x) : Next
                       Dim m = MailsÖffnen()
                       ' On opening, the inbox is the selected folder.
                       Assert.StartsWith("Posteingang" & ChrW(7), m.lsvOrdner.SelectedItems(0).Text)
                       ' A folder in it that holds only a folder with files is not empty: it stays.
                       Directory.CreateDirectory(Module1.PpMPostEingang & b & "\b")
                       ' A file two levels down, in a subfolder of the inbox named after the
                       ' prefix.
                       File.WriteAllText(Module1.PpMPostEingang & b & "\b\x.txt", "x")
                       OrdnerÖffnen(m, "Posteingang")
                       ' Only this test's rows are kept, in list order, and compared to t, so
                       ' other mails in the inbox do not matter.
                       Assert.Equal(t, m.LsvMails.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).Where(Function(x) t.Contains(x)))
                       Assert.True(File.Exists(Module1.PpMPostEingang & b & "\b\x.txt"))
                   Finally
                       ' Recursive, since the folder still holds b\x.txt.
                       If Directory.Exists(Module1.PpMPostEingang & b) Then Directory.Delete(Module1.PpMPostEingang & b, True)
                       Schließen(t.Select(Function(x) Module1.PpMPostEingang & x & ".emlu").ToArray)
                   End Try
               End Sub)
    End Sub

    ''' <summary>Ctrl+N makes a mail folder, Entf deletes it after the question (the folder the list shows, not the file manager's).</summary>
    <Fact>
    Public Sub J27_OrdnerAnlegenUndLöschen()
        ' "Weg" plus the 8 hex digits of the tag, e.g. "Weg1a2b3c4d".
        Dim o = "Weg" & Tag("J27d").Substring(5)
        Ui.Run(Sub()
                   Try
                       Dim m = MailsÖffnen()
                       ' The name the Ctrl+N prompt will receive.
                       Ui.Eingabe = o
                       Taste(m.lsvOrdner, Keys.Control Or Keys.N)
                       ' The new folder is created directly under PpM.
                       Assert.True(Directory.Exists(Module1.PpM & o))
                       Dim it = m.lsvOrdner.Items.Cast(Of ListViewItem).First(Function(i) i.Text.StartsWith(o & ChrW(7)))
                       it.Focused = True : it.Selected = True
                       ' Yes answers the question that Delete asks.
                       Ui.Antwort = DialogResult.Yes
                       Ui.Vorher = Function(f2) TypeOf f2 Is kopieren   ' it closes itself when done
                       Taste(m.lsvOrdner, Keys.Delete)
                       ' On failure every shown message is listed.
                       Assert.False(Directory.Exists(Module1.PpM & o), String.Join(vbLf, Ui.Gezeigt))
                       ' The inbox must survive; only the chosen folder goes.
                       Assert.True(Directory.Exists(Module1.PpMPostEingang))
                   Finally
                       If Directory.Exists(Module1.PpM & o) Then Directory.Delete(Module1.PpM & o, True)
                       Schließen()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub J27_RegelnBehaltenZielordnerUndNamen()
        ' "Archiv" plus the tag's 8 hex digits, used as the existing rule's target folder.
        Dim o = "Archiv" & Tag("J27r").Substring(5)
        Ui.Run(Sub()
                   Try
                       Ui.Starte()
                       Directory.CreateDirectory(Module1.PpM & o)
                       ' One rule per line, five tab-separated fields: name, "2", search word,
                       ' "0", target folder, e.g. "Archivregel", "2", "archivtest", "0",
                       ' "Archiv1a2b3c4d".
                       File.WriteAllText(Module1.RegelDatei, "Archivregel" & vbTab & "2" & vbTab & "archivtest" & vbTab & "0" & vbTab & o & vbCrLf)
                       Dim r = F.RegelFenster
                       r.Show() : Ui.Warte(300)
                       ' a new rule, and a new folder for it before it is saved
                       Ui.Vorher = Function(d)
                                       ' One hook answers two prompts: a prompt text containing
                                       ' "Regelname" gets "Hansregel", any other prompt gets the
                                       ' folder name "hansordner" plus o; returning False leaves
                                       ' the dialog to its normal course.
                                       Ui.Eingabe = If(Module1.EingabeES.Contains("Regelname"), "Hansregel", "hansordner" & o)
                                       Return False
                                   End Function
                       ' New rule, then its search word, then the folder button, which creates the
                       ' folder before Save.
                       r.CmdNeueRegel.PerformClick() : Ui.Warte(200)
                       r.RtfSuchwort.Text = "hans"
                       r.CmdOrdner.PerformClick() : Ui.Warte(200)
                       r.CmdRegelSave.PerformClick() : Ui.Warte(200)
                       ' Both target folders exist at save time, so no "does not exist" message
                       ' may appear.
                       Assert.DoesNotContain(Ui.Gezeigt, Function(g) g.Contains(" existiert nicht!"))
                       ' The old line is kept unchanged and the new rule follows with "0" in its
                       ' second field and "hans" as search word.
                       Assert.Equal({"Archivregel" & vbTab & "2" & vbTab & "archivtest" & vbTab & "0" & vbTab & o,
                                     "Hansregel" & vbTab & "0" & vbTab & "hans" & vbTab & "0" & vbTab & "hansordner" & o}, File.ReadAllLines(Module1.RegelDatei))
                       r.Close()
                   Finally
                       File.Delete(Module1.RegelDatei)
                       For Each d In {o, "hansordner" & o}
                           ' The non-recursive delete works only on empty folders, which these
                           ' are, since no mail was moved into them.
                           If Directory.Exists(Module1.PpM & d) Then Directory.Delete(Module1.PpM & d)
                       Next
                   End Try
               End Sub)
    End Sub

    ''' <summary>A new rule left unsaved (a name, then Escape) is dropped; the window opens again, and the saved rules are applied.</summary>
    <Fact>
    Public Sub J27_UngespeicherteRegelFälltWeg()
        ' Two Tag calls, so the folder name uses different hex digits from t.
        Dim t = Tag("J27u"), o = "Archiv" & Tag("J27u").Substring(5), p = ""
        Ui.Run(Sub()
                   Try
                       p = Eml(t)
                       ' No rule file, so the window starts without any rule.
                       File.Delete(Module1.RegelDatei)
                       Dim m = MailsÖffnen()
                       ' The name the window will ask for at once.
                       Ui.Eingabe = "Probe"
                       F.RegelFenster.Show() : Ui.Warte(300)    ' no rule yet: it asks for a name at once
                       ' Escape drops the unsaved rule "Probe"; the next Show checks that the
                       ' window opens again.
                       Taste(F.RegelFenster, Keys.Escape)
                       F.RegelFenster.Show() : Ui.Warte(300)
                       Taste(F.RegelFenster, Keys.Escape)
                       Directory.CreateDirectory(Module1.PpM & o)
                       ' The search word is the tag in lower case, e.g. "j27u-1a2b3c4d", with the
                       ' new folder as target.
                       File.WriteAllText(Module1.RegelDatei, "Archivregel" & vbTab & "2" & vbTab & t.ToLower & vbTab & "0" & vbTab & o & vbCrLf)
                       F.RegelFenster.Show() : Ui.Warte(300)
                       Taste(F.RegelFenster, Keys.Control Or Keys.N)
                       ' Ctrl+N then Escape: a second new rule is dropped while the loaded rule
                       ' stays.
                       Taste(F.RegelFenster, Keys.Escape)
                       Menü(m, "A Regeln anwenden")
                       ' Applying the rules moved the mail into the target folder under its own
                       ' file name.
                       Assert.True(File.Exists(Module1.PpM & o & "\" & Path.GetFileName(p)))
                   Finally
                       Schließen(p)
                       File.Delete(Module1.RegelDatei)
                       If Directory.Exists(Module1.PpM & o) Then Directory.Delete(Module1.PpM & o, True)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub J28_AntwortMitAnlageWirdGesendetUndKommtAn()
        Dim t = Tag("J28"), p = "", k = ""
        Dim anl = ""
        Ui.Run(Sub()
                   Try
                       ' The file to attach is written into the program's temp directory.
                       Ui.Starte() : anl = Module1.PppTmp & t & ".txt"
                       File.WriteAllText(anl, "Anlage " & t)
                       p = Eml(t) : k = Konto("j28test.konto")
                       Dim m = MailsÖffnen()
                       OrdnerÖffnen(m, "Posteingang")
                       MailWählen(m, t)
                       Ui.Antwort = DialogResult.No     ' the received attachment is not sent back
                       ' Ctrl+B in the shown body starts the reply, which fills recipient, "Re: "
                       ' subject and quoted text.
                       Taste(m.RtfBody, Keys.Control Or Keys.B)
                       Assert.Equal("Absender Test <absender@mail.example>", m.RtfAn.Text)
                       Assert.Equal("Re: " & t, m.RtfBetreff.Text)
                       Assert.Contains("Hallo aus " & t, m.RtfBody.Text)
                       ' 52 recipients (the address list had room for 51); the same one, so the server delivers one mail
                       m.RtfAn.Text = String.Join("; ", Enumerable.Repeat(Adr, 52))
                       ' The path is added to the attachment list directly, without a file dialog.
                       m.LstAnlagen.Items.Add(anl)
                       ' Ctrl+Enter on the window sends the mail.
                       Taste(m, Keys.Control Or Keys.Enter)
                       Dim an = AufServer("Re: " & t, , 20)
                       ' Since all 52 recipients are the same address, the server delivers a
                       ' single mail; on failure the shown messages are listed.
                       Assert.True(an.Count = 1, String.Join(vbLf, Ui.Gezeigt))
                       ' The To header still holds all 52 entries.
                       Assert.Equal(52, an(0).To.Count)
                       ' In-Reply-To is the Message-Id that Mail gave the original.
                       Assert.Equal("<" & t & "@mail.example>", an(0).Headers("In-Reply-To"))
                       Assert.DoesNotContain(vbLf & vbLf, an(0).TextBody.Trim)   ' no blank line after each quoted line
                       ' The sent attachment keeps the file name of the temp file.
                       Assert.Equal(t & ".txt", an(0).Attachments.Single.ContentDisposition.FileName)
                       ' A copy of the sent mail is stored locally in PpmGesendet.
                       Assert.Contains(Directory.GetFiles(Module1.PpmGesendet), Function(d) File.ReadAllText(d).Contains("Subject: Re: " & t))
                   Finally
                       Schließen(p, k, anl)
                       Aufräumen(t)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub J29_ImapBaumLesenUndLöschenInDenPapierkorb()
        Dim t = Tag("J29"), k = ""
        Ui.Run(Sub()
                   Try
                       ' Appended straight into INBOX, with no SMTP and no wait.
                       Senden(t, "INBOX")
                       k = Konto("j29test.imap")
                       Dim m = ImapÖffnen("j29test.imap")
                       Dim namen = m.tv.Nodes.Cast(Of TreeNode).Select(Function(n) n.Name).ToList
                       ' Subset(expected superset, actual): the four standard folders must be
                       ' among the tree's node names.
                       Assert.Subset(namen.ToHashSet, {"INBOX", "Drafts", "Sent", "Trash"}.ToHashSet)
                       Assert.Equal("INBOX", m.tv.SelectedNode.Name)
                       ' Right on the selected INBOX node shows the folder's mail list.
                       Taste(m.tv, Keys.Right)
                       Dim i = m.LstImap.Items.Cast(Of String).ToList.FindIndex(Function(s) s.Contains(t))
                       m.LstImap.SelectedIndex = i
                       Taste(m.LstImap, Keys.Enter)
                       Assert.Contains("Hallo aus " & t, m.RtfBody.Text)
                       Assert.Equal({"anlage.txt"}, m.LstAnlagen.Items.Cast(Of String).ToArray)
                       ' Escape from the body goes back to the list.
                       Taste(m.RtfBody, Keys.Escape)
                       Assert.True(m.LstImap.Visible)
                       Taste(m.LstImap, Keys.Delete)
                       ' Escape again only if the list stayed visible after Delete.
                       If m.LstImap.Visible Then Taste(m.LstImap, Keys.Escape)
                       Assert.Empty(AufServer(t))
                       ' No waiting here: the mail must already be gone from INBOX and present
                       ' once in Trash.
                       Assert.Single(AufServer(t, "Trash"))
                   Finally
                       Schließen(k)
                       Aufräumen(t)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub FalschesPasswortGibtDieMeldungDesProgramms()
        Dim p = "", k = ""
        Ui.Run(Sub()
                   Try
                       ' Both accounts get the wrong password "falsch": one for POP3, one for
                       ' IMAP.
                       p = Konto("j00falsch.konto", "falsch") : k = Konto("j00falsch.imap", "falsch")
                       Dim m = MailsÖffnen()
                       Taste(m.lsvOrdner, Keys.F9)
                       ' The failed POP3 login is reported with the program's own message.
                       Assert.Equal("Die Anmeldung an mail.example ist fehlgeschlagen!", Ui.Gezeigt.Last)
                       ' Closes the local window before the IMAP one is opened.
                       Schließen()
                       m = ImapÖffnen("j00falsch.imap")
                       Assert.Equal("Der Server ist unbekannt oder keine Internetverbindung da!", Ui.Gezeigt.Last)
                       ' After the failed IMAP login the window is not visible.
                       Assert.False(m.Visible)
                   Finally
                       Schließen(p, k)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub EntwurfWirdGespeichertWiederGeöffnetUndGesendet()
        Dim t = Tag("Entwurf"), k = ""
        Ui.Run(Sub()
                   Try
                       k = Konto("j28entwurf.konto")
                       Dim m = MailsÖffnen()
                       ' Ctrl+M on the folder list starts a new mail.
                       Taste(m.lsvOrdner, Keys.Control Or Keys.M)
                       m.RtfAn.Text = Adr : m.RtfBetreff.Text = t : m.RtfBody.Text = "Entwurfstext " & t
                       File.Delete(Module1.tMarkenDatei)     ' a new user's first draft: no bookmark file yet
                       Taste(m.RtfBody, Keys.Control Or Keys.S)
                       ' Ctrl+S has stored exactly one draft file holding the tag.
                       Dim d = Directory.GetFiles(Module1.PpmEntwürfe).Single(Function(x) File.ReadAllText(x).Contains(t))
                       OrdnerÖffnen(m, "entwürfe")
                       MailWählen(m, t)
                       ' Enter on a draft opens it for editing, not read-only.
                       Taste(m.LsvMails, Keys.Enter)
                       Assert.False(m.RtfBody.ReadOnly)
                       Assert.Equal(Adr, m.RtfAn.Text.Trim)
                       Assert.Equal(t, m.RtfBetreff.Text)
                       Assert.Contains("Entwurfstext " & t, m.RtfBody.Text)
                       ' Opening the draft removes its file, so it cannot be sent and kept at the
                       ' same time.
                       Assert.False(File.Exists(d))
                       Taste(m, Keys.Control Or Keys.Enter)
                       ' The sent draft arrives once; Aufräumen removes it and any Sent copy.
                       Assert.Single(AufServer(t, , 20))
                   Finally
                       Schließen(k)
                       Aufräumen(t)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AdressauswahlFülltAnUndGibtDenFokusZurück()
        Dim k = ""
        Ui.Run(Sub()
                   Try
                       k = Konto("j28wahl.konto")
                       Dim m = MailsÖffnen()
                       Taste(m.lsvOrdner, Keys.Control Or Keys.M)
                       m.RtfAn.Focus()
                       ' Space in the To field opens the address list and moves the focus to it.
                       Taste(m.RtfAn, Keys.Space)
                       Assert.True(m.Lsv.Focused)
                       m.Lsv.Items(0).Selected = True
                       Taste(m.Lsv, Keys.Enter)
                       Assert.Equal(m.Lsv.Items(0).Text.Split(" "c).Last & ";", m.RtfAn.Text.Trim)
                       ' After the choice the focus is back in the To field.
                       Assert.True(m.RtfAn.Focused)
                       Ui.Antwort = DialogResult.No      ' sna: leave the mail without saving
                       Taste(m.RtfBody, Keys.Escape)
                   Finally
                       Schließen(k)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ImapOrdnerAnlegenMailHineinkopierenUndLöschen()
        ' o is "J29o" plus the tag's 8 hex digits, e.g. "J29o1a2b3c4d".
        Dim t = Tag("J29o"), k = "", o = "J29o" & t.Substring(5)
        Ui.Run(Sub()
                   Try
                       Senden(t, "INBOX")
                       k = Konto("j29ordner.imap")
                       Dim m = ImapÖffnen("j29ordner.imap")
                       Ui.Eingabe = o
                       ' Ctrl+N in the tree creates a server folder named by the prepared answer.
                       Taste(m.tv, Keys.Control Or Keys.N)
                       ' Nodes(o) looks the node up by its Name key and gives Nothing when absent.
                       Assert.NotNull(m.tv.Nodes(o))
                       Assert.Equal("INBOX", m.tv.SelectedNode.Name)   ' the tree is built anew after the name dialog
                       Taste(m.tv, Keys.Right)
                       m.LstImap.SelectedIndex = m.LstImap.Items.Cast(Of String).ToList.FindIndex(Function(x) x.Contains(t))
                       ' Space takes the mail, Escape goes back to the tree, and Ctrl+V on the new
                       ' folder puts a copy there.
                       Taste(m.LstImap, Keys.Space)
                       Taste(m.LstImap, Keys.Escape)
                       m.tv.SelectedNode = m.tv.Nodes(o)
                       Taste(m.tv, Keys.Control Or Keys.V)
                       Assert.Single(AufServer(t, o))
                       ' INBOX still holds the mail, so it was copied, not moved.
                       Assert.Single(AufServer(t))
                       Ui.Antwort = DialogResult.Yes
                       Taste(m.tv, Keys.Delete)
                       ' After Yes the folder's node is gone and the selection returns to INBOX.
                       Assert.Null(m.tv.Nodes(o))
                       Assert.Equal("INBOX", m.tv.SelectedNode.Name)
                       Taste(m.tv, Keys.Delete)
                       ' INBOX cannot be deleted: the program lists it as not deletable and keeps
                       ' its node.
                       Assert.StartsWith("Folgende Ordner können nicht gelöscht werden:", Ui.Gezeigt.Last)
                       Assert.NotNull(m.tv.Nodes("INBOX"))
                   Finally
                       Schließen(k)
                       Aufräumen(t)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ImapGesendeteMailUndEntwurfLiegenAufDemServer()
        Dim t = Tag("J29s"), k = ""
        Ui.Run(Sub()
                   Try
                       k = Konto("j29senden.imap")
                       Dim m = ImapÖffnen("j29senden.imap")
                       ' Ctrl+M in the IMAP tree starts a new mail.
                       Taste(m.tv, Keys.Control Or Keys.M)
                       m.RtfAn.Text = Adr : m.RtfBetreff.Text = t & " Entwurf" : m.RtfBody.Text = "Text " & t
                       Taste(m.RtfBody, Keys.Control Or Keys.S)
                       ' The draft is on the server in Drafts at once, so no waiting is needed.
                       Assert.Single(AufServer(t & " Entwurf", "Drafts"))
                       ' The focus goes back to the tree, so the next Ctrl+M starts a second mail.
                       m.tv.Focus()
                       Taste(m.tv, Keys.Control Or Keys.M)
                       m.RtfAn.Text = Adr : m.RtfBetreff.Text = t : m.RtfBody.Text = "Text " & t
                       Taste(m, Keys.Control Or Keys.Enter)
                       ' The sent copy lies in Sent right away; delivery to INBOX is awaited for
                       ' up to 20 s.
                       Assert.Single(AufServer(t, "Sent"))
                       Assert.Single(AufServer(t, , 20))
                   Finally
                       Schließen(k)
                       Aufräumen(t)
                   End Try
               End Sub)
    End Sub
End Class
