''' <summary>
''' Dialog that lists saved report lists, lets the user pick one, delete one or add one through
''' TabellenFelder, and hands the choice back through shared module state. Each list is a name
''' followed by Chr(8)-separated fields. Lists are separated by tabs: ssFZeile holds the user lists,
''' and NeuAufbau puts a generated "AlleFelder" entry built from KopfZeile in front of them. On OK,
''' the FormClosed handler writes the chosen list's fields to SsfListe and its position to AltIndex,
''' which the Shown handler restores next time.
''' </summary>
Public Class Reportlisten
    Dim Liste As Array
    Dim lElemente As Array
    Private Sub CmdAbbrechen_Click(sender As Object, e As EventArgs) Handles CmdAbbrechen.Click
        DialogResult = DialogResult.Abort
        Me.Close()
    End Sub

    Private Sub CmdLöschen_Click(sender As Object, e As EventArgs) Handles CmdLöschen.Click
        Löschen()
    End Sub

    Private Sub CmdNeu_Click(sender As Object, e As EventArgs) Handles CmdNeu.Click

        TabellenFelder.ShowDialog()
        If TabellenFelder.DialogResult = DialogResult.OK Then
            NeuAufbau()
            Lst.SelectedIndex = 0
            Lst.Focus()
        End If
    End Sub

    Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles CmdOk.Click
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Refuses the built-in entries by prefix. Otherwise it rebuilds ssFZeile from Liste, leaving
    ''' out every entry that starts with the selected text, empty pieces, and "AlleFelder", which
    ''' NeuAufbau generates again.
    ''' </summary>
    Private Sub Löschen()
        Dim ix As Integer
        Dim Bezeichnung As String = Lst.SelectedItem.ToString
        If Bezeichnung.StartsWith("AlleFelder") Or Bezeichnung.StartsWith("Standardreportliste") Or Bezeichnung.StartsWith("TabellenFormular") Then
            Prompt = "Folgende Exporttabellen können nicht gelöscht werden:" & vbCrLf & "AlleFelder - Standardreportliste - Tabellenformular!"
            mld.ShowDialog()
        Else
            ' The two built-in entries are always present, so deleting is only allowed when there
            ' are more than two items.
            If Lst.Items.Count > 2 Then
                ssFZeile = Nothing
                For ix = 0 To Liste.Length - 1
                    If Not Liste(ix).ToString.StartsWith(Lst.SelectedItem.ToString) Then
                        If Liste(ix).ToString <> "" Then
                            If Not Liste(ix).ToString.StartsWith("AlleFelder") Then
                                ssFZeile = ssFZeile & Liste(ix).ToString & vbTab
                            End If
                        End If
                    End If
                Next
                NeuAufbau()
                Lst.SelectedIndex = 0
                Lst.Focus()
            Else
                Prompt = "Die Standardreportliste und die Liste ""AlleFelder"" können nicht gelöscht werden!"
                mld.ShowDialog()
            End If
            Lst.Focus()
        End If

    End Sub

    Private Sub Lst_KeyDown(sender As Object, e As KeyEventArgs) Handles Lst.KeyDown
        Select Case e.KeyData
            Case Keys.Delete
                Löschen()
            Case Keys.Enter, Keys.Space
                DialogResult = DialogResult.OK
                Me.Close()
        End Select
    End Sub
    ''' <summary>
    ''' Example: if KopfZeile splits on Chr(7) into five parts p0..p4, the loop takes only p1 and
    ''' p2, giving "AlleFelder" &amp; C8 &amp; p1 &amp; C8 &amp; p2 &amp; C8 &amp; Tab. The first
    ''' part and the last two parts are skipped.
    ''' </summary>
    Private Sub NeuAufbau()
        Dim ix As Integer
        Dim s As String
        AlleFeldnamenStringmitC8 = ""
        Dim Splitter As Array = KopfZeile.Split(Chr(7))
        s = "AlleFelder"
        For ix = 1 To Splitter.Length - 3
            s = s & Chr(8) & Splitter(ix).ToString
        Next ix
        AlleFeldnamenStringmitC8 = s.ToString & Chr(8) & vbTab
        s = AlleFeldnamenStringmitC8 & ssFZeile.ToString
        ' Liste is kept as a field because Löschen and FormClosed look up full entries in it by
        ' the text shown in Lst.
        Liste = s.ToString.Split(Chr(9))
        Lst.Items.Clear()
        Lst.BeginUpdate()
        For ix = 0 To Liste.Length - 1
            If Liste(ix) <> "" Then
                lElemente = Liste(ix).ToString.Split(Chr(8))
                Lst.Items.Add(Liste(ix).ToString)
            End If
        Next
        Lst.EndUpdate()
        Xk()
    End Sub

    Private Sub TabellenListen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.DialogResult = DialogResult.OK Then
            CmdAbbrechen.Visible = False
            CmdLöschen.Visible = False
            CmdNeu.Visible = False
            CmdOk.Visible = False
            Lst.Visible = False
            AltIndex = Lst.SelectedIndex
            ' Matches by prefix, and the last matching entry wins. SsfListe gets everything after
            ' the first Chr(8), which is the fields without the list name.
            For ix As Integer = 0 To Liste.Length - 1
                If Liste(ix).ToString.StartsWith(Lst.SelectedItem.ToString) Then
                    SsfListe = Liste(ix).ToString
                    SsfListe = SsfListe.Substring(SsfListe.IndexOf(Chr(8)) + 1)
                End If
            Next
            Lst.SelectedIndex = -1
        End If
    End Sub

    Private Sub TabellenListen_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyData
            ' Or combines the key flags, so this case matches only Ctrl+Space, not either key
            ' alone.
            Case Keys.Space Or Keys.Control
                e.SuppressKeyPress = True
                Prompt = "## Datenbanken Tabellenformulare"
                mld.ShowDialog()
            Case Keys.L Or Keys.Shift Or Keys.Control

                ' Any failure to start the external program is silently ignored.
                Try : Process.Start(LautstärkeProgramm) : Catch : End Try

            Case Keys.Escape
                DialogResult = DialogResult.Abort
                Me.Close()
        End Select
    End Sub

    Private Sub TabellenListen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "TabellenFormulare  Easys " & ProgId.ToString
        NeuAufbau()
    End Sub

    Private Sub TabellenListen_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The list may have shrunk since the last selection, so an out-of-range index falls back
        ' to the first entry.
        If AltIndex >= Lst.Items.Count Then AltIndex = 0
        Lst.SelectedIndex = AltIndex
        Lst.Visible = True
        Lst.Focus()
        CmdOk.Visible = True
        CmdAbbrechen.Visible = True
        CmdNeu.Visible = True
        CmdLöschen.Visible = True
    End Sub


End Class
