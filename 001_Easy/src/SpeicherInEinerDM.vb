''' <summary>
''' Lists the .esd files of the PpDokumente folder, except the one named by dMName, and appends
''' TextStringFürDm to the file the user picks. The list index chosen in the ListView is kept in
''' LsvDmIndex and read by the OK handler. Enter and Escape in the list trigger OK and Cancel. Both
''' paths end in the cancel handler, which clears TextStringFürDm and closes the form.
''' </summary>
Public Class SpeicherInEinerDM
    Private LsvDmIndex As Integer = 0
    Private SFileDM As String = ""
    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles CmdAbbruch.Click
        TextStringFürDm = ""
        Me.Close()
    End Sub

    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles CmdOK.Click
        ' geht nur wenn die zu speichernde Datei im Ordner 'Dokumente' zur Verfügung steht
        If LsvDmIndex >= LsvDm.Items.Count Then Exit Sub
        ' Each item reads "name  Chr(7)  hint", so cutting at the separator gives the bare file
        ' name, e.g. "a.esd  Chr(7)  Enter…" gives "a.esd".
        Dim SFileDM = LsvDm.Items(LsvDmIndex).Text.Substring(0, LsvDm.Items(LsvDmIndex).Text.IndexOf("  " & Chr(7) & "  "))
        ' The folder is joined without a separator, so PpDokumente must already end with one.
        SFileDM = PpDokumente & SFileDM
        TextStringFürDm = TextStringFürDm & Chr(6)
        NeuenStringInDmSpeichern(SFileDM, TextStringFürDm)
        Xk()
        ' Reusing the cancel path clears the shared text after saving, so it cannot be appended a
        ' second time.
        CmdAbbruch.PerformClick()
    End Sub

    Private Sub LsvDm_KeyDown(sender As Object, e As KeyEventArgs) Handles LsvDm.KeyDown
        Select Case e.KeyData
            Case Keys.Enter
                CmdOK.PerformClick()
            Case Keys.Escape
                CmdAbbruch.PerformClick()
        End Select
    End Sub

    Private Sub LsvDm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LsvDm.SelectedIndexChanged
        Dim xlsv As ListView = CType(sender, ListView)
        If xlsv.SelectedIndices.Count > 0 Then
            ' When the selection is cleared, the last index is kept; without any selection OK uses
            ' the first item.
            LsvDmIndex = xlsv.SelectedIndices(0)
            LsvDm.Items(LsvDmIndex).EnsureVisible()
        End If
    End Sub

    Private Sub SpeicherInEinerDM_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Clearing first keeps a reload from adding every file twice.
        LsvDm.Items.Clear()
        With My.Computer.FileSystem
            ' alle dms laden
            ' In name order, as Windows lists them; Linux gives the order of the folder entries.
            For Each SFileDM As String In .GetFiles(PpDokumente, FileIO.SearchOption.SearchTopLevelOnly, "*.esd").OrderBy(Function(d) d)
                ' die Datei selbst nicht anzeigen
                If SFileDM.ToLower.Replace("/", "\") <> dMName.ToLower.Replace("/", "\") Then
                    ' The separator and hint must match what CmdOK_Click cuts at.
                    LsvDm.Items.Add(.GetFileInfo(SFileDM).Name & "  " & Chr(7) & "  Enter oder ESC für Abbruch")
                End If
            Next
        End With
    End Sub

    Private Sub SpeicherInEinerDM_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        LsvDm.Focus()
    End Sub
End Class
