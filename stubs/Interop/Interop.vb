' TEMPORARY SKELETON
Namespace WMPLib
    Public Enum WMPPlayState
        wmppsUndefined = 0
        wmppsStopped = 1
        wmppsPaused = 2
        wmppsPlaying = 3
        wmppsMediaEnded = 8
    End Enum
End Namespace
Namespace AxWMPLib
    Public Class _WMPOCXEvents_PlayStateChangeEvent
        Public newState As Integer
        Public Sub New(state As Integer)
            newState = state
        End Sub
    End Class
    Public Delegate Sub _WMPOCXEvents_PlayStateChangeEventHandler(sender As Object, e As _WMPOCXEvents_PlayStateChangeEvent)
    Public Class Controls
        Public Property currentPosition As Double
        Public ReadOnly Property currentPositionString As String
            Get
                Return ""
            End Get
        End Property
        Public Sub play()
        End Sub
        Public Sub pause()
        End Sub
        Public Sub [stop]()
        End Sub
    End Class
    Public Class Media
        Public Property duration As Double
    End Class
    Public Class Settings
        Public Property volume As Integer
    End Class
    Public Class AxWindowsMediaPlayer
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize
        Public Event PlayStateChange As _WMPOCXEvents_PlayStateChangeEventHandler
        Public Property OcxState As System.Windows.Forms.AxHost.State
        Public Property URL As String
        Public Property uiMode As String
        Public Property playState As WMPLib.WMPPlayState
        Public ReadOnly Property Ctlcontrols As New Controls
        Public ReadOnly Property currentMedia As New Media
        Public ReadOnly Property settings As New Settings
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
Namespace Shell32
    Public Class FolderItem
    End Class
    Public Class Folder
        Public Function ParseName(name As String) As FolderItem
            Return Nothing
        End Function
        Public Function GetDetailsOf(item As Object, column As Integer) As String
            Return ""
        End Function
    End Class
    Public Class Shell
        Public Function [NameSpace](dir As Object) As Folder
            Return Nothing
        End Function
    End Class
End Namespace
Namespace WIA
    Public Enum WiaDeviceType
        ScannerDeviceType = 1
    End Enum
    Public Enum WiaImageIntent
        GrayscaleIntent = 2
    End Enum
    Public Enum WiaImageBias
        MaximizeQuality = 131072
    End Enum
    Public Class ImageFile
        Public Sub SaveFile(path As String)
        End Sub
    End Class
    Public Class CommonDialog
        Public Function ShowAcquireImage(Optional deviceType As WiaDeviceType = 0, Optional intent As WiaImageIntent = 0, Optional bias As WiaImageBias = 0, Optional formatID As String = "", Optional alwaysSelectDevice As Boolean = False, Optional useCommonUI As Boolean = True, Optional cancelError As Boolean = False) As ImageFile
            Return Nothing
        End Function
    End Class
End Namespace
