' When Markdown mode is on, the editor's text is converted to an HTML file. The form can also move
' the caret to the next section heading, check that every listed path exists, and react when the
' editor gets focus. All of these share form-level state: Prompt holds both working text and the
' message that mld shows, and several flags decide loading and the changed state.
Imports System.IO

Partial Public Class texte
    Inherits System.Windows.Forms.Form


    Private Sub MdSpeichern()
        If MdAktiv Then
            Prompt = rtf.Text
            ' One Replace pass removes only one space before each line feed, so "a   " plus a line
            ' feed needs three passes.
            Do
                Prompt = Prompt.Replace(" " & vbLf, vbLf)
            Loop While Prompt.Contains(" " & vbLf)
            ' Two trailing spaces make CommonMark turn each line break into a hard break.
            Prompt = Prompt.Replace(vbLf, "  " & vbLf)
            Prompt = CommonMark.CommonMarkConverter.Convert(Prompt)
            ' Removing the paragraph tag lets table rows start with "|", so the loop below can
            ' collect them.
            Prompt = Prompt.Replace("<p>|", "|")
            jZ = Prompt.Split(vbLf)
            Dim b As Integer = jZ.Length - 1
            BlockString = ""
            Dim abschnitt As String = ""
            For i As Integer = 0 To b
                ' Consecutive "|" lines build up in BlockString, and the next other line sends the
                ' block through Md2HtmlTabellenErkennen before that line is added.
                If jZ(i).ToString.StartsWith("|") Then
                    BlockString += jZ(i).ToString & vbLf
                Else
                    If BlockString <> "" Then
                        BlockString = BlockString.Replace("|<br />", "|")
                        BlockString = BlockString.Replace("|</p>", "|")
                        Call Md2HtmlTabellenErkennen()
                        abschnitt += BlockString & jZ(i).ToString & vbLf
                        BlockString = ""
                    Else
                        abschnitt += jZ(i).ToString & vbLf
                    End If

                End If
            Next i
            ' The False argument overwrites any existing HTML file.
            My.Computer.FileSystem.WriteAllText(TxtName & ".html", abschnitt, False)
        End If
    End Sub

    Private Sub NächstenAbschnittAnspringen()
        Dim k As Integer
        Dim MarkerAb As Boolean
        Dim s As String = "##"
        ' Markdown headings begin with "#"; other text uses "##" as its section marker.
        If MdAktiv Then s = "#"
        If rtf.Text.Contains(vbLf + s) Then
            Do
                ' Searching from one past the caret skips the match the caret already sits on.
                ' With no later match, the caret moves to the start and the search repeats.
                k = Finde(rtf, vbLf + s, rtf.SelectionStart + 1, rtf.Text.Length, RichTextBoxFinds.MatchCase)
                If k = -1 Then
                    rtf.ScrollToCaret()
                    rtf.SelectionStart = 0
                    MarkerAb = True
                    If rtf.Text.StartsWith(s) Then Exit Do
                Else
                    rtf.ScrollToCaret()
                    ' Adding one steps past the line feed onto the marker.
                    rtf.SelectionStart += 1
                    Form1.TimerSayAbFokus.Enabled = True
                    Call Xk()
                    Exit Do
                End If
            Loop
            If MarkerAb Then
                MarkerAb = False
                ' The sound plays only after wrapping to the start.
                If ErstesElementI = 1 Then Form1.Snd("erstesdatenfeld.wav")
            End If
        Else
            Prompt = "Das Texttrennzeichen " & Chr(34) & "##" & Chr(34) & " ist nicht vorhanden!"
            mld.ShowDialog()
        End If
    End Sub

    Private Sub PrüfeObEsAlleDateienGibt()
        Dateiliste.Clear()
        Prompt = ""
        Dim s As String = rtf.Text.Trim
        tZ = s.Split(vbLf)
        Dim b As Integer = tZ.Length - 1
        For i As Integer = 0 To b
            s = tZ(i).ToString.Trim
            If s <> "" Then
                ' Blank lines are ignored, missing paths collect in Prompt, and existing lines go
                ' into Dateiliste untrimmed.
                If File.Exists(s.ToString) = False Then
                    Prompt = Prompt & s & vbCrLf
                Else
                    Dateiliste.Add(tZ(i).ToString)
                End If
            End If
        Next
        If Prompt <> "" Then
            Prompt = "Hochladen in Deine Cloud oder Speichern der Liste ist nicht möglich!" & vbCrLf & "Folgende Dateien existieren nicht auf Deinem System:" & vbCrLf & Prompt & "Korrigiere die Liste und wiederhole die letzte Aktion!"
            mld.ShowDialog()
        End If
    End Sub

    Private Sub rtf_GotFocus(sender As Object, e As EventArgs) Handles rtf.GotFocus
        ' The flag suppresses this handler once and is then cleared.
        If GeheNichtÜberRtfGotfokus Then
            GeheNichtÜberRtfGotfokus = False
        Else
            Try
                If RtfAktiv Then
                    ' Loaded once, when opened: a later focus keeps the edits.
                    If Not RtfGeladen Then rtf.LoadFile(TxtName) : RtfGeladen = True
                    Form1.TimerWartenBeep.Enabled = False
                    Call Xk()
                End If
                Geändert = False
                ' Geändert stays true only when one of the two flags asked for it.
                If GeändertAufTruSetzen Or GeändertSoLassen Then Geändert = True
                GeändertAufTruSetzen = False
                GeändertSoLassen = False
                rtf.AccessibleName = ""
            Catch
                TxtName = ""
                FalschesDateiFormat = True
                Geändert = False
                Prompt = "Die Datei kann nicht geöffnet werden!" & vbLf & ErrorToString()
            End Try
        End If
    End Sub

End Class
