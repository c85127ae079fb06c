''' <summary>
''' Shows one picture, or, in slide-show mode (Module1.DiaSchau), steps through the file list
''' Module1.GDateien and shrinks each picture to fit the area Module1.BsBreite by Module1.BSHöhe.
''' AktElement holds the position. The forward and back buttons, their letter keys and each
''' TimerDias tick change it, then call Module1.Xk, then BerechneGröße to load and fit the picture,
''' then RestZeit to refresh the position and remaining-time label. The pause picked in LstP sets
''' both the timer interval and that time estimate. CmdOK's caption records whether the show is
''' waiting to start, running or paused.
''' </summary>
Public Class grafik
    Const aD As String = "Autom. Diaschau"

    ''' <summary>
    ''' CmdOK_Click picks its action by matching CmdOK's caption against these texts, so the caption
    ''' is the show's running state.
    ''' </summary>
    Const PauseC As String = "Pause"

    Const StartenC As String = "Starten"

    Const FortsetzenC As String = "Fortsetzen"


    ''' <summary>
    ''' lsv_KeyUp reads the on/off state by comparing the whole item text with aD + nA.
    ''' </summary>
    Const a As String = " aktiviert"

    Const nA As String = " deaktiviert"

    Const rückWärtsC As String = "Rückwärts"
    Const VorwärtsC As String = "Vorwärts"

#Region "Diaschau Deklarationen"


