' A dialog that lists the quickstart entries from the shared Q array in a ListView, so the user
' can pick, edit or delete one by key or context menu. LBoxIndex is the shared cursor: Laden
' resets it to -1, SelectedIndexChanged sets it, and the action methods read it. Deleting rewrites
' the QSD file without the selected line, then reloads both Q and the list. Closing with OK passes
' the text after the entry's first space to Gießkanne.
Option Strict On
Public Class quickies
    ''' <summary>
    ''' cm_ItemClicked compares the clicked item's text against these same constants, so each
    ''' caption here also serves as its dispatch key.
    ''' </summary>
    Private Const AusWC As String = "Auswählen   Enter"
    Private Const AbbC As String = "Abbrechen   Escape"
    Private Const BearbC As String = "Bearbeiten   Strg+B"
    Private Const LöschC As String = "Löschen   Entf."
    Private KopfZeile As String = ""
    ''' <summary>
    ''' -1 means nothing is selected yet; the key handlers fall back to the first row in that case.
    ''' </summary>
    Private LBoxIndex As Integer = 0

    Private Sub Bearbeiten()
        If lsv.Items.Count = 0 Then Exit Sub
        If LBoxIndex = -1 Then LBoxIndex = 0
        ' The ChrW(7) prefix is added before the text is passed to QDialog through EingabeES;
        ' setting Cancel closes this list so FormClosed launches nothing.
        EingabeES = ChrW(7) & lsv.Items(LBoxIndex).Text
        Me.DialogResult = DialogResult.Cancel
        QDialog.ShowDialog()
    End Sub
    Private Sub lsv_KeyDown(sender As Object, e As KeyEventArgs) Handles lsv.KeyDown
        If LBoxIndex = -1 Then LBoxIndex = 0
        Select Case e.KeyData
            ' Shift+F10 or the Apps key opens the context menu; SuppressKeyPress keeps the key
            ' from reaching the list.
            Case Keys.F10 Or Keys.Shift, Keys.Apps
                e.SuppressKeyPress = True
                cm.Show()
                cm.Focus()
            Case Keys.Delete
                Löschen()
            Case Keys.Enter
                ' On a modal form this closes it, and FormClosed then launches the selected entry.
                Me.DialogResult = DialogResult.OK
            Case Keys.Escape
                Me.DialogResult = DialogResult.Cancel
            Case Keys.Control Or Keys.B
                Bearbeiten()
            Case Keys.Control Or Keys.Space
                e.SuppressKeyPress = True
                Prompt = "## Quickstarts"
                mld.ShowDialog()
            Case Keys.Control Or Keys.Shift Or Keys.L
                Process.Start(LautstärkeProgramm)
        End Select
    End Sub
    Private Sub Laden()
        LBoxIndex = -1
        lsv.Items.Clear()
        For i As Integer = 0 To QMax
            ' Filling stops at the first empty slot, so any entries after a gap are not listed.
            If Q(i) = "" Then Exit Sub
            lsv.Items.Add(Q(i).ToString)
        Next
    End Sub
    Private Sub lsv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsv.SelectedIndexChanged
        Dim listView1 As ListView = DirectCast(sender, ListView)
        If listView1.SelectedIndices.Count > 0 Then
            ' Only the first selected index is kept.
            LBoxIndex = CInt(listView1.SelectedIndices(0))
            lsv.Items(LBoxIndex).EnsureVisible()
        End If
    End Sub
    Private Sub cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cm.ItemClicked
        Select Case e.ClickedItem.ToString
            Case AusWC
                Me.DialogResult = DialogResult.OK
            Case BearbC
                Bearbeiten()
            Case LöschC
                Löschen()
            Case AbbC
                Me.DialogResult = DialogResult.Cancel
        End Select
    End Sub
    Private Sub Löschen()
        If LBoxIndex = -1 OrElse LBoxIndex >= lsv.Items.Count Then Exit Sub
        ' Entries have the form "name path"; the prompt shows only the part before the first
        ' space.
        Prompt = "Den Quickstart """ & lsv.Items(LBoxIndex).Text.Substring(0, lsv.Items(LBoxIndex).Text.IndexOf(" ")) & """ löschen?"
        JaNein.DialogResult = DialogResult.None
        JaNein.ShowDialog()
        If JaNein.DialogResult = DialogResult.Yes Then
            Using sw As New IO.StreamWriter(QSD)
                For i As Integer = 0 To QMax
                    ' Every slot whose text differs from the selected line is written back, one
                    ' per line; each slot matching it is dropped.
                    If Q(i).ToString <> lsv.Items(LBoxIndex).Text Then
                        sw.Write(Q(i))
                        sw.WriteLine()
                    End If
                Next
                sw.Close()
            End Using
            ' Q is reloaded from the rewritten file before the list is rebuilt from it.
            LadeQuickis()
            Laden()
            lsv.Focus()
            Xk()
        End If
    End Sub
    Private Sub quickies_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Nothing is launched unless the form closed with OK and the index is within the list.
        If Me.DialogResult = DialogResult.OK AndAlso LBoxIndex > -1 AndAlso LBoxIndex < lsv.Items.Count Then
            SupressSound = True
            NurOrdnerZeigen = False
            Dim ip As Integer = lsv.Items(LBoxIndex).Text.IndexOf(" ")
            If ip > -1 Then
                ' For "mail C:\x\a.htm", Datei is "C:\x\a.htm", which sets the HTML flag before
                ' the launch.
                Dim Datei As String = lsv.Items(LBoxIndex).Text.Substring(ip + 1)
                If Datei.ToLower.EndsWith(".htm") Or Datei.ToLower.EndsWith(".html") Or Datei.ToLower.EndsWith(".php") Then HtmlAusQuickstartOhneDoppelklick = True
                Gießkanne(Datei)
            End If
        End If
    End Sub
    Private Sub quickies_Load(sender As Object, e As EventArgs) Handles Me.Load
        HtmlAusQuickstartOhneDoppelklick = False
        Prompt = ""
        Me.Text = "Quickstarts  Easys " & ProgId.ToString
        ' The menu is filled only once, so showing the same form instance again does not duplicate
        ' items.
        If cm.Items.Count = 0 Then
            cm.Items.Add(AusWC)
            cm.Items.Add(BearbC)
            cm.Items.Add(LöschC)
            cm.Items.Add(AbbC)
        End If
        Laden()
    End Sub
    Private Sub quickies_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' A Prompt that is non-empty by now makes the form close at once.
        If Prompt <> "" Then Me.Close()
        lsv.Visible = True
        lsv.Focus()
        Xk()
    End Sub
End Class
