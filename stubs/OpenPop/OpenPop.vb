' Replacement for OpenPop.NET (not served by any registry here): the members Easys calls, with
' OpenPop's names and meaning. POP3 goes through MailKit, MIME parsing through MimeKit; a Message
' keeps the raw bytes it was made from, and Save writes them back unchanged.
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.IO
Imports System.Linq
Imports MimeKit

Namespace OpenPop.Pop3
    Public Class Pop3Client
        Implements IDisposable
        Private ReadOnly C As New MailKit.Net.Pop3.Pop3Client

        ''' <summary>useSsl = TLS from the start (POP3S), otherwise plain.</summary>
        Public Sub Connect(hostname As String, port As Integer, useSsl As Boolean)
            C.Connect(hostname, port, If(useSsl, MailKit.Security.SecureSocketOptions.SslOnConnect, MailKit.Security.SecureSocketOptions.None))
        End Sub

        ''' <summary>One login with USER/PASS (APOP where the server offers it), as OpenPop does; MailKit would try each SASL mechanism in turn.</summary>
        Public Sub Authenticate(username As String, password As String)
            C.AuthenticationMechanisms.Clear()
            C.Authenticate(username, password)
        End Sub

        Public Function GetMessageCount() As Integer
            Return C.Count
        End Function

        ''' <summary>messageNumber counts from 1, as in POP3.</summary>
        Public Function GetMessage(messageNumber As Integer) As OpenPop.Mime.Message
            Using s = C.GetStream(messageNumber - 1), m As New MemoryStream
                s.CopyTo(m)
                Return New OpenPop.Mime.Message(m.ToArray)
            End Using
        End Function

        ''' <summary>Marks the message; the server deletes it when the session ends with Disconnect.</summary>
        Public Sub DeleteMessage(messageNumber As Integer)
            C.DeleteMessage(messageNumber - 1)
        End Sub

        Public Sub Disconnect()
            C.Disconnect(True)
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

Namespace OpenPop.Mime.Header
    Public Class RfcMailAddress
        Public Property Address As String = ""
        Public Property DisplayName As String = ""
        Public Overrides Function ToString() As String
            Return If(DisplayName = "", Address, """" & DisplayName & """ <" & Address & ">")
        End Function
    End Class

    Public Class MessageHeader
        Public Property From As New RfcMailAddress
        Public Property [To] As New List(Of RfcMailAddress)
        Public Property Cc As New List(Of RfcMailAddress)
        Public Property ReplyTo As RfcMailAddress
        Public Property DispositionNotificationTo As New List(Of RfcMailAddress)
        Public Property Subject As String = ""
        ''' <summary>In UTC.</summary>
        Public Property DateSent As Date
        ''' <summary>Without the angle brackets; Nothing when the mail has none.</summary>
        Public Property MessageId As String
        Public Property References As New List(Of String)
        ''' <summary>Every header line of the mail by name (OpenPop keeps only the ones it does not parse).</summary>
        Public Property UnknownHeaders As New NameValueCollection
    End Class
End Namespace

Namespace OpenPop.Mime
    Public Class MessagePart
        Friend P As MimePart
        Public ReadOnly Property FileName As String
            Get
                Return If(P.FileName, "(no name)")
            End Get
        End Property
        Public Function GetBodyAsText() As String
            Return DirectCast(P, TextPart).Text
        End Function
        ''' <summary>Writes the decoded content.</summary>
        Public Sub Save(file As FileInfo)
            Using s = file.Create
                P.Content.DecodeTo(s)
            End Using
        End Sub
    End Class

    Public Class Message
        Private ReadOnly M As MimeMessage
        Public ReadOnly Property RawMessage As Byte()
        Public ReadOnly Property Headers As New Header.MessageHeader

        Public Sub New(rawMessageContent As Byte())
            RawMessage = rawMessageContent
            Using s As New MemoryStream(rawMessageContent)
                M = MimeMessage.Load(s)
            End Using
            Dim dnt As InternetAddressList = Nothing
            InternetAddressList.TryParse(If(M.Headers(HeaderId.DispositionNotificationTo), ""), dnt)
            With Headers
                .From = If(Liste(M.From).FirstOrDefault, .From)
                .To = Liste(M.To)
                .Cc = Liste(M.Cc)
                .ReplyTo = Liste(M.ReplyTo).FirstOrDefault
                If dnt IsNot Nothing Then .DispositionNotificationTo = Liste(dnt)
                .Subject = If(M.Subject, "")
                .DateSent = M.Date.UtcDateTime
                .MessageId = M.MessageId
                .References = M.References.ToList
                For Each h In M.Headers : .UnknownHeaders.Add(h.Field, h.Value) : Next
            End With
        End Sub

        Private Shared Function Liste(l As InternetAddressList) As List(Of Header.RfcMailAddress)
            Return l.Mailboxes.Select(Function(a) New Header.RfcMailAddress With {.Address = a.Address, .DisplayName = If(a.Name, "")}).ToList
        End Function

        Public Shared Function Load(file As FileInfo) As Message
            Return New Message(System.IO.File.ReadAllBytes(file.FullName))
        End Function

        Public Sub Save(file As FileInfo)
            System.IO.File.WriteAllBytes(file.FullName, RawMessage)
        End Sub

        Public Function FindAllAttachments() As List(Of MessagePart)
            Return M.Attachments.OfType(Of MimePart).Select(Function(p) New MessagePart With {.P = p}).ToList
        End Function

        Public Function FindFirstPlainTextVersion() As MessagePart
            Return Teil(M.BodyParts.OfType(Of TextPart).FirstOrDefault(Function(t) t.IsPlain AndAlso Not t.IsAttachment))
        End Function

        Public Function FindFirstHtmlVersion() As MessagePart
            Return Teil(M.BodyParts.OfType(Of TextPart).FirstOrDefault(Function(t) t.IsHtml AndAlso Not t.IsAttachment))
        End Function

        Private Shared Function Teil(p As MimePart) As MessagePart
            Return If(p Is Nothing, Nothing, New MessagePart With {.P = p})
        End Function
    End Class
End Namespace
