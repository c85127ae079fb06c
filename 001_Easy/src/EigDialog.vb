' Shows a file's properties in a rich text box and closes on Enter, Escape or Space. On load,
' ZeigeViaShellMP3 reads Windows Shell detail columns for the path in Prompt. If that throws, a
' short fallback with name, size and creation time is shown instead. For .wav files, MCI commands
' then add play time, channels, bit depth, byte rate and sample rate. Finally the exact byte size
' is put in front of the shell's size line.
Option Explicit On
Public Class EigDialog
    Dim returnstring As String
    Dim callback As Integer

    ''' <summary>
    ''' The MCI command interface is used by both the WAV branch and GetMP3Length. Replies are
    ''' written into the passed string buffer, up to the given length.
    ''' </summary>
    Private Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpszCommand As String, ByVal lpszReturnString As String, ByVal cchReturnLength As Integer, ByVal hwndCallback As Integer) As Integer

    Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

    Dim Mp3Kanäle As String = ""

    Private Sub EigDialog_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim LW1 As String
        ' With no path there is nothing to inspect, so a message dialog is shown and the form
        ' closes before any file access.
        If Prompt = "" Then
            Prompt = "Der Datei- oder Ordnername wurde nicht angegeben!"
            mld.ShowDialog()
            Close()
            Exit Sub
        End If
        LW1 = ""
        rtf.Text = ""
        Try
            ZeigeViaShellMP3()
            JpgInfo = rtf.Text
        Catch
            rtf.Text = "Vollständiger Dateiname " & CType(Prompt, String) & vbCrLf
            rtf.Text &= "Größe in Kb " & (FileLen(Prompt) \ 1000).ToString & vbCrLf
            rtf.Text &= "Erstellt " & FileDateTime(Prompt).ToString & vbCrLf
            rtf.Text &= "Unter Windows 8 oder 10 erhältst Du wesentlich mehr Informationen zur Datei!"
        End Try
        If Prompt.ToLower.EndsWith(".wav") Then
            ' Prompt is reused below as the text buffer for the WAV details, so the path is kept
            ' in LW1 and put back after the block.
            LW1 = Prompt
            Dim i As Integer = 0
            Dim s As String
            Dim l As Long
            Dim r As Integer
            Dim sr As String ' Am Ende: Nur Mono oder Stereo
            Dim b, k As Integer
            i = mciSendString("open """ & Prompt & """ type waveaudio alias voice1", 0&, 0, 0)
            s = New String(" "c, 255)
            ' genauere Zeiten

            i = mciSendString("set voice1 time format ms", 0&, 0, 0)
            i = mciSendString("status voice1 length", s, 255, 0)
            ' The length arrives in milliseconds; integer division gives whole seconds. For
            ' example, 185000 ms gives l = 185, so 3 minutes and r = 5, shown as 3:05 with the
            ' padded zero.
            l = Val(s) \ 1000
            r = l Mod 60
            sr = ""
            If r < 10 Then sr = "0"
            Prompt = vbCrLf & "Spielzeit      " & (l \ 60) & ":" & sr & r.ToString & vbCrLf
            sr = "unbekannt"
            i = mciSendString("status voice1 channels", s, 255, 0)
            ' Only the first character of the reply is checked, so any other channel count stays
            ' "unbekannt".
            If s.StartsWith("1") Then sr = "Mono"
            If s.StartsWith("2") Then sr = "Stereo"
            Prompt &= "Kanäle         " & sr & vbCrLf

            i = mciSendString("status voice1 bitspersample", s, 255, 0)
            b = Val(s)
            Prompt &= "Bits per Sample" & b.ToString & vbCrLf

            i = mciSendString("status voice1 bytespersec", s, 255, 0)
            k = Val(s)
            Prompt &= "Bytes/Sekunde  " & k.ToString & vbCrLf


            ' Derives the sample rate from the byte rate. For example, 176400 bytes/s at 16 bits
            ' gives 88200, and stereo halves that to 44100. The byte rate is divided by the bytes
            ' per sample, and stereo files are divided by two.
            If b > 0 Then k = k \ ((b + 7) \ 8)
            If sr = "Stereo" Then k = k \ 2

            Prompt &= "Khz            " & k.ToString & vbCrLf

            i = mciSendString("close voice1", 0&, 0, 0)
            rtf.Text &= Prompt

        End If
        rtf.Text &= vbCrLf & EingabeES
        If LW1 <> "" Then
            Prompt = LW1
            LW1 = ""
        End If
        ' This needs the restored file path in Prompt, not the WAV text.
        SetzeTausenderPunkt(FileLen(Prompt).ToString)
        Dim tb As String = "Genaue Größe     " & Prompt & " Bytes"

        ' The search text is "Größe" plus seven spaces, which matches the start of the padded
        ' shell label "Größe          ". The exact size therefore goes in front of the shell's
        ' rounded value. The fallback label "Größe in Kb" does not match, so nothing changes
        ' there.
        rtf.Text = rtf.Text.Replace("Größe       ", tb)

        rtf.Text &= vbCrLf & vbCrLf & "Leertaste oder Enter."
    End Sub

    Private Sub EigDialog_Shown(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' The flag is cleared before closing, so later openings of the dialog are shown normally.
        If JpgAktiv Then
            JpgAktiv = False
            Close()
        End If
        ' The caret is moved to the start so the text is read from the top.
        rtf.SelectionStart = 0
        rtf.Visible = True
        rtf.Focus()
        Xk()
    End Sub


    Private Function GetMP3Length(ByVal strFileName As String) As Long
        Dim strLength As String = ""
        Dim strBuffer, strTemp As String
        Dim intReturn As Long
        strBuffer = Space(255)
        ' The short path form avoids spaces in the MCI command. The result is cut at the first
        ' null character, and if the call returns 0 the original name is kept.
        intReturn = GetShortPathName(strFileName, strBuffer, Len(strBuffer))
        If intReturn Then
            strFileName = Microsoft.VisualBasic.Left(strBuffer, InStr(strBuffer, Chr(0)) - 1)
        End If
        strTemp = "open """ & strFileName & """ type MPEGVideo alias mp3audio"
        mciSendString(strTemp, 0, 0, 0)
        strLength = Space(256)
        strTemp = "status mp3audio length"
        intReturn = mciSendString(strTemp, strLength, Len(strLength), 0)
        mciSendString("close mp3audio", 0, 0, 0)
        ' Val reads only the leading digits of the reply. An empty or non-numeric reply gives 0.
        GetMP3Length = CType(Val(strLength), Long)
    End Function


    Private Sub rtf_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles rtf.KeyDown
        Select Case e.KeyData
            Case Keys.Return, Keys.Escape
                Close()
            Case Keys.Space
                Close()
            ' The key press is suppressed so the combination is not typed into the text box.
            Case Keys.Control Or Keys.Shift Or Keys.T
                e.SuppressKeyPress = True
                TöneAnAus()
        End Select

    End Sub


    Private Sub ZeigeViaShellMP3()
        '=========================================================================
        Dim strColName(300) As String
        '========================================================================
        ' Definieren Sie Eigenschaftnamen wie gewünscht. Nicht im Array verwendete Eigenschaften werden nicht angezeigt.
        strColName(0) = "Dateiname      "
        ' Each index is a Shell detail column number. Indices left unset have an empty label, but
        ' their values are still printed.
        strColName(1) = "Größe          "
        strColName(2) = "ElementTyp     "
        strColName(3) = "Erstellt am    "
        strColName(4) = "Letzter Zugriff"
        strColName(5) = "Geändert am    "
        strColName(6) = "Attribute      "
        strColName(9) = "DateiTyp       "
        strColName(10) = "Besitzer       "
        strColName(11) = "Inhalt         "
        strColName(13) = "Mitwirkende Interpreten"
        strColName(15) = "Jahr           "
        strColName(16) = "Genre          "
        strColName(19) = "Bewertung      " '10 Punkte = 5 Sterne
        strColName(20) = "Autoren        "
        strColName(21) = "Titel          "
        strColName(26) = "Titel Nummer   "
        strColName(27) = "Spielzeit      "
        strColName(28) = "Bitrate        "
        strColName(29) = "Geschützt      "
        strColName(43) = "Programm       "
        strColName(58) = "Größe total    "
        strColName(62) = "Computer       "
        strColName(153) = "Erstellt am    "
        strColName(155) = "Geändert am    "
        strColName(158) = "Seitenanzahl   "

        strColName(161) = "Wortanzahl     "
        strColName(165) = "Erweiterung    "
        strColName(166) = "Name           "
        strColName(170) = "Freier Speicher"

        'PowerPoint
        strColName(188) = "Skalierung     "

        strColName(191) = "Type           "
        strColName(192) = "Zielordner     "
        strColName(193) = "Oberordner     "
        strColName(195) = "Vollständig    "

        strColName(197) = "Inhalt         "
        strColName(198) = "Wortanzahl     "
        '================================================================================================================

        Dim Open As New OpenFileDialog
        Dim objShell As New Shell32.Shell
        Open.FileName = Prompt
        Dim objFolder As Shell32.Folder
        Dim objFolderItem As Shell32.FolderItem
        ' The dialog object only holds the path. The shell folder is opened from the directory
        ' part and the item is parsed from the file name part.
        objFolder = objShell.NameSpace(System.IO.Path.GetDirectoryName(Open.FileName))
        objFolderItem = objFolder.ParseName(System.IO.Path.GetFileName(Open.FileName))
        rtf.Text = ""
        ' Eigenschaften abrufen.
        For i As Integer = 0 To 200
            ' With up to 201 column queries, this keeps the window responsive while they run.
            Application.DoEvents()
            ' These columns are left out even though some of them have labels.
            If (i <> 4) And (i <> 5) And (i <> 19) And (i <> 58) And (i <> 62) And (i <> 170) Then
                If objFolder.GetDetailsOf(objFolderItem, i) <> "" Then
                    rtf.Text &= strColName(i) & "  " & objFolder.GetDetailsOf(objFolderItem, i) & vbCrLf
                End If
            End If
        Next

    End Sub


End Class
