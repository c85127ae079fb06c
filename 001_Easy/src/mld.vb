Public Class mld
    Private Sub mld_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Enter, Keys.Space
                e.SuppressKeyPress = True
                DialogResult = DialogResult.OK
            Case Keys.Escape
                e.SuppressKeyPress = True
                DialogResult = DialogResult.Cancel
        End Select
    End Sub

    Private Sub mld_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim t As String = Prompt
        ' "## Thema" asks for the section of kurzhilfe.txt whose heading starts with it, up to the next "## ".
        If t.StartsWith("## ") Then
            Dim k As String = vbLf & KurzHilfeString.Replace(vbCr, "")
            Dim a As Integer = k.IndexOf(vbLf & t)
            If a < 0 Then
                t = "Zu """ & t.Substring(3) & """ gibt es keine Kurzhilfe."
            Else
                Dim b As Integer = k.IndexOf(vbLf & "## ", a + 1)
                If b < 0 Then b = k.Length
                t = k.Substring(a + 1, b - a - 1)
            End If
        End If
        Txt.Text = t.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        ' As in JaNein: very long texts only go into the text box.
        Txt.AccessibleName = If(t.Length < 1000, t, "Meldung")
    End Sub

    Private Sub mld_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Txt.Focus()
        Txt.Select(If(MondZeigen, MondMonatsanfang, 0), 0)
        Txt.ScrollToCaret()
        MondZeigen = False
    End Sub
End Class
