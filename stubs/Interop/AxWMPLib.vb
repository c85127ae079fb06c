' Stands in for AxWMPLib/WMPLib (the Windows Media Player ActiveX control, wmp.dll): keeps the player's state,
' takes duration and position from the file (ffprobe, play clock) and hands the sound on to ffplay (Debian ffmpeg).
Namespace WMPLib
    Public Enum WMPPlayState
        wmppsUndefined = 0
        wmppsStopped = 1
        wmppsPaused = 2
        wmppsPlaying = 3
        wmppsMediaEnded = 8
        wmppsReady = 10
    End Enum
End Namespace

Namespace AxWMPLib
    Public Class _WMPOCXEvents_PlayStateChangeEvent
        Public newState As Integer
        Public Sub New(newState As Integer)
            Me.newState = newState
        End Sub
    End Class
    Public Delegate Sub _WMPOCXEvents_PlayStateChangeEventHandler(sender As Object, e As _WMPOCXEvents_PlayStateChangeEvent)

    Public Class AxWindowsMediaPlayer
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize
        Public Event PlayStateChange As _WMPOCXEvents_PlayStateChangeEventHandler
        ''' <summary>
        ''' OcxState and uiMode are only stored in this stub and no player interface is drawn,
        ''' whereas the real control shows its full controls when uiMode is "full".
        ''' </summary>
        Public Property OcxState As System.Windows.Forms.AxHost.State
        Public Property uiMode As String = "full"
        Public ReadOnly Property Ctlcontrols As New Controls(Me)
        Public ReadOnly Property currentMedia As New Media
        Public ReadOnly Property settings As New Settings(Me)
        Private Datei As String = ""
        Private Zustand As WMPLib.WMPPlayState = WMPLib.WMPPlayState.wmppsUndefined
        Private Spieler As Process
        Private Ab As Double
        Private ReadOnly Uhr As New Stopwatch

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        ' Setting URL starts playback, as the control's autoStart does.
        Public Property URL As String
            Get
                Return Datei
            End Get
            Set(value As String)
                Halt(0, WMPLib.WMPPlayState.wmppsStopped)
                Datei = If(value, "").Replace("\"c, IO.Path.DirectorySeparatorChar)
                currentMedia.duration = Dauer(Datei)
                If Datei <> "" Then Spiel(0)
            End Set
        End Property

        Public ReadOnly Property playState As WMPLib.WMPPlayState
            Get
                ' The end of the media is noticed only when playState is read here (directly,
                ' through Position or through the Controls members), so PlayStateChange with
                ' MediaEnded and then Stopped is raised during such a read, unlike the real
                ' control, which raises it by itself as playback finishes.
                If Zustand = WMPLib.WMPPlayState.wmppsPlaying AndAlso If(currentMedia.duration > 0, Ab + Uhr.Elapsed.TotalSeconds >= currentMedia.duration, Spieler Is Nothing OrElse Spieler.HasExited) Then
                    Halt(0, WMPLib.WMPPlayState.wmppsMediaEnded)
                    Halt(0, WMPLib.WMPPlayState.wmppsStopped)
                End If
                Return Zustand
            End Get
        End Property

        Friend Property Position As Double
            Get
                Dim z = playState
                Return Ab + Uhr.Elapsed.TotalSeconds
            End Get
            Set(value As Double)
                If playState = WMPLib.WMPPlayState.wmppsPlaying Then Spiel(value) Else Ab = value
            End Set
        End Property

        Friend Sub Spiel(sek As Double)
            Beende()
            Ab = Math.Max(0, sek)
            Try
                Spieler = Process.Start(New ProcessStartInfo("ffplay", String.Format(Globalization.CultureInfo.InvariantCulture, "-nodisp -autoexit -loglevel quiet -ss {0} -volume {1} ""{2}""", Ab, settings.volume, Datei)) With {.UseShellExecute = False, .CreateNoWindow = True})
            Catch
            End Try
            Uhr.Restart()
            Neu(WMPLib.WMPPlayState.wmppsPlaying)
        End Sub

        Friend Sub Halt(sek As Double, neuerZustand As WMPLib.WMPPlayState)
            Beende()
            Ab = sek
            Uhr.Reset()
            Neu(neuerZustand)
        End Sub

        Private Sub Neu(z As WMPLib.WMPPlayState)
            If z = Zustand Then Exit Sub
            Zustand = z
            RaiseEvent PlayStateChange(Me, New _WMPOCXEvents_PlayStateChangeEvent(z))
        End Sub

        Private Sub Beende()
            Try
                If Spieler IsNot Nothing AndAlso Not Spieler.HasExited Then Spieler.Kill()
            Catch
            End Try
            Spieler = Nothing
        End Sub

        Friend Shared Function Dauer(datei As String) As Double
            Try
                Dim p = Process.Start(New ProcessStartInfo("ffprobe", "-v error -show_entries format=duration -of csv=p=0 """ & datei & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True})
                Dim s = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Return Double.Parse(s.Trim, Globalization.CultureInfo.InvariantCulture)
            Catch
                Return 0
            End Try
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            Beende()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class Controls
        Private ReadOnly P As AxWindowsMediaPlayer
        Friend Sub New(p As AxWindowsMediaPlayer)
            Me.P = p
        End Sub
        Public Property currentPosition As Double
            Get
                Return P.Position
            End Get
            Set(value As Double)
                P.Position = value
            End Set
        End Property
        ' "" while stopped, as the control gives it.
        Public ReadOnly Property currentPositionString As String
            Get
                If P.playState <> WMPLib.WMPPlayState.wmppsPlaying AndAlso P.playState <> WMPLib.WMPPlayState.wmppsPaused Then Return ""
                Dim t = TimeSpan.FromSeconds(P.Position)
                Return If(t.TotalHours >= 1, t.ToString("h\:mm\:ss"), t.ToString("mm\:ss"))
            End Get
        End Property
        Public Sub play()
            If P.URL <> "" AndAlso P.playState <> WMPLib.WMPPlayState.wmppsPlaying Then P.Spiel(P.Position)
        End Sub
        Public Sub pause()
            If P.playState = WMPLib.WMPPlayState.wmppsPlaying Then P.Halt(P.Position, WMPLib.WMPPlayState.wmppsPaused)
        End Sub
        Public Sub [stop]()
            P.Halt(0, WMPLib.WMPPlayState.wmppsStopped)
        End Sub
    End Class

    Public Class Media
        Public Property duration As Double
    End Class

    Public Class Settings
        Private ReadOnly P As AxWindowsMediaPlayer
        Private Wert As Integer = 50
        Friend Sub New(p As AxWindowsMediaPlayer)
            Me.P = p
        End Sub
        ' A new volume reaches the running ffplay by starting it again at the same spot.
        Public Property volume As Integer
            Get
                Return Wert
            End Get
            Set(value As Integer)
                Wert = value
                If P.playState = WMPLib.WMPPlayState.wmppsPlaying Then P.Spiel(P.Position)
            End Set
        End Property
    End Class
End Namespace
