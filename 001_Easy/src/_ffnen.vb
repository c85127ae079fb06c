''' <summary>
''' Lets the user choose a program listed in öffnenmit.txt and starts it on ÖffneDieDatei once the
''' dialog closes with OK. Load fills the list, and copies the file from the Pp folder first if it
''' is missing. Shown cancels the dialog with a notice when the list is empty. Keys set
''' DialogResult, selection changes record LsvIndex, and FormClosed reads both to launch the
''' program.
''' </summary>
Public Class öffnen
    Dim GewähltesElement As String = ""
    ''' <summary>
    ''' Stays -1 until an item is selected, so FormClosed launches nothing.
    ''' </summary>
    Dim LsvIndex As Integer = -1

    Private Sub öffnen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If DialogResult = DialogResult.OK AndAlso LsvIndex >= 0 Then
            GewähltesElement = lsv.Items(LsvIndex).Text
            ' InStr is 1-based, so Substring(Index) starts right after the marker: "Editor
            ' ⠀gedit" gives "gedit".
            Dim Index As Integer = InStr(GewähltesElement, "⠀")
            If Index > 0 Then GewähltesElement = GewähltesElement.Substring(Index)
            ' Wraps each space in quotes so the arguments come out quoted, except for these two
            ' programs, which get the path unchanged.
            If Not GewähltesElement.ToLower.Contains("acrobat reader dc") And Not GewähltesElement.ToLower.Contains("mp3directcut") Then ÖffneDieDatei = ÖffneDieDatei.Replace(" ", """ """)
            ÖffneDieDatei = ÖffneDieDatei.Trim
            Process.Start(GewähltesElement, ÖffneDieDatei.Replace("\", IO.Path.DirectorySeparatorChar) & "")
        End If
    End Sub

    Private Sub öffnen_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim Datei As String = PpVerschiedenes & "öffnenmit.txt"
        Dim Sicherung As String = Pp & "öffnenmit.txt"
        If Not IO.File.Exists(Datei) Then
            If IO.File.Exists(Sicherung) Then
                FileSystem.FileCopy(Sicherung, Datei) : Application.DoEvents()
            End If
        End If

        lsv.Clear()
        If Not IO.File.Exists(Datei) Then Exit Sub

        Dim Eintrag As String = ""
        Using FileInput As New IO.StreamReader(Datei)
            Do
                Eintrag = FileInput.ReadLine
                ' An empty line stops reading, and so does the end of the file, because VB treats
                ' Nothing as equal to "".
                If Eintrag = "" Then Exit Do
                Dim IndexAbtrennung As Integer = InStr(Eintrag, " ")
                ' A line with no space is skipped.
                If IndexAbtrennung > 0 Then
                    ' Pads after the first space and adds the "⠀" marker, so FormClosed can cut
                    ' the line back to the program part.
                    Eintrag = Eintrag.Substring(0, IndexAbtrennung) & "          ⠀" & Eintrag.Substring(IndexAbtrennung)
                    lsv.Items.Add(Eintrag.ToString)
                End If
            Loop
            FileInput.Close()
        End Using
    End Sub

    Private Sub öffnen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If lsv.Items.Count > 0 Then
            lsv.Focus()
        Else
            Prompt = "Du hast noch keine Programme in der Datei öffnenmit.txt vermerkt!"
            mld.ShowDialog()
            DialogResult = DialogResult.Cancel
        End If

    End Sub

    Private Sub lsv_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lsv.KeyDown
        Select Case (CInt(e.KeyData))
            Case 13, 32 ' Return, Leertaste
                DialogResult = DialogResult.OK
            Case 27 ' Escape
                DialogResult = DialogResult.Cancel
            Case 40 ' Pfeil runter: Mono's ListView goes on from the first entry, so a single one stayed unselected
                ' Selecting item 0 also fires SelectedIndexChanged, which sets LsvIndex.
                If lsv.SelectedIndices.Count = 0 Then lsv.Items(0).Selected = True
        End Select

    End Sub

    Private Sub lsv_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lsv.SelectedIndexChanged
        Dim Klick As ListView = CType(sender, ListView)
        If Klick.SelectedIndices.Count > 0 Then
            ' Only the first selected index is used.
            LsvIndex = Klick.SelectedIndices(0)
            lsv.Items(LsvIndex).EnsureVisible()
        End If
    End Sub

    Private Sub TuWas()

    End Sub
End Class
