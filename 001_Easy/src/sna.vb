''' <summary>
''' Asks whether to save, discard or cancel. The keys S, N and A or Escape give OK, No and Cancel.
''' Load resets the result and labels the save button from the shared Prompt value.
''' </summary>
Public Class sna
    Private Sub sna_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Escape, Keys.A
                ' Suppressing the key stops it from also reaching the focused control.
                e.SuppressKeyPress = True
                Me.DialogResult = DialogResult.Cancel
            Case Keys.N
                e.SuppressKeyPress = True
                Me.DialogResult = DialogResult.No
            Case Keys.S
                e.SuppressKeyPress = True
                Me.DialogResult = DialogResult.OK
        End Select
    End Sub

    Private Sub sna_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Clearing the result from a previous use keeps the form from closing at once.
        Me.DialogResult = Windows.Forms.DialogResult.None
        If Prompt = "MailEntwurf" Then
            CmdSpeichern.Text = "Speichern als Entwurf"
            ' The accessible name follows the visible label so screen readers announce the current
            ' action.
            CmdSpeichern.AccessibleName = CmdSpeichern.Text
        ElseIf Prompt = "ZurRSK" Then
            CmdSpeichern.Text = "Speicher Wort in der RSP"
            CmdSpeichern.AccessibleName = CmdSpeichern.Text
        Else
            CmdSpeichern.Text = "Speichere Änderung"
            CmdSpeichern.AccessibleName = CmdSpeichern.Text
        End If
    End Sub
    Private Sub sna_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        CmdSpeichern.Focus()
    End Sub
End Class
