Partial Public Class notizen

    ' RichTextBox.Find selects the match on Windows; under Mono it only returns the index.
    Private Function Finde(s As String, a As Integer, b As Integer, o As RichTextBoxFinds) As Integer
        Finde = rtf.Find(s, a, b, o)
        If Finde > -1 Then rtf.Select(Finde, s.Length)
    End Function
End Class
