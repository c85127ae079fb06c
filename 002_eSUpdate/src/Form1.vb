Imports System.ComponentModel
Imports System.IO

Public Class Form1
    ReadOnly c As String = Path.DirectorySeparatorChar

    Private Const FtpCloudBN As String = "FTP_USER"
    Private Const FtpCloudC As String = "ftp://FTP_USER@updates.example/"
    Private Const FtpCloudPW As String = "FTP_PASSWORD"

    Dim Fehler As String = ""
    Dim Mld As String = "Das Update wurde erfolgreich heruntergeladen." + vbLf + _
                       "Easys muss nun neu gestartet werden." + vbLf + _
                       "Drücke <Enter> zum Fortfahren."
    ''' <summary>
    ''' Base folder for both the downloaded zip and the extracted files. Paths are built by plain
    ''' concatenation, so Form1_Load must add the trailing separator before any download starts.
    ''' </summary>
    Dim PpP As String = Application.StartupPath
    Private Sub BWDownload_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BWDownload.DoWork
        Try
            ' No progress UI is shown, the timeout is 30000 milliseconds, and an existing
            ' esupdate.zip is overwritten.
            My.Computer.Network.DownloadFile(FtpCloudC + "esupd92778.zip", PpP & "esupdate.zip", FtpCloudBN, FtpCloudPW, _
                                             False, 30000, True)
        Catch ex As Exception
            Fehler = "Der Download war nicht erfolgreich!" + vbLf + ErrorToString()
        End Try
    End Sub

    Private Sub BWDownload_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BWDownload.RunWorkerCompleted
        Lbl.Text = ""
        Lbl.Visible = False
        ' An empty Fehler means DoWork finished without an exception. In that case the success
        ' text in Mld is kept.
        If Fehler <> "" Then
            Mld = Fehler
        Else
            DecompressData(PpP, PpP + "esupdate.zip")
            Application.DoEvents()
        End If

        MsgBox(Mld)
        Application.Exit()
    End Sub


    Public Shared Sub DecompressData(ByVal DestinationFolder As String, ByVal Archive As String)
        Dim sStream As ICSharpCode.SharpZipLib.Zip.ZipInputStream
        Dim fStream As FileStream = Nothing
        Dim sEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry
        Dim buffer() As [Byte]
        Dim size As Integer

        ' Entries are read in archive order.
        sStream = New ICSharpCode.SharpZipLib.Zip.ZipInputStream(File.OpenRead(Archive))

        Do
            sEntry = sStream.GetNextEntry
            If sEntry Is Nothing Then
                Exit Do
            ElseIf Not IsInsideFolder(DestinationFolder, DestinationFolder & "" & sEntry.Name) Then
                Continue Do
            ElseIf Not sStream.Length = 0 Then
                'If the entry is not a folder
                fStream = File.Create(DestinationFolder & "" & sEntry.Name, _
                    CInt(sStream.Length))
                ReDim buffer(CInt(sStream.Length))
                size = sStream.Read(buffer, 0, buffer.Length)
                If size > 0 Then fStream.Write(buffer, 0, size)
            Else
                'If the entry is a folder, create it.
                fStream = File.Create(DestinationFolder & "" & sEntry.Name)
            End If
            ' Each entry's file handle is closed before the next entry is read.
            fStream.Close()
        Loop

        ' fStream stays Nothing if no file was created, for example with an empty archive.
        fStream?.Close()
        sStream.Close()
    End Sub

    Private Shared Function IsInsideFolder(ByVal folder As String, ByVal target As String) As Boolean
        ' Empty input is mapped to "." because GetFullPath rejects an empty string.
        Dim root As String = Path.GetFullPath(If(folder = "", ".", folder))
        ' The trailing separator stops "C:\App" from matching "C:\AppOld\x". With it,
        ' "C:\App\..\x.dll" resolves to "C:\x.dll" and is rejected.
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then root &= Path.DirectorySeparatorChar.ToString()
        Return Path.GetFullPath(If(target = "", ".", target)).StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not PpP.EndsWith(c) Then PpP += c
        Lbl.Text = "Das Updatepaket wird heruntergeladen..."
    End Sub

    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        Lbl.Visible = True
        Lbl.Focus()
        BWDownload.RunWorkerAsync()
    End Sub

    Private Sub TimerClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerClose.Tick
        ' Disabling the timer first lets the handler run only once before End ends the process.
        TimerClose.Enabled = False
        ' windows "alt+tab" message is sent. Focus is given to previous application.
        SendKeys.Send("%{TAB}")
        'now form can be closed.
        Application.Exit()
        End

    End Sub

End Class
