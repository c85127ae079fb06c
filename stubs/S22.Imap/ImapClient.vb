' Replacement for S22.Imap (not served by any registry here): the members Easys calls, with S22's
' names and meaning, handing the work on to MailKit/MimeKit. Messages come back as System.Net.Mail.MailMessage.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports MailKit
Imports MailKit.Search
Imports MailKit.Security
Imports MimeKit
Imports NM = System.Net.Mail

Namespace S22.Imap
    ''' <summary>
    ''' The constructor connects and logs in once, and every later call works on that one MailKit
    ''' connection, with a mailbox of Nothing meaning the inbox. Search, fetch, copy, move, delete
    ''' and expunge first pass through Offen, which selects the mailbox read-write unless it already
    ''' is, so the mailbox stays open for the next call. UIDs travel as plain UInteger and are
    ''' wrapped in MailKit UniqueIds on the way in. Fetched messages become System.Net.Mail messages
    ''' with addresses, headers, one body (plain text before HTML) and decoded attachments.
    ''' </summary>
    Public Enum AuthMethod
        Auto
    End Enum

    Public Class SearchCondition
        Friend Q As SearchQuery
        Public Shared Function All() As SearchCondition
            Return New SearchCondition With {.Q = SearchQuery.All}
        End Function
        Public Shared Function Unseen() As SearchCondition
            Return New SearchCondition With {.Q = SearchQuery.NotSeen}
        End Function
    End Class

    Public Class ImapClient
        Implements IDisposable
        Private ReadOnly C As New MailKit.Net.Imap.ImapClient

        ''' <summary>Connects and logs in; throws on failure. ssl = TLS from the start.</summary>
        Public Sub New(host As String, port As Integer, user As String, password As String, method As AuthMethod, ssl As Boolean)
            C.Connect(host, port, If(ssl, SecureSocketOptions.SslOnConnect, SecureSocketOptions.None))
            ' One login, as S22 does; MailKit would try each SASL mechanism in turn.
            C.AuthenticationMechanisms.Clear()
            C.Authenticate(user, password)
        End Sub

        Private Function Fach(mailbox As String) As IMailFolder
            Return If(mailbox Is Nothing, C.Inbox, C.GetFolder(mailbox))
        End Function

        ' The mailbox selected read-write, as S22 does before working on its messages.
        Private Function Offen(mailbox As String) As IMailFolder
            Dim f = Fach(mailbox)
            If Not f.IsOpen OrElse f.Access <> FolderAccess.ReadWrite Then f.Open(FolderAccess.ReadWrite)
            Return f
        End Function

        Private Shared Function Ids(uids As IEnumerable(Of UInteger)) As IList(Of UniqueId)
            Return uids.Select(Function(u) New UniqueId(u)).ToList
        End Function

        Public Function ListMailboxes() As IEnumerable(Of String)
            Return C.GetFolders(C.PersonalNamespaces(0)).Select(Function(f) f.FullName).OrderBy(Function(n) n, StringComparer.Ordinal).ToList
        End Function

        ' As S22's CREATE: a name with the server's separator ("Archiv.2024") is a path, missing parents are made.
        Public Sub CreateMailbox(mailbox As String)
            Dim sep = C.PersonalNamespaces(0).DirectorySeparator
            Dim f = C.GetFolder(C.PersonalNamespaces(0))
            Dim teile = mailbox.Split(sep)
            For i = 0 To teile.Length - 1
                If i < teile.Length - 1 Then
                    Try
                        f = C.GetFolder(String.Join(sep, teile, 0, i + 1)) : Continue For
                    Catch ex As FolderNotFoundException
                    End Try
                End If
                f = f.Create(teile(i), True)
            Next
        End Sub

        Public Sub DeleteMailbox(mailbox As String)
            C.GetFolder(mailbox).Delete()
        End Sub

        Public Sub RenameMailbox(mailbox As String, newName As String)
            Dim f = C.GetFolder(mailbox)
            f.Rename(f.ParentFolder, newName)
        End Sub

        Public Function StoreMessage(message As NM.MailMessage, Optional seen As Boolean = True, Optional mailbox As String = Nothing) As UInteger
            Dim id = Fach(mailbox).Append(MimeMessage.CreateFromMailMessage(message), If(seen, MessageFlags.Seen, MessageFlags.None))
            Return If(id.HasValue, id.Value.Id, 0UI)
        End Function

        Public Function Search(criteria As SearchCondition, Optional mailbox As String = Nothing) As IEnumerable(Of UInteger)
            Return Offen(mailbox).Search(criteria.Q).Select(Function(u) u.Id).ToList
        End Function

        Public Function GetMessages(uids As IEnumerable(Of UInteger), Optional seen As Boolean = True, Optional mailbox As String = Nothing) As IEnumerable(Of NM.MailMessage)
            Return uids.Select(Function(u) GetMessage(u, seen, mailbox)).ToList
        End Function

        ''' <summary>With seen = False the message keeps its unread state.</summary>
        Public Function GetMessage(uid As UInteger, Optional seen As Boolean = True, Optional mailbox As String = Nothing) As NM.MailMessage
            Dim f = Offen(mailbox)
            Dim mm = f.GetMessage(New UniqueId(uid))
            If seen Then f.AddFlags(New UniqueId(uid), MessageFlags.Seen, True)
            Dim m As New NM.MailMessage With {.Subject = If(mm.Subject, ""), .Body = If(mm.TextBody, If(mm.HtmlBody, "")),
                .IsBodyHtml = mm.TextBody Is Nothing AndAlso mm.HtmlBody IsNot Nothing}
            Dim v = Adressen(mm.From)
            If v.Count > 0 Then m.From = v(0)
            For Each a In Adressen(mm.To) : m.To.Add(a) : Next
            For Each a In Adressen(mm.Cc) : m.CC.Add(a) : Next
            For Each a In Adressen(mm.ReplyTo) : m.ReplyToList.Add(a) : Next
            For Each h In mm.Headers : m.Headers.Add(h.Field, h.Value) : Next
            For Each p In mm.Attachments.OfType(Of MimePart)()
                Dim s As New MemoryStream
                p.Content.DecodeTo(s) : s.Position = 0
                m.Attachments.Add(New NM.Attachment(s, If(p.FileName, "Anlage")))
            Next
            Return m
        End Function

        ' Addresses System.Net.Mail cannot take are left out.
        Private Shared Function Adressen(l As InternetAddressList) As List(Of NM.MailAddress)
            Dim r As New List(Of NM.MailAddress)
            For Each a In l.Mailboxes
                Try
                    r.Add(New NM.MailAddress(a.Address, a.Name))
                Catch
                End Try
            Next
            Return r
        End Function

        Public Sub CopyMessages(uids As IEnumerable(Of UInteger), destination As String, Optional mailbox As String = Nothing)
            Offen(mailbox).CopyTo(Ids(uids), C.GetFolder(destination))
        End Sub

        Public Sub MoveMessages(uids As IEnumerable(Of UInteger), destination As String, Optional mailbox As String = Nothing)
            Offen(mailbox).MoveTo(Ids(uids), C.GetFolder(destination))
        End Sub

        Public Sub DeleteMessages(uids As IEnumerable(Of UInteger), Optional mailbox As String = Nothing)
            Offen(mailbox).AddFlags(Ids(uids), MessageFlags.Deleted, True)
        End Sub

        Public Sub Expunge(Optional mailbox As String = Nothing)
            Offen(mailbox).Expunge()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                If C.IsConnected Then C.Disconnect(True)
            Catch
            End Try
            C.Dispose()
        End Sub
    End Class
End Namespace
