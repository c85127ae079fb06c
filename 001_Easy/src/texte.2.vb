' Editor form logic for leaving the editor with a save prompt, writing paragraphs to numbered
' files, sending the text as mail or to print, summing or removing table columns, and marking a
' text block. Messages go through the shared Prompt variable and the mld dialog, and Prompt also
' reports failures from Grafiktest. The column methods read the rows already in tZ and the list
' LstSpalteNr, and each ends in AuswahlAbbruch to return focus to rtf. BlockanfangMarkieren must
' run before BlockEndeMarkieren, which selects the range between the two recorded cursor
' positions.
Partial Public Class texte
    Inherits System.Windows.Forms.Form


    Private Sub Abbruch()
        sna.DialogResult = DialogResult.None
        If fEAktiv = True Or fHAktiv = True Then
            ' Closing from fE or fH skips the save prompt and moves the change flag into
            ' GeändertES instead.
            GeändertES = Geändert
            Geändert = False
        Else
            RtfWegenRtf = rtf.Text 'Bevor das Schaufenster aufgerufen wird: Text und Cursor sichern
            RtfOffset = rtf.SelectionStart
            If Geändert = True Then

                ' Text and cursor are restored after the dialog so whatever it did to rtf is
                ' undone.
                sna.ShowDialog()
                rtf.Text = RtfWegenRtf
                rtf.SelectionStart = RtfOffset
                ' Cancel keeps the editor open, OK saves first, and any other result closes
                ' without saving.
                If sna.DialogResult = DialogResult.Cancel Then Exit Sub
                If sna.DialogResult = DialogResult.OK Then SichereText()
            End If
            LöscheLeereMakros()
        End If
        Me.Close()
    End Sub

    Private Sub AbsatzweiseInEinzelneDateienSpeichern()
        tZ = rtf.Text.Split(vbLf)
        Dim x As Integer = -1
        Dim TextAbsatz As String = ""
        Dim Dateinamen As Integer = 999
        Do
            x += 1
            ' Each empty line ends a paragraph; text after the last empty line is never written.
            ' For "a", "", "b" only 1000.txt with "a" is created, and the message reports one
            ' file.
            If x = tZ.Length Then Exit Do
            Prompt = tZ(x).ToString
            ' A line reading "Zzz" stops the split early.
            If Prompt = "Zzz" Then Exit Do
            TextAbsatz &= Prompt & vbCrLf
            If Prompt = "" Then
                Dateinamen += 1
                System.IO.File.WriteAllText(ppEditor & Dateinamen.ToString & ".txt", TextAbsatz.ToString)
                TextAbsatz = ""
            End If
        Loop
        ' The counter starts at 999 and is raised before each write, so files are numbered from
        ' 1000 and the counter minus 999 gives the count.
        Prompt = "Im Editorordner wurden " & (Dateinamen - 999).ToString & " Dateien angelegt." & vbCrLf &
            "Die Dateinamen beginnen mit dem Dateinamen 1000.txt"
        mld.ShowDialog()
    End Sub

    Private Sub AlsMailVersendenSub()
        BrailleDruck = False
        DruckES = rtf.Text
        Grafiktest()
        ' A non-empty Prompt left by Grafiktest cancels the mail.
        If Prompt <> "" Then Exit Sub
        If Not rtf.Text.StartsWith("*Brailletext*") Then

            DruckAbschnitt(rtf.SelectionStart)
            ' The margin width is zZ times 0.55; for zZ = 80 it is 44.
            zZMitRand = zZ * 0.5
            zZMitRand *= 1.1
        End If
        TauscheEasysDruckbefehle()
        Dim KZ As Array = KopfZeile.Split(Chr(7))
        If DsBlock <> "" Then
            Dim DsZeilen As Array = DsBlock.ToString.Split(vbLf)
            Dim x As Integer
            ' Field x of the header fills the placeholder *field* with data line x - 1; the first
            ' and last two header entries get no replacement.
            For x = 1 To KZ.Length - 3
                DruckES = DruckES.Replace("*" & KZ(x).ToString & "*", (DsZeilen(x - 1).ToString))
                Application.DoEvents()
            Next
        End If
        BrlSchnittStelle = BrlSchnittStelle.ToLower
        If DruckES.StartsWith("*X020*Brailletext*") Then
            BrailleDruck = True
            ' The 18-character braille marker is removed along with the one character after it.
            DruckES = DruckES.Substring(19)
            DruckES += vbLf
            ' The lowering and the umlaut replacements run only when the text contains upper-case
            ' letters.
            If DruckES <> DruckES.ToLower Then 'Brailletext verfügt über Großbuchstaben
                DruckES = DruckES.ToLower
                DruckES = DruckES.Replace("ä", "@")
                DruckES = DruckES.Replace("ö", "9")
                DruckES = DruckES.Replace("ü", "8")
                DruckES = DruckES.Replace("ß", ".~")
            End If
        End If
        If MailenAusFE = True Then
            Dim füh As String = "0"
            ' Removes print codes in both cases from *X010* to *X190* in steps of 5, with a
            ' leading zero below 100 (x = 20 gives *X020*, x = 100 gives *X100*).
            For x As Integer = 10 To 190 Step 5
                If x > 95 Then füh = ""
                DruckES = DruckES.Replace("*" & "X" & füh & x.ToString & "*", "")
                DruckES = DruckES.Replace("*" & "x" & füh & x.ToString & "*", "")
            Next
            DruckES = DruckES.Replace("*08*", "")
            DruckES = DruckES.Replace("*09*", "")
            For x As Integer = 10 To 20
                DruckES = DruckES.Replace("*" & x.ToString & "*", "")
            Next
            If MailAdresseAusDS = "" Then
                Prompt = "Im DS gibt es keine Mailadresse." & vbCrLf &
                    "Du musst sie händisch in der Mail eintragen!"
                mld.ShowDialog()
                ' "@" keeps the address from being empty for Gießkanne.
                MailAdresseAusDS = "@"
            End If
            ' Closing the editor of a file empties DruckES (texte_FormClosed), so the mail takes the
            ' text kept here.
            Dim MailText As String = DruckES
            Me.Close()
            DruckES = MailText
            Gießkanne(MailAdresseAusDS)
        Else
            Form1.Druck()
        End If
    End Sub

    Private Sub AuswahlAbbruch()
        AddiereSpalte = False
        CmdAbbruch.Visible = False
        CmdOKAY.Visible = False
        LstSpalteNr.Visible = False
        LstWorte.Visible = False
        rtf.Enabled = True
        rtf.Focus()
    End Sub

    Private Sub BestimmteSpalteAddieren()
        Dim NeuerText As String = ""
        Dim ZahlenErgebnisse As String = ""
        Dim ÜberSchriftsTextSicherung As String = ""
        For x As Integer = 0 To LstSpalteNr.Items.Count - 1
            ÜberSchriftsTextSicherung &= "-----  "
            ' Only columns whose list entry starts with g are summed; the others get "." in the
            ' result line.
            If LstSpalteNr.Items.Item(x).ToString.StartsWith(g) Then
                Dim Zeile As Integer = 0
                Dim SpaltenAddition As String = ""
                ' Row 0 is left out of the sum.
                For Zeile = 1 To tZ.Length - 1
                    ' The empty piece after a final line feed is no row.
                    If Zeile = tZ.Length - 1 And tZ(Zeile) = "" Then Exit For
                    ' Runs of two spaces separate columns; an odd number of spaces leaves one in
                    ' the value, which Trim removes. This replaces the rows in tZ in place.
                    tZ(Zeile) = tZ(Zeile).ToString.Replace("  ", Chr(7))
                    jZ = tZ(Zeile).ToString.Split(Chr(7))
                    If jZ.Length - 1 < x Then
                        AuswahlAbbruch()
                        Prompt = "Die Addition ist nicht möglich, weil sich in Zeile " & (Zeile + 1).ToString & vbCrLf &
                                  "die Spaltenanzahl verringert hat!"
                        mld.ShowDialog()
                        Exit Sub
                    End If
                    jZ(x) = jZ(x).ToString.Trim 'Sicherheitshandlung
                    jZ(x) = jZ(x).ToString.Replace("+", "")
                    ' An empty cell or a lone "." counts as 0.
                    If jZ(x) = "" Or jZ(x) = "." Then jZ(x) = "0"
                    If jZ(x).ToString.Contains(" ") Then
                        AuswahlAbbruch()
                        Prompt = "Der Wert: " & jZ(x).ToString & " in Zeile " & (Zeile + 1).ToString & vbCrLf &
                                  "kann nicht addiert werden!"
                        mld.ShowDialog()
                        Exit Sub
                    End If
                    SpaltenAddition &= jZ(x).ToString & " + "
                Next
                ' Drops the trailing " + ", so 5 and 7 give "5 + 7".
                SpaltenAddition = SpaltenAddition.Substring(0, SpaltenAddition.Length - 3)
                SpaltenAddition = SpaltenAddition.Replace(" .", " 0")
                ' Every period is removed before checking and summing.
                Dim s As String = SpaltenAddition.ToString.Replace(".", "")
                NurFürEditorPrüfen = True
                SindEsZahlen(s.ToString.Replace(" ", ""))
                If Not ZahlenJa Then
                    AuswahlAbbruch()
                    Prompt = "Illegales Zeichen: " & Chr(34) & ProblemZeichen & Chr(34) & " in einer der Zahlen!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                If s.StartsWith(" + ") Then s = s.ToString.Substring(3)
                Rechne(s)
                NeuerText = NeuerText & ErgebnisES.ToString & "  "
                ' Holds only the last sum; it serves to detect whether any column was summed.
                ZahlenErgebnisse = ErgebnisES
            Else
                NeuerText &= ".  "
            End If
        Next
        NeuerText = NeuerText.TrimEnd
        AuswahlAbbruch()
        If ZahlenErgebnisse = "" Then
            Prompt = "Du hast keine Spalte zum Addieren gewählt!"
            mld.ShowDialog()
        Else
            ' For three columns with only the second summed, the appended lines are "-----  -----
            ' -----" and ".  12  ." if Rechne gives 12.
            rtf.Text &= vbLf & ÜberSchriftsTextSicherung.TrimEnd & vbLf & NeuerText
            Geändert = True
            Xk()
        End If
    End Sub

    Private Sub BestimmteSpaltelöschen()
        Dim TextSpalteTmp As String = ""
        If tZ(0).ToString.StartsWith(Chr(7)) Then tZ(0) = tZ(0).ToString.Substring(1)
        Dim Textsicherung = rtf.Text
        rtf.Text = ""
        Dim ZwTxt As String = Ppp & "tmp.tmp"
        ' The old file is deleted because each row is appended to it.
        If System.IO.File.Exists(ZwTxt) Then Kill(ZwTxt)
        Dim xz As Long
        Try
            For x As Integer = 0 To tZ.Length - 1
                xz = xz + 1
                ' Xk runs once every 1500 rows during long tables.
                If xz = 1500 Then Xk() : xz = 0
                tZ(x) = tZ(x).ToString.Replace("  ", Chr(7))
                jZ = tZ(x).ToString.Split(Chr(7))
                TextSpalteTmp = ""
                For TV As Integer = 0 To jZ.Length - 1
                    ' Every column except the selected index is rejoined with two spaces, so each
                    ' row keeps a trailing double space.
                    If LstSpalteNr.SelectedIndex <> TV Then TextSpalteTmp &= jZ(TV).ToString & "  "
                Next
                My.Computer.FileSystem.WriteAllText(ZwTxt, TextSpalteTmp.ToString & vbLf, True)
            Next
            rtf.Text = My.Computer.FileSystem.ReadAllText(ZwTxt)
            GeändertAufTruSetzen = True
            AuswahlAbbruch()
            Xk()
        Catch ex As Exception
            Prompt = "Die Tabelle hat unterschiedlich viele Spalten!"
            mld.ShowDialog()
            ' Any exception in the loop or file access puts back the text saved before rtf was
            ' cleared.
            rtf.Text = Textsicherung
        End Try
    End Sub

    Private Sub BlockanfangMarkieren()
        BlockAnfang = rtf.SelectionStart
        If BASoundI = 1 Then Form1.Snd("blockanfang.wav")
    End Sub

    Private Sub BlockEndeMarkieren()
        BlockEnde = rtf.SelectionStart
        ' Swapping keeps the selection length non-negative when the end was marked before the
        ' start.
        If BlockAnfang > BlockEnde Then
            Dim xx As Integer
            xx = BlockAnfang
            BlockAnfang = BlockEnde
            BlockEnde = xx
        End If
        rtf.SelectionStart = BlockAnfang
        rtf.SelectionLength = BlockEnde - BlockAnfang
        BlockInhalt = rtf.SelectedText
        ' An empty block stops here, before the sound and the block menu.
        If BlockInhalt = "" Then
            Prompt = "Kein Block markiert." & vbCrLf &
                   "Der Blockanfang und das Blockende sind identisch!"
            mld.ShowDialog()
            Exit Sub
        End If
        If BlockInhalt.ToLower.StartsWith("http") Then
            ' Line breaks are removed from a block starting with "http" so a wrapped link becomes
            ' one line.
            BlockInhalt = BlockInhalt.Replace(vbLf, "")
            BlockInhalt = BlockInhalt.Replace(vbCr, "")
        End If
        If BESoundI = 1 Then Form1.Snd("Blockende.wav")
        CmBlock.Show()
    End Sub

End Class
