' Eingabedialog für Quickstarts

Public Class QDialog
    ''' <summary>
    ''' Edits or creates one quickstart entry, stored as a line "name content" with an optional "
    ''' (Doppelklick)" suffix. Load fills the name, content and two toggle fields from EingabeES. OK
    ''' validates the input and sets DialogResult. FormClosed then merges the entry into the shared
    ''' Q array, rewrites the QSD file and reloads it. The two toggles are text fields switched with
    ''' Space, and their on/off state is read only by comparing their exact text.
    ''' </summary>
    Const DKJa As String = "Quickstart mit EDK starten"
    Const VerwendeProzent As String = "Verwende statt Laufwerksbuchstaben ein %-Zeichen"
    Dim QInhalt As String = ""
    Dim QName As String = ""

    Private Sub cmdAbbrechen_Click(sender As Object, e As EventArgs) Handles cmdAbbrechen.Click
        Close()
    End Sub

    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles CmdOK.Click
        ' An empty name or content shows a message through mld and keeps the dialog open, without
        ' setting DialogResult.
        If RtfInhalt.Text.Trim = "" Or RtfName.Text.Trim = "" Then
            Prompt = "Dein Quickstart benötigt einen Namen und Inhalt!"
            mld.ShowDialog()
            RtfInhalt.Focus()
            Return
        End If
        QInhalt = RtfInhalt.Text.Trim

        ' Substring(1, 2) throws when the content is shorter than three characters, and the empty
        ' Catch then skips the drive check. With "C:\Tools" and the percent toggle on, the content
        ' becomes "%:\Tools".
        Try
            If QInhalt.Substring(1, 2) = ":\" Then
                If RtfProzent.Text = "Verwende statt Laufwerksbuchstaben ein %-Zeichen aktiviert" Then QInhalt = "%" & QInhalt.Substring(1)
            End If
        Catch
        End Try
        QName = RtfName.Text.Trim
        ' Spaces are refused because the stored line separates name and content at the first
        ' space, which Load relies on when it splits an entry.
        If QName.Contains(" ") Then
            Prompt = "Im Namen für die Verknüpfung dürfen keine Leerräume sein!"
            mld.ShowDialog()
            Return
        End If
        DialogResult = DialogResult.OK
    End Sub

    Private Sub QDialog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Nothing is saved unless OK set DialogResult.
        If DialogResult = DialogResult.Cancel Then Return
        Refresh()
        Dim StrMod As String = " (Doppelklick)"
        If RtfDK.Text = "Quickstart mit EDK starten nicht aktiviert" Then StrMod = ""
        Dim fund As Boolean
        For Q_ = 0 To QMax
            ' The name plus a trailing space is matched case-insensitively, so "ab" does not match
            ' an entry named "abc". Only the first match is replaced, and declining the overwrite
            ' returns without saving anything.
            If Q(Q_).ToLower.StartsWith(QName.ToLower & " ") Then
                Prompt = "Quickstartname existiert schon. Überschreiben?"
                JaNein.DialogResult = Nothing
                JaNein.ShowDialog()
                If JaNein.DialogResult = DialogResult.Yes Then
                    fund = True
                    Q(Q_) = QName & " " & QInhalt & StrMod
                    Exit For
                Else
                    Return
                End If
            End If
        Next
        If fund = False Then
            ' A name that is not found is appended after the current last entry.
            QMax += 1
            Q(QMax) = QName & " " & QInhalt & StrMod
        End If

        ' The whole file is rewritten from Q(0) to Q(QMax), one entry per line, before LadeQuickis
        ' and Xk run.
        Using S As New IO.StreamWriter(QSD)
            For Q_ = 0 To QMax
                S.Write(Q(Q_))
                S.WriteLine()
            Next
            S.Close()
        End Using
        LadeQuickis()
        Xk()
    End Sub

    Private Sub QDialog_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            ' Ctrl+F11 and Ctrl+F12 are passed on to the recording methods of Form1. Enter and
            ' Escape act as the OK and Cancel buttons.
            Case Keys.Control Or Keys.F11
                e.SuppressKeyPress = True
                Form1.AufnahmeStart()
            Case Keys.Control Or Keys.F12
                e.SuppressKeyPress = True
                Form1.AufnahmeEnde()
            Case Keys.Enter
                CmdOK.PerformClick()
            Case Keys.Escape
                cmdAbbrechen.PerformClick()
        End Select
    End Sub

    Private Sub QDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RtfName.Text = ""
        ' A leading Chr(7) marks an existing entry to edit. The 14 characters of " (Doppelklick)"
        ' are stripped and turn the EDK toggle on. For example, Chr(7) & "foo C:\x (Doppelklick)"
        ' gives name "foo" and content "C:\x".
        If EingabeES.StartsWith(Chr(7)) Then
            EingabeES = EingabeES.Substring(1)
            If EingabeES.EndsWith(" (Doppelklick)") Then
                EingabeES = EingabeES.Substring(0, EingabeES.Length - 14)
                RtfDK.Text = "Quickstart mit EDK starten aktiviert"
            Else
                RtfDK.Text = "Quickstart mit EDK starten nicht aktiviert"
            End If
            Dim w As Integer = EingabeES.IndexOf(" ")
            RtfName.Text = EingabeES.Substring(0, w)
            RtfInhalt.Text = EingabeES.Substring(w + 1)
        Else
            RtfDK.Text = "Quickstart mit EDK starten nicht aktiviert"
            RtfInhalt.Text = EingabeES
        End If
        Try
            ' The percent toggle is shown only for contents shaped like a drive path. A content
            ' that already starts with "%:\" shows it as on.
            If RtfInhalt.Text.Substring(1, 2) = ":\" Then
                If RtfInhalt.Text.StartsWith("%") Then
                    RtfProzent.Text = "Verwende statt Laufwerksbuchstaben ein %-Zeichen aktiviert"
                Else
                    RtfProzent.Text = "Verwende statt Laufwerksbuchstaben ein %-Zeichen nicht aktiviert"
                End If
                RtfProzent.Visible = True
            End If
        Catch
        End Try
    End Sub

    Private Sub QDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        RtfDK.Visible = True
        RtfInhalt.Visible = True
        RtfName.Visible = True
        RtfInhalt.Focus()
    End Sub

    Private Sub RtfDK_KeyUp(sender As Object, e As KeyEventArgs) Handles RtfDK.KeyUp
        Select Case e.KeyData
            Case Keys.Space
                ' The description keeps the text from before the toggle. Space flips the state,
                ' and a sound plays when RskHotkeySound is 1.
                RtfDK.AccessibleDescription = RtfDK.Text
                e.SuppressKeyPress = True
                If RtfDK.Text = "Quickstart mit EDK starten aktiviert" Then
                    RtfDK.Text = "Quickstart mit EDK starten nicht aktiviert"
                    If RskHotkeySound = 1 Then Form1.Snd("runter.wav")
                Else
                    RtfDK.Text = "Quickstart mit EDK starten aktiviert"
                    If RskHotkeySound = 1 Then Form1.Snd("hoch.wav")
                End If
        End Select
    End Sub

    Private Sub RtfProzent_KeyDown(sender As Object, e As KeyEventArgs) Handles RtfProzent.KeyDown
        Select Case e.KeyData
            Case Keys.Space
                RtfProzent.AccessibleDescription = RtfProzent.Text
                e.SuppressKeyPress = True
                RtfProzent.Update()
                If RtfProzent.Text = "Verwende statt Laufwerksbuchstaben ein %-Zeichen aktiviert" Then
                    ' Switching the toggle off is refused while the content still holds "%:\",
                    ' because the real drive letter is gone and must be typed back first.
                    If RtfInhalt.Text.StartsWith("%:\") Then
                        Prompt = "Bitte im Quickstart den echten laufwerksbuchstaben eintragen!"
                        mld.ShowDialog()
                        Return
                    End If
                    RtfProzent.Text = "Verwende statt Laufwerksbuchstaben ein %-Zeichen nicht aktiviert"
                    If RskHotkeySound = 1 Then Form1.Snd("runter.wav")
                Else
                    RtfProzent.Text = "Verwende statt Laufwerksbuchstaben ein %-Zeichen aktiviert"
                    If RskHotkeySound = 1 Then Form1.Snd("hoch.wav")
                End If
        End Select
    End Sub
End Class
