''' <summary>
''' Turns a key press into the file name makro-&lt;KeyCode&gt;.txt in the macro folder, e.g. F5
''' gives "makro-F5.txt". When Achtgedrückt is set, the flag is consumed, a missing file is created
''' empty, and the path goes through TxtName to the texte form for editing. Otherwise an existing
''' macro is run through MakroEinlesenUndStarten, with Prompt holding the key name.
''' </summary>
Public Class makros
    Dim MakroName As String = ""

    Private Sub Txt_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Txt.PreviewKeyDown
        Prompt = e.KeyCode.ToString
        MakroName = ppVMakros & "makro-" & Prompt & ".txt"
        If Achtgedrückt Then
            Achtgedrückt = False : TxtName = MakroName
            If Not IO.File.Exists(MakroName) Then
                IO.File.WriteAllText(MakroName, "")
                Prompt = "Zu " & Prompt & " existiert noch kein Makro." & vbCrLf _
                     & "Die zugehörige Makrodatei wurde angelegt." & vbCrLf _
                     & """F1"" zeigt Dir die Liste der Steuerbefehle." & vbCrLf _
                     & "Wähle hieraus mit Enter die Befehle!"
                mld.ShowDialog()
            End If
            Close() : texte.Show()
        Else
            If IO.File.Exists(MakroName) Then
                Call MakroEinlesenUndStarten()
                Close()
            Else
                Prompt = "Zum Tastaturcode " & Chr(34) & Prompt & Chr(34) _
                         & " existiert kein Makro!" : mld.ShowDialog()
            End If
            Close()
        End If
    End Sub

End Class
