''' <summary>
''' Lists the stored keyboard macros and starts the one the user picks. On load, each makro*.txt
''' file in the macro folder becomes a list entry made of its first-line description and its key
''' name, separated by a bell character. Starting an entry passes the key name through the shared
''' Prompt to MakroEinlesenUndStarten.
''' </summary>
Public Class MakroausListeStarten

    Private Sub CmdStart_Click(sender As Object, e As EventArgs) Handles CmdStart.Click
        ' Everything after the bell separator is the key name, so "Ab" & Chr(7) & "F5" yields
        ' "F5".
        Prompt = Lst.SelectedItem.ToString.Substring(Lst.SelectedItem.ToString.
                                                    IndexOf(Chr(7)) + 1)
        Call MakroEinlesenUndStarten() : Close()
    End Sub

    Private Sub MakroausListeStarten_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Lst.Items.Clear() : LöscheLeereMakros()
        For Each File As String In My.Computer.FileSystem.GetFiles(ppVMakros, FileIO.SearchOption.SearchTopLevelOnly, "makro*.txt")
            Prompt = My.Computer.FileSystem.ReadAllText(File, System.Text.Encoding.GetEncoding(1252))
            Dim U As Integer
            If Prompt.StartsWith("'") Then
                ' InStr is 1-based, and Substring's start of 1 skips the apostrophe. For "'Ab" &
                ' vbCrLf, U is 4 and Substring(1, 4) gives "Ab" plus the line break. Without a CR,
                ' U is 0 and the description is empty.
                U = InStr(Prompt, ControlChars.Cr)
                Prompt = Prompt.Substring(1, U)
            Else : Prompt = ""
            End If
            ' The key name lies between the last hyphen and the first dot after it, so
            ' "makro-F5.txt" yields "F5".
            Dim aa As String = File.ToString.Substring(File.LastIndexOf("-") + 1)
            aa = aa.Remove(aa.IndexOf("."))
            Lst.Items.Add(Prompt & vbBell & aa)
        Next
        If Lst.Items.Count = 0 Then Prompt = "Keine Makros vorhanden!" : mld.ShowDialog() : Close()
        If Lst.Items.Count = 1 Then Prompt = " Makro" Else Prompt = " Makros"
        LblStatus.Text = Lst.Items.Count.ToString & Prompt & " vorhanden"
    End Sub

    Private Sub MakroausListeStarten_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Lst.Items.Count > 0 Then Lst.SelectedIndex = 0
    End Sub

    Private Sub Lst_KeyDown(sender As Object, e As KeyEventArgs) Handles Lst.KeyDown
        Select Case e.KeyData
            ' Both keys go through the button, so keyboard and click start a macro the same way.
            Case Keys.Enter, Keys.Space : CmdStart.PerformClick() : Exit Sub
            Case Keys.Escape : DialogResult = DialogResult.Cancel : Exit Sub
        End Select
    End Sub

End Class
