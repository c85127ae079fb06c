' Lets the user pick and order the fields of a table. On load the shared KopfZeile and ssFZeile
' strings are split on Chr(7) into an available list and a chosen list. The space key moves a
' field between the lists, and plus and minus move a chosen field up or down. OK appends the table
' name and chosen fields to ssFZeile, and it is enabled only while a name is typed and at least
' one field is chosen.
Option Explicit On

Public Class TabellenFelder
    Dim fN As Array ' Tabellen Spalten Namen
    Dim ssf As Array ' Tabellen Feld Auswahl gewählte Felder
    Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles CmdOk.Click
        ' The record is the trimmed name, then each chosen field, each followed by Chr(8) (vbBack
        ' is the same character), and finally a tab; name T with fields A and B gives T, A and B
        ' each ended by Chr(8), then a tab. It is appended to ssFZeile rather than replacing it.
        SsfListe = RtfName.Text.Trim & vbBack
        For i = 0 To LstGewählt.Items.Count - 1
            SsfListe &= LstGewählt.Items(i) & Chr(8)
        Next
        SsfListe &= vbTab
        ssFZeile &= SsfListe
        Close()
    End Sub
    Private Sub LstAlle_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LstAlle.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                CmdOk.PerformClick()
            Case 27
                ' Setting DialogResult on a modally shown form closes it.
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Case 32
                ' Nothing moves while the help dialog is visible or when no item is selected.
                If mld.Visible OrElse LstAlle.SelectedIndex < 0 Then Exit Sub
                Dim Abstand As Integer = LstAlle.SelectedIndex
                LstGewählt.Items.Add(LstAlle.SelectedItem)
                LstGewählt.Visible = True
                LstAlle.Items.Remove(LstAlle.SelectedItem)
                LstAlle.Refresh()
                SpielMarkierungsSnd = True : xM()
                If LstAlle.Items.Count > 0 Then
                    ' Keeps the cursor at the same position after the removal, stepping back one
                    ' if the last item was removed: taking index 4 of 5 leaves 4 items, so the
                    ' selection goes to 3.
                    If Abstand = LstAlle.Items.Count Then Abstand -= 1
                    LstAlle.SelectedIndex = Abstand
                Else
                    ' Once every field is chosen, focus passes to the chosen list and the empty
                    ' available list is hidden.
                    LstGewählt.SelectedIndex = 0
                    LstGewählt.Focus()
                    LstAlle.Visible = False
                End If
        End Select
    End Sub
    Private Sub LstAlle_LostFocus(sender As Object, e As EventArgs) Handles LstAlle.LostFocus
        LstAlle.SelectedIndex = -1
    End Sub
    Private Sub LstGewählt_GotFocus(sender As Object, e As EventArgs) Handles LstGewählt.GotFocus
        If LstGewählt.Items.Count > 0 Then LstGewählt.SelectedIndex = 0
    End Sub
    Private Sub LstGewählt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LstGewählt.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                CmdOk.PerformClick()
            Case 27
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Case 32
                If LstGewählt.Items.Count > 0 Then
                    Dim Abstand As Integer = LstGewählt.SelectedIndex
                    LstAlle.Items.Add(LstGewählt.SelectedItem)
                    LstAlle.Visible = True
                    LstGewählt.Items.Remove(LstGewählt.SelectedItem)
                    LstGewählt.Refresh()
                    Xk()
                    ' Same clamping as in the available list; if the chosen list empties, it is
                    ' hidden and focus returns to the available list.
                    If LstGewählt.Items.Count > 0 Then
                        If Abstand = LstGewählt.Items.Count Then Abstand -= 1
                        LstGewählt.SelectedIndex = Abstand
                    Else
                        LstGewählt.Visible = False
                        LstAlle.Focus()
                    End If
                End If
            Case 43 ' + Taste
                ' Swaps the selected field with the one after it, moving it one place later; the
                ' last item stays put.
                If LstGewählt.SelectedIndex + 1 < LstGewählt.Items.Count Then
                    Dim tm As String = CStr(LstGewählt.SelectedItem)
                    LstGewählt.Items(LstGewählt.SelectedIndex) = LstGewählt.Items(LstGewählt.SelectedIndex + 1)
                    LstGewählt.Items(LstGewählt.SelectedIndex + 1) = tm
                    LstGewählt.Refresh()
                    LstGewählt.Update()
                    Xk()
                End If
            Case 45 ' - Taste
                ' Mirror of the plus key: swaps with the item before it, and the first item stays
                ' put.
                If LstGewählt.SelectedIndex > 0 Then
                    Dim tm As String = CStr(LstGewählt.SelectedItem)
                    LstGewählt.Items(LstGewählt.SelectedIndex) = LstGewählt.Items(LstGewählt.SelectedIndex - 1)
                    LstGewählt.Items(LstGewählt.SelectedIndex - 1) = tm
                    LstGewählt.Refresh()
                    LstGewählt.Update()
                    Xk()
                End If
        End Select
    End Sub
    Private Sub LstGewählt_LostFocus(sender As Object, e As EventArgs) Handles LstGewählt.LostFocus
        LstGewählt.SelectedIndex = -1
        ' Leaving the list drops its highlight and rechecks whether OK may be used.
        If LstGewählt.Items.Count > 0 And RtfName.Text.Trim <> "" Then
            CmdOk.Enabled = True
        Else
            CmdOk.Enabled = False
        End If
    End Sub
    Private Sub RtfName_KeyDown(sender As Object, e As KeyEventArgs) Handles RtfName.KeyDown
        Dim nr As Keys = e.KeyData
        Select Case nr
            Case Keys.Enter
                ' Enter confirms directly only when a name and at least one chosen field exist;
                ' otherwise it does nothing.
                If RtfName.Text.Trim <> "" And LstGewählt.Items.Count > 0 Then
                    CmdOk.Enabled = True
                    CmdOk.PerformClick()
                End If
        End Select
    End Sub
    Private Sub RtfName_KeyUp(sender As Object, e As KeyEventArgs) Handles RtfName.KeyUp
        If RtfName.Text.Trim <> "" And LstGewählt.Items.Count > 0 Then
            CmdOk.Enabled = True
        Else
            CmdOk.Enabled = False
        End If
    End Sub
    Private Sub Tabellen_Felder_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Control Or Keys.Space
                e.SuppressKeyPress = True
                Prompt = "## Datenbanken Tabellenfelder"
                mld.ShowDialog()
            ' A failure to start the program is swallowed, so the dialog stays open.
            Case Keys.Control Or Keys.L Or Keys.Shift
                Try : System.Diagnostics.Process.Start(LautstärkeProgramm) : Catch : End Try
        End Select
    End Sub
    Private Sub Tabellen_Felder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        fN = KopfZeile.Split(Chr(7))
        ssf = ssFZeile.Split(Chr(7))
        LblGewählt.Text = "Gewählte Felder" & vbCrLf & "Auswahl mit Leertaste" & vbCrLf &
                "Reihenfolge mit Plus und Minus"
        LblVerfügbar.Text = "Verfügbare Felder" & vbCrLf & "Auswahl mit Leertaste"
        LstAlle.Items.Clear()
        LstGewählt.Items.Clear()
        Dim gezeigt As String = Chr(7) & ssFZeile
        ' The first entry and the last two entries of KopfZeile are never offered. A field is
        ' listed only if it does not already appear between Chr(7) delimiters in ssFZeile, so the
        ' leading Chr(7) lets the first stored field match too.
        For i = 1 To fN.Length - 3
            If Not gezeigt.Contains(Chr(7) & fN(i) & Chr(7)) Then LstAlle.Items.Add(fN(i))
        Next
        ' A trailing Chr(7) in ssFZeile makes Split yield a final empty entry, which this bound
        ' skips; three entries from "A", "B" and the empty tail add only A and B.
        For i = 0 To ssf.Length - 2
            LstGewählt.Items.Add(ssf(i))
        Next
        Text = "Tabellen Felder festlegen  Easys " & ProgId.ToString
        RtfName.Text = ""
    End Sub
    Private Sub Tabellen_Felder_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        LblVerfügbar.Visible = True
        LblGewählt.Visible = True
        ' The available list takes focus only when it has fields.
        If LstAlle.Items.Count > 0 Then
            LstAlle.Visible = True
            LstAlle.Focus()
        End If
        LstGewählt.Visible = True
        CmdOk.Visible = True
        cmdAbbruch.Visible = True
    End Sub
    Private Sub RtfName_GotFocus(sender As Object, e As EventArgs) Handles RtfName.GotFocus
        ' jQuassel is set before the main form's timer is enabled, so the value is already in
        ' place when the timer runs.
        jQuassel = "TabellenName"
        Form1.TimerSay.Enabled = True
    End Sub
End Class
