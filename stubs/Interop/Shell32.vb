' Stands in for Shell32 (Windows' Shell.Application COM library, shell32.dll): Shell.NameSpace, Folder.ParseName and
' Folder.GetDetailsOf with the detail columns of the German Windows Explorer that the code reads, taken from the file
' (EXIF of pictures through System.Drawing, length of sound and video through ffprobe); "" where a file has none.
Namespace Shell32
    ''' <summary>
    ''' NameSpace gives a Folder only for an existing directory, ParseName gives a FolderItem only
    ''' for an existing entry, and GetDetailsOf reads the slot that FolderItem filled from the file
    ''' when it was made.
    ''' </summary>
    Public Class FolderItem
        Friend ReadOnly Details(300) As String
        Friend Sub New(f As String)
            Dim ext = IO.Path.GetExtension(f).ToLower & "."
            Dim art = If(IO.Directory.Exists(f), "Ordner", If(".jpg.jpeg.png.bmp.gif.tif.tiff.heic.".Contains(ext), "Bild", If(".mp3.wav.wma.m4a.mp2.ogg.opus.flac.".Contains(ext), "Musik", If(".mp4.avi.mov.mkv.wmv.vob.mpg.".Contains(ext), "Video", If(".txt.rtf.doc.docx.odt.pdf.md.".Contains(ext), "Dokument", "")))))
            Dim i = New IO.FileInfo(f)
            Details(0) = i.Name
            If art <> "Ordner" Then Details(1) = Größe(i.Length)
            Details(2) = If(art = "Ordner", "Dateiordner", ext.Trim("."c).ToUpper & "-Datei")
            Details(3) = Datum(i.LastWriteTime)
            Details(4) = Datum(i.CreationTime)
            Details(5) = Datum(i.LastAccessTime)
            Details(6) = If(i.Attributes.HasFlag(IO.FileAttributes.ReadOnly), "R", "") & If(i.Attributes.HasFlag(IO.FileAttributes.Hidden), "H", "") & If(art = "Ordner", "D", "A")
            Details(11) = art
            If art = "Musik" Or art = "Video" Then Details(27) = TimeSpan.FromSeconds(Math.Round(AxWMPLib.AxWindowsMediaPlayer.Dauer(f))).ToString("hh\:mm\:ss")
            If art <> "Bild" Then Exit Sub
            Try
                Using b = Drawing.Image.FromFile(f)
                    For Each p In b.PropertyItems
                        Dim s = Text.Encoding.ASCII.GetString(p.Value).TrimEnd(ChrW(0)).Trim
                        Select Case p.Id
                            Case &H9003 : Details(12) = Datum(Date.ParseExact(s, "yyyy:MM:dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture))
                            Case &H110 : Details(30) = s
                            Case &H10F : Details(32) = s
                        End Select
                    Next
                End Using
            Catch
            End Try
        End Sub

        ' Windows writes dates with direction marks, e.g. ChrW(8206) "20." ChrW(8206) "05." ChrW(8206) "2021 " ChrW(8207) ChrW(8206) "14:23".
        Private Shared Function Datum(d As Date) As String
            Return ChrW(8206) & d.ToString("dd.") & ChrW(8206) & d.ToString("MM.") & ChrW(8206) & d.ToString("yyyy ") & ChrW(8207) & ChrW(8206) & d.ToString("HH:mm")
        End Function

        Private Shared Function Größe(n As Long) As String
            Dim g As Double = n, k = 0
            While g >= 1024 AndAlso k < 4
                g /= 1024 : k += 1
            End While
            If k = 0 Then Return n & " Bytes"
            Return g.ToString(If(g < 10, "0.##", If(g < 100, "0.#", "0"))) & " " & {"", "KB", "MB", "GB", "TB"}(k)
        End Function
    End Class

    Public Class Folder
        Private ReadOnly Ordner As String
        Friend Sub New(ordner As String)
            Me.Ordner = ordner
        End Sub
        Public Function ParseName(name As String) As FolderItem
            Dim f = IO.Path.Combine(Ordner, name)
            If Not IO.File.Exists(f) AndAlso Not IO.Directory.Exists(f) Then Return Nothing
            Return New FolderItem(f)
        End Function
        Public Function GetDetailsOf(item As Object, column As Integer) As String
            ' An item of Nothing gives "" in this stub, unlike Shell32, where GetDetailsOf with a
            ' null item returns the column's heading.
            If item Is Nothing OrElse column < 0 OrElse column > 300 Then Return ""
            Return If(CType(item, FolderItem).Details(column), "")
        End Function
    End Class

    Public Class Shell
        Public Function [NameSpace](dir As Object) As Folder
            If Not IO.Directory.Exists(CStr(dir)) Then Return Nothing
            Return New Folder(CStr(dir))
        End Function
    End Class
End Namespace
