' Lets the user pick, add or delete synonyms for SynSuchWort. The thesaurus file holds one
' semicolon-separated word group per line. Laden reads every line into Thes, lists the first line
' that starts with the search word in Lst, and keeps that line's index in AktI. Each edit changes
' Thes(AktI) and rewrites the whole file through SpeicherThesaurus, which then reloads. When the
' form closes with OK, the selected word is handed back in Prompt.
Imports System.IO
Public Class thesaurus

    Const eW As String = "Auswählen   Leertaste"
    Const eL As String = "Synonymeintrag löschen"
    Const Ne As String = "Neues Synonym zufügen zu: "
    Const RausHier As String = "Auswahl verlassen"
    ''' <summary>
    ''' Index in Thes of the listed line. It stays -1 while nothing matched, and in that case adding
    ''' is blocked.
    ''' </summary>
    Dim AktI As Integer = -1
    Dim DSBRein As String = ""
    Dim Thes(64000) As String
    Dim ThesTotal As Integer = -1

    Private Sub Cm_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Cm.ItemClicked
        Cm.Close()
        Select Case e.ClickedItem.ToString
            ' The values 1 and 2 are OK and Cancel, and setting DialogResult closes the modal
            ' form.
            Case RausHier : DialogResult = 2 : Exit Sub
            Case eW : DialogResult = 1 : Exit Sub
            ' This text has to match the menu item built in thesaurus_Load from the first list
            ' entry, which is the first word of the line.
            Case Ne & Lst.Items(0).ToString : Synonymzufügen() : Exit Sub
            Case eL : LöscheEintrag() : Exit Sub
        End Select
    End Sub
    Private Sub Laden()
        AktI = -1
        Lst.Items.Clear()
        Prompt = ""
        ' The array is cleared before every read, so lines from an earlier load cannot reach the
        ' file when it is saved again.
        ReDim Thes(64000)
        ThesTotal = -1
        Dim ii As Integer = 0
        Using sR As StreamReader = New StreamReader(ThesaurusDatei)
            Do
                ThesTotal += 1
                Thes(ThesTotal) = sR.ReadLine
                ' Only the end of the file ends the read; ReadLine then returns Nothing.
                If Thes(ThesTotal) Is Nothing Then Exit Do
                ' A prefix match on the whole line. If several lines match, only the first one
                ' is taken into AktI and Lst.
                If AktI = -1 AndAlso Thes(ThesTotal).ToLower.StartsWith(SynSuchWort) = True Then
                    AktI = ThesTotal
                    Dim jZ As Array = Thes(ThesTotal).Split(";")
                    For j = 0 To jZ.Length - 1
                        Lst.Items.Add(jZ(j).ToString)
                    Next
                    Lst.SelectedIndex = 0
                End If
            Loop
            ' The loop counted one slot for the Nothing that ended the read, and this takes it
            ' back. A 3-line file leaves ThesTotal at 2.
            ThesTotal -= 1
            sR.Close()
        End Using
        If Lst.Items.Count = 0 Then Lst.Items.Add("Kein Synonym vorhanden!")
        Xk()
    End Sub

    Private Sub LöscheEintrag()
        ' The first entry, the line's first word, is never deleted, and a line must keep at least
        ' one other word.
        If Lst.SelectedIndex < 1 Or Lst.Items.Count < 3 Then xf() : Exit Sub
        Prompt = "Diesen Synonymeintrag löschen?"
        JaNein.DialogResult = DialogResult.None
        JaNein.ShowDialog()
        If JaNein.DialogResult = DialogResult.Yes Then
            ' The added ; lets the last word match as ;word; too. Example: removing Hütte from
            ' Haus;Hütte;Heim gives Haus;Heim;, and the final ; is then removed.
            Dim NeueZeile As String = Thes(AktI).ToString & ";"
            NeueZeile = NeueZeile.Replace(";" & Lst.SelectedItem.ToString & ";", ";")
            If NeueZeile.EndsWith(";") = True Then NeueZeile = NeueZeile.Remove(NeueZeile.Length - 1)
            Thes(AktI) = NeueZeile
            SpeicherThesaurus()
        End If
        Exit Sub
    End Sub

    Private Sub Lst_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Lst.KeyDown
        Select Case e.KeyData
            Case Keys.Enter, Keys.Space
                e.SuppressKeyPress = True : DialogResult = 1 : Exit Sub
            Case Keys.Escape
                e.SuppressKeyPress = True : DialogResult = 2 : Exit Sub
            ' KeyData combines the key and its modifiers, so this case means Shift+F10, and the
            ' plain Space case above does not catch Ctrl+Space.
            Case Keys.Apps, Keys.F10 Or Keys.Shift
                e.SuppressKeyPress = True : Cm.Show() : Cm.Focus() : Exit Sub
            Case Keys.Delete
                LöscheEintrag() : Exit Sub
            Case Keys.H Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True : Gießkanne(Handbuch) : Exit Sub
            Case Keys.Space Or Keys.Control
                e.SuppressKeyPress = True : Prompt = "## Synonymliste" : mld.ShowDialog() : If mld.DialogResult <> 0 Then mld.Close()
            Case Keys.N Or Keys.Control : Synonymzufügen() : Exit Sub
        End Select
    End Sub

    Private Sub SpeicherThesaurus()
        Using sR As StreamWriter = New StreamWriter(ThesaurusDatei & ".tmp")
            For i As Long = 0 To 64000
                ' In VB string comparison Nothing equals an empty string, so unused slots and
                ' empty slots are both left out.
                If Thes(i) <> vbNullString Then
                    sR.Write(Thes(i))
                    sR.WriteLine()
                End If
            Next
            sR.Close()
        End Using
        ' The original file is deleted and replaced only after the .tmp copy has been completely
        ' written.
        Kill(ThesaurusDatei)
        Rename(ThesaurusDatei & ".tmp", ThesaurusDatei)
        Laden()
    End Sub

    Private Sub Synonymzufügen()
        If KommeVonWorteingabe = True Then Exit Sub
        If AktI = -1 Then Exit Sub
        ' EingabeES is the shared buffer of WortEingabe, so its old value is saved here and put
        ' back on every exit.
        Dim tES As String = EingabeES
        EingabeES = "    Synonym zufügen "
        WortEingabe.ShowDialog()
        ' This reads as (DialogResult = vbOK) = False, so any result other than OK cancels.
        If WortEingabe.DialogResult = vbOK = False Then EingabeES = tES : Exit Sub
        EingabeES = EingabeES.Trim
        If EingabeES = "" Then EingabeES = tES : Exit Sub
        Dim NeueZeile As String = Thes(AktI).ToString & ";" & EingabeES
        Thes(AktI) = NeueZeile
        SpeicherThesaurus()
        EingabeES = tES
        Laden()
        Exit Sub
    End Sub

    Private Sub thesaurus_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        KommeVonWorteingabe = False
        ' Prompt is set only on OK with a selected item; otherwise it keeps its current value.
        If DialogResult = vbOK = False Then Exit Sub
        If Lst.SelectedIndex = -1 Then Exit Sub
        Prompt = Lst.SelectedItem.ToString
        Exit Sub
    End Sub

    Private Sub thesaurus_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' A missing file is created with one sample group.
        If My.Computer.FileSystem.FileExists(ThesaurusDatei) = False Then My.Computer.FileSystem.WriteAllText(ThesaurusDatei, "Haus;Wohnstätte;Hütte", False)
        ' The search word is lower-cased and trimmed because Laden compares it with lower-cased
        ' lines.
        SynSuchWort = SynSuchWort.ToString.ToLower.Trim
        Laden()
        Cm.Items.Clear()
        Cm.Items.Add(eW)
        ' The add item is not offered when the dialog was opened from the word input.
        If KommeVonWorteingabe = False Then Cm.Items.Add(Ne & Lst.Items(0).ToString)
        Cm.Items.Add(eL)
        Cm.Items.Add(RausHier)
    End Sub
    Private Sub thesaurus_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    End Sub
End Class
