' Shows the lines of the shared text ÜberallString as a selectable list and, on an OK close,
' stores the chosen line in Prompt. Load fills the list, Shown clears Prompt, and the list's keys
' set DialogResult before closing, so FormClosed can tell OK from cancel.
Imports System.Windows

Public Class ListeZeigen

    Private Sub ListeZeigen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If DialogResult = Windows.Forms.DialogResult.OK AndAlso LstAuswahl.SelectedItem IsNot Nothing Then
            Prompt = LstAuswahl.SelectedItem.ToString
        End If
    End Sub
    Private Sub ListeZeigen_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Text under three characters is replaced by a notice, so the list shows that line instead
        ' of nothing.
        If ÜberallString.ToString.Length < 3 Then
            ÜberallString = "Keine Einträge da. Datei ist leer!" & vbNewLine
        End If
        If ÜberallString <> "" Then
            ' Splitting on both CR and LF and dropping empty entries turns each CRLF into one
            ' break, so "a" CRLF "b" gives two items.
            Dim Trenner() As Char = {CChar(vbLf), CChar(vbCr)}
            Dim In_Array() As String = ÜberallString.Split(Trenner,
                StringSplitOptions.RemoveEmptyEntries)
            If In_Array.Length > 0 Then
                LstAuswahl.DataSource = In_Array
            End If
        End If

        Text = "ListenAuswahl" & "  " & "Easys" & " " & ProgId.ToString

    End Sub
    Private Sub ListeZeigen_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyData
            Case Keys.Control Or Keys.Shift Or Keys.T
                e.SuppressKeyPress = True
                TöneAnAus()
                Return
        End Select
    End Sub
    Private Sub ListeZeigen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Prompt = "" ' Löschen von evtl. alten Wert
        CmdAbbruch.Visible = True
        CmdOK.Visible = True
        LstAuswahl.Visible = True
        LstAuswahl.Focus()
    End Sub
    Private Sub LstAuswahl_KeyDown(sender As Object, e As KeyEventArgs) Handles LstAuswahl.KeyDown
        Select Case e.KeyData
            ' DialogResult is set before Close because FormClosed reads it to decide whether
            ' Prompt is filled.
            Case Keys.Space, Keys.Enter
                DialogResult = Windows.Forms.DialogResult.OK
                Close()
            Case Keys.Escape
                DialogResult = Windows.Forms.DialogResult.Cancel
                Close()

        End Select
    End Sub
End Class
