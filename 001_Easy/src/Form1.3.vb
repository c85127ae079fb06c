Imports System.Drawing.Printing
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches the remote command file and turns each line into macro tokens. The lowercased,
    ''' trimmed copy of a line (www) is used for matching, while y(Zaehler) keeps the original
    ''' casing for the text that gets typed. Several commands can follow one another on a line: each
    ''' match sets pos to the length it consumed, and the Do loop goes on with whatever is left.
    ''' </summary>
    Private Sub CloudBefehlzumMakroMachen()
        'Hier wird ein Makro für callback die Cloudbefehle erstellt!
        mld.Close()
        Dim macro As String = ""
        Dim gefunden As Boolean
        DateiVomServer = Ppp & "cbd.txt"
        Try
            ' No UI is shown, the transfer times out after 30000 ms, and an existing local copy is
            ' overwritten. A missing remote file and a lost connection both end up in the Catch
            ' block.
            My.Computer.Network.DownloadFile("ftp://cloudbenutzer@cloud.example/" & pW & "befehl.txt", DateiVomServer, "cloudbenutzer", "PASSWORT_PLATZHALTER", False, 30000, True)
        Catch
            Prompt = "Es liegt kein Cloudbefehl von unterwegs vor" & vbNewLine & ErrorToString()
            ' An error text that mentions "remotename" is taken as having no connection, so the
            ' watch timer and CloudModus are both switched off and polling stops.
            If Prompt.ToLower.Contains("remotename") Then
                TimerCloudWatch.Enabled = False
                Prompt &= vbNewLine & "Aktuell hast Du keine Internetverbindung," & vbNewLine
                Prompt &= "Deshalb wurde der Cloudmodus deaktiviert!"
                CloudModus = False
            End If
            mld.ShowDialog()
            Exit Sub
        End Try
        ' The remote command file is replaced with the contents of leer.txt once it has been
        ' downloaded, so the next poll does not fetch the same command again.
        My.Computer.Network.UploadFile(Ppp & "leer.txt", "ftp://cloudbenutzer@cloud.example/" & pW & "befehl.txt", "cloudbenutzer", "PASSWORT_PLATZHALTER")
        Prompt = File.ReadAllText(DateiVomServer, System.Text.Encoding.Default)
        ' The copy to cloudDateiVomServer.txt is made only when the timer is off, that is, only on
        ' a manual fetch.
        If File.Exists(DateiVomServer) Then If TimerCloudWatch.Enabled = False Then FileCopy(DateiVomServer, ppEditor & "cloudDateiVomServer.txt")
        If Prompt = "" Then
            ' An empty command during timed polling returns silently; only a manual fetch shows
            ' the message.
            If TimerCloudWatch.Enabled = True Then Exit Sub
            Prompt = "In Deiner Cloud liegt kein Befehl für Easys bereit!"
            mld.ShowDialog()
            Exit Sub
        End If
        ' CR is removed before splitting on LF, so files with CRLF and with LF line endings both
        ' produce clean lines.
        Prompt = Prompt.Replace(vbCr, "") 'Kann aber drin bleiben, schadet nicht
        Dim y As Array = Prompt.Split(vbLf)
        macro = ""
        Dim pos As Integer = -1
        Dim www As String = ""
        For Zaehler As Integer = 0 To y.Length - 1
            www = y(Zaehler).ToString.ToLower.Trim
            Do
                gefunden = False
                IstOkay = True
                ' The trailing space lets every phrase be matched with its own trailing space, so
                ' that "escape" is recognised even at the end of a line, where Trim had removed
                ' the space.
                www &= " " 'Ein Leerschritt am Ende sorgt dafür, das nicht ein Teil des gesuchen Wortes aufgrund des Leerschritts ignoriert wird. Des Leerschritt am Anfang ist überflüssig.
                pos = www.Length
                If pos > 2 Then
                    ' A leading function key written as a token is turned into a key code. For
                    ' "f10 kopieren " the first two characters "f1" are found in the list,
                    ' Mid(www, 2, 2) gives "10", so the macro gets "{f10}" and the remainder
                    ' becomes "kopieren ".
                    If " f1 f2 f3 f4 f5 f6 f7 f8 f9 f10 f11 f12 ".Contains(www.Substring(0, 2)) = True Then
                        macro = macro & "{f" & Mid(www, 2, 2).Trim & "}" & vbNewLine
                        www = Mid(www, 4).TrimStart
                        y(Zaehler) = Mid(y(Zaehler).ToString.Trim, 4).Trim
                    End If
                End If
                ' Nothing left on the line, so processing moves on to the next line.
                If www = "" Then Exit Do ' Die Schleife verlassen
                If www.StartsWith("öffne datenbank ") = True Then
                    ' "öffne datenbank " is 16 characters long, so Mid from 17 yields the name
                    ' that follows. gefunden adds an ENTER after the name, and pos 999 normally
                    ' uses up the rest of the line.
                    macro &= "d" & vbNewLine & Mid(www.TrimEnd(), 17)
                    pos = 999
                    gefunden = True
                ElseIf www.StartsWith("öffne dokumentmappe ") = True Then
                    macro &= "k" & vbNewLine & Mid(www.TrimEnd(), 21)
                    pos = 999
                    gefunden = True
                ElseIf www.StartsWith("öffne notizen ") = True Then
                    macro &= "{F5}"
                    ' From here on, pos is the length of the matched phrase including its trailing
                    ' space, so the next command starts right after it. For "escape tabulator "
                    ' pos is 7, which leaves "tabulator".
                    pos = 14
                ElseIf www.StartsWith("öffne termine ") = True Then
                    macro &= "^(t)"
                    pos = 14
                ElseIf www.StartsWith("abbruch ") = True Then
                    macro &= "{ABBRUCH}"
                    pos = 8
                ElseIf www.StartsWith("alles markieren ") = True Then
                    macro &= "^(a)"
                    pos = 16
                ElseIf www.StartsWith("blockanfang ") = True Then
                    macro &= "^({F1})"
                    pos = 12
                ElseIf www.StartsWith("blockende ") = True Then
                    macro &= "^({F2})"
                    pos = 10
                ElseIf www.StartsWith("dateianfang ") = True Then
                    macro &= "^({HOME})"
                    pos = 12
                ElseIf www.StartsWith("dateiende ") = True Then
                    macro &= "^({END})"
                    pos = 10
                ElseIf www.StartsWith("einfügen ") = True Then
                    macro &= "^(v)"
                    pos = 9
                ElseIf www.StartsWith("eingabetaste ") = True Then
                    macro &= "{ENTER}"
                    pos = 13
                ElseIf www.StartsWith("escape ") = True Then
                    macro &= "{ESCAPE}"
                    pos = 7
                ElseIf www.StartsWith("f eins ") = True Then
                    macro &= "{f1}"
                    pos = 7
                ElseIf www.StartsWith("f zwei ") = True Then
                    macro &= "{f2}"
                    pos = 7
                ElseIf www.StartsWith("f drei ") = True Then
                    macro &= "{f3}"
                    pos = 7
                ElseIf www.StartsWith("f vier ") = True Then
                    macro &= "{f4}"
                    pos = 7
                ElseIf www.StartsWith("f fünf ") = True Then
                    macro &= "{f5}"
                    pos = 7
                ElseIf www.StartsWith("f sechs ") = True Then
                    macro &= "{f6}"
                    pos = 8
                ElseIf www.StartsWith("f sieben ") = True Then
                    macro &= "{f7}"
                    pos = 9
                ElseIf www.StartsWith("f acht ") = True Then
                    macro &= "{f8}"
                    pos = 7
                ElseIf www.StartsWith("f neun ") = True Then
                    macro &= "{f9}"
                    pos = 7
                ElseIf www.StartsWith("f zehn ") = True Then
                    macro &= "{f10}"
                    pos = 7
                ElseIf www.StartsWith("f elf ") = True Then
                    macro &= "{f11}"
                    pos = 6
                ElseIf www.StartsWith("f zwölf ") = True Then
                    macro &= "{f12}"
                    pos = 8
                ElseIf www.StartsWith("kontextmenü ") = True Then
                    macro &= "+({F10})"
                    pos = 12
                ElseIf www.StartsWith("kontexttaste ") = True Then
                    macro &= "+({F10})"
                    pos = 13
                ElseIf www.StartsWith("kopieren ") = True Then
                    macro &= "^(c)"
                    pos = 9
                ElseIf www.StartsWith("leerschritt ") = True Then
                    macro &= "{LEERSCHRITT}"
                    pos = 12
                ElseIf www.StartsWith("löschtaste ") = True Then
                    macro &= "{DELETE}"
                    pos = 11
                ElseIf www.Contains("neuen datensatz") = True Then '"neuen datensatz anlegen " "füge einen neuen datensatz hinzu"..."
                    macro &= "^(n)"
                    pos = 999
                ElseIf www.Contains("neues dokument") = True Then
                    macro &= "^(n)"
                    pos = 999
                ElseIf www.Contains("neuen termin") = True Then
                    macro &= "n"
                    pos = 999
                ElseIf www.StartsWith("pfeiltaste hoch ") = True Then
                    macro &= "{UP}"
                    pos = 16
                ElseIf www.StartsWith("pfeiltaste links ") = True Then
                    macro &= "{LEFT}"
                    pos = 17
                ElseIf www.StartsWith("pfeiltaste rechts ") = True Then
                    macro &= "{RIGHT}"
                    pos = 18
                ElseIf www.StartsWith("pfeiltaste runter ") = True Then
                    macro &= "{DOWN}"
                    pos = 18
                ElseIf www.StartsWith("rückschritt ") = True Then
                    macro &= "{BACKSPACE}"
                    pos = 12
                ElseIf www.StartsWith("schreibe ") = True Then
                    ' The text is taken from y(Zaehler) rather than www, so the typed text keeps
                    ' its original capitalisation. The 9 characters skipped are "schreibe ".
                    macro &= y(Zaehler).ToString.Substring(9)
                    pos = 999
                ElseIf www.StartsWith("seite hoch ") = True Then
                    macro &= "{PAGEUP}"
                    pos = 11
                ElseIf www.StartsWith("seite runter ") = True Then
                    macro &= "{PAGEDOWN}"
                    pos = 13
                ElseIf www.StartsWith("sicher ") = True Then
                    macro &= "^(s)"
                    pos = 7
                ElseIf www.StartsWith("sichere ") = True Or www.StartsWith("sichern ") Then
                    macro &= "^(s)"
                    pos = 8
                ElseIf www.StartsWith("speicher ") = True Then
                    macro &= "^(s)"
                    pos = 9
                ElseIf www.StartsWith("speichere ") = True Or www.StartsWith("speichern ") Then
                    macro &= "^(s)"
                    pos = 10
                ElseIf www.StartsWith("sprachausgabe abschalten ") = True Then
                    macro &= "{SPRACHEAUS}"
                    pos = 25
                ElseIf www.StartsWith("sprachausgabe ausschalten ") = True Then
                    macro &= "{SPRACHEAUS}"
                    pos = 26
                ElseIf www.StartsWith("sprachausgabe einschalten ") = True Then
                    macro &= "{SPRACHEAN}"
                    pos = 26
                ElseIf www.StartsWith("suche ") = True Then
                    ' A search sends Ctrl+F, then the search text in its original casing after the
                    ' 6 characters of "suche ", followed by ENTER through gefunden.
                    macro &= "^(f)" & vbNewLine & y(Zaehler).ToString.Substring(6)
                    gefunden = True
                    pos = 999
                ElseIf www.StartsWith("tabulator ") = True Then
                    macro &= "{TAB}"
                    pos = 10
                ElseIf www.StartsWith("tagesdatum ") = True Then
                    ' The date command is also followed by ENTER through gefunden, but with pos 11
                    ' any further commands on the line are still processed.
                    macro &= "^(d)"
                    gefunden = True
                    pos = 11
                ElseIf www.StartsWith("taste hoch ") = True Then
                    macro &= "{UP}"
                    pos = 11
                ElseIf www.StartsWith("taste links ") = True Then
                    macro &= "{LEFT}"
                    pos = 12
                ElseIf www.StartsWith("taste rechts ") = True Then
                    macro &= "{RIGHT}"
                    pos = 13
                ElseIf www.StartsWith("taste runter ") = True Then
                    macro &= "{DOWN}"
                    pos = 13
                ElseIf www.StartsWith("zeilenanfang ") = True Then
                    macro &= "{HOME}"
                    pos = 13
                ElseIf www.StartsWith("zeilenende ") = True Then
                    macro &= "{END}"
                    pos = 11
                Else
                    ' Any non-blank text that matches no phrase marks the whole command as
                    ' invalid. A blank remainder is passed on unchanged.
                    If www.Trim <> "" Then 'dann kann irgendetwas in der Datei stehen, das aber Quatsch ist und daher stört und eine Fehlermeldung provoziert!
                        IstOkay = False
                        gefunden = False
                    Else
                        macro &= y(Zaehler).ToString
                    End If
                End If
                ' Every token ends with a newline, so the macro file holds one step per line.
                macro &= vbNewLine
                If gefunden = True Then macro &= "{ENTER}" & vbNewLine
                ' A single unrecognised command rejects the whole cloud command. The downloaded
                ' file is kept as MeineCloudbefehle.txt for the editor, and no macro is written or
                ' started.
                If IstOkay = False Then Prompt = "Der Befehl: " & vbNewLine & y(Zaehler).ToString & vbNewLine & "kann nicht ausgewertet werden! Aus Sicherheitsgründen wird Dein ganzer" & vbNewLine & "Cloudbefehl ignoriert! Deine gesendeten Cloudbefehle findest Du im" & vbNewLine & "Editor in der Datei: ""MeineCloudbefehle.txt""!" : FileCopy(DateiVomServer, ppEditor & "MeineCloudbefehle.txt") : mld.ShowDialog() : Exit Sub
                ' Once the remainder is no longer than pos, the line is done. Otherwise www and
                ' y(Zaehler) both drop the same pos characters. For "eingabetaste kopieren " (22
                ' characters) pos is 13, which leaves "kopieren" for the next pass.
                If www.Length <= pos Then
                    Exit Do
                Else
                    www = Mid(www, pos + 1).Trim
                    y(Zaehler) = y(Zaehler).ToString.Substring(pos).ToString
                End If
            Loop
        Next
        ' Prompt is reused here as the name part, which gives makro-cloud.txt.
        Prompt = "cloud"
        ' The macro is written in code page 1252 before MakroEinlesenUndStarten is called, so the
        ' file exists by the time that call runs.
        File.WriteAllText(ppVMakros & "makro-" & Prompt & ".txt", macro, System.Text.Encoding.GetEncoding(1252))
        MakroEinlesenUndStarten()

    End Sub

    ''' <summary>
    ''' The Case strings must match the menu item texts exactly. If an item is renamed, its branch
    ''' silently stops firing.
    ''' </summary>
    Private Sub cmBlock_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmBlock.ItemClicked
        CmBlock.Close()
        Select Case e.ClickedItem.ToString
            Case "C Kopieren"
                ' After copying, the selection is collapsed so that the block is no longer
                ' highlighted.
                Clipboard.SetText(BlockInhalt)
                rtf.SelectionLength = 0
            Case "Drucken   Strg+P"
                ' Printing the block follows the same path as Ctrl+P in CmBlock_KeyDown: DruckES
                ' is filled first, and then TauscheEasysDruckbefehle and Druck are called in that
                ' order.
                DruckES = BlockInhalt.ToString
                TauscheEasysDruckbefehle()
                Druck()
            Case "Y Löschen   Entf."
                ' BlockInhalt.Length characters are removed starting at the selection start, which
                ' assumes the block begins at the caret. Assigning Text moves the caret, so the
                ' saved position is put back afterwards.
                Dim pos As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Remove(pos, BlockInhalt.Length)
                rtf.SelectionStart = pos
        End Select
        Exit Sub
    End Sub
    Private Sub CmBlock_KeyDown(sender As Object, e As KeyEventArgs) Handles CmBlock.KeyDown
        Select Case e.KeyData
            ' The check matches Ctrl+P only, with no Shift or Alt. SuppressKeyPress keeps the P
            ' from being handled any further once the menu is closed.
            Case Keys.P Or Keys.Control
                CmBlock.Close()
                e.SuppressKeyPress = True
                DruckES = BlockInhalt.ToString
                TauscheEasysDruckbefehle()
                Druck()
        End Select
    End Sub

End Class
