''' <summary>
''' Dialog for choosing a label sheet type, an address kind and the label on the sheet where
''' printing starts. The three list selections are kept as space-separated indices in a text file
''' under PpVerschiedenes. Load creates that file with defaults if it is missing and splits its
''' contents into the shared Einzelwert array. Shown applies those indices to the lists, and OK
''' writes the current indices back to both the file and Einzelwert before closing. Choosing a sheet
''' type rebuilds the start-label list with one entry per label on that sheet.
''' </summary>
Public Class etikett
    Const EPB As String = "Etiketten pro Blatt "
    Const DAE As String = "Drucke ab Etikett "
    Dim EtikettDatei As String = PpVerschiedenes & "Etikettendatei.ini"

    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles CmdAbbruch.Click
        DialogResult = DialogResult.Abort
        Close()
    End Sub

    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles CmdOK.Click
        DialogResult = DialogResult.OK
        ' With nothing picked, start at the first label so that index -1 is never stored or handed
        ' on.
        If lstAbEtikett.SelectedIndex = -1 Then lstAbEtikett.SelectedIndex = 0
        ' The file format matches what Load splits: sheet, recipient and start index separated by
        ' single spaces, e.g. "1 2 5", with the old contents overwritten.
        My.Computer.FileSystem.WriteAllText(EtikettDatei, LstSorte.SelectedIndex.ToString & " " & LstEmpfänger.SelectedIndex.ToString & " " & lstAbEtikett.SelectedIndex.ToString, False)
        Einzelwert(0) = LstSorte.SelectedIndex
        Einzelwert(1) = LstEmpfänger.SelectedIndex
        Einzelwert(2) = lstAbEtikett.SelectedIndex
        Close()
    End Sub
    Private Sub etikett_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            ' KeyData holds the whole combination, so this case matches only Ctrl+Shift+T and not
            ' plain T.
            Case Keys.T Or Keys.Control Or Keys.Shift
                TöneAnAus()
                Exit Sub
            Case Keys.Escape
                CmdAbbruch.PerformClick()
        End Select
    End Sub

    Private Sub etikett_Load(sender As Object, e As EventArgs) Handles Me.Load
        If My.Computer.FileSystem.FileExists(EtikettDatei) = False Then
            ' The default "2 1 0" selects the 24-label sheet, the recipient address and label 1 on
            ' first use.
            My.Computer.FileSystem.WriteAllText(EtikettDatei, "2 1 0", False)
        End If

        Dim x As String
        x = My.Computer.FileSystem.ReadAllText(EtikettDatei)

        Einzelwert = x.Split(" ")
        If LstEmpfänger.Items.Count = 0 Then
            LstEmpfänger.Items.Add("Absenderadresse")
            LstEmpfänger.Items.Add("Empfängeradresse")
            LstEmpfänger.Items.Add("Empfängeradresse als Blindensendung")
        End If
        If LstSorte.Items.Count = 0 Then
            LstSorte.Items.Add("Etiketten pro Blatt 10")
            LstSorte.Items.Add("Etiketten pro Blatt 14")
            LstSorte.Items.Add("Etiketten pro Blatt 24")
        End If
        Text = "Etikettenwahl  Easys " & ProgId.ToString
    End Sub

    Private Sub etikett_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' LstSorte must be set first, because its SelectedIndexChanged fills lstAbEtikett; before
        ' that the third index would have no items to select. With "2 1 0", sheet index 2 yields
        ' 24 entries and index 0 is "Drucke ab Etikett 1".
        LstSorte.SelectedIndex = Val(Einzelwert(0))
        LstEmpfänger.SelectedIndex = Val(Einzelwert(1))
        lstAbEtikett.SelectedIndex = Val(Einzelwert(2))
        lstAbEtikett.Focus()
    End Sub

    Private Sub lstAbEtikett_KeyDown(sender As Object, e As KeyEventArgs) Handles lstAbEtikett.KeyDown
        Select Case e.KeyData
            Case Keys.Return
                CmdOK.PerformClick()
        End Select
    End Sub

    Private Sub lstAbEtikett_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAbEtikett.SelectedIndexChanged

    End Sub

    Private Sub LstEmpfänger_KeyDown(sender As Object, e As KeyEventArgs) Handles LstEmpfänger.KeyDown

    End Sub

    Private Sub LstSorte_KeyDown(sender As Object, e As KeyEventArgs) Handles LstSorte.KeyDown

    End Sub

    Private Sub LstSorte_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstSorte.SelectedIndexChanged
        Dim Lines As Integer = 0
        ' Each sheet index maps to its label count, and any other index (such as -1) leaves 0, so
        ' the start list ends up empty.
        Select Case LstSorte.SelectedIndex
            Case 0
                Lines = 10
            Case 1
                Lines = 14
            Case 2
                Lines = 24
        End Select
        ' The list is cleared before refilling so switching sheets never leaves entries from the
        ' old count, e.g. going from 24 to 10 leaves exactly 10.
        lstAbEtikett.Items.Clear()
        For Z As Integer = 1 To Lines
            lstAbEtikett.Items.Add(DAE & Z.ToString)
        Next
    End Sub

End Class
