''' <summary>
''' Keeps short memos in MemoDatei: memo_Load reads its non-empty lines into Alle, and Zeigen lists
''' those that contain FokusWort and prefills Txt with it. Enter in Txt adds a memo and Delete in
''' the list removes the selected one. Each change goes through Speichern, which sorts Alle,
''' rewrites the whole file and refreshes the list, so file and list keep the same order.
''' </summary>
Public Class memo
    ' All lines of MemoDatei; the list shows those that contain FokusWort.
    Private Alle As New List(Of String)

    Private Sub memo_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Escape
                e.SuppressKeyPress = True
                Close()
            Case Keys.Control Or Keys.Space
                e.SuppressKeyPress = True
                Prompt = "## Memos"
                mld.ShowDialog()
            Case Keys.Delete
                ' Delete acts only when the list has focus and a row is selected; otherwise the
                ' key is left to Txt.
                If Not Lst.Focused Or Lst.SelectedIndex < 0 Then Exit Sub
                e.SuppressKeyPress = True
                Prompt = "Memo löschen?" & vbCrLf & Lst.SelectedItem.ToString
                If JaNein.ShowDialog() = DialogResult.Yes Then
                    ' Remove drops only the first equal line, so of two identical memos one
                    ' remains.
                    Alle.Remove(Lst.SelectedItem.ToString)
                    Speichern()
                End If
            Case Keys.Enter
                If Not Txt.Focused Then Exit Sub
                e.SuppressKeyPress = True
                Dim m As String = Txt.Text.Trim
                ' Example: a text of 81 characters after trimming is refused and stays in Txt to
                ' be shortened.
                If m.Length > 80 Then
                    Prompt = "Ein Memo darf nur maximal 80 Zeichen lang sein!"
                    mld.ShowDialog()
                ElseIf m <> "" Then
                    Alle.Add(m)
                    Speichern()
                    Lst.SelectedItem = m
                    Xk()
                End If
        End Select
    End Sub

    Private Sub memo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Alle.Clear()
        If IO.File.Exists(MemoDatei) Then Alle.AddRange(IO.File.ReadAllLines(MemoDatei).Where(Function(z) z.Trim <> ""))
        Zeigen()
    End Sub

    Private Sub memo_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Lst.Items.Count > 0 Then Lst.Focus() Else Txt.Focus()
    End Sub

    Private Sub Speichern()
        ' One memo a line, sorted, no empty lines (as MyApps saves them).
        Alle.Sort()
        IO.File.WriteAllLines(MemoDatei, Alle)
        Zeigen()
        Lst.Focus()
    End Sub

    Private Sub Zeigen()
        Lst.Items.Clear()
        For Each z As String In Alle
            ' InStr with an empty FokusWort returns 1, so then every memo is listed;
            ' CompareMethod.Text ignores case.
            If InStr(1, z, FokusWort, CompareMethod.Text) > 0 Then Lst.Items.Add(z)
        Next
        If Lst.Items.Count > 0 Then Lst.SelectedIndex = 0
        Lst.AccessibleName = Lst.Items.Count & " Memos " & FokusWort
        Txt.Text = If(FokusWort = "", "", FokusWort & " ")
        Txt.Select(Txt.TextLength, 0)
    End Sub
End Class
