' TEMPORARY SKELETON - replaced by the MailKit-backed implementation.
Imports System.Collections.Generic
Namespace S22.Imap
    Public Enum AuthMethod
        Auto
    End Enum
    Public Class SearchCondition
        Public Shared Function All() As SearchCondition
            Return New SearchCondition
        End Function
    End Class
    Public Class ImapClient
        Implements System.IDisposable
        Public Sub New(host As String, port As Integer, user As String, password As String, method As AuthMethod, ssl As Boolean)
        End Sub
        Public Function ListMailboxes() As IEnumerable(Of String)
            Return Nothing
        End Function
        Public Sub RenameMailbox(mailbox As String, newName As String)
        End Sub
        Public Function StoreMessage(message As System.Net.Mail.MailMessage, seen As Boolean, Optional mailbox As String = Nothing) As UInteger
        End Function
        Public Function Search(criteria As SearchCondition, Optional mailbox As String = Nothing) As IEnumerable(Of UInteger)
            Return Nothing
        End Function
        Public Function GetMessages(uids As IEnumerable(Of UInteger), Optional seen As Boolean = True, Optional mailbox As String = Nothing) As IEnumerable(Of System.Net.Mail.MailMessage)
            Return Nothing
        End Function
        Public Function GetMessage(uid As UInteger, Optional seen As Boolean = True, Optional mailbox As String = Nothing) As System.Net.Mail.MailMessage
            Return Nothing
        End Function
        Public Sub Dispose() Implements System.IDisposable.Dispose
        End Sub
    End Class
End Namespace
