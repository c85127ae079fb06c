' Lets the user list, create, edit and delete mail rules, and add or delete the mail folders that
' rules can move mail into. Each rule is a tab-separated line in the Regel array: name, field
' index, search word, action index and folder. Laden fills the rule list from that array,
' AnzeigenDerRegel shows the selected rule, and Speichern sorts the array, writes each finished
' rule to RegelDatei and calls Laden again. A new rule waits in the array as its name plus
' Leerregel until the save handler builds its full line from the list selections. The folder list
' holds the subdirectories of PpM and is rebuilt by Ordneraufbau.
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Public Class RegelFenster
    ''' <summary>
    ''' Appended to a rule name, this gives the same five fields as a saved rule, each after the
    ''' name being a single space: "Neu" &amp; Leerregel splits on tabs into "Neu", " ", " ", " ", "
    ''' ". Speichern uses this ending to tell a new, unsaved rule and skips it.
    ''' </summary>
    Const Leerregel = vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " "
    Const AnFeld = "Im An-Feld suchen"
    Const BetreffFeld = "Im Betreff-Feld suchen"
    Const MailLöschen = "Mail ungelesen löschen"
    Const MailVerschieben = "Mail in Ordner verschieben"
    Const TextFeld = "In der ganzen Mail suchen"
    Const VonFeld = "Im Von-Feld suchen"
    ''' <summary>
    ''' Finds the rule whose line starts with the selected name plus a tab, so "Spam" does not match
    ''' "Spamfilter". It then keeps its fields in rElemente for the GotFocus handlers. If several
    ''' lines match, the last one wins.
    ''' </summary>
    Private Sub AnzeigenDerRegel()
        If RegelMax > -1 Then
            Dim a = 0
            RtfSuchwort.Enabled = True
            For a = 0 To RegelMax
                If Regel(a).ToString.StartsWith(LstRegelliste.SelectedItem & vbTab.ToString) Then
                    rElemente = Regel(a).Split(vbTab)
                    RtfSuchwort.Text = rElemente(2).ToString
                    ' Action "0" means move, so a folder must be chosen. A new rule's action field
                    ' is " ", so it takes the Else branch and disables the folder list.
                    If rElemente(3).ToString = "0" Then
                        LstOrdner.Enabled = True
                    Else
                        LstOrdner.SelectedIndex = -1
                        LstOrdner.Enabled = False
                    End If
                End If
            Next
        End If
    End Sub
    Private Sub CmdAbbruch_Click(sender As System.Object, e As System.EventArgs) Handles CmdAbbruch.Click
        Close()
    End Sub
    Private Sub CmdNeueRegel_Click(sender As System.Object, e As System.EventArgs) Handles CmdNeueRegel.Click
        IgnorEnter = True
        EingabeES = "   Neuer Regelname: "
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        ' Cancelling the name dialog closes the whole rule window, not just the dialog.
        If WortEingabe.DialogResult = DialogResult.Cancel Then Close()
        If EingabeES.Length > 0 And WortEingabe.DialogResult <> DialogResult.Cancel Then
            RtfSuchwort.Text = ""
            CmdNeueRegel.Enabled = False
            CmdRegelSave.Enabled = True
            LstWelchesFeld.SelectedIndex = 0
            LstWasTun.SelectedIndex = 0
            LstOrdner.SelectedIndex = 0
            ' The new rule takes the next slot after the last one in use. It stays there as name
            ' plus Leerregel until it is saved or the window closes.
            RegelMax += 1
            Regel(RegelMax) = EingabeES.Trim & Leerregel
            LstRegelliste.Items.Add(EingabeES.Trim)
            ' FindString matches by prefix and returns the first hit, so an older rule whose name
            ' starts with the new name would be selected instead.
            LstRegelliste.SelectedIndex = LstRegelliste.FindString(EingabeES)
            LstRegelliste.Refresh()
            AnzeigenDerRegel()
            RtfSuchwort.Enabled = True
            ' Needed after AnzeigenDerRegel, which disabled the folder list because the new rule's
            ' action field is not "0".
            LstOrdner.Enabled = True
            ' The rule list stays locked until the rule is saved, so the user cannot leave the
            ' unfinished rule behind.
            LstRegelliste.Enabled = False
            LstWelchesFeld.Focus()
        End If
    End Sub
    Private Sub CmdOrdner_Click(sender As System.Object, e As System.EventArgs) Handles CmdOrdner.Click
        IgnorEnter = True
        EingabeES = "  Neuer Ordnername: "
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        Me.Refresh()
        Application.DoEvents()
        If EingabeES <> "" Then
            Try
                My.Computer.FileSystem.CreateDirectory(PpM & EingabeES)
                ' Reset so that, if the new name is not found while the list is rebuilt, the
                ' selection ends up cleared (-1) and keeps no old index.
                OrdnerOffsetNachNeuemOrdner = -1
                Ordneraufbau()
                LstOrdner.SelectedIndex = OrdnerOffsetNachNeuemOrdner
            Catch
                xf()
                MessageBox.Show(ErrorToString, "Information")
            End Try
        End If
    End Sub
    Private Sub CmdRegelSave_Click(sender As System.Object, e As System.EventArgs) Handles CmdRegelSave.Click
        If LstWelchesFeld.SelectedIndex = -1 Then
            Prompt = "Du musst ein Feld für die Regel wählen!"
            mld.ShowDialog()
            LstWelchesFeld.Focus()
        Else
            If LstWasTun.SelectedIndex = -1 Then
                Prompt = "Du musst eine Aktion für die Regel wählen!"
                mld.ShowDialog()
                LstWasTun.Focus()
            Else
                If RtfSuchwort.Text.Trim = "" Then
                    Prompt = "Es fehlt das Suchwort für die Regel!"
                    mld.ShowDialog()
                    RtfSuchwort.Focus()
                Else
                    ' Index 0 of LstWasTun is the move action, the only one that needs a target
                    ' folder.
                    If LstWasTun.SelectedIndex = 0 And LstOrdner.SelectedIndex = -1 Then
                        Prompt = "Du musst noch den Ordner für das Verschieben der Mail wählen!"
                        mld.ShowDialog()
                        LstOrdner.Focus()
                    Else
                        ' Example entry: "Werbung" & vbTab & "2" & vbTab & "Rabatt" & vbTab & "0"
                        ' & vbTab & "Spam". It goes into slot 100, named as the placeholder in slot
                        ' RegelMax, which ends with Leerregel and is dropped on save. Array.Sort then
                        ' puts slot 100 into name order.
                        Regel(100) = Regel(RegelMax).Remove(Regel(RegelMax).IndexOf(vbTab)) & vbTab & LstWelchesFeld.SelectedIndex.ToString & vbTab & RtfSuchwort.Text.Trim & vbTab & LstWasTun.SelectedIndex.ToString & vbTab & LstOrdner.SelectedItem
                        LstRegelliste.Focus()
                        Speichern()
                        CmdRegelSave.Enabled = False
                        CmdNeueRegel.Enabled = True
                        Xk()
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub Laden()
        Dim a As Integer
        LadeRegeln()
        LstOrdner.SelectedIndex = -1
        LstRegelliste.Items.Clear()
        LstWasTun.SelectedIndex = -1
        LstWelchesFeld.SelectedIndex = -1
        RtfSuchwort.Text = ""
        ' With the first slot empty, the lists stay cleared and no names are added.
        If Regel(0) = "" Then Exit Sub
        LstRegelliste.Update()
        For a = 0 To 100
            ' Keeps only the text before the first tab, i.e. the rule name. Each non-empty entry
            ' must contain a tab, or Remove(-1) throws.
            If Regel(a) <> "" Then LstRegelliste.Items.Add(Regel(a).Remove(Regel(a).IndexOf(vbTab)))
        Next
        LstRegelliste.EndUpdate()
        LstRegelliste.Refresh()
        LstRegelliste.Enabled = True
    End Sub
    Private Sub LstOrdner_GotFocus(sender As Object, e As System.EventArgs) Handles LstOrdner.GotFocus
        ' Restores the folder of the shown rule; rElemente must already be filled by
        ' AnzeigenDerRegel before this list gets focus, as for the other two GotFocus handlers.
        LstOrdner.SelectedIndex = LstOrdner.FindString(rElemente(4))
    End Sub
    Private Sub LstOrdner_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles LstOrdner.KeyDown
        Dim a = e.KeyData
        Select Case a
            Case Keys.Delete
                If LstOrdner.SelectedIndex <> -1 Then
                    Dim b = PpM & LstOrdner.SelectedItem & "\"
                    ' The trailing backslash is added so the path compares equal to the stored
                    ' system folder paths, which end with one.
                    If b = PpmPostAusgang Or b = PpMPostEingang Or b = PpmEntwürfe Or b = PpmGelöscht Or b = PpmGesendet Then
                        Prompt = "Systemordner können nicht gelöscht werden!"
                        mld.ShowDialog()
                        Exit Select
                    End If
                    Prompt = "Den Ordner " & LstOrdner.SelectedItem & " löschen?"
                    ' Resetting first makes sure a Yes left over from an earlier use of the dialog
                    ' does not count as a confirmation.
                    JaNein.DialogResult = DialogResult.None
                    JaNein.ShowDialog()
                    If JaNein.DialogResult = DialogResult.Yes Then
                        ' Deletes the folder and its contents permanently, without using the
                        ' recycle bin.
                        My.Computer.FileSystem.DeleteDirectory(PpM & LstOrdner.SelectedItem, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                        LstOrdner.Items.Remove(LstOrdner.SelectedItem)
                    End If
                End If
        End Select
    End Sub
    Private Sub LstRegelliste_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles LstRegelliste.KeyDown
        Dim a = e.KeyData
        Select Case a
            Case Keys.Delete
                If LstRegelliste.SelectedIndex <> -1 Then
                    Dim b = 0
                    For b = 0 To 100
                        ' Only the first rule with this name is cleared. Speichern then writes the
                        ' file without it and reloads the list.
                        If Regel(b).StartsWith(LstRegelliste.SelectedItem & vbTab) Then
                            Regel(b) = ""
                            Speichern()
                            Exit For
                        End If
                    Next
                    Xk()
                End If
        End Select
    End Sub
    Private Sub LstRegelliste_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles LstRegelliste.SelectedIndexChanged
        AnzeigenDerRegel()
        LstRegelliste.Focus()
    End Sub
    Private Sub LstWasTun_GotFocus(sender As Object, e As System.EventArgs) Handles LstWasTun.GotFocus
        ' Val turns the stored action text into the list index. For a new rule the field is " ",
        ' which Val reads as 0.
        LstWasTun.SelectedIndex = Val(rElemente(3))
    End Sub
    Private Sub LstWasTun_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles LstWasTun.SelectedIndexChanged
        ' Matches the check in the save handler: only the move action (index 0) uses a folder.
        If LstWasTun.SelectedIndex = 0 Then
            LstOrdner.Enabled = True
        Else
            LstOrdner.Enabled = False
        End If
        Me.Refresh()
    End Sub
    Private Sub LstWelchesFeld_GotFocus(sender As Object, e As System.EventArgs) Handles LstWelchesFeld.GotFocus
        LstWelchesFeld.SelectedIndex = Val(rElemente(1))
    End Sub
    Private Sub Ordneraufbau()
        LstOrdner.Items.Clear()
        LstOrdner.Update()
        Dim a = -1
        ' Sorting full paths that all start with PpM puts the folders in name order. The index of
        ' a folder whose name equals the last typed name is recorded so CmdOrdner_Click can select
        ' it.
        For Each Ordner As String In My.Computer.FileSystem.GetDirectories(PpM).OrderBy(Function(d) d)
            a += 1
            LstOrdner.Items.Add(My.Computer.FileSystem.GetDirectoryInfo(Ordner).Name)
            If My.Computer.FileSystem.GetDirectoryInfo(Ordner).Name = EingabeES Then
                OrdnerOffsetNachNeuemOrdner = a
            End If
        Next
        LstOrdner.EndUpdate()
    End Sub
    Private Sub RegelFenster_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' A new rule that was not saved is dropped: the rules are as the file has them.
        LadeRegeln()
    End Sub
    Private Sub RegelFenster_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim a = e.KeyData
        Select Case a
            ' KeyData includes the modifier keys, so each case combines modifiers and key by
            ' adding them.
            Case Keys.Control + Keys.N
                CmdNeueRegel.PerformClick()
            Case Keys.Control + Keys.Space
                e.SuppressKeyPress = True
                Prompt = "## Mails Regeln"
                mld.ShowDialog()
                If mld.DialogResult <> 0 Then mld.Close()
            Case Keys.Control + Keys.Shift + Keys.L
                Process.Start(LautstärkeProgramm)
            Case Keys.Escape
                Close()
            Case Keys.Control + Keys.Shift + Keys.H
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
        End Select
    End Sub
    Private Sub RegelFenster_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Items are added only when the list is empty, so loading the form again does not add them
        ' twice. The order matters: the stored rule keeps the list index, e.g. field 2 means
        ' subject and action 1 means delete.
        If LstWasTun.Items.Count = 0 Then
            LstWasTun.Items.Add(MailVerschieben)
            LstWasTun.Items.Add(MailLöschen)
        End If
        If LstWelchesFeld.Items.Count = 0 Then
            LstWelchesFeld.Items.Add(VonFeld)
            LstWelchesFeld.Items.Add(AnFeld)
            LstWelchesFeld.Items.Add(BetreffFeld)
            LstWelchesFeld.Items.Add(TextFeld)
        End If
        Ordneraufbau()
        Text = "Regeln  Easys " & ProgId.ToString
        ' AlleRegelnZeigen is True only while this first Laden call runs.
        AlleRegelnZeigen = True
        Laden()
        AlleRegelnZeigen = False
    End Sub
    Private Sub RegelFenster_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        CmdRegelSave.Enabled = False
        LstRegelliste.Visible = True
        LstWelchesFeld.Visible = True
        LstWasTun.Visible = True
        LblOrd.Visible = True
        LstOrdner.Visible = True
        LstOrdner.Enabled = False
        ' With no rules loaded, the window starts creating a new rule right away.
        If Regel(0) = "" Then
            CmdNeueRegel.Focus()
            LstRegelliste.Enabled = False
            CmdNeueRegel.PerformClick()
        Else
            ' Selecting the first rule already runs AnzeigenDerRegel through SelectedIndexChanged,
            ' which fills rElemente before any list gets focus.
            LstRegelliste.SelectedIndex = 0
            LstRegelliste.Enabled = True
            AnzeigenDerRegel()
            LstRegelliste.Focus()
        End If
    End Sub
    Private Sub Speichern()
        ' Sorting puts the rule built in slot 100 into name order. Empty and Nothing slots sort to
        ' the front and are skipped below.
        Array.Sort(Regel)
        Dim a = 0
        ' The StreamWriter replaces the whole file, so every rule that is not written here is gone
        ' from it.
        Using regelDateiSchreiben As New System.IO.StreamWriter(RegelDatei)
            For a = 0 To 100
                ' In VB a string compared with Nothing is treated as "", so this skips both unset
                ' and cleared slots.
                If Regel(a) <> Nothing Then
                    If Not Regel(a).ToString.EndsWith(Leerregel) Then
                        regelDateiSchreiben.Write(Regel(a))
                        regelDateiSchreiben.WriteLine()
                    End If
                End If
            Next
            regelDateiSchreiben.Close()
        End Using
        ' Reloading refreshes the rule list from the array as saved.
        Laden()
    End Sub
    ''' <summary>
    ''' Index of the newly created folder in LstOrdner; -1 when it was not found.
    ''' </summary>
    Private OrdnerOffsetNachNeuemOrdner As Integer = -1
    ''' <summary>
    ''' Tab-separated fields of the rule currently shown: 0 name, 1 field index, 2 search word, 3
    ''' action index, 4 folder.
    ''' </summary>
    Private rElemente As Array
End Class
