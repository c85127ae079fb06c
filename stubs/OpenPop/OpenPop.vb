' TEMPORARY SKELETON - replaced by the MailKit-backed implementation.
Imports System.Collections.Generic
Imports System.IO
Namespace OpenPop
    Friend Module Placeholder
    End Module
End Namespace
Namespace OpenPop.Common
    Friend Module Placeholder
    End Module
End Namespace
Namespace OpenPop.Pop3
    Public Class Pop3Client
        Implements System.IDisposable
        Public Sub Connect(host As String, port As Integer, useSsl As Boolean)
        End Sub
        Public Sub Authenticate(user As String, password As String)
        End Sub
        Public Function GetMessageCount() As Integer
        End Function
        Public Function GetMessage(messageNumber As Integer) As OpenPop.Mime.Message
            Return Nothing
        End Function
        Public Sub DeleteMessage(messageNumber As Integer)
        End Sub
        Public Sub Disconnect()
        End Sub
        Public Sub Dispose() Implements System.IDisposable.Dispose
        End Sub
    End Class
End Namespace
Namespace OpenPop.Mime.Header
    Public Class RfcMailAddress
        Public Property Address As String
        Public Property DisplayName As String
    End Class
    Public Class MessageHeader
        Public Property From As RfcMailAddress
        Public Property [To] As New List(Of RfcMailAddress)
        Public Property Cc As New List(Of RfcMailAddress)
        Public Property Subject As String
        Public Property DateSent As Date
        Public Property MessageId As String
    End Class
End Namespace
Namespace OpenPop.Mime
    Public Class MessagePart
        Public Property FileName As String
        Public Property Body As Byte()
    End Class
    Public Class Message
        Public Property Headers As OpenPop.Mime.Header.MessageHeader
        Public Shared Function Load(file As FileInfo) As Message
            Return Nothing
        End Function
        Public Sub Save(file As FileInfo)
        End Sub
        Public Function FindAllAttachments() As List(Of MessagePart)
            Return Nothing
        End Function
    End Class
End Namespace
