' Stand-in for the CommonMark.NET library (not served by any registry here):
' CommonMarkConverter.Convert hands the Markdown on to Markdig's default pipeline.
Namespace CommonMark
    Public NotInheritable Class CommonMarkConverter
        Public Shared Function Convert(source As String) As String
            Return Markdig.Markdown.ToHtml(source)
        End Function
    End Class
End Namespace
