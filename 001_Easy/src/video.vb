''' <summary>
''' Plays a media file or playlist in an embedded Windows Media Player with its own controls hidden,
''' driven by buttons, a context menu and single keys. Fast forward and rewind are timers that move
''' the position 3 seconds per tick, and the Play handler cancels whichever of them is running. For
''' single files, the marks file holds one tab-separated line per file, and its tenth field is the
''' resume position. That line is read when the form is shown and rewritten when the form is left
''' with S or Escape. A status timer shows the elapsed time and, while WarteAufsEnde is set, moves
''' on through GDateien whenever a track ends.
''' </summary>
Public Class video

    Const a = "Ab Anfang"
    Const endeAudio = "Ende der Audiodatei"
    Const Minus = "- Lautstärke reduzieren"
    Const P = "Pause und Play"
    Const Plus = "+ Lautstärke erhöhen"
    Const R = "Rücklauf"
    Const S = "Stopp und Fenster schließen   ESCAPE"
    Const V = "Vorlauf"
    ''' <summary>
    ''' Nine zeros, each after a tab. With the file name in front this makes a marks line of ten
    ''' fields: index 0 is the name, 1 to 9 are marks, and index 9 is the resume position.
    ''' </summary>
    Const NeunNullMarkenc = vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0"
    ''' <summary>
    ''' Used both as the volume step and as the seconds ZumEndeSpringen keeps before the end.
    ''' </summary>
    Const Schritt = 5
    Dim AktNummer As Integer = 0
    ''' <summary>
    ''' Lauter and Leiser keep this between 5 and 100 in steps of 5, so from 80 it reaches 100 after
    ''' four raises.
    ''' </summary>
    Dim AktVol = 80
    Dim SndMarkenDatei As String = PpVerschiedenes & "sndmarken.txt"
    Dim SpielZeit As String = ""
    ''' <summary>
    ''' Holds the split marks line of the current file, or the zero default from LadeSndMarken.
    ''' </summary>
    Dim tm As Array

    Private Sub AxWindowsMediaPlayer1_PlayStateChange(sender As Object, e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles AxWindowsMediaPlayer1.PlayStateChange
        ' eine Funktion, die alles auffängt, was am Player passiert
        Select Case AxWindowsMediaPlayer1.playState
            Case WMPLib.WMPPlayState.wmppsPlaying
                ButPlay.Text = "Pause"
                ' The status timer is started here but not stopped on pause, so the label keeps
                ' updating.
                TimerStatus.Enabled = True
            Case WMPLib.WMPPlayState.wmppsPaused
                ButPlay.Text = "Play"
        End Select
    End Sub

    Private Sub ButAbAnfang_Click(sender As Object, e As EventArgs) Handles ButAbAnfang.Click
        ' Seeks to O, which the A key sets to 0 before it starts playback from a stopped state.
        AxWindowsMediaPlayer1.Ctlcontrols.currentPosition = O
    End Sub

    Private Sub ButCue_Click(sender As Object, e As EventArgs) Handles ButCue.Click
        ButPlay.Focus()
        ' Only one seek timer may run at a time, so rewind is cancelled before fast forward
        ' starts.
        TimerReview.Enabled = False
        TimerCue.Enabled = True
    End Sub

    ''' <summary>
    ''' The button toggles. When not playing, it cancels both seek timers and plays. While fast
    ''' forward runs, it only stops the timer and playback goes on. While rewind runs, it stops the
    ''' timer and plays. Otherwise it pauses.
    ''' </summary>
    Private Sub ButPlay_Click1(sender As Object, e As EventArgs) Handles ButPlay.Click
        If AxWindowsMediaPlayer1.playState <> WMPLib.WMPPlayState.wmppsPlaying Then
            TimerCue.Enabled = False
            TimerReview.Enabled = False
            AxWindowsMediaPlayer1.Ctlcontrols.play()
            Exit Sub
        End If
        If TimerCue.Enabled Then
            TimerCue.Enabled = False
            Exit Sub
        End If
        If TimerReview.Enabled Then
            TimerReview.Enabled = False
            AxWindowsMediaPlayer1.Ctlcontrols.play()
            Exit Sub
        End If
        AxWindowsMediaPlayer1.Ctlcontrols.pause()
    End Sub

    Private Sub ButReview_Click(sender As Object, e As EventArgs) Handles ButReview.Click
        ButPlay.Focus()
        TimerCue.Enabled = False
        TimerReview.Enabled = True
    End Sub

    Private Sub ButStop_Click(sender As Object, e As EventArgs) Handles ButStop.Click
        AxWindowsMediaPlayer1.Ctlcontrols.stop()
        Me.Close()
    End Sub

    Private Sub Cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles Cm.ItemClicked
        Cm.Close()
        Dim Wort As String = e.ClickedItem.ToString
        Select Case Wort
            Case a
                ButAbAnfang.PerformClick()
            Case endeAudio
                ZumEndeSpringen()
            Case Minus
                Leiser()
            Case P
                ButPlay.PerformClick()
            Case Plus
                Lauter()
            Case R
                ButReview.PerformClick()
            Case S
                ButStop.PerformClick()
            Case V
                ButCue.PerformClick()
        End Select
    End Sub

    Private Sub LadeSndMarken()
        ' tm is reset to all zeros first, so a file with no stored line, or audiobook mode, starts
        ' at position 0.
        Dim s As String = NeunNullMarkenc
        tm = s.ToString.Split(CType(vbTab, Char))
        If HörbuchIstAktiv Then Exit Sub
        If IO.File.Exists(SndMarkenDatei) Then
            Using sr As New IO.StreamReader(SndMarkenDatei)
                Do
                    s = sr.ReadLine
                    ' In VB a string equals Nothing when it is empty as well, so a blank line ends
                    ' the reading early.
                    If s = Nothing Then Exit Do
                    ' The loop does not stop at a match, so when several lines exist for the file
                    ' the last one wins.
                    If s.ToString.StartsWith(VideoDatei & vbTab) Then
                        tm = s.ToString.Split(CType(vbTab, Char))
                    End If
                Loop
            End Using
        Else
            ' Appends a zero line for this file so that SpeicherTextMarken later has a file to
            ' read.
            My.Computer.FileSystem.WriteAllText(SndMarkenDatei, VideoDatei & NeunNullMarkenc & vbCrLf, True)
        End If
    End Sub

    Private Sub Lauter()
        If AktVol >= 100 Then Exit Sub
        Xk()
        AktVol += Schritt
        AxWindowsMediaPlayer1.settings.volume = CInt(AktVol)
    End Sub

    Private Sub Leiser()
        If AktVol <= 5 Then Exit Sub
        Xk()
        AktVol -= Schritt
        AxWindowsMediaPlayer1.settings.volume = CInt(AktVol)
    End Sub

    ''' <summary>
    ''' Playlists are skipped, and so is the case where no marks were ever loaded. The new line is
    ''' written first into a .tmp file, then every line for other files is copied after it, so all
    ''' older lines for this file are dropped. For example, a position of 10 is stored as 8, while a
    ''' position of 3 or less is stored unchanged.
    ''' </summary>
    Private Sub SpeicherTextMarken()
        'Sprungmarke beim Verlassen unveränderecd,
        'damit beim auseinander gedriekten Event keine Neue geschrieben wird
        If VideoDatei.EndsWith(".m3u") OrElse tm Is Nothing Then Exit Sub
        'erstmal die Marke einsetzen
        tm(9) = AxWindowsMediaPlayer1.Ctlcontrols.currentPosition.ToString

        'Die hier gespeicherte Markenposition wird um 2 Sekunden zurückgenommen,
        'weil sonst die Text- und Audiowieder gabe, zu nahe am Markenpunkt liegt
        'und so die Überlappung der Töne, bei der Aufnahme vorkommt.
        If tm(9) > 3 Then tm(9) -= 2
        'Stringkonstruktion um die ausgegebene Zeit zu maskieren
        Dim RE As String = "" 'Rückgabeempfänger;
        Dim s As String = VideoDatei & vbTab
        For i = 1 To 9
            s = s & tm(i).ToString & vbTab
        Next
        s = s.Substring(0, s.Length - 1) 'Letztes Tab wegnehmen
        'Datei öffnen und Die maskierte Zeile reinschreiben
        Using sr As New IO.StreamReader(SndMarkenDatei)
            Using sw As New IO.StreamWriter(SndMarkenDatei & ".tmp")
                sw.Write(s) : sw.WriteLine() 'Reinschreiben, die neue Zeit
                Do
                    'und alles, was nicht veraltet ist wieder rausschreiben
                    RE = sr.ReadLine
                    If RE = Nothing Then Exit Do
                    If Not RE.ToString.StartsWith(VideoDatei & vbTab) Then
                        sw.Write(RE) : sw.WriteLine()  'wieder reinschreiben
                    End If
                    If RE.ToString.StartsWith(VideoDatei & vbTab) Then
                    End If
                Loop
            End Using
        End Using
        ' RenameFile takes only a new name, so the .tmp file becomes sndmarken.txt in its own
        ' folder and replaces the deleted original.
        FileSystem.Kill(SndMarkenDatei)
        My.Computer.FileSystem.RenameFile(SndMarkenDatei & ".tmp", "sndmarken.txt")
    End Sub

    Private Sub TimerCue_Tick(sender As Object, e As EventArgs) Handles TimerCue.Tick
        ' Fast forward moves 3 seconds per tick. Once that would pass the duration, the timer
        ' stops instead of seeking.
        Dim t As Single = CSng(AxWindowsMediaPlayer1.Ctlcontrols.currentPosition + 3)
        If t > AxWindowsMediaPlayer1.currentMedia.duration Then
            TimerCue.Enabled = False 'Das Ende halt
            xf()
        Else
            AxWindowsMediaPlayer1.Ctlcontrols.currentPosition = t
        End If
    End Sub

    Private Sub TimerStatus_Tick(sender As Object, e As EventArgs) Handles TimerStatus.Tick
        ' The label shows the total from TimerEinEinhalb followed by the elapsed time, and it
        ' shows only the elapsed time until that timer has fired.
        Lbl.Text = SpielZeit & AxWindowsMediaPlayer1.Ctlcontrols.currentPositionString
        'noch gar nicht gestartet
        'Wir wollen also auch ohne Pause aufs Ende warten
        'ohne Pause warten
        If Not WarteAufsEnde Then Exit Sub
        'ist nun gegeben
        If AxWindowsMediaPlayer1.Ctlcontrols.currentPositionString <> "" Then Exit Sub
        'wenn wir also auf das Ende warten
        'und wir angekommen sind String = ""
        'so machen wir also Folgendes
        TimerStatus.Enabled = False
        'Ist es die letzte Datei, dann ist Schluss
        If AktNummer = GDateienMax - 1 Then
            ButStop.PerformClick() : Exit Sub
        End If
        'ansonsten kommt die nächste gleich dran
        AktNummer += 1
        VideoDatei = GDateien(AktNummer)
        AxWindowsMediaPlayer1.URL = VideoDatei
        TimerStatus.Enabled = True
        ButPlay.Text = "Play"   'mit Play neu starten
        ButPlay.PerformClick()
    End Sub

    ''' <summary>
    ''' Fires once and turns the duration into mm:ss. For 125 seconds, std is 5 and becomes "05",
    ''' the minutes are 2 and become "02", so the result is "Spielzeit 02:05   Abgespielt ".
    ''' </summary>
    Private Sub TimerEinEinhalb_Tick(sender As Object, e As EventArgs) Handles TimerEinEinhalb.Tick
        TimerEinEinhalb.Enabled = False
        Dim a = ""
        Dim t As Single = CSng(AxWindowsMediaPlayer1.currentMedia.duration)
        Dim std As Integer = CInt(Int(t Mod 60))
        If std < 10 Then a = "0"
        t = Int(t / 60)
        Dim b As String = ""
        If t < 10 Then b = "0"
        SpielZeit = "Spielzeit " & b & t.ToString & ":" & a & std.ToString & "   Abgespielt "
    End Sub

    Private Sub TimerReview_Tick(sender As Object, e As EventArgs) Handles TimerReview.Tick
        ' Rewind moves back 3 seconds per tick. Below 1 second it stops and resumes normal play.
        Dim t As Single = CSng(AxWindowsMediaPlayer1.Ctlcontrols.currentPosition - 3)
        If t < 1 Then
            TimerReview.Enabled = False
            AxWindowsMediaPlayer1.Ctlcontrols.play()
        Else
            AxWindowsMediaPlayer1.Ctlcontrols.currentPosition = t
        End If
    End Sub

    Private Sub video_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.F1
                Dim Timbre As New Microsoft.VisualBasic.Devices.Audio
                Timbre.Play(Ppp & "fehlerton.wav")
            Case Keys.Control Or Keys.Space
                Prompt = "##" & " Sound und Video"
                mld.ShowDialog() : If CInt(mld.DialogResult) <> Windows.Forms.DialogResult.None Then mld.Close()
            Case Keys.Control Or Keys.Shift Or Keys.L
                Process.Start(LautstärkeProgramm)
            ' Shift+F10 and the Apps key both open the context menu.
            Case Keys.Shift Or Keys.F10, Keys.Apps 'Kontextmenü
                Cm.Show() : Cm.Focus()
            Case Keys.A
                If AxWindowsMediaPlayer1.playState = WMPLib.WMPPlayState.wmppsPlaying Then
                    ButAbAnfang.PerformClick()
                Else
                    O = 0
                    ButPlay.PerformClick()
                End If
            Case Keys.E
                ZumEndeSpringen()
            Case Keys.P
                ButPlay.PerformClick()
            Case Keys.R
                ButReview.PerformClick()
            Case Keys.V
                ButCue.PerformClick()
            Case Keys.OemMinus, Keys.OemQuestion
                Leiser()
            Case Keys.Oemplus, Keys.OemCloseBrackets
                Lauter()
            Case Keys.S, Keys.Escape
                e.SuppressKeyPress = True 'Suppress damit man keinen Ton im Sonst Fall hat (der kommt weil ja hier auch nochmal ESCAPE der MPLayerproperties übergeben wird)
                ' Only this key path saves the resume mark. ButStop and the S menu entry close
                ' without saving.
                If Not HörbuchIstAktiv Then SpeicherTextMarken()
                AxWindowsMediaPlayer1.Ctlcontrols.stop()
                Me.Close()
        End Select
    End Sub

    Private Sub video_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'das Kontextmenü besetzen
        If Cm.Items.Count = 0 Then
            Cm.Items.Add(P)
            Cm.Items.Add(S)
            If Not VideoDatei.EndsWith(".m3u") And Not Programmierungläuftgerade Then
                Cm.Items.Add(V)
                Cm.Items.Add(R)
                Cm.Items.Add(a)
                Cm.Items.Add(endeAudio)
            End If
            Cm.Items.Add(Minus)
            Cm.Items.Add(Plus)
        End If
    End Sub

    Private Sub video_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        AxWindowsMediaPlayer1.uiMode = "none"
        AxWindowsMediaPlayer1.TabIndex = 0
        AxWindowsMediaPlayer1.URL = Module1.VideoDatei
        If Not VideoDatei.EndsWith(".m3u") And Not Programmierungläuftgerade Then
            LadeSndMarken() 'Sprungmarke und komplette Tabulatorzeile holen
            ' The tenth field of tm is either the stored resume position or the zero default.
            Dim startPosition As Single = CSng(tm(9))
            AxWindowsMediaPlayer1.Ctlcontrols.currentPosition = startPosition
            ButAbAnfang.Visible = True
            ButCue.Visible = True
            ButReview.Visible = True
            Lbl.Visible = True
            TimerStatus.Enabled = True
            TimerEinEinhalb.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Jumps to 5 seconds before the end and plays, so 200 seconds becomes 195. A file of 5 seconds
    ''' or less is set to its full duration.
    ''' </summary>
    Private Sub ZumEndeSpringen()
        Dim t As Single = CSng(AxWindowsMediaPlayer1.currentMedia.duration)
        If t > Schritt Then t -= Schritt
        ButReview.Focus()
        AxWindowsMediaPlayer1.Ctlcontrols.currentPosition = t
        AxWindowsMediaPlayer1.Ctlcontrols.play()
    End Sub

    Private Sub video_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        TimerStatus.Enabled = False
        ' Resets the shared flags so that the next use of the form starts in normal single-file
        ' mode.
        WarteAufsEnde = False
        HörbuchIstAktiv = False
        If GDateienMax > 1 Then
            Prompt = "Aktuelle Audiodatei ist: " & VideoDatei
            mld.ShowDialog()
        End If
        ' A count above 1 means a playlist was playing, so the last played file is announced
        ' before the list is cleared.
        GDateienMax = 0 'für die Abstimmung beim Beenden des Audioplayers
        Dateiliste.Clear() 'Liste löschen damit die nächste benutzung leer ist, sieh auswerten, bei einer einzelnen Audiodatei
    End Sub

End Class
