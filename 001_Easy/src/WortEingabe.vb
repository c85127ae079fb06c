Public Class WortEingabe
    Private EnterHier As Boolean

    Private Sub WortEingabe_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Enter
                e.SuppressKeyPress = True
                EnterHier = True
            Case Keys.Escape
                e.SuppressKeyPress = True
                EingabeES = ""
                DialogResult = DialogResult.Cancel
        End Select
    End Sub

    Private Sub WortEingabe_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' An Enter released here but pressed in the caller (IgnorEnter) does not confirm. The
        ' confirming Enter ends here whole, so it does not reach the caller's handlers.
        IgnorEnter = False
        If Not EnterHier Then Exit Sub
        EingabeES = Txt.Text
        DialogResult = DialogResult.OK
    End Sub

    Private Sub WortEingabe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' EingabeES: 20 characters of question, then the preset answer.
        EnterHier = False
        Lbl.Text = Microsoft.VisualBasic.Left(EingabeES, 20).Trim
        Txt.AccessibleName = Lbl.Text
        Txt.Text = Mid(EingabeES, 21)
    End Sub

    Private Sub WortEingabe_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Txt.Focus()
        Txt.SelectAll()
    End Sub
End Class
