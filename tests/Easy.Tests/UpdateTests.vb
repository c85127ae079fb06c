Imports ICSharpCode.SharpZipLib.Zip

' J45 (J08's hand-over): eSUpdate, started as Easy's TimerUpdate starts it, fetches esupd92778.zip from
' the FTP server, unpacks it beside itself and says so; DecompressData's rules.
Public Class UpdateTests
    ''' <summary>
    ''' Runs xdotool under "timeout 60", so a window that never appears ends the call after a
    ''' minute; returns the trimmed output, such as a window id.
    ''' </summary>
    Private Shared Function Xdotool(args As String) As String
        Dim p = Process.Start(New ProcessStartInfo("timeout", "60 xdotool " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim s = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return s.Trim()
    End Function

    <Fact>
    Public Sub J45_EsupdateLaedtEntpacktUndMeldet()
        Dim pd As String = Nothing
        Ui.Run(Sub()
                   Ui.Starte()
                   pd = Easy.Module1.Ppp
               End Sub)
        ' Deleting the file first means the later check only passes if this run's eSUpdate wrote
        ' it.
        File.Delete(pd & "esupdate-test.txt")
        ' Shell resolves the relative name "esupdate.exe" against the current directory.
        ChDir(pd)
        Dim p = Process.GetProcessById(Shell("esupdate.exe", AppWinStyle.NormalFocus, False))
        Try
            ' --sync blocks until a visible window titled exactly "esupdate" exists, so the file
            ' is read only after the message shows.
            Dim meldung = Xdotool("search --sync --onlyvisible --name ^esupdate$")
            Assert.Equal("Update-Testdatei vom Easys-Testserver", File.ReadAllText(pd & "esupdate-test.txt").Trim())
            ' Pressing Return dismisses the message; the process must then exit within ten
            ' seconds.
            Xdotool("windowfocus --sync " & meldung & " key Return")
            Assert.True(p.WaitForExit(10000))
        Finally
            If Not p.HasExited Then p.Kill()
            File.Delete(pd & "esupdate-test.txt")
            File.Delete(pd & "esupdate.zip")
        End Try
    End Sub

    <Fact>
    Public Sub DecompressDataBleibtImOrdnerUndNimmtLeeresZip()
        Dim d = Path.Combine(Path.GetTempPath(), "esupdate-regeln-" & Process.GetCurrentProcess().Id) & "/"
        Directory.CreateDirectory(d & "ziel")
        Using z As New ZipOutputStream(File.Create(d & "u.zip"))
            ' "../boese.txt" points out of "ziel" into d, where it must not appear.
            For Each n In {"gut.txt", "../boese.txt"}
                z.PutNextEntry(New ZipEntry(n))
                z.Write({65}, 0, 1)
            Next
        End Using
        ' An archive with no entries, which DecompressData must take without throwing.
        Call New ZipOutputStream(File.Create(d & "leer.zip")).Close()
        Try
            eSUpdate.Form1.DecompressData(d & "ziel/", d & "u.zip")
            eSUpdate.Form1.DecompressData(d & "ziel/", d & "leer.zip")
            ' The byte 65 written for each entry reads back as "A".
            Assert.Equal("A", File.ReadAllText(d & "ziel/gut.txt"))
            Assert.False(File.Exists(d & "boese.txt"))
        Finally
            Directory.Delete(d, True)
        End Try
    End Sub
End Class
