''' <summary>
''' A form that drives an audio CD by sending MCI command strings through mciSendString and reading
''' their text replies. Keyboard shortcuts and buttons lead to the same handlers, and Shown clicks
''' Play by itself so that playback starts at once. The first Play click opens the device, sets the
''' time format to milliseconds and reads the track count into titelTotal. The Play button's text
''' (Start, Pause, Weiter) holds the play state. Next and previous work in three steps: ask for the
''' current track, ask for a neighbouring track's start position, then play from that position.
''' </summary>
Public Class CdPlayer

    Private Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpstrCommand As String, ByVal lpstrReturnString As String,
                                          ByVal uReturnLength As Integer, ByVal hwndCallback As IntPtr) As Integer

    Private callback As Integer = 0
    ''' <summary>
    ''' Holds the last non-zero track number read by cdTitel. CmdPlay_Click also sets it to the
    ''' number parsed from Delname.
    ''' </summary>
    Private CdTitelNummer As Integer = 0
    Private returnstring As String = ""
    ''' <summary>
    ''' Zero until the first Play click has probed the disc, which is why that probe runs only once.
    ''' </summary>
    Private titelTotal As Integer = 0
    Private VonVorne As Integer = 0
    Private Sub CdPlayer_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyData includes the modifier bits, so each shifted letter needs its own case. The sum
        ' Keys.A + Keys.Shift is the value for Shift+A.
        Select Case e.KeyData
            Case Keys.Escape, Keys.A, Keys.A + Keys.Shift
                CmdStop.PerformClick()
            Case Keys.W, Keys.P, Keys.P + Keys.Shift, Keys.W + Keys.Shift
                CmdPlay.PerformClick()
            Case Keys.R, Keys.R + Keys.Shift
                CmdReview()
            Case Keys.S, Keys.S + Keys.Shift
                CmdCue()
            Case Keys.N, Keys.N + Keys.Shift
                CmdNächster.PerformClick()
            Case Keys.V, Keys.V + Keys.Shift
                CmdVorher.PerformClick()
            ' Only Ctrl+Shift+T reaches this case. SuppressKeyPress keeps the key press from going
            ' on to the focused control.
            Case Keys.T + Keys.Shift + Keys.Control
                e.SuppressKeyPress = True
                TöneAnAus()
            ' Plain L and Ctrl+Shift+L match here, but Shift+L alone does not.
            Case Keys.L, Keys.L + Keys.Shift + Keys.Control
                Process.Start(LautstärkeProgramm)
        End Select

    End Sub
    Private Sub CdPlayer_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' "Start" makes the first Play click take the start branch.
        CmdPlay.Text = "Start"
        TotalTracks()
        CmdPlay.Focus()

    End Sub
    Private Sub CdPlayer_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Starts playback without any user action as soon as the form is visible.
        CmdPlay.PerformClick()

    End Sub
    Private Sub cdTitel()
        'Holt die Nummer des Tracks

        Dim lokalesPosition As Long = 0
        Dim lokalesActivehandle As Long
        Dim returnstring As String = Space(128)
        Dim cmdText As String = "status cdaudio current track"
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)

        ' Val reads the leading digits of the space-padded reply. A zero means no usable answer,
        ' so the previous track number is kept.
        If Val(returnstring) <> 0 Then
            CdTitelNummer = Val(returnstring)
        End If
        ' Gives, for example, "Titel 3 von 12".
        LblTitelNr.Text = "Titel " & CdTitelNummer & " von " & titelTotal
    End Sub

    Private Sub CmdCueV_Click(sender As Object, e As EventArgs) Handles CmdCueV.Click
        CmdCue()
    End Sub
    Private Sub CmdCue()

        ' With the time format in milliseconds, this is a jump of 20 seconds. For example, a
        ' position of 65000 plays from 85000.
        Dim neuePosition As Long = mciCurPos() + 20000
        Dim Activehandle As Long
        Dim result As Long
        Dim lokalesPosition1 As Long = 0
        Dim lokalesActivehandle1 As Long

        Dim returnstring As String = Space(128)
        Dim cmdText1 As String = "play cdaudio from " & neuePosition
        lokalesActivehandle1 = mciSendString(cmdText1, returnstring, 128, result)
    End Sub

    Private Sub CmdNächster_Click(sender As Object, e As EventArgs) Handles CmdNächster.Click
        Dim lokalesPosition As Long = 0
        Dim lokalesActivehandle As Long

        Dim titelWert As Long
        'Holt die Nummer des Tracks

        Dim returnstring As String = Space(128)
        Dim cmdText As String = "status cdaudio current track"
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        If Val(returnstring) = 0 Then
            Exit Sub
        Else
            ' For example, if the current track is 4, the next step asks for the start of track 5.
            titelWert = Val(returnstring) + 1
        End If

        cmdText = "status cdaudio position track " & titelWert
        ' A track after the last one fails and leaves the buffer as it was, so it is emptied first.
        returnstring = Space(128)
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)

        titelWert = Val(returnstring)
        ' No start position was returned, as past the last track, so playback goes on unchanged.
        If titelWert = 0 Then Exit Sub

        cmdText = "play cdaudio from " & titelWert
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        cdTitel()
    End Sub
    Private Sub CmdPlay_Click(sender As Object, e As EventArgs) Handles CmdPlay.Click
        Dim lokalesPosition As Long = 0
        Dim lokalesActivehandle As Long

        Dim returnstring As String = Space(128)
        Dim cmdText As String
        ' On the first call the code plays from -1 and takes the track reported then as the total
        ' count, then stops.
        If titelTotal = 0 Then
            cmdText = "open cdaudio"
            lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
            cmdText = "set cdaudio time format milliseconds"
            lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
            cmdText = "play cdaudio from -1"
            lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
            cdTitel()
            titelTotal = CdTitelNummer
            cmdText = "stop cdaudio"
            lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
            cdTitel()
        End If
        If CmdPlay.Text = "Start" Then
            CmdPlay.Text = "Pause"
            ' For example, with a Delname of "Track07.cda", InStr returns 1 and Mid reads the two
            ' characters from position 6, "07", giving 7.
            Dim seite As Integer = InStr(Delname.ToLower, "track")
            CdTitelNummer = Val(Mid(Delname, seite + 5, 2))
            cmdText = "open cdaudio"
            lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
            cmdText = "set cdaudio time format milliseconds"
            lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
            ' Each Next click moves one track on from the current one. For track 3 that means two
            ' clicks, from track 1 to 2 and then to 3.
            If CdTitelNummer > 1 Then
                For i = 2 To CdTitelNummer
                    CmdNächster.PerformClick()
                Next
            Else
                ' Track 1, or no parsable number, plays from the current position.
                cmdText = "play cdaudio"
                lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
            End If
        ElseIf CmdPlay.Text = "Pause" Then
            CmdPlay.Update()
            CmdPlay.Text = "Weiter"
            cmdText = "pause cdaudio"
            lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        ElseIf CmdPlay.Text = "Weiter" Then
            CmdPlay.Update()
            CmdPlay.Text = "Pause"
            cmdText = "resume cdaudio"
            lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)

        End If
    End Sub
    Private Sub CmdRev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRev.Click
        CmdReview()
    End Sub
    Private Sub CmdReview()
        ' Moves 20 seconds back from the reported position. Within the first 20 seconds it does
        ' nothing.
        Dim neuePosition As Long = mciCurPos() - 20000
        If neuePosition <= 0 Then Exit Sub
        Dim Activehandle As Long
        Dim result As Long
        Dim lokalesPosition1 As Long = 0
        Dim lokalesActivehandle1 As Long

        Dim returnstring As String = Space(128)
        Dim cmdText1 As String = "play cdaudio from " & neuePosition
        lokalesActivehandle1 = mciSendString(cmdText1, returnstring, 128, result)
    End Sub
    Private Sub CmdStop_Click(sender As Object, e As EventArgs) Handles CmdStop.Click
        Dim lokalesPosition As Long = 0
        Dim lokalesActivehandle As Long
        Dim returnstring As String = Space(128)
        ' The device is stopped and closed before the form closes, so Escape and A end the program
        ' as well.
        Dim cmdText As String = "stop cdaudio"
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        cmdText = "close cdaudio"
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        Me.Close()
    End Sub
    Private Sub CmdVorher_Click1(sender As Object, e As EventArgs) Handles CmdVorher.Click
        Dim lokalesPosition As Long = 0
        Dim lokalesActivehandle As Long

        Dim titelWert As Long
        'Holt die Nummer des Tracks
        Dim returnstring As String = Space(128)
        Dim cmdText As String = "status cdaudio current track"
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        If Val(returnstring) = 0 Then
            Exit Sub
        Else
            ' Works like the Next handler but one track back. On track 1 it asks for track 0, and
            ' if the reply gives 0, the handler exits.
            titelWert = Val(returnstring) - 1
        End If
        cmdText = "status cdaudio position track " & titelWert
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        titelWert = Val(returnstring)
        If titelWert = 0 Then Exit Sub
        cmdText = "play cdaudio from " & titelWert
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        cdTitel()
    End Sub

    Private Sub TotalTracks()
        Dim lokalesPosition As Long = 0
        Dim lokalesActivehandle As Long

        Dim titelWert As Long
        'Holt die Nummer des Tracks
        Dim returnstring As String = Space(128)
        Dim cmdText As String = "status cdaudio current track"
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        If Val(returnstring) = 0 Then
            Exit Sub
        Else
            titelWert = Val(returnstring) - 1
        End If
        cmdText = "status cdaudio position track " & titelWert
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        ' Starts one millisecond before the earlier track's start. For example, a start of 180000
        ' plays from 179999.
        titelWert = Val(returnstring) - 1
        If titelWert = 0 Then Exit Sub
        cmdText = "play cdaudio from " & titelWert
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        cmdText = "status cdaudio position track " & titelWert
        lokalesActivehandle = mciSendString(cmdText, returnstring, 128, lokalesPosition)
        ' Ends by refreshing the track label. The handler exits early if either status reply reads
        ' as 0.
        cdTitel()
    End Sub
    'Function to determine the time the device is stopped with 
    Public Function mciCurPos() As Long
        Dim Ret As String
        Dim Strg As String
        ' The buffer size passed to mciSendString comes from Len(Ret), so the two always match.
        Ret = Space$(255)
        On Error Resume Next
        Strg = "status cdaudio position"
        mciSendString(Strg, Ret, Len(Ret), 0)

        ' Gives 0 when the reply has no leading number.
        mciCurPos = Val(Ret)

    End Function
    Private Sub CmdLautstärke_Click(sender As Object, e As EventArgs) Handles CmdLautstärke.Click
        ' Does the same thing as the L shortcut.
        Process.Start(LautstärkeProgramm)
    End Sub
End Class
