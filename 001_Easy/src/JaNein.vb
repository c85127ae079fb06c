''' <summary>
''' A yes/no dialog that shows the shared Prompt text in its label, plays a sound when WarnTonI is
''' 1, and answers Yes on J or No on N or Escape. When Jaws is set, Shown passes the prompt, with
''' its spaces removed, to JawsBefehl inside a Say command.
''' </summary>
Public Class JaNein
    Private Sub JaNein_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Escape, Keys.N
                DialogResult = DialogResult.No
            Case Keys.Home
                Lbl.Focus()
            Case Keys.J
                DialogResult = DialogResult.Yes
        End Select

    End Sub

    Private Sub JaNein_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If WarnTonI = 1 Then Form1.Snd("janein.wav")
        ' Prompts of 1000 characters or more keep the label's accessible name unchanged, but they
        ' are still shown in full.
        If Prompt.Length < 1000 Then
            Lbl.AccessibleName = Prompt
        End If
        Lbl.Text = Prompt


    End Sub

    Private Sub JaNein_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Jaws Then
            Dim w As String = Prompt.Replace(" ", "")
            JawsBefehl("Say(" & w & ",0,0)")
        End If
    End Sub
End Class
