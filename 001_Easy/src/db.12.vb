' Drives the keyboard handling of the programming text box RPro and builds form letters from data
' fields. RPro_KeyDown reads the caret's current line once, then dispatches on the full key
' combination to inserts, help and memo dialogs, clipboard, search, compile and exit. Unmodified
' letter keys outside quoted text are suppressed, and a command list is shown instead.
' SelectionChanged sounds a margin tone and TextChanged marks the program modified, which the
' Escape path checks. SerienBriefZusammenstellen loads a template named in the last data field and
' fills its *field* placeholders into DruckES.
Imports System.IO.File

Partial Public Class db
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared with the first word of the caret's line, so that variable-definition lines never
    ''' open the command list.
    ''' </summary>
    Private Const ddV As String = "DefiniereDieVariable"

    Private Sub RPro_KeyDown(sender As Object, e As KeyEventArgs) Handles RPro.KeyDown
        Dim s As String = ""
        ' s is the whole caret line, including the text right of the caret: it takes everything
        ' from the line's first character and is cut at the next line feed.
        s = RPro.Text.Substring(RPro.GetFirstCharIndexOfCurrentLine)
        If s.Contains(vbLf) Then
            s = s.Remove(s.IndexOf(vbLf))
        End If
        Select Case e.KeyData
            Case Keys.Control Or Keys.F11
                Form1.AufnahmeStart()
            Case Keys.Control Or Keys.F12
                Form1.AufnahmeEnde()
            Case Keys.Shift Or Keys.Control Or Keys.Alt Or Keys.D7
                e.SuppressKeyPress = True
                ' Inserts Chr(7) at the caret and puts the caret just past it, because assigning
                ' Text resets the caret.
                Dim Pos1 As Integer = RPro.SelectionStart + 1
                RPro.Text = RPro.Text.Insert(RPro.SelectionStart, Chr(&H7))
                RPro.SelectionStart = Pos1
                If WarnTonI = 1 Then Form1.Snd("janein.wav")
            Case Keys.Control Or Keys.Space
                e.SuppressKeyPress = True
                ' Both flags are cleared while the help dialog is open and restored afterwards, so
                ' the dialog cannot leave them changed.
                Dim SFS As Boolean = SFIstSichtbar
                Dim Spiel As Boolean = Spielen
                SFIstSichtbar = False
                Spielen = False
                Prompt = "## Datenbanken Programmierfenster"
                HolFokuswort(RPro.Text, RPro.SelectionStart)
                ' Padding with spaces makes the lookups match whole words only: "Loop" becomes "
                ' Loop " and is found, but "Lo" is not. Closing or inner keywords are mapped to
                ' their opening statement, so "EndIf" shows the help for "If".
                Dim Teil As String = " " & FokusWort & " "
                If " ExitLoop Loop ".Contains(Teil) Then FokusWort = "Do"
                If " Addieren Dividieren Ersetzen Felderweiterung Multiplizieren Subtrahieren ".Contains(Teil) Then FokusWort = "ExportiereInDieDatenbank  "
                If " else EndIf then ".Contains(Teil) Then FokusWort = "If"
                If " ExitFor Next ".Contains(Teil) Then FokusWort = "For"
                If " ExitSub EndSub gosub ".Contains(Teil) Then FokusWort = "Sub"
                If " Case CaseElse EndSelect ".Contains(Teil) Then FokusWort = SCConst
                SteheImProgFenster = True
                If FokusWort = "" Then FokusWort = "Programmierfenster"
                Dim Länge As Integer = RPro.TextLength
                mld.ShowDialog()
                SteheImProgFenster = False
                SFIstSichtbar = SFS
                Spielen = Spiel
                If mld.DialogResult <> vbEmpty Then mld.Close()
                ' Windows types the key's space into the box while the help is shown; it is
                ' deleted again left of the caret. Mono types none, and nothing is deleted.
                If RPro.TextLength > Länge Then
                    ' Example: caret at 11 after the space was typed, so index 10 is removed and
                    ' the caret goes back to 10.
                    OffsetimDS = RPro.SelectionStart - 1
                    RPro.Text = RPro.Text.Remove(RPro.SelectionStart - 1, 1)
                    RPro.SelectionStart = OffsetimDS
                End If
            Case Keys.L Or Keys.Shift Or Keys.Control
                Try : Process.Start(LautstärkeProgramm) : Catch : End Try
            Case Keys.M Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                HolFokuswort(RPro.Text, RPro.SelectionStart)
                memo.ShowDialog()
            Case Keys.Apps, Keys.Shift Or Keys.F10
                ' The Apps key and Shift+F10 both open the context menu with its first item
                ' selected.
                CmRPro.Show() : CmRPro.Focus() : CmRPro.Items(0).Select()
            Case Keys.Control Or Keys.Shift Or Keys.H
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
            Case Keys.F1
                LabelAnspringen()
            Case Keys.F2
                tbs()
            Case Keys.F3
                KommeVonF3 = True
                SuchInRPro()
            Case Keys.F4
                SubAnspringen()
            Case Keys.F5
                e.SuppressKeyPress = True
                notizen.ShowDialog()
            Case Keys.A Or Keys.Control
                ' Ctrl+A stores the whole program as the block for a later Ctrl+C.
                BlockInhalt = RPro.Text
                If BESoundI = 1 Then Form1.Snd("Blockende.wav")
            Case Keys.B Or Keys.Control
                DruckES = RechenErgebnis
                FügeTextEin()
            Case Keys.C Or Keys.Control
                e.SuppressKeyPress = True
                ' A selection replaces the stored block. Without one, the block stored earlier is
                ' copied. The empty check matters because Clipboard.SetText throws on an empty
                ' string.
                If RPro.SelectionLength > 0 Then BlockInhalt = RPro.SelectedText
                If Not BlockInhalt = "" Then
                    Clipboard.SetText(BlockInhalt)
                    Xk()
                    RPro.SelectionLength = 0
                End If
            Case Keys.Control Or Keys.D
                e.SuppressKeyPress = True
                DruckES = Date.Now.ToShortDateString
                FügeTextEin()
            Case Keys.Shift Or Keys.Control Or Keys.D
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                FügeTextEin()
            Case Keys.I Or Keys.Control
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                DruckES = LokalZeit
                FügeTextEin()
            Case Keys.I Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                DruckES = WeltZeit
                FügeTextEin()
            Case Keys.E Or Keys.Control
                ersetzeText()
            Case Keys.F Or Keys.Control
                SuchInRPro()
            Case Keys.V Or Keys.Control
                ProFensterAktiv = True
                BereinigeTextInZWA()
                ProFensterAktiv = False
            Case Keys.S Or Keys.Control
                e.SuppressKeyPress = True
                Kompilieren()
            Case Keys.Y Or Keys.Control
                ProzeileLöschen()
            Case Keys.Control Or Keys.OemBackslash 'Form1.KeyPreview muss hierfür auf false gestellt werden. sonst kommt es zu doppeltem Aufruf.
                ' The caret is set back to Pos1, so it stays in front of the inserted line text.
                Dim Pos1 As Integer = RPro.SelectionStart
                RPro.Text = RPro.Text.Insert(Pos1, FokusZeileEs)
                RPro.SelectionStart = Pos1
                Xk()
            Case Keys.Control Or Keys.F1
                BlockAnfanginRPro()
            Case Keys.Control Or Keys.F2   ' Blockende
                BlockEndeInRPro()
            Case Keys.Alt Or Keys.F4, Keys.Escape
                e.SuppressKeyPress = True
                ' In read-only mode, Escape only restores the text saved in RPro0 and makes the
                ' box editable again; the editor stays open.
                If RPro.ReadOnly = True Then
                    RPro.Text = RPro0
                    RPro.ReadOnly = False
                    Exit Sub
                End If
                If PGeändert = True Then
                    ' Reset first so that a result left from an earlier use of the dialog is not
                    ' read as this answer.
                    JaNein.DialogResult = vbEmpty
                    Prompt = "Programmierung ohne Sicherung verlassen?"
                    JaNein.ShowDialog()
                    If JaNein.DialogResult = vbNo Then
                        Exit Sub
                    End If
                End If
                RPro.Text = ""
                RPro.Visible = False
                Lsv.Visible = False
                TxtStatus.Visible = True
                RDS.Visible = True
                RDS.Focus()

            Case Keys.A To Keys.Z
                ' KeyValue is the key code, so the letter is always the upper-case one, whatever
                ' the Shift state.
                EinZeichen = Chr(e.KeyValue)
                Liste = 1
                ' PosW is the caret's 1-based column; a caret at the start of the line gives 1.
                Dim PosW As Integer = RPro.SelectionStart - RPro.GetFirstCharIndexOfCurrentLine + 1
                If Not s = "" Then
                    AfüAktiv = False
                    If RPro.SelectionStart > 0 Then
                        ' If the character left of the caret sorts above a space, as a letter
                        ' does, the caret is inside a word and the key is typed normally.
                        If RPro.Text.Substring(RPro.SelectionStart - 1, 1) > " " Then Exit Sub
                    End If
                    If s.ToString.Trim.StartsWith("'") Then Exit Sub
                    Const ZeileG As String = "gosub"
                    Const ZeileM As String = "Sub"
                    Dim A As Array = s.ToString.Split(" ")
                    If A(0) = ddV OrElse A(0) = ZeileG OrElse A(0) = "goto" OrElse A(0) = ZeileM Then Exit Sub
                    Dim i As Integer = s.ToString.IndexOf(Chr(34))
                    Dim j As Integer = s.ToString.LastIndexOf(Chr(34))
                    If i > -1 And j > -1 Then
                        ' i and j are 0-based and PosW is 1-based. For the line print "ab", i=6
                        ' and j=9: PosW 8 (after the opening quote) lies inside, while PosW 11
                        ' (after the closing quote) is outside.
                        If PosW > i + 1 And PosW < j + 2 Then AfüAktiv = True
                        If PosW > i + 1 And PosW > j + 1 Then AfüAktiv = False
                    End If
                    ' With only one quote on the line, every column after it counts as inside the
                    ' string.
                    If i > -1 And i = j Then
                        If PosW > i + 1 Then
                            AfüAktiv = True
                        Else
                            AfüAktiv = False
                        End If
                    End If
                Else
                    ' On an empty line, every letter opens the command list.
                    AfüAktiv = False
                End If
                If Not AfüAktiv Then
                    ' The caret offset is kept in OffsetRPro while RPro is hidden, so the caret
                    ' position is still known after the list has been used.
                    OffsetRPro = RPro.SelectionStart
                    e.SuppressKeyPress = True
                    RPro.Visible = False
                    ' Mode 1 is used on a blank line or at column 1 and mode 2 otherwise. It is
                    ' reset to 0 once the commands are loaded.
                    If s.Trim = "" Or PosW = 1 Then
                        TeileLaden = 1
                    Else
                        TeileLaden = 2
                    End If
                    LadeBefehle()
                    TeileLaden = 0
                    Lsv.Visible = True
                    Lsv.Focus()
                End If
        End Select
    End Sub

    Private Sub RPro_SelectionChanged(sender As Object, e As EventArgs) Handles RPro.SelectionChanged
        ' The tone sounds when the caret's 1-based column equals RandTonI*5; RandTonI 16 gives
        ' column 80. At 0 it never sounds, because columns start at 1.
        If RPro.SelectionStart - RPro.GetFirstCharIndexOfCurrentLine + 1 = RandTonI * 5 Then
            Form1.Snd("randton.wav")
        End If
    End Sub

    Private Sub RPro_TextChanged(sender As Object, e As EventArgs) Handles RPro.TextChanged
        ' Any edit, including one made by code, marks the program as modified for the exit prompt.
        PGeändert = True
    End Sub

    Private Sub SerienBriefZusammenstellen()
        UmleitDatei = ""
        ' The last field holds the template file name and may add a target file after ">".
        Dim ErstesDS As String = Feld(FMenge - 1)
        Dim split As Array = ErstesDS.ToString.Split(">")
        ' A target is taken only when the field splits into exactly two parts. A name without a
        ' backslash is placed in the ppEditor folder.
        If split.Length = 2 Then
            UmleitDatei = split(1).ToString
            If Not UmleitDatei.Contains("\") Then UmleitDatei = ppEditor & UmleitDatei
        End If
        ErstesDS = split(0)
        If ErstesDS.Length > 0 Then
            If Not ErstesDS.ToString.Contains("\") Then ErstesDS = ppEditor & ErstesDS
        End If
        ' In serial-mail mode, EDatei replaces the template named in the field.
        If SerienMailAktiv Then ErstesDS = EDatei
        If Exists(ErstesDS) Then
            DruckES = ReadAllText(ErstesDS)
            ' Trailing whitespace and line feeds are stripped, so the letter ends at its last
            ' visible character.
            DruckES = DruckES.TrimEnd()
            Do
                If DruckES.EndsWith(vbLf) Then
                    DruckES = DruckES.ToString.Remove(DruckES.Length - 1).TrimEnd
                End If
            Loop While DruckES.ToString.EndsWith(vbLf)
            Dim Wert As String = ""
            For k As Integer = 1 To FMenge
                ' Appending Chr(8) ensures that IndexOf always finds one: "Meier" gives "Meier",
                ' and any text from a Chr(8) already in the field onward is cut off.
                Wert = Feld(k - 1) & Chr(8)
                Wert = Wert.Substring(0, Wert.IndexOf(Chr(8)))
                ' fName is indexed from 1 while Feld is indexed from 0. The replacement is
                ' case-sensitive, so *name* must match the field name exactly.
                DruckES = DruckES.ToString.Replace("*" & fName(k) & "*", Wert)
            Next
            TauscheEasysDruckbefehle()
            ' *TOTAL* is replaced only after the print commands are exchanged.
            DruckES = DruckES.ToString.Replace("*TOTAL*", Total.ToString)
        Else
            Prompt = "Im letzten Datenfeld steht kein existierender Dateiname!"
            mld.ShowDialog()
            ' When the template is missing, DruckES keeps whatever it held before.
            Exit Sub
        End If
        DruckES = DruckES.ToString.Replace(Chr(7), "")  'alle durch Sicherheitsgürtel eingefügten Chr(7) wieder entfernen.
        DruckES = DruckES.ToString.Replace(Chr(8), "")  'alle durch Sicherheitsgürtel eingefügten Chr(8) wieder entfernen.
    End Sub
End Class
