' Stands in for WIA (Windows Image Acquisition, wiaaut.dll: the scanner dialog). A scanner is a device: this one yields
' the image file the user names in the environment variable EASYS_SCANNER_IMAGE; without it there is no scanner.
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
        Friend Quelle, FormatID As String
        ' WIA's format ids are GDI+'s image format GUIDs, e.g. {B96B3CB1-...} = TIFF. Mono's GDI+ writes a TIFF only
        ' from a plain bitmap, hence the copy.
        Public Sub SaveFile(Filename As String)
            Using q As New Drawing.Bitmap(Quelle), b As New Drawing.Bitmap(q)
                b.Save(Filename, New Drawing.Imaging.ImageFormat(New Guid(FormatID)))
            End Using
        End Sub
    End Class

    Public Class CommonDialog
        Public Function ShowAcquireImage(Optional DeviceType As WiaDeviceType = 0, Optional Intent As WiaImageIntent = 0, Optional Bias As WiaImageBias = WiaImageBias.MaximizeQuality, Optional FormatID As String = "{B96B3CAB-0728-11D3-9D7B-0000F81EF32E}", Optional AlwaysSelectDevice As Boolean = False, Optional UseCommonUI As Boolean = True, Optional CancelError As Boolean = False) As ImageFile
            Dim f = Environment.GetEnvironmentVariable("EASYS_SCANNER_IMAGE")
            If String.IsNullOrEmpty(f) OrElse Not IO.File.Exists(f) Then Throw New Runtime.InteropServices.COMException("Kein WIA-Gerät verfügbar.", &H80210015)
            Return New ImageFile With {.Quelle = f, .FormatID = FormatID}
        End Function
    End Class
End Namespace
