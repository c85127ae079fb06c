''' <summary>
''' Lets the user pick a file or folder, either by browsing earlier entries with the arrow keys or
''' by typing a path that is completed drive by drive and folder by folder. On load, AltStringES is
''' split at ChrW(7) into eD, and Drehrum shows the entry at EdAktuell with its file name first. The
''' first typed character makes rtf_KeyPress clear Liste, so rtf_TextChanged then runs completion
''' and speaks the text through Labern. Enter calls RausHier, which opens an existing file through
''' Form1.ÖffneDatei or passes the folder to DateiEinfügen in DirektOrdner, then closes.
''' </summary>
Public Class openquick
    ''' <summary>
    ''' The last piece of the split is never reached with the arrows, because they stop at EdMax -
    ''' 1.
    ''' </summary>
    Dim eD As Array
    Dim EdMax As Integer = 0
    ''' <summary>
    ''' Stays -1 until the list is used, and is set to EdMax while typing so the next arrow key
    ''' starts from the newest entry.
    ''' </summary>
    Dim EdAktuell As Integer = -1
    ''' <summary>
    ''' Counts folders in BisHier whose lowercase full path starts with Rtf0.
    ''' </summary>
    Dim MehrOrdner As Integer = 0
    Dim Rtf0 As String = ""
    Dim SelOffset As Integer = 0
    ''' <summary>
    ''' The typed text up to and including its last backslash.
    ''' </summary>
    Dim BisHier As String = ""
    ''' <summary>
    ''' True while rtf shows a list entry; completion in rtf_TextChanged is skipped then.
    ''' </summary>
    Dim Liste As Boolean

    ''' <summary>
    ''' For example, "C:\a\b.txt" becomes "b.txt", a tab, then "C:\a\". Text with no slash is left
    ''' as it is, and selecting all lets typing replace it.
    ''' </summary>
    Private Sub Drehrum()
        Dim s As String = eD(EdAktuell).ToString
        Dim p As Integer = s.LastIndexOfAny("\/")
        If p = -1 Then
            Exit Sub
        End If
        rtf.Text = s.Substring(p + 1) & " " & ChrW(9) & " " & s.Substring(0, p + 1)
        rtf.SelectAll()
    End Sub
    ''' <summary>
    ''' Any exception, such as a missing folder, leaves the count at 0.
    ''' </summary>
    Private Sub GibtsNochMehrOrdner()
        MehrOrdner = 0
        Try
            With My.Computer.FileSystem
                For Each ordner In .GetDirectories(BisHier)
                    If ordner.ToLower.StartsWith(Rtf0) Then
                        MehrOrdner += 1
                    End If
                Next
            End With
        Catch
        End Try
    End Sub
    Private Sub Labern()
        ' All spaces are removed, including those inside names.
        jQuassel = rtf.Text.Replace(" ", "")
        JawsBefehl("Say(" & jQuassel & ",0,0)")
    End Sub
    Private Sub openquick_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' "a", ChrW(7), "b", ChrW(7) gives three pieces, so EdMax is 2 and "b" (index 1) is shown
        ' first. With only one piece, the arrow keys do nothing.
        eD = AltStringES.Split(ChrW(7))
        EdMax = eD.Length - 1
        If EdMax > 0 Then
            EdAktuell = EdMax - 1
            Liste = True
            Drehrum()
        End If
        If SprechblasenI = 1 Then
            lblHilfe.Text = "Pfeilhoch = zeigt die zuletzt geöffnete Datei an." & vbCrLf _
                & "Eingabe = Öffnet die Datei; ESCAPE = Rückkehr ins Startmenü!"
            lblHilfe.Visible = True
        End If
    End Sub
    Private Sub openquick_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        rtf.Visible = True
        rtf.Focus()
    End Sub
    Private Sub RausHier()
        Dim s As String = rtf.Text
        ' Text containing space-tab-space comes from Drehrum, so the real path is taken from eD.
        If s.Contains(" " & ChrW(9) & " ") Then
            s = eD(EdAktuell).ToString
        End If
        If IO.File.Exists(s) Then
            Form1.ÖffneDatei(s)
        Else
            ' A trailing backslash is removed only past a root such as "C:\", which stays whole.
            If s.Length > 3 Then
                If s.EndsWith("\") Then
                    s = s.Remove(s.LastIndexOf("\"))
                End If
            End If
            DirektOrdner = s
            Explorer = True
            JokerES = "*.*"
            DateiEinfügen.Close()
            DateiEinfügen.Show()
        End If
        Close()
    End Sub
    Private Sub rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles rtf.KeyDown
        Select Case e.KeyData
            Case Keys.Back
                ' While typing, Backspace removes a whole path part. If "C:\Windows" has "dows"
                ' selected, the selection plus one more character goes, leaving "C:\Wi". Without a
                ' selection, "C:\a\b\" becomes "C:\a\".
                If Liste = False Then
                    e.SuppressKeyPress = True
                    If rtf.Text.Length <= 3 Then
                        rtf.Text = ""
                    Else
                        If rtf.SelectedText <> "" Then
                            rtf.Text = rtf.Text.Remove(rtf.Text.Length - rtf.SelectedText.Length - 1)
                            rtf.SelectionStart = rtf.Text.Length
                        Else
                            Dim s As String = rtf.Text
                            If rtf.Text.EndsWith("\") Then
                                s = s.Remove(s.LastIndexOf("\"))
                            End If
                            rtf.Text = s.Remove(s.LastIndexOf("\") + 1)
                            rtf.SelectionStart = rtf.Text.Length
                            Xk()
                        End If
                    End If
                End If
            Case Keys.Space Or Keys.Control
                e.SuppressKeyPress = True
                Prompt = "## Öffne Datei   Strg+O"
                mld.ShowDialog()
                If mld.DialogResult <> System.Windows.Forms.DialogResult.None Then
                    mld.Close()
                End If
            Case Keys.Escape
                e.SuppressKeyPress = True
                Close()
            Case Keys.Enter
                e.SuppressKeyPress = True
                RausHier()
            ' End appends a backslash to enter the completed folder.
            Case Keys.End
                If Liste = False Then
                    e.SuppressKeyPress = True
                    rtf.Text &= "\"
                End If
            Case Keys.Down
                e.SuppressKeyPress = True
                If EdMax > 0 Then
                    EdAktuell += 1
                    ' Past the last reachable entry, the index is clamped back to EdMax - 1 and
                    ' the entry is redrawn.
                    If EdAktuell >= EdMax Then
                        If ErstesElementI = 1 Then
                            Form1.Snd("erstesdatenfeld.wav")
                        End If
                        EdAktuell = EdMax - 1
                    End If
                    Liste = True
                    Drehrum()
                End If
            Case Keys.Up
                e.SuppressKeyPress = True
                If EdMax > 0 Then
                    EdAktuell -= 1
                    ' At the first entry, the index stays 0 and the text is not redrawn.
                    If EdAktuell = -1 Then
                        If ErstesElementI = 1 Then
                            Form1.Snd("erstesdatenfeld.wav")
                        End If
                        EdAktuell = 0
                        Exit Sub
                    End If
                    Liste = True
                    Drehrum()
                End If
        End Select
    End Sub
    Private Sub rtf_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rtf.KeyPress
        ' Any typed character, unless mld is showing, switches to typing mode; this runs before
        ' rtf_TextChanged.
        If mld.Visible = False Then
            If EdMax > 0 Then
                Liste = False
                EdAktuell = EdMax
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each assignment to rtf.Text below raises this handler again, so completion runs nested on
    ''' the new text.
    ''' </summary>
    Private Sub rtf_TextChanged(sender As Object, e As EventArgs) Handles rtf.TextChanged
        If Liste = True Then
            Exit Sub
        End If
        With My.Computer.FileSystem
            ' A single character is first passed to TauscheOrdnerKurzangaben via Prompt; a result
            ' longer than one character opens that folder directly.
            If rtf.Text.Length = 1 Then
                Prompt = rtf.Text
                TauscheOrdnerKurzangaben()
                If Prompt.Length > 1 Then
                    DirektOrdner = Prompt
                    EditorOrdner = ""
                    Explorer = True
                    JokerES = "*.*"
                    DateiEinfügen.Show()
                    Close()
                End If
                ' A letter such as "c" becomes the first ready drive that starts with it, for
                ' example "C:\", with the caret after the root.
                For i = 0 To .Drives.Count - 1
                    If .Drives(i).IsReady = True Then
                        If .Drives(i).ToString.ToLower.StartsWith(rtf.Text.ToLower) Then
                            rtf.Text = .Drives(i).ToString
                            rtf.SelectionStart = 3
                        End If
                    End If
                Next
                ' No ready drive matched, so the letter is dropped.
                If rtf.Text.Length = 1 Then
                    rtf.Text = ""
                    xf()
                Else
                    Xk()
                End If
            End If

            ' Completes to the first folder in BisHier that starts with the text, and selects the
            ' added part so further typing replaces it.
            If rtf.Text.Length > 3 Then
                BisHier = rtf.Text.Substring(0, rtf.Text.LastIndexOf("\") + 1)
                Dim n As String = rtf.Text
                Rtf0 = rtf.Text.ToLower
                Try
                    For Each ordner In .GetDirectories(BisHier)
                        If ordner.ToLower.StartsWith(rtf.Text.ToLower) Then
                            ' Text that already names a folder stops here when other folders share
                            ' that prefix, so the choice is left to the user.
                            If ordner.ToLower = rtf.Text.ToLower Then
                                GibtsNochMehrOrdner()
                                If MehrOrdner > 1 Then Exit Sub
                            Else
                                SelOffset = rtf.Text.Length
                                rtf.Text = ordner
                                rtf.SelectionStart = SelOffset
                                rtf.SelectionLength = rtf.Text.Length - SelOffset
                                If rtf.SelectionLength < 1000 Then
                                    rtf.AccessibleName = rtf.SelectedText
                                End If
                            End If
                            Exit For
                        End If
                    Next
                Catch
                End Try
                GibtsNochMehrOrdner()
                ' Exactly one folder matches the typed prefix. It is opened directly if it has no
                ' subfolders; otherwise, or when it can't be read, the path continues into it.
                If MehrOrdner = 1 Then
                    Try
                        If .GetDirectories(rtf.Text).Count = 0 Then
                            RausHier()
                            Exit Sub
                        End If
                    Catch
                    End Try
                    rtf.Text &= "\"
                    rtf.SelectionStart = rtf.Text.Length
                    Xk()
                End If
                ' Text that no step changed matched nothing, so its last typed character is
                ' removed. For example, "C:\Wx" becomes "C:\W".
                If rtf.Text.ToLower = n.ToLower Then
                    rtf.Text = n.Substring(0, n.Length - 1)
                    xf()
                    rtf.SelectionStart = rtf.Text.Length
                End If
            End If
        End With
        Labern()
    End Sub
End Class
