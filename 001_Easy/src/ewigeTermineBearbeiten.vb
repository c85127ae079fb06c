''' <summary>
''' Editor form for recurring appointments, where each line names a week of the month or an even/odd
''' week, a weekday and free text. Load strips a fixed date prefix from the shared EingabeES text
''' and shows what remains in the rich text box. Saving with Ctrl+S or the context menu runs
''' Syntaxprüfung, which rebuilds EingabeES with a fixed prefix on every line and closes the form
''' only when all lines pass. Cancelling replaces EingabeES with the marker "AllesWeg" instead.
''' Prompt is set before each mld dialog is opened.
''' </summary>
Public Class ewigeTermineBearbeiten
    Private Sub ewigeTermineBearbeiten_Load(sender As Object, e As EventArgs) Handles Me.Load
        If cm.Items.Count = 0 Then
            cm.Items.Add("Speichern und zurück   Strg+s")
            cm.Items.Add("Abbrechen und zurück   Escape")
        End If
        EingabeES = EingabeES.Replace("Sa.24.06.2079  ", "")
        rtf.Text = EingabeES
    End Sub
    Private Sub ewigeTermineBearbeiten_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        rtf.Focus()
    End Sub

    Private Sub rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles rtf.KeyDown

        Select Case e.KeyData
            Case Keys.Control Or Keys.Space
                Prompt = "## Termine Ewige"
                My.Forms.mld.ShowDialog()
                ' The dialog is closed explicitly whenever it returned any result.
                If My.Forms.mld.DialogResult <> DialogResult.None Then My.Forms.mld.Close()
                Exit Select
            Case Keys.Apps
                cm.Show()
                Exit Select
            Case Keys.Control Or Keys.A
                Xk()
                Exit Select
            Case Keys.Delete
                ' Xk runs only when the selection covers the entire text, e.g. after Ctrl+A; a
                ' partial delete stays normal editing.
                If rtf.Text.Length = rtf.SelectionLength Then Xk()
                Exit Select
            Case Keys.Control Or Keys.Y
                Call LöschDieZeile(rtf.Text, rtf.SelectionStart)
                ' The edited text and the caret are read back from the shared Prompt and O after
                ' the call.
                rtf.Text = Prompt
                rtf.SelectionStart = O + 1
                My.Forms.Form1.TimerSayAbFokus.Enabled = True
                Exit Select
            Case Keys.Escape, Keys.Alt Or Keys.F4
                EingabeES = "AllesWeg"
                Me.Close()
            Case Keys.S Or Keys.Control
                Syntaxprüfung()
        End Select
    End Sub

    Private Sub cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cm.ItemClicked
        cm.Close()
        Dim wielang As String = e.ClickedItem.ToString
        Select Case wielang
            Case "Speichern und zurück   Strg+s"
                Syntaxprüfung()
            Case "Abbrechen und zurück   Escape"
                EingabeES = "AllesWeg" : Close()
        End Select
    End Sub
    Private Sub Syntaxprüfung()
        Dim A As Array = rtf.Text.Split(ChrW(10))
        EingabeES = ""
        Dim L As Integer = A.Length - 1
        ' A trailing newline leaves an empty last element, which is dropped here. An entirely
        ' empty box gives L = -1, so the loop is skipped and the form closes with an empty
        ' EingabeES.
        If A(L) = "" Then L -= 1
        Dim wo As String = ""
        IstOkay = True
        Const erlaubteTage As String = " Mo. Di. Mi. Do. Fr. Sa. So. "
        Dim Y As Integer = 0

        For Y = 0 To L
            wo = A(Y)
            ' Seven characters is the shortest line that holds the week part, a space and a
            ' weekday such as "1. Mo.".
            If wo.Length < 7 Then
                IstOkay = False
                Exit For
            End If
            Dim Tag As String = wo.Substring(0, 3)
            Dim Woche As String = wo.Substring(3, 3)
            ' Characters 0 to 2 are the week part, e.g. "2. " or "UW ". Only the first character
            ' and the space at index 2 are checked.
            If "12345GU".Contains(wo.Substring(0, 1)) = False Then
                IstOkay = False
                Exit For
            End If
            If A(Y).ToString.Substring(2, 1) <> " " Then
                IstOkay = False
                Exit For
            End If
            ' Characters 3 to 5 hold the weekday; for "2. Mi. Kegelabend", Woche is "Mi.", which
            ' occurs in the allowed list.
            If erlaubteTage.Contains(Woche) = False Then
                IstOkay = False
                Exit For
            End If
            EingabeES &= "65555" & wo & ChrW(10)      'mit Dummy Datum 24.06.2079 
        Next
        If IstOkay = False Then
            ' Exit For leaves Y at the failing line, so Y + 1 gives its one-based number in the
            ' message.
            Prompt = "Syntaxfehler in Zeile " & (Y + 1).ToString & "!" & ChrW(13) & ChrW(10)
            Prompt &= "Jede Zeile muss mit der Wochenangabe beginnen, also 1. bis 5. oder" & ChrW(13) & ChrW(10)
            Prompt &= "mit GW oder UW - gerade ungerade Woche - dahinter ein Leeraum." & ChrW(13) & ChrW(10)
            Prompt &= "Es folgt der zweistellige Wochentag mit Punkt und Leerraum." & ChrW(13) & ChrW(10)
            Prompt &= "Beispiel: """ & "2. Mi. Kegelabend mit Fritz" & """" & ChrW(13) & ChrW(10)
            Prompt &= "Beispiel: """ & "UW Mi. Leerung der gelben Mülltonne" & """" & ChrW(13) & ChrW(10)
            Prompt &= "Der Zeilenrest ist für den Termin frei verfügbar!"
            My.Forms.mld.ShowDialog()
        Else
            Close()
        End If
    End Sub
End Class