#End Region
    ''' <summary>
    ''' Zero-based index into Module1.GDateien; valid values run from 0 to GDateienMax, so the label
    ''' shows GDateienMax + 1 as the count.
    ''' </summary>
    Dim AktElement As Integer = 0

    Dim AutoView As Boolean
    ''' <summary>
    ''' After RestZeit has split off the minutes, this keeps only the seconds below one minute.
    ''' </summary>
    Dim Sek As Integer = 0 ' Gesamt-Anzahl an Sekunden
    ''' <summary>
    ''' The copy that PictureBox1 currently shows; it is disposed before the next picture replaces
    ''' it.
    ''' </summary>
    Dim MyImage As Bitmap

    Private Sub BerechneGröße()
        Try
            If Module1.DiaSchau Then
                ' Guards against indexing past the list, for example when TimerDias_Tick carries
                ' on after closing at the end of the show.
                If AktElement > Module1.GDateienMax Then Return
                Module1.KopierDatei = Module1.GDateien(AktElement).ToString

            End If
            ' Mono's PictureBox draws no JPEG read straight from a stream, only a copy of it. The
            ' picture shown before is released first.
            If MyImage IsNot Nothing Then MyImage.Dispose()
            Using Gelesen As New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(Module1.KopierDatei)))
                MyImage = New Bitmap(Gelesen)
            End Using
            PictureBox1.Image = MyImage

            ' The picture is only ever shrunk. The width is fitted first, then the height. For
            ' example, 2000x1000 in a 1000x400 area becomes 1000x500, then 800x400.
            Dim Verhältnis As Single = 0
            Dim X As Single = MyImage.Width
            Dim Y As Single = MyImage.Height
            If X > Module1.BsBreite Then
                Dim OK As Single = Module1.BsBreite / X
                X *= OK
                Y *= OK
            End If
            If Y > Module1.BSHöhe Then
                Dim OK As Single = Module1.BSHöhe / Y
                X *= OK
                Y *= OK
            End If
            ' Half of the unused width centres the box horizontally; in the example above it is
            ' (1000 - 800) \ 2 = 100. The top is left as it is.
            Verhältnis = CLng(Module1.BsBreite - X) \ 2L
            PictureBox1.Left = CInt(Verhältnis)

            PictureBox1.ClientSize = New Size(CInt(X), CInt(Y))

        Catch
            ' Any failure in loading or fitting, such as a missing or unreadable file, ends here
            ' and reports the index that failed.
            Module1.Xf()
            MessageBox.Show(AktElement.ToString, "Information")
        End Try
    End Sub

    Private Sub CmdEnde_Click(sender As Object, e As EventArgs) Handles CmdEnde.Click
        TimerDias.Enabled = False
        Close()
    End Sub

    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles CmdOK.Click
        If Module1.DiaSchau Then
            Select Case CmdOK.Text
                Case StartenC, FortsetzenC
                    CmdOK.Text = PauseC
                    ' Each list entry is one second longer than the one before it, so index 6
                    ' gives 7000 ms.
                    TimerDias.Interval = (LstP.SelectedIndex + 1) * 1000
                    TimerDias.Enabled = True
                Case PauseC
                    CmdOK.Text = FortsetzenC
                    TimerDias.Interval = (LstP.SelectedIndex + 1) * 1000
                    TimerDias.Enabled = False
            End Select
        Else
            Close()
        End If
    End Sub

    Private Sub CmdRück_Click(sender As Object, e As EventArgs) Handles CmdRück.Click
        If Module1.DiaSchau Then
            ' At the first picture, Module1.Xf is called instead of moving.
            If AktElement > 0 Then
                AktElement -= 1
                Module1.Xk()
                BerechneGröße()
                RestZeit()
            Else
                Module1.Xf()
            End If
        End If
    End Sub

    Private Sub CmdVor_Click(sender As Object, e As EventArgs) Handles CmdVor.Click
        If Module1.DiaSchau Then
            ' Moves on only while the next index stays within GDateienMax; otherwise Xf is called.
            If AktElement + 1 <= Module1.GDateienMax Then
                Module1.Xk()
                AktElement += 1
                BerechneGröße()
                RestZeit()
            Else
                Module1.Xf()
            End If
        End If
    End Sub


    Private Sub grafik_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyData

            ' Ctrl+Shift+L starts the program named in Module1.LautstärkeProgramm.
            Case Windows.Forms.Keys.L Or Windows.Forms.Keys.Shift Or Windows.Forms.Keys.Control
                Process.Start(Module1.LautstärkeProgramm)

            Case Windows.Forms.Keys.E
                CmdEnde.PerformClick()

            ' F, P and S all toggle start, pause and resume, whichever caption CmdOK shows.
            Case Windows.Forms.Keys.F, Windows.Forms.Keys.P, Windows.Forms.Keys.S
                CmdOK.PerformClick()

            Case Windows.Forms.Keys.R
                CmdRück.PerformClick()

            Case Windows.Forms.Keys.V
                CmdVor.PerformClick()

            Case Windows.Forms.Keys.Escape

                ' The release of the Escape that closed mld finds its result and only closes mld
                ' again; otherwise Escape stops the show and closes this window.
                If mld.DialogResult Then
                    mld.Close()
                    Exit Select
                End If
                TimerDias.Enabled = False
                Close()
        End Select
    End Sub

    ' The help comes at the key press, as on Windows, whichever of Ctrl and Space is let go first.
    Private Sub grafik_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' A key pressed here did not close mld, so an older result of mld no longer counts at its
        ' release.
        mld.DialogResult = DialogResult.None
        Select Case e.KeyData
            Case Windows.Forms.Keys.Space Or Windows.Forms.Keys.Control
                Module1.Prompt = "## Bilder"
                If Module1.DiaSchau Then Module1.Prompt = "## Diaschau"

                ' Shown once the key press has gone by, so its character does not reach the help.
                BeginInvoke(New MethodInvoker(Sub() mld.ShowDialog()))
        End Select
    End Sub

    Private Sub grafik_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Module1.DiaSchau Then
            CmdOK.Text = StartenC
            ' The list is filled only while it is empty, so loading the form again adds no
            ' duplicate entries.
            If LstP.Items.Count = 0 Then
                Dim i As Integer
                For i = 1 To 30
                    LstP.Items.Add("Pausenlänge " + i.ToString + " Sekunden")
                Next
            End If
            ' Selects a 7-second pause by default; this raises SelectedIndexChanged, which also
            ' sets the timer interval and the label.
            LstP.SelectedIndex = 6


            ' lsv holds a single item whose text is the slide-show on/off switch that lsv_KeyUp
            ' toggles.
            If lsv.Items.Count = 0 Then
                lsv.Items.Add(aD + a)
            End If
        Else
            CmdOK.Text = "ESC=zurück"
        End If
    End Sub

    Private Sub grafik_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Module1.DiaSchau Then '  Bilder Diaschau
            lsv.Visible = True
            Lbl.Visible = True
            LstP.Visible = True

            ' Runs before the first picture is loaded, so the label already shows the position and
            ' time.
            RestZeit()
            AutoView = True

            CmdEnde.Visible = True
            CmdRück.Visible = True
            CmdVor.Visible = True

        End If
        ' The first picture is loaded here in both modes; outside slide-show mode it is the file
        ' already in Module1.KopierDatei.
        BerechneGröße()
        PictureBox1.Visible = True
        CmdOK.Visible = True
        CmdOK.Focus()
    End Sub

    Private Sub LstP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstP.SelectedIndexChanged
        RestZeit()
        TimerDias.Interval = (LstP.SelectedIndex + 1) * 1000
    End Sub

    ' Return / Enter auf lsv
    Private Sub lsv_KeyUp(sender As Object, e As KeyEventArgs) Handles lsv.KeyUp
        Select Case e.KeyData
            Case Windows.Forms.Keys.Enter, Windows.Forms.Keys.Return, Windows.Forms.Keys.Space
                Module1.Xk()
                ' Turning the show off hides the pause list and stops the timer. Turning it on
                ' again shows CmdOK with the start caption.
                If lsv.Items(0).Text = aD + nA Then

                    lsv.Items(0).Text = aD + a
                    lsv.Visible = True
                    CmdOK.Text = StartenC
                    CmdOK.Visible = True
                    CmdOK.Focus()
                Else
                    lsv.Items(0).Text = aD + nA
                    CmdOK.Visible = False
                    LstP.Visible = False
                    TimerDias.Enabled = False
                    CmdOK.Text = StartenC
                End If

        End Select
    End Sub
    Private Sub RestZeit()
        Dim M As Integer = 0 ' Sekunden
        Dim S As String = ""
        ' Counts only the pictures after the current one, times the pause. For example,
        ' GDateienMax 99, AktElement 9 and index 6 give 90 × 7 = 630 seconds, shown as 10:30.
        Sek = (Module1.GDateienMax - AktElement) * (LstP.SelectedIndex + 1)
        If Sek >= 60 Then ' 60 Sekunden // eine Minute
            M = Sek \ 60

            Sek -= M * 60
        End If

        ' Pads the seconds to two digits, so 5 seconds reads as 0:05.
        If Sek < 10 Then

            S = "0" + Sek.ToString
        Else
            S = Sek.ToString
        End If

        ' The duration is shown only while the pause list is visible, that is, while the show is
        ' switched on.
        If LstP.Visible = True Then
            Lbl.Text = (AktElement + 1).ToString + "/" + (Module1.GDateienMax + 1).ToString + "  Dauer: " + M.ToString + ":" + S

            Lbl.Refresh()
        Else
            Lbl.Text = (AktElement + 1).ToString + "/" + (Module1.GDateienMax + 1).ToString
        End If
    End Sub


    Private Sub TimerDias_Tick(sender As Object, e As EventArgs) Handles TimerDias.Tick
        AktElement += 1
        ' Past the last picture the timer stops, a final message appears and the form closes. Code
        ' after Close still runs, so the guard in BerechneGröße stops the load.
        If AktElement > Module1.GDateienMax Then
            TimerDias.Enabled = False
            Module1.Prompt = "Alle " + (Module1.GDateienMax + 1).ToString + " Dias wurden gezeigt." + vbCrLf + "Die Diaschau ist beendet."
            mld.ShowDialog()
            Me.Close()
        End If

        Module1.Xk()
        BerechneGröße()
        RestZeit()
    End Sub
End Class
