' Checks the macro program typed into the RPro editor line by line and, when every check passes,
' writes a .prx file in which each gosub line is replaced by a copy of the called Sub. The text is
' first normalised: continuation lines are joined, and copies go to the .pro file and two
' identical .tmp files. A single pass over the joined lines keeps counters for If/Else/EndIf,
' Do/Loop, For/Next, Sub/EndSub and goto labels, and records declared variables in uVName/uV.
' Helpers such as IstEsEinFeldname and IstEsUserVariable report through the shared IstOkay field,
' which the code reads right after each call. Any failed check sets Prompt and jumps to fehler,
' which opens the mld dialog and ends the method; an undeclared For bound restarts the whole pass
' from Start. Only a clean pass reaches the Sub-insertion step that fills P and writes the .prx.
Partial Public Class db
    Inherits System.Windows.Forms.Form

    Private Sub Kompilieren()
        ' A read-only editor leaves the program uncompiled; no file is written or deleted in that
        ' case.
        If RPro.ReadOnly Then Exit Sub
        SupressSound = False
        xW()
        ' The appended line closes the program text. The check loop below leaves out the last
        ' split element, and the Sub-insertion pass stops reading at a line equal to pEndezeichen.
        If Not RPro.Text.EndsWith(pEndezeichen) Then RPro.Text &= vbLf & "*** ENDE ***"
' Start is jumped to again when a For line names an undeclared bound. The declaration has then
' already been prepended to RPro.Text, so every counter, the variable table and the split lines
' are rebuilt from the new text.
Start:
        ' In game mode a final count of 1 or 2 turns the success message into a failure; counts of
        ' 0 and of 3 or more pass.
        Dim BefehlsLinieZähler As Integer = 0 'Diente der Überprüfung von AktionsLinie
        ' Every cleaned line is appended to this log during checking, so after an error the log
        ' ends with the line that stopped the compile. The insertion pass later overwrites it with
        ' a header and its own lines.
        Dim DefName As String = dBName & ".bisherverarbeitet.txt"
        ' DoCounter tracks open Do blocks, and LoopCounter is raised by Do and lowered by
        ' ExitLoop; a Do block that closes without an ExitLoop is therefore reported as an endless
        ' loop.
        Dim DoCounter As Integer = 0
        Dim EFI1 As Integer = RPro.Text.IndexOf(vbLf & "End" & vbLf & "Sub ")
        Dim EFI2 As Integer = RPro.Text.IndexOf(vbLf & "Sub ")
        If EFI2 <> 0 And EFI1 = 0 Then RPro.Text = RPro.Text.Insert(EFI2, vbLf & "End")
        ' Set when the SfMsg line is seen; a game-mode program without it fails after the .prx is
        ' written, and the file is deleted again.
        Dim FSFZuM As Boolean
        ' True between a Sub line and its EndSub; it blocks nested Subs and label lines inside a
        ' Sub.
        Dim Sub2 As Boolean
        ' True while the insertion pass is copying the body of the Sub that a gosub line names.
        Dim Suchen As Boolean
        Dim Linie As Array
        Dim Line As String = RPro.Text
        ' This is a plain text search over the whole editor text, so a match inside a comment line
        ' also triggers or satisfies the check.
        If RPro.Text.Contains("ZeigeAuswahlDatei") Then
            If Not RPro.Text.Contains(LadeauswahlDateiC) Then
                Prompt = "Zum Programmierbefehl: """ & "ZeigeAuswahlDatei" & """ fehlt die zugehörige" & vbCrLf & "anweisung ""LadeAuswahlDatei""!"
                mld.ShowDialog()
                Exit Sub
            End If
        End If
        ' Spaces after an underscore are squeezed out repeatedly, so "_   " becomes "_". The joins
        ' below then see a bare underscore in front of the line feed.
        Do
            Line = Line.ToString.Replace("_ ", "_")
        Loop Until Line.ToString.Contains("_ ") = False
        ' Continuation lines are joined: " _" plus line feed becomes a space, and a bare "_" plus
        ' line feed vanishes. For example, "MsgBox = _" followed by a line holding "Hi" in quotes
        ' becomes the single line MsgBox = "Hi" in quotes.
        Line = Line.Replace(" _" & vbLf, " ")
        Line = Line.Replace("_" & vbLf, "")
        ' Any older .prx is removed first, so a compile that stops on an error leaves no .prx from
        ' an earlier run.
        If System.IO.File.Exists(dBName & ".prx") Then Kill(dBName & ".prx") 'Datei löschen, falls vorhanden.
        ' The .pro copy keeps the editor text with its continuation lines, while both .tmp files
        ' receive the joined text. Two identical copies let the insertion pass keep one reader on
        ' pqq.tmp while a second reader scans pq.tmp for Sub bodies.
        System.IO.File.WriteAllText(dBName & ".pro", RPro.Text) 'Zum Vergleich und Laden in das Makroprogramm
        System.IO.File.WriteAllText(Ppp & "pq.tmp", Line) 'Die zeilenweise Quelldatei für das Kompilierungsverfahren
        System.IO.File.WriteAllText(Ppp & "pqq.tmp", Line) 'Die zeilenweise Quelldatei für das Einfügen der SUBs
        ' The text is split on line feed only; a carriage return left at a line end is removed
        ' later by Trim.
        Linie = Line.Split(vbLf)

        ' The variable table is cleared on every run, including restarts from Start. Even slots
        ' hold declared variables, and the odd slot after each one holds its length variable.
        For i2 = 0 To 500
            uV(i2) = ""
        Next
        ' UvNameI starts at -2, so the first declaration lands in slot 0 after adding 2, the
        ' second in slot 2, and so on.
        UvNameI = -2
        ' IfZähler and EndIfZähler are running totals for the balance checks. If2, below, is the
        ' current nesting depth and is limited to 2.
        Dim IfZähler As Integer = 0
        Dim ElseZähler As Integer = 0
        Dim LoopCounter As Integer = 0
        Dim EndIfZähler As Integer = 0
        ' GotoNr and LabelVorhanden collect "name: " entries from goto lines and label lines. Both
        ' start with a space and are compared after the loop.
        Dim GotoNr As String = " "
        Dim LabelVorhanden As String = " "
        Dim aVK As Boolean = True 'Nur beim ersten Durchlauf prüfen
        Dim If2 As Integer = 0
        ' SchleifeLäuft is True between a For line and its Next. While it is set, nested For,
        ' Do/Loop, Select Case parts and labels are rejected, and Feld.Schleife names are allowed.
        SchleifeLäuft = False
        Besuch = 0
        ' Rtb shows the progress text Balken while the lines are checked; it is removed again on
        ' the error path and after the loop.
        Me.Controls.Add(Rtb)
        Rtb.Text = Balken
        Rtb.AccessibleDefaultActionDescription = Rtb.Text
        Rtb.Show()
        Rtb.Visible = True
        Rtb.Focus()
        Dim WarAufRberechtigung As Boolean
        ' The progress bar advances about 40 times over the whole program. With 402 split lines,
        ' BrlBlock is 400 / 40 = 10, and the test below is true at Z = 0, 10, 20 and so on,
        ' because Z / BrlBlock equals Z \ BrlBlock only when the division leaves no remainder.
        BrlBlock = (Linie.Length - 2) / 40
        ' Z indexes the joined lines, so after continuation lines are joined, the number reported
        ' on an error can be smaller than the editor line number.
        For Z As Integer = 0 To Linie.Length - 2
            If BrlBlock > 0 Then
                If Z / BrlBlock = Z \ BrlBlock Then BrailleBalken(Z)
            End If

            Linie(Z) = Linie(Z).ToString.Trim()

            ' After the IgnoriereNummernzeichenZeilen line, every later line starting with "#" is
            ' emptied and skips all checks. Before it, the "#" is only stripped and the rest of
            ' the line is checked. The command line itself is turned into a comment.
            If Linie(Z) = IgnoriereNummernzeichenZeilen Then
                WarAufRberechtigung = True
                Linie(Z) = "'"
            End If

            ' The exact SpielenC line switches on game mode for the rest of the run and is then
            ' skipped like a comment. A line that only begins with SpielenC still reaches the next
            ' test and is rejected.
            If Linie(Z) = SpielenC Then
                Spielen = True 'In der Runde Spielprogrammierung
                Linie(Z) = "'" 'Diesen Befehl ignorieren
            End If

            If Linie(Z).ToString.StartsWith(SpielenC) Then
                Prompt = PSN
                GoTo fehler
            End If

            ' Whole-line comments skip all checks. An apostrophe anywhere else is rejected, which
            ' also rules out apostrophes inside quoted values.
            If Linie(Z).ToString.StartsWith("'") Then
                Continue For
            End If

            If Linie(Z).ToString.Contains("'") Then
                Prompt = "Kommentare sind am Ende einer Programmierzeile unzulässig!"
                GoTo fehler
            End If

            If Linie(Z).ToString.StartsWith("#") Then
                Linie(Z) = Linie(Z).ToString.Substring(1).Trim
                If WarAufRberechtigung Then Linie(Z) = ""
            End If

            ' Runs of spaces are collapsed so that Split(" ") below yields one token per word. For
            ' example, "a   =  b" becomes "a = b" with the tokens a, = and b.
            Do
                Linie(Z) = Linie(Z).ToString.Replace("  ", " ")
            Loop Until Linie(Z).ToString.Contains("  ") = False 'Doppelte Leerpositionen entfernen
            Linie(Z) = Linie(Z).ToString.Trim 'Whitespace vorhanden?
            My.Computer.FileSystem.WriteAllText(DefName, Linie(Z).ToString & vbLf, True)
            ' This lets the form repaint the progress bar between lines.
            Application.DoEvents()
            ' This check runs once, on the first line that is not a comment. It searches the whole
            ' text, so any " LdD " use anywhere requires the lddConst command somewhere in the
            ' program.
            If aVK Then 'Nur einmalig.
                aVK = False
                If RPro.Text.Contains(" LdD ") Then
                    If Not RPro.Text.Contains(lddConst) Then
                        Prompt = "Zur Anweisung ""LdD"" fehlt zuvor die Anweisung: ""LadeDieDatei""" & vbCrLf
                        GoTo fehler
                    End If
                End If
            End If

            ' Empty lines, including "#" lines emptied above, skip every remaining check.
            If Linie(Z) <> "" Then 'Nur Zeilen mit Inhalt bearbeiten

                ' "= =" is rejected, and so is a quote directly after " =". A quoted value must
                ' therefore be separated from its equals sign by a space.
                If Linie(Z).ToString.Contains("= =") Or Linie(Z).ToString.Contains(" =""") Then
                    Prompt = PSN
                    GoTo fehler
                End If

                If Linie(Z).ToString = IfAktionLinieSpaltec Then BefehlsLinieZähler = BefehlsLinieZähler + 1

                If Linie(Z).ToString = SfMsg Then FSFZuM = True 'Der Befehl SF.MsgBox ist Pflicht in Verbindung mit der Kommandozeile

                ' SfMsg and SFLeeren lines need no further checks once they have been counted.
                If Linie(Z).ToString = SfMsg Or Linie(Z).ToString = SFLeeren Then Continue For

                ' These game-mode keyboard queries count as If lines for nesting and for the EndIf
                ' balance. When one matches, the whole Else branch below, which holds all the
                ' other checks, is skipped.
                If Linie(Z).ToString = IfAktionLinieSpaltec Or Linie(Z).ToString = IfLeerC Or Linie(Z).ToString = IfEnterC Or Linie(Z).ToString = IfEscC Then
                    IfZähler = IfZähler + 1
                    If2 = If2 + 1
                    If Not Spielen Then
                        Prompt = "Diese Tastaturabfragen sind nur in Verbindung mit dem" & vbCrLf & "Programmierbefehl: Spielprogrammierung zulässig!"
                        GoTo fehler
                    End If
                Else
                    ' "If Taste" lines also count as If lines. Those without "Pfeil" jump to lk
                    ' and end their checks there, while those with "Pfeil" go on through the
                    ' remaining checks.
                    If Linie(Z).ToString.StartsWith("If Taste" & Chr(7)) Then
                        IfZähler = IfZähler + 1
                        If2 = If2 + 1
                        If Not Spielen Then
                            Prompt = "Diese Tastaturabfragen sind nur in Verbindung mit dem" & vbCrLf & "Programmierbefehl: Spielprogrammierung zulässig!"
                            GoTo fehler
                        End If

                        If Not Linie(Z).ToString.EndsWith(" then") Then
                            Prompt = "Bei der If-Zeile fehlt das ""then"" am Ende!"
                            GoTo fehler
                        End If

                        If Not Linie(Z).ToString.Contains("Pfeil") Then
                            GoTo lk
                        End If

                    End If

                    ' These commands take only literal values in quotes, so a line without any
                    ' quote character is rejected.
                    If Linie(Z).ToString.StartsWith(SFFüllenMit) Or Linie(Z).ToString.StartsWith(SFGC) Or Linie(Z).ToString.StartsWith("MsgBox.erlaubteTasten" & Chr(7) & "=") Then
                        If Not Linie(Z).ToString.Contains("""") Then
                            Prompt = "Variablen sind hier unzulässig." & vbCrLf & "Bitte gib die Werte direkt in Anführungszeichen ein!" & vbCrLf
                            GoTo fehler
                        End If

                        ' After the quotes are removed, Val reads the number starting at index 11
                        ' of the line. A reading of 12 passes, while 41, or text with no leading
                        ' digits (which gives 0), is rejected.
                        If Linie(Z).ToString.StartsWith(SFGC) Then
                            Tmp = Linie(Z).ToString.Replace("""", "")
                            WertA = Val(Tmp.ToString.Substring(11))
                            If WertA < 2 Or WertA > 40 Then
                                Prompt = "Hier sind nur Werte zwischen 2 und 40 erlaubt!"
                                GoTo fehler
                            End If
                        End If

lk:                         Continue For
                    End If

                    ' The auto-close wait time must be a quoted literal, and the command is
                    ' rejected entirely in game mode.
                    If Linie(Z).ToString.StartsWith(MsgAutoCloseC) Then
                        If Not Linie(Z).ToString.Contains("""") Then
                            Prompt = "Variablen sind hier unzulässig." & vbCrLf & "Bitte gib die Wartezeit in Millisekunden direkt an!" & vbCrLf
                            GoTo fehler
                        End If

                        If Spielen Then
                            Prompt = "In der Spielprogrammierung ist ""MsgBox.Millisekunden" & Chr(7) & "="" nicht verfügbar!" & vbCrLf
                            Prompt = Prompt & "Nutze bei der Spielprogrammierung die ""SF-Befehle""!"
                            GoTo fehler
                        End If

                    End If

                    ' Outside a For loop, the loop-bound field names are rejected wherever they
                    ' appear in the line.
                    If Not SchleifeLäuft Then
                        If Linie(Z).ToString.Contains(FSchleife) Or Linie(Z).ToString.Contains(FNameSchleife) Then
                            Prompt = "Feldname.Schleife und Feld.Schleife sind nur in For Schleifen zulässig!"
                            GoTo fehler
                        End If
                    End If

                    ' Else lines are counted only to make sure they never outnumber If lines.
                    ' EndIf lowers the depth If2, and a depth of -1 means an EndIf came before any
                    ' open If.
                    If Linie(Z).ToString = "else" Then ElseZähler = ElseZähler + 1

                    If Linie(Z).ToString = "EndIf" Then
                        If2 = If2 - 1
                        If If2 = -1 Then
                            Prompt = "Zur EndIf-Anweisung fehlt eine If-Anweisung!"
                            GoTo fehler
                        End If

                        EndIfZähler = EndIfZähler + 1
                    End If

                    ' These comparisons use running totals. An "else" on the first checked line
                    ' gives 1 > 0 and fails at once, and an EndIf ahead of every If fails the same
                    ' way.
                    If ElseZähler > IfZähler Then
                        Prompt = "Zur else-Anweisung fehlt das If!"
                        GoTo fehler
                    End If

                    If EndIfZähler > IfZähler Then
                        Prompt = "Zur EndIf-Anweisung fehlt das If!"
                        GoTo fehler
                    End If


                    ' Each declaration takes two slots: the variable at the even index and its
                    ' length variable at the next odd index. The last accepted even index is 500;
                    ' one more declaration fails.
                    If Linie(Z).ToString.StartsWith(ddV) Then
                        UvNameI += 2
                        If Not (UvNameI < 502) Then
                            Prompt = "Mehr als 250 Variablen lässt Easys nicht zu!"
                            GoTo fehler
                        End If

                        ' The 21 characters removed match the length of the "DefiniereDieVariable
                        ' " prefix that the For check below prepends.
                        uVName(UvNameI) = Linie(Z).Remove(0, 21) 'Membervariablennamen aufzeichnen
                        uV(UvNameI) = ""
                        ' The helper answers through IstOkay. Here a True answer means the name
                        ' clashes with a field name.
                        IstEsEinFeldname(uVName(UvNameI)) 'Prüfen ob die Variable denselben Namen trägt wie ein Feldname
                        If IstOkay Then
                            Prompt = "Feldnamen sind als Variablennamen unzulässig!"
                            GoTo fehler
                        End If

                        ' AlleBefehle is searched, ignoring case, for a line feed, the name and a
                        ' space. A variable named like the first word of any command line there is
                        ' rejected.
                        If AlleBefehle.ToLower.Contains(vbLf & uVName(UvNameI).ToLower & " ") Then
                            Prompt = "Programmierbefehle sind als Variablennamen unzulässig!"
                            GoTo fehler
                        End If

                        ' The suffix L is reserved for the length variable created next. A user
                        ' name ending in it would collide with the companion of another variable.
                        If uVName(UvNameI).EndsWith(L) Then
                            Prompt = "Eine selbstdefinierte Variable darf nicht mit "".Länge"" enden!"
                            GoTo fehler
                        End If

                        ' The length variable starts at "0" and sits right after its base
                        ' variable; the uV value of the base variable is filled when a quoted
                        ' assignment is seen.
                        uVName(UvNameI + 1) = Linie(Z).Remove(0, 21) & L
                        uV(UvNameI + 1) = "0"
                    End If

                    ' Because runs of spaces were collapsed, TA(n) is the n-th word. Quoted values
                    ' that contain spaces are split into several tokens too.
                    Dim TA As Array = Linie(Z).ToString.Split(" ") 'Prüfung der Syntax der vorangehenden Befehle
                    Dim Z1 As Integer = Linie(Z).ToString.IndexOf(Chr(34)) 'In dieser Variablen wird die erste Position an der das Zeichen " auftaucht, ermittelt.
                    Dim Z2 As Integer = Linie(Z).ToString.LastIndexOf(Chr(34)) 'In dieser Variablen wird die letzte Position an der das Zeichen " auftaucht, ermittelt.
                    ' Z1 equals Z2 only when the line holds exactly one quote character; three
                    ' quotes would pass this test.
                    If Z1 = Z2 And Z1 > -1 Then
                        Prompt = "Anführungszeichen fehlt."
                        GoTo fehler
                    End If
                    ' Inside a For loop, lines that start with Do, Loop or ExitLoop are rejected
                    ' before the Select below sees them.
                    If SchleifeLäuft And (TA(0) = "Do" Or TA(0) = "Loop" Or TA(0) = "ExitLoop") Then
                        Prompt = "Do-Loop- und SelectCase-Anweisungen sind in einer Schleife unzulässig!"
                        GoTo fehler
                    End If
                    ' Cases that end with Continue For finish the line here. The others fall
                    ' through to the Next, If, label and statement checks below.
                    Select Case TA(0) 'Dabei wird stets der erste Wert der Zeile geprüft.
                        Case SCConst
                            If TA.Length <> 2 Then
                                Prompt = PSN
                                GoTo fehler
                            End If

                            IstEsEinFeldname(TA(1).ToString)
                            If Not IstOkay Then
                                IstEsUserOderProgVariable(TA(1).ToString)
                            End If

                            If Not IstOkay Then
                                Prompt = "Als Parameter ist nur ein Feldname, eine Variable von Dir oder Easys erlaubt!"
                                GoTo fehler
                            End If

                        Case Is = "Case", "EndSelect", "CaseElse"
                            If SchleifeLäuft Then
                                Prompt = "Do-Loop- und SelectCase-Anweisungen sind in einer Schleife unzulässig!"
                                GoTo fehler
                            End If

                        ' Worked trace: Do, ExitLoop, Loop gives DoCounter 1, 0 and LoopCounter 1,
                        ' 0, 0, which passes. Do, Loop without ExitLoop leaves LoopCounter at 1
                        ' when DoCounter returns to 0, and the endless-loop message is shown. In
                        ' nested blocks, each Do needs its own ExitLoop.
                        Case "Do"
                            DoCounter = DoCounter + 1
                            LoopCounter = LoopCounter + 1

                        Case "ExitLoop"
                            LoopCounter = LoopCounter - 1
                            If DoCounter = 0 Then
                                Prompt = """" & "ExitLoop" & """ ist außerhalb einer Do-Loop-Schleife unzulässig!"
                                GoTo fehler
                            End If

                        Case "Loop"
                            DoCounter = DoCounter - 1
                            If DoCounter = 0 And LoopCounter > 0 Then
                                Prompt = AchtungEndlosSchleifeC
                                GoTo fehler
                            End If

                        ' A For loop is allowed only outside Do blocks and other For loops, and
                        ' only in the six-word form "For Schleife = a To b".
                        Case "For" 'Eine For Schleife darf nicht in einer Do-Loop-Schleife vorkommen
                            If DoCounter > 0 Then
                                Prompt = "In einer Do-Loop-schleife ist eine For-Next-Schleife unzulässig!"
                                GoTo fehler
                            End If

                            If SchleifeLäuft Then
                                Prompt = "For Schleife innerhalb einer For Schleife ist unzulässig!"
                                GoTo fehler
                            End If

                            If TA.Length <> 6 Then
                                Prompt = PSN
                                GoTo fehler
                            End If

                            If TA(1).ToString <> "Schleife" Or TA(2).ToString <> "=" Or TA(4).ToString <> "To" Then
                                Prompt = "Das Format der For-Nex-Anweisung stimmt nicht!"
                                GoTo fehler
                            End If

                            ' TA(3) is the value after "=" and TA(5) the value after "To". For
                            ' example, with "For Schleife = a To b" and an undeclared a, the line
                            ' "DefiniereDieVariable a" is put at the top of RPro.Text and the
                            ' whole check restarts from Start.
                            IstEsUserOderProgVariable(TA(3).ToString) 'Endwert der For Schleife

                            If Not IstOkay Then
                                RPro.Text = "DefiniereDieVariable " & TA(3).ToString & vbLf & RPro.Text 'Variable ergänzen und von vorne beginnen
                                GoTo Start
                            Else
                                IstEsUserOderProgVariable(TA(5).ToString)
                                If Not IstOkay Then
                                    RPro.Text = "DefiniereDieVariable " & TA(5).ToString & vbLf & RPro.Text 'Variable ergänzen und von vorne beginnen
                                    GoTo Start
                                End If
                            End If

                            ' The flag stays set until the matching Next. Continue For skips the
                            ' statement checks below for the For line itself.
                            SchleifeLäuft = True 'Variable um einen zweiten start der For Schleife zu verhindern.
                            Continue For

                        ' This case needs an MGNR field and exactly five words. The file name must
                        ' be a user variable, the search value a field name, FNameSchleife or a
                        ' user variable, and the last word an entry of ExParam.
                        Case ExpInDB

                            If MGNRFeld = -1 Then
                                Prompt = "In der aktuellen DB gibt es kein MGNR-Feld. Funktion nicht nutzbar!"
                                GoTo fehler
                            End If

                            If TA.Length <> 5 Then
                                Prompt = PSN
                                GoTo fehler
                            End If

                            IstEsUserVariable(TA(1)) '1. Parameter ist der Dateiname
                            If Not IstOkay Then
                                Prompt = "Als erster Parameter muss eine Variable von Dir angegeben werden!"
                                GoTo fehler
                            End If

                            IstEsEinFeldname(TA(2).ToString) 'zweiter Parameter ist der Inhalt in diesem Feld das Gesucht werden soll
                            If TA(2).ToString = FNameSchleife Then IstOkay = True
                            If Not IstOkay Then
                                IstEsUserVariable(TA(2))
                                If Not IstOkay Then
                                    Prompt = "Als zweiter Parameter sind nur Feldnamen oder Variablen zulässig!" & vbCrLf
                                    GoTo fehler
                                End If
                            End If

                            If Not ExParam.Contains(TA(4)) Then
                                Prompt = "Als letzter Parameter muss angegeben werden:" & vbCrLf & " Addieren Ersetzen Felderweiterung FügeAn Dividieren Multiplizieren Subtrahieren " & vbCrLf
                                GoTo fehler
                            End If
                            Continue For

                        ' Only the MGNR field is checked here. The line then falls through, and
                        ' its four-word length is enforced by the file-command checks further
                        ' down.
                        Case ImpAusDB

                            If MGNRFeld = -1 Then
                                Prompt = "In der aktuellen DB gibt es kein MGNR-Feld. Funktion nicht nutzbar!"
                                GoTo fehler
                            End If

                        ' Exactly one parameter is required; the line then falls through to the
                        ' general statement checks.
                        Case LöschFE, VFEInFeld, VFeldinFE 'Datum löschen und VFEInFeld PRgrammierbefehl: VFEInFeld Erhöhen bei einem Feldzähler

                            If TA.Length <> 2 Then
                                Prompt = PSN
                                GoTo fehler
                            End If

                        ' Both positions must be user variables. The second is tested only when
                        ' the first passed, so IstOkay is False if either check fails.
                        Case SFFokusAufPos, SpiegeleDS 'Programmierbefehle der Spielprogramierung ohne Ausgabe an das Spielfeld.

                            If TA.Length <> 3 Then 'Im ersten und zweiten Parameter wird die Zeilen- und Spalten-Sollposition angegeben.
                                Prompt = PSN
                                GoTo fehler
                            End If

                            IstEsUserVariable(TA(1)) 'Die Sollzeilenposition muss immer eine Variable sein.
                            If IstOkay Then
                                IstEsUserVariable(TA(2)) 'Die Solspaltenposition muss immer eine Variable sein.
                            End If

                            If Not IstOkay Then
                                Prompt = "Die beiden Parameter müssen Variablen von Dir sein!"
                                GoTo fehler
                            End If
                            Continue For
                        ' Subs cannot nest. Sub2 also forbids label lines until the matching
                        ' EndSub.
                        Case "Sub"
                            If Sub2 Then
                                Prompt = "Eine Sub in einer Sub ist unzulässig!"
                                GoTo fehler
                            End If
                            Sub2 = True

                        Case "EndSub"
                            If Sub2 = False Then
                                Prompt = "Zum EndSub fehlt das vorangehende Sub!"
                                GoTo fehler
                            End If
                            Sub2 = False

                    End Select

                    ' Next closes the single open For loop, and a Next without a For is rejected.
                    If Linie(Z).ToString = "Next" Then

                        If SchleifeLäuft = False Then
                            Prompt = "Next ist nur in Verbindung mit For Schleife möglich!"
                            GoTo fehler
                        End If
                        SchleifeLäuft = False
                        Continue For
                    End If

                    ' Each If raises both the total and the depth. Opening a third If while two
                    ' are still open fails.
                    If Linie(Z).ToString.StartsWith("If ") Then
                        IfZähler = IfZähler + 1
                        If2 = If2 + 1
                        If If2 = 3 Then
                            Prompt = "Easys unterstützt nur maximal 2 offene If-Abfragen!"
                            GoTo fehler
                        End If
                        If Not Linie(Z).ToString.EndsWith(" then") Then
                            Prompt = "Die If-Zeile muss mit ""then"" enden."
                            GoTo fehler
                        End If

                        ' Under five words, only the four-word form "If Datei.Exist var then" is
                        ' accepted. Every other short If line falls to the syntax error.
                        If TA.Length < 5 Then
                            If TA.Length = 4 Then
                                If TA(1).ToString = "Datei.Exist" Then
                                    IstEsUserOderProgVariable(TA(2).ToString)
                                    If Not IstOkay Then
                                        Prompt = "Hinter die Anweisung ""Datei.Exist"" gehört eine Deiner Variablen!"
                                        GoTo fehler
                                    Else
                                        Continue For
                                    End If
                                End If
                            End If
                            Prompt = PSN
                            GoTo fehler
                        Else
                            ' This is a substring test against one combined string. "=", "<",
                            ' ">=", "StartetMit" and "*" all pass, and so does any other piece of
                            ' that text, such as "Mit".
                            If Not "StartetMitEndetMit*<><=>=".Contains(TA(2).ToString) Then
                                Prompt = "Ungültiger Parameter " & TA(2).ToString
                                GoTo fehler
                            End If

                            ' Only the first operand is checked; the words after the operator are
                            ' not examined here.
                            GibtEsFeldVariableBefehl(TA(1).ToString)
                            If Not IstOkay Then
                                Prompt = "Unbekannter Feldname oder Variable!"
                                GoTo fehler
                            End If
                            Continue For
                        End If

                    End If

                    ' A label is one word ending in ":" and is allowed only outside open If, Do,
                    ' For and Sub blocks. "Ende:" adds "Ende: " to LabelVorhanden for the goto
                    ' check after the loop.
                    If Linie(Z).ToString.EndsWith(":") And Not Linie(Z).ToString.Contains(" ") Then
                        If IfZähler <> EndIfZähler Or DoCounter > 0 Or SchleifeLäuft Or Sub2 Then
                            Prompt = "Labels sind unzulässig in Do-Loop, If-Abfrage, For-Next und Sub!"
                            GoTo fehler
                        End If

                        LabelVorhanden = LabelVorhanden & Linie(Z).ToString & " "
                    Else

                        ' Length variables are filled by the program itself, so a line that starts
                        ' with one is rejected as an assignment target.
                        If TA(0).ToString.EndsWith(L) Then
                            Prompt = "Die Variable " & TA(0).ToString & " kann nicht verändert werden." & vbCrLf & "sie enthält die aktuelle Länge der angegebenen variablen!"
                            GoTo fehler
                        End If

                        ' The lookup runs with TeileLaden set to 1, and the flag is reset to 0
                        ' right after the call.
                        TeileLaden = 1
                        GibtEsFeldVariableBefehl(TA(0).ToString)
                        TeileLaden = 0
                        If Not IstOkay Then
                            Prompt = "Unbekannter Befehl, Feldname oder Variable am Zeilenanfang."
                            GoTo fehler
                        End If

                        ' LadeBefehle is run with the collecting flag set so that Lsv holds the
                        ' command list. This happens again for every checked line.
                        BefehleFelderVariablenSammeln = True
                        LadeBefehle()
                        BefehleFelderVariablenSammeln = False
                        For Each Rst As ListViewItem In Lsv.Items
                            ' For any command whose list entry starts with the first word, quoted
                            ' strings are rejected unless that word is in this exemption list.
                            If Rst.Text.StartsWith(TA(0).ToString & " ") And TA(0).ToString <> "Case" And TA(0).ToString <> eBMld And TA(0).ToString <> EVarName(9) And TA(0).ToString <> EVarName(10) And TA(0).ToString <> "If" And TA(0).ToString <> FZähler And TA(0).ToString <> MsgAutoCloseC And TA(0).ToString <> "MsgBox.erlaubteTasten" & Chr(7) & "=" And TA(0).ToString <> "Zähler" Then
                                If Linie(Z).ToString.Contains(Chr(34)) Then
                                    Prompt = "Unzulässige String-Eingabe bei " & TA(0).ToString
                                    GoTo fehler
                                End If

                            End If
                        Next

                        ' This records the literal value of a quoted assignment to a declared
                        ' variable. For example, Datei = "C:\a.txt" stores C:\a.txt in uV, and the
                        ' file commands below read that value. Only slots 0 to 250 are searched.
                        For TEL = 0 To 250 'Wert der Variablen am Befehlsanfang ermitteln.

                            If TA(0) = uVName(TEL) Then
                                If Linie(Z).ToString.Contains(Chr(34)) Then 'Daten in der Membervariablen aufzeichnen
                                    uV(TEL) = Linie(Z).ToString.Remove(0, Linie(Z).ToString.IndexOf(CChar(Chr(34))))
                                    uV(TEL) = uV(TEL).ToString.Replace(Chr(34), "")
                                End If
                            End If

                        Next

                        Select Case TA(0)

                            ' The first parameter must be a field, and the two others must be
                            ' variables. The PV label lets both variable tests share one error
                            ' message.
                            Case "ErsetzeImFeld"
                                If TA.Length <> 4 Then
                                    Prompt = PSN
                                    GoTo fehler
                                End If
                                IstEsEinFeldname(TA(1).ToString)
                                If Not IstOkay Then
                                    Prompt = "Als erster Parameter muss ein Feld angegebenwerden!"
                                    GoTo fehler
                                End If
                                IstEsUserOderProgVariable(TA(2).ToString)
                                If Not IstOkay Then GoTo PV
                                IstEsUserOderProgVariable(TA(3).ToString)
                                If Not IstOkay Then
PV:
                                    Prompt = "Die beiden letzten Parameter müssen Variablen sein!"
                                    GoTo fehler
                                End If

                            ' Both parameters must be variables; PV1 shares the error message
                            ' between the two tests.
                            Case "ErsetzeImDatensatz", "AsciiWertErmitteln"
                                If TA.Length <> 3 Then
                                    Prompt = PSN
                                    GoTo fehler
                                End If
                                IstEsUserOderProgVariable(TA(1).ToString)
                                If Not IstOkay Then GoTo PV1
                                IstEsUserOderProgVariable(TA(2).ToString)
                                If Not IstOkay Then
PV1:
                                    Prompt = "Die beiden Parameter müssen Variablen sein!"
                                    GoTo fehler
                                End If

                            ' Iv counts how many of the three parameters are user variables;
                            ' anything below 3 fails.
                            Case SFAbPosZeichen, SFAufPosZeich, SFLesePosZeich, "KopiereAusDateiDieZeilenVonBis"
                                If TA.Length <> 4 Then
                                    Prompt = PSN
                                    GoTo fehler
                                End If
                                Dim Iv As Integer = 0
                                IstEsUserVariable(TA(1).ToString) 'Zeile 1
                                If IstOkay Then Iv = Iv + 1
                                IstEsUserVariable(TA(2).ToString) 'Zeile 2
                                If IstOkay Then Iv = Iv + 1
                                IstEsUserVariable(TA(3).ToString) 'Zeile 3
                                If IstOkay Then Iv = Iv + 1
                                If Iv <> 3 Then
                                    Prompt = "Dieser Befehl verlangt drei Variablen von Dir!"
                                    GoTo fehler
                                End If

                            ' The first parameter must be a variable. The separator must be a
                            ' single character or the word lZAlsWort. lV is shared with the
                            ' SpeicherIn. check below.
                            Case LVAL
                                If TA.Length <> 3 Then
                                    Prompt = PSN
                                    GoTo fehler
                                End If

                                IstEsUserOderProgVariable(TA(1).ToString) 'Der erst Parameter ist immer eine Variable
                                If Not IstOkay Then GoTo lV
                                If TA(2).ToString.Length > 1 Then
                                    If TA(2).ToString <> lZAlsWort Then
                                        Prompt = "Als Trennzeichen ist nur ein einzelnes Zeichen zulässig!"
                                        GoTo fehler
                                    End If
                                End If
                                Continue For
lV:
                                Prompt = "Als erster Parameter muss eine Variable von Dir angegeben werden!"
                                GoTo fehler

                            ' The first parameter must be a field, and the second a variable.
                            Case SpeicherFE 'Feld.Addieren Variable
                                If TA.Length <> 3 Then
                                    Prompt = PSN
                                    GoTo fehler
                                End If

                                IstEsEinFeldname(TA(1).ToString)
                                If Not IstOkay Then
                                    Prompt = "Als erster Parameter muss ein Feld angegebenwerden!"
                                    GoTo fehler
                                End If
                                IstEsUserOderProgVariable(TA(2).ToString)
                                If Not IstOkay Then
                                    Prompt = "Der zweite Parameter muss eine Variable sein!"
                                    GoTo fehler
                                End If

                            Case Else
                                ' These commands depend on the MGNR field and are rejected when
                                ' the database has none.
                                If TA(0) = SuchFreieMGNR Or TA(0) = SuchMgnrDS Or TA(0) = SpeicherInDS Then
                                    If MGNRFeld = -1 Then
                                        Prompt = "Der Befehl ist unzulässig. Das MGNR-Feld fehlt!"
                                        GoTo fehler
                                    End If
                                End If

                                ' A line that starts with a field or user variable is an
                                ' assignment, so it needs at least three words with "=" as the
                                ' second word.
                                IstEsEinFeldname(TA(0).ToString) 'Der erst Parameter kann ein Feldname sein
                                If Not IstOkay Then
                                    IstEsUserVariable(TA(0).ToString) 'kann auch eine Variable sein.
                                End If

                                If IstOkay Then 'Wenn erster Parameter ein Feldname oder eine Variable ist, dann muss folgendes stehen: = Wert
                                    If TA.Length < 3 Then
                                        Prompt = PSN
                                        GoTo fehler
                                    End If

                                    If TA(1).ToString <> "=" Then
                                        Prompt = "Hinter der Variablen fehlt das ""=""!"
                                        GoTo fehler
                                    End If
                                End If

                                ' For SpeicherIn. commands, the first parameter must be a user
                                ' variable. Every later word must be a field name or a variable,
                                ' and the error names its position, such as "Der 3. Parameter".
                                If TA(0).ToString.StartsWith("SpeicherIn.") Then
                                    If TA.Length < 3 Then
                                        Prompt = PSN
                                        GoTo fehler
                                    End If
                                    IstEsUserVariable(TA(1)) 'Der erste Parameter ist immer eine Variable
                                    If Not IstOkay Then GoTo lV

                                    For Sp As Integer = 2 To TA.Length - 1
                                        IstEsEinFeldname(TA(Sp).ToString) 'ein Feldname
                                        If IstOkay Then Continue For
                                        IstEsUserOderProgVariable(TA(Sp).ToString) 'oder eine Variable
                                        If IstOkay Then Continue For
                                        Prompt = "Der " & Sp.ToString & ". Parameter muss ein Feldname oder eine Variable sein!"
                                        GoTo fehler
                                    Next

                                Else

                                    ' These commands take three parameters plus one extra word, or
                                    ' only the three parameters when the command name starts with
                                    ' "D". The total word count must match exactly.
                                    If TA(0).ToString = AFVonDsBisDsC Or TA(0).ToString = JahresAbstandC Or TA(0).ToString = TagesAbstandC Or TA(0).ToString = MonatsAbstandC Or TA(0).ToString = TeilVarAus Or TA(0).ToString = WAbstandC Or TA(0).ToString = VdF Or TA(0).ToString = VdV Then
                                        Dim VariMaxC As Integer = 5
                                        If TA(0).ToString.StartsWith("D") Then VariMaxC = 4
                                        If TA.Length <> VariMaxC Then
                                            Prompt = PSN
                                            GoTo fehler
                                        End If

                                        Dim Anzahl As Integer = 0
                                        ' Two field names followed by two user variables give
                                        ' Anzahl 4 and end the checks. Any other mix goes on to
                                        ' the checks below.
                                        If TA(0).ToString = AFVonDsBisDsC Then 'Feld, Feld, Variable
                                            For Sp As Integer = 1 To 2
                                                IstEsEinFeldname(TA(Sp))
                                                If IstOkay Then Anzahl = Anzahl + 1
                                                IstEsUserVariable(TA(Sp + 2))
                                                If IstOkay Then Anzahl = Anzahl + 1
                                            Next
                                            If Anzahl = 4 Then Continue For 'Weiter mit der nächsten Programmierzeile.
                                        End If

                                        If Linie(Z).ToString.Contains(Chr(34)) Then
                                            Prompt = "Unzulässige String-Eingabe bei " & TA(0).ToString
                                            GoTo fehler
                                        End If

                                        Anzahl = 0
                                        Select Case TA(0).ToString
                                            ' Each of the three parameters scores once if it is a
                                            ' field and once if it is a user variable, so three
                                            ' plain fields or variables give exactly 3. A name
                                            ' that is both a field and a variable would count
                                            ' twice.
                                            Case JahresAbstandC, MonatsAbstandC, TagesAbstandC, VdF, WAbstandC
                                                For Sp As Integer = 1 To 3
                                                    IstEsEinFeldname(TA(Sp))
                                                    If IstOkay Then Anzahl = Anzahl + 1
                                                    IstEsUserVariable(TA(Sp))
                                                    If IstOkay Then Anzahl = Anzahl + 1
                                                Next
                                                If Anzahl = 3 Then Continue For 'Weiter mit der nächsten Programmierzeile.
                                        End Select

                                        ' The count is rebuilt from the declared-name table: each
                                        ' table entry equal to one of the first three parameters
                                        ' adds 1, and CFokusPos adds 1.
                                        If TA(0).ToString = TeilVarAus Or TA(0).ToString = VdV Or VariMaxC = 4 Then
                                            Anzahl = 0
                                            For VA As Integer = 0 To UvNameI
                                                If TA(1).ToString = uVName(VA).ToString Or TA(2).ToString = uVName(VA).ToString Or TA(3).ToString = uVName(VA).ToString Then
                                                    Anzahl = Anzahl + 1
                                                End If
                                            Next
                                            If TA(1).ToString = CFokusPos Or TA(2).ToString = CFokusPos Or TA(3).ToString = CFokusPos Then
                                                Anzahl = Anzahl + 1
                                            End If
                                        End If

                                        ' These words count toward the required 3. When the count
                                        ' was not reset above, it carries over from the earlier
                                        ' loop: two field names plus "Schleife" in the third slot
                                        ' give 2 + 1 = 3 and pass.
                                        If TA(2) = "Schleife" Then Anzahl = Anzahl + 1 'Feldname.Schleife
                                        If TA(3) = "Schleife" Then Anzahl = Anzahl + 1 'Feldname.Schleife
                                        If TA(2) = "Zähler" Then Anzahl = Anzahl + 1
                                        If TA(3) = "Zähler" Then Anzahl = Anzahl + 1
                                        If Anzahl <> 3 Then
                                            Prompt = "Als erste drei Parameter sind nur Feldnamen "
                                            If TA(0).ToString <> VdF Then Prompt = Prompt & "oder Variablen "
                                            Prompt = Prompt & "erlaubt!"
                                            GoTo fehler
                                        End If

                                    ElseIf TA(0) = FügeAnVar Or TA(0) = "SuchinDatei" Or TA(0) = VglZweiVariablenC.ToString Then 'Der zweite Parameter ist immer eine Variable
                                        If TA.Length = 3 Then
                                            IstEsUserOderProgVariable(TA(1).ToString)
                                            If Not IstOkay Then
                                                Prompt = PSN
                                                GoTo fehler
                                            End If

                                            IstEsUserOderProgVariable(TA(2).ToString)
                                            If Not IstOkay Then
                                                Prompt = PSN
                                                GoTo fehler
                                            End If
                                            Continue For 'Weiter im Next-Schleifendurchlauf
                                        Else
                                            Prompt = "Hier müssen zwei Variablen angegeben werden!"
                                            GoTo fehler
                                        End If

                                    ElseIf TA(0) = AmiDatum Or TA(0) = AmiDatumZurück Then 'Der zweite Parameter ist immer ein Feldname
                                        If TA.Length = 3 Then
                                            IstEsEinFeldname(TA(1).ToString)
PrüfTA2F:
                                            If Not IstOkay Then
                                                Prompt = "Als Parameter sind nur Feldnamen zulässig!"
                                                GoTo fehler
                                            End If
                                            IstEsEinFeldname(TA(2).ToString)
                                            If Not IstOkay Then GoTo PrüfTA2F
                                            Continue For

                                        Else
                                            Prompt = PSN
                                            GoTo fehler
                                        End If

                                    ElseIf TA(0).ToString = WTagKurz Or TA(0).ToString = WTagLang Then 'Der Fall Datei.WTagLang FeldD FeldM Und Datei.WTagLang FeldE FeldM einmalig in Easys
                                        If TA.Length <> 3 Then
                                            Prompt = PSN
                                            GoTo fehler
                                        End If

                                    Else 'Die Werte vor dem Gleichheitszeichen können Variablen oder Membervariablen sein. Sie müssen bekannt sein (Deklariert)
                                        ' Assignments in two or three words are checked against
                                        ' the system variables. Slots below 9, except slot 3, are
                                        ' rejected as assignment targets, and slots 9 and 10 count
                                        ' toward the action-line total used in game mode.
                                        If TA.Length = 3 Or TA.Length = 2 Then
                                            If TA(0).ToString = EVarName(9) Or TA(0).ToString = EVarName(10).ToString Then BefehlsLinieZähler = BefehlsLinieZähler + 1 'Die SF-Programmierzeile muss einmal enthalten sein.
                                            For V = 0 To eVarMax

                                                If TA(0).ToString = EVarName(V).ToString Then
                                                    If V <> 3 And V < 9 Then
                                                        Prompt = "Wertezuweisung an Variable unzulässig! " & TA(0).ToString
                                                        GoTo fehler
                                                    End If
                                                End If
                                            Next
                                        End If

                                        ' The checks inside this block apply only to lines without
                                        ' any quoted value.
                                        If Not Linie(Z).ToString.Contains(Chr(34)) Then 'Alle Fälle, die keine Werte in Anführungszeichen enthalten.
                                            If TA.Length > 0 Then

                                                If TA.Length > 1 Then

                                                    If TA(0).ToString = "MsgBox" And TA(1).ToString <> "=" Then
                                                        Prompt = "Hinter ""MsgB"" fehlt das Gleichheitszeichen!"
                                                        GoTo fehler
                                                    End If

                                                End If

                                                ' "goto Ende" adds "Ende: " to GotoNr for the
                                                ' existence check after the loop. Only the lowercase
                                                ' two-word form is recorded.
                                                If TA.Length = 2 Then
                                                    If TA(0).ToString = "goto" Then
                                                        GotoNr = GotoNr & TA(1).ToString & ": "
                                                    End If
                                                End If

                                                ' Rechne needs an even number of words, such as
                                                ' "Rechne x + y" with four words. "Rechne x+y" has
                                                ' two words, so x+y is looked up as one name, fails,
                                                ' and goes to BV, whose message asks for spaces
                                                ' around operators.
                                                If TA(0).ToString = "Rechne" Then
                                                    If TA.Length / 2 <> Int(TA.Length / 2) Then
                                                        Prompt = PSN
                                                        GoTo fehler
                                                    End If

                                                    GibtEsFeldVariableBefehl(TA(1).ToString)
                                                    If Not IstOkay Then GoTo BV

                                                    If Not "+-*/".Contains(TA(2).ToString) Then
                                                        Prompt = "Unzulässiger Rechenoperator" & TA(2).ToString
                                                        GoTo fehler
                                                    End If

                                                    GibtEsFeldVariableBefehl(TA(3).ToString)
                                                    If Not IstOkay Then GoTo BV
                                                    GoTo lwkk

BV:
                                                    Prompt = "Unbekannter Befehl, Feldname oder Variable!" & vbCrLf & "Die Rechenoperatoren müssen vor und hinter sich einen Leerraum haben!"
                                                    GoTo fehler

lwkk:
                                                    Continue For
                                                End If


                                                ' For the file commands, the variable named by the
                                                ' first parameter is looked up. A stored value
                                                ' without a backslash gets AktVerz in front of it,
                                                ' written back into uV. A missing file only opens a
                                                ' notice, and checking continues.
                                                If TA(0).ToString = LadeauswahlDateiC Or TA(0).ToString = LadeUndZeigeDatei Or TA(0).ToString = lddConst Or TA(0).ToString = ExpInDB Or TA(0).ToString = ImpAusDB Then

                                                    If TA.Length = 1 Then
                                                        Prompt = PSN
                                                        GoTo fehler
                                                    End If

                                                    For RvN = 0 To UvNameI
                                                        If TA(1).ToString = uVName(RvN) Then
                                                            If Not uV(RvN).ToString.Contains("\") Then uV(RvN) = AktVerz & uV(RvN).ToString 'Wenn kein Dateipfad angegeben ist, wird der Aktuelle verwendet.
                                                            If Not System.IO.File.Exists(uV(RvN).ToString) Then
                                                                Prompt = "Hinweis:" & vbCrLf & "Die Datei in Zeile " & Z.ToString & " existiert nicht!" & vbCrLf & uV(RvN).ToString & vbCrLf & "Die Kompilierung wird dennoch fortgesetzt!"
                                                                mld.ShowDialog()
                                                                xW()
                                                            End If
                                                            Exit For
                                                        End If
                                                    Next

                                                    ' The last file named for each command is kept in
                                                    ' its FürStop field, using the RvN left by the
                                                    ' search loop.
                                                    If TA(0).ToString = LadeauswahlDateiC Then LadeAuswahlDateiFürStop = uV(RvN).ToString 'Die zuletzt geladene Datei.
                                                    If TA(0).ToString = LadeUndZeigeDatei Then LadeUndZeigeDateiFürStop = uV(RvN).ToString 'Die zuletzt geladene Datei.
                                                    If TA(0).ToString = lddConst Then LddNameFürStop = uV(RvN).ToString 'Die zuletzt geladene Datei.
                                                    If TA(0).ToString = ImpAusDB Then
                                                        If TA.Length <> 4 Then
                                                            Prompt = PSN
                                                            GoTo fehler
                                                        End If
                                                        ImpAusDbNamefürStop = uV(RvN).ToString
                                                    End If
                                                    Continue For
                                                End If
                                            End If

                                            ' ImpAusDB is also rejected when it has anything other
                                            ' than exactly four words on lines that contain quotes
                                            ' or that skipped the file block.
                                            If TA(0).ToString = ImpAusDB And TA.Length <> 4 Then
                                                Prompt = PSN & TA(1).ToString
                                                GoTo fehler
                                            End If
                                            ' Commands with three or more words, other than the
                                            ' ones listed, must have a comparison or assignment
                                            ' operator as their second word. This is again a
                                            ' substring test, so "=", "<", ">", "<>", "<=" and
                                            ' ">=" all pass.
                                            If TA.Length >= 3 Then
                                                If Not TA(0).ToString.StartsWith("SpeicherIn.") And TA(0).ToString <> "Rechne" And TA(0).ToString <> SFAufPosZeich And TA(0).ToString <> SFLesePosZeich Then
                                                    If Not "<><=>=".Contains(TA(1).ToString) And Not TA(0).ToString.StartsWith("SpeicherIn.") Then

                                                        Prompt = "Ungültiger Parameter " & TA(1).ToString
                                                        GoTo fehler
                                                    End If
                                                End If

                                                ' LdD as the third word needs exactly four words;
                                                ' the three-word form is rejected.
                                                If TA.Length = 3 And TA(2).ToString = "LdD" Then
                                                    Prompt = PSN
                                                    GoTo fehler

                                                Else
                                                    If TA.Length > 3 Then
                                                        If TA(2).ToString = "LdD" And TA.Length <> 4 Then
                                                            Prompt = PSN
                                                            GoTo fehler
                                                        End If

                                                        ' The members listed in NurDreiMembersZulässig are
                                                        ' allowed only in three-word lines.
                                                        If NurDreiMembersZulässig.Contains(" " & TA(2).ToString & " ") Then
                                                            Prompt = PSN
                                                            GoTo fehler
                                                        End If
                                                    End If
                                                End If

                                                ' In a three-word line, the value after the operator
                                                ' must be a known field, variable or command.
                                                If TA.Length = 3 Then
                                                    GibtEsFeldVariableBefehl(TA(2).ToString)
                                                    If IstOkay = False Then
                                                        Prompt = "Unbekannter Feldname oder Variable oder Funktion!"
                                                        GoTo fehler
                                                    End If
                                                End If
                                            End If

                                            ' A two-word declaration may not use a reserved member
                                            ' name; the comparison ignores case, and mgnr is also
                                            ' reserved. Other two-word lines that start with a
                                            ' field or user variable need "=" as their second
                                            ' word.
                                            If TA.Length = 2 Then
                                                If TA(0) = ddV Then

                                                    If " Datensatznummer EingabeBox Ergebnis LdD LdDMax Total  Zähler Zähler.hochzählen Zähler.runterzählen ".ToLower.Contains(" " & TA(1).ToString.ToLower & " ") Or TA(1).ToString.ToLower = "mgnr" Then 'Code um Membervariablen festzustellen
                                                        Prompt = "Unzulässiger Variablenname " & TA(1).ToString
                                                        GoTo fehler
                                                    End If

                                                    Continue For

                                                Else
                                                    IstEsEinFeldname(TA(0))
                                                    If IstOkay Then
                                                        If TA(1).ToString <> "=" Then
                                                            Prompt = "Hier fehlt das Gleichheitszeichen!"
                                                            GoTo fehler
                                                        End If
                                                    End If
                                                End If

                                                IstEsUserVariable(TA(0).ToString)
                                                If IstOkay Then
                                                    If TA(1).ToString <> "=" Then
                                                        Prompt = "Hier fehlt das Gleichheitszeichen!"
                                                        GoTo fehler
                                                    End If
                                                End If
                                            End If

                                            ' A single-word line is accepted only when
                                            ' MindestensZweiWorte contains that word.
                                            If TA.Length = 1 Then
                                                If Not MindestensZweiWorte.Contains(TA(0)) Then
                                                    Prompt = "Hier fehlt der oder die Parameter bei" & TA(0).ToString
                                                    GoTo fehler
                                                End If
                                            End If
                                        End If

                                        ' SuchMgnrDS takes exactly one parameter.
                                        If TA(0).ToString = SuchMgnrDS And TA.Length <> 2 Then
                                            Prompt = PSN
                                            GoTo fehler
                                        End If
                                    End If
                                End If

                        End Select

                    End If
                End If

            End If
            Continue For
' The error path is reached by GoTo from any failed check while Z still points at the offending
' line. Prompt already holds the message, and the line number is added here.
fehler:
            Form1.TimerWartenBeep.Enabled = False
            Me.Controls.Remove(Rtb)
            Dim FundPos As Integer = -1
            Dim SuchStart As Integer = 1
            Do
                ' Finde returns the hit position, or -1 when there is none. The search restarts
                ' one character past each hit while the caret's line is still before Z. When the
                ' same text occurs more than once, this moves on toward the occurrence at Z
                ' instead of stopping at the first one.
                FundPos = Finde(RPro, Linie(Z).ToString, SuchStart, RPro.Text.Length, RichTextBoxFinds.MatchCase) 'Fehlerhafte Zeile selektieren
                If FundPos = -1 Then Exit Do
                If Not RPro.GetLineFromCharIndex(RPro.GetFirstCharIndexOfCurrentLine()) < Z Then Exit Do
                SuchStart = FundPos + 1
            Loop
            Prompt = Prompt & " Zeile " & (Z + 1).ToString & "!"
            ' Game mode is cleared, so the next compile sets it again only when the program
            ' contains the SpielenC line.
            SFIstSichtbar = False
            Spielen = False
            mld.ShowDialog()
            Exit Sub
        Next
        Me.Controls.Remove(Rtb)

        ' Each "name:" entry from a goto must also appear in LabelVorhanden. If one is missing,
        ' the colon is cut off to rebuild "goto name", that line is searched for, and the compile
        ' stops.
        If GotoNr <> " " Then 'Prüfung der Existenz der Gotolabels.
            Dim GN As Array = GotoNr.Split(" ")
            For Gn1 = 0 To GN.Length - 1
                SuchWort = GN(Gn1).ToString 'Es wird nach dem Goto gesucht
                If LabelVorhanden.Contains(SuchWort) = False Then
                    SuchWort = "goto " & SuchWort.Substring(0, SuchWort.Length - 1)
                    Finde(RPro, SuchWort, 0, RPro.Text.Length, RichTextBoxFinds.MatchCase) 'Zeile selektieren
                    Prompt = "Das Lebel " & SuchWort & " existiert nicht!"
                    mld.ShowDialog()
                    Exit Sub
                End If
            Next
        End If

        ' These checks run only after every line has passed. Later assignments overwrite earlier
        ' ones, so a missing Next wins over a missing EndIf, which wins over a Do mismatch and an
        ' extra EndIf.
        Prompt = ""
        If IfZähler < EndIfZähler Then Prompt = "Zur EndIf-Anweisung fehlt ein If!"
        If DoCounter <> 0 Then Prompt = "Do-Loop-Schleife fehlerhaft. Ein ""Do"" oder ein ""Loop"" fehlt"
        If EndIfZähler < IfZähler Then Prompt = "Zur If-Abfrage fehlt ein EndIf!"
        If SchleifeLäuft Then Prompt = "Zur For Schleife fehlt die Anweisung Next!"

        If Prompt <> "" Then
            Prompt = Prompt & vbCrLf & "Diese Zeile kann nicht direkt angezeigt werden, weil das Problem" & vbCrLf & "erst nach dem Kompilieren aller Programmierzeilen auftritt!" & vbCrLf & "Das Problem liegt also am Ende deiner Programmierung!"
            mld.ShowDialog()
            Exit Sub
        End If

        'Prozedur zum Einfügen der Subs in die Prx-Datei
        IfZähler = 0
        Dim pq As String = ""
        ' ReDim clears P, giving 32001 empty slots; pz starts at -1 so the first stored line lands
        ' in slot 0.
        ReDim P(32000)
        pz = -1
        ' The log file is restarted with a header; the lines of this pass are appended to it
        ' below.
        My.Computer.FileSystem.WriteAllText(DefName, "Einfügen der Subs und Speichern der Prx", False)

        ' pqq.tmp is read until the end marker or the first line starting with "Sub ". Everything
        ' from the first Sub definition on is left out of the main body and reaches P only through
        ' gosub lines.
        Using reader As New System.IO.StreamReader(Ppp & "pqq.tmp")
Weiterprüfen:
            pq = reader.ReadLine

            Do
                pq = pq.ToString.Replace("  ", " ")
            Loop Until pq.ToString.Contains("  ") = False 'Doppelte Leerpositionen entfernen
            pq = pq.Trim 'Whitespace vorhanden?
            If pq = pEndezeichen Or pq.StartsWith("Sub ") Then GoTo Weitermachen
            My.Computer.FileSystem.WriteAllText(dBName & ".bisherverarbeitet.txt", pq.ToString & vbLf, True)
            ' Lines that hold an apostrophe anywhere are dropped from the output; all others are
            ' copied to P or expanded.
            Dim EFI_ As Integer = pq.IndexOf("'")

            If EFI_ = -1 Then
                If pq.ToString.StartsWith("Sub ") Then GoTo Weitermachen
                Try
                    ' "gosub Name" becomes the search key "Sub Name". A new reader scans pq.tmp
                    ' from its start on every call, so a Sub is copied in full at each call site.
                    If pq.StartsWith("gosub ") Then
                        SuchWort = "Sub " & pq.ToString.Remove(0, 6).ToString
                        Dim pq3 As String = ""
                        Using reader4 As New System.IO.StreamReader(Ppp & "pq.tmp")
subGef:
                            pq3 = reader4.ReadLine

                            Do
                                pq3 = pq3.ToString.Replace("  ", " ")
                            Loop Until pq3.ToString.Contains("  ") = False 'Doppelte Leerpositionen entfernen
                            pq3 = pq3.Trim 'Whitespace vorhanden?
                            Dim EFI3 As Integer = pq3.IndexOf("'")
                            If EFI3 = -1 Then
                                ' Reaching the end marker without a match ends the scan, so a
                                ' gosub to an unknown Sub adds nothing to P.
                                If pq3 = pEndezeichen Then GoTo weitere
                                ' Copying starts at the exact line "Sub Name" and includes both
                                ' that line and the closing "EndSub". gosub lines inside the body
                                ' are copied as they are and not expanded.
                                If Suchen = True Then
                                    If pq3 = "EndSub" Then
                                        pz = pz + 1
                                        P(pz) = pq3
                                        SuchWort = ""
                                        Suchen = False
                                        GoTo weitere
                                    End If
                                End If

                                If pq3 = SuchWort Then Suchen = True

                                If Suchen = True Then
                                    pz = pz + 1
                                    P(pz) = pq3.ToString
                                End If

                            End If
                            ' GoTo subGef reads the next line. If the file ends without the end
                            ' marker, ReadLine returns Nothing, the next call on it throws, and
                            ' the Catch below reports the failure.
                            GoTo subGef

weitere:
                            reader4.Close()
                        End Using
                    Else
                        ' Ordinary lines go into P in program order, sharing the pz counter with
                        ' the copied Sub bodies.
                        pz = pz + 1
                        P(pz) = pq
                    End If
                Catch
                    ' The .prx has already been deleted at the start, so a failure here leaves no
                    ' .prx.
                    Prompt = "Das Einlesen der Sub-Routinen in die PRX-Datei" & IstNichtMöglich & vbCrLf & "Kompilierung fehlgeschlagen!"
                    mld.ShowDialog()
                    Exit Sub
                End Try
            End If
            GoTo Weiterprüfen
Weitermachen:
            reader.Close()
        End Using

        Try
            ' All 32001 slots of P are walked, and unset slots left by ReDim are skipped.
            Using writer As New System.IO.StreamWriter(dBName & ".prx")
                Dim Z As Long = 0
                Do
                    If P(Z) <> Nothing Then
                        ' A line ending in "_" is written up to its last underscore with no line
                        ' break, so the next stored line continues the same output line.
                        If P(Z).ToString.TrimEnd().EndsWith("_") Then
                            writer.Write(P(Z).ToString.Substring(0, P(Z).LastIndexOf("_")))
                        Else
                            writer.Write(P(Z))
                            writer.WriteLine()
                        End If
                    End If


                    Z = Z + 1
                Loop Until Z > 32000
                writer.Close()
            End Using
            ' After a successful write the success message is set. In game mode it may be replaced
            ' by one of the failure messages below.
            Form1.TimerWartenBeep.Enabled = False
            Application.DoEvents()
            Prompt = "Kompilierung erfolgreich."
            RPro.Focus()
            If Spielen Then
                ' Only action-line counts of 1 or 2 give this message. A missing SfMsg line
                ' replaces it with its own message and deletes the new .prx.
                If BefehlsLinieZähler = 1 Or BefehlsLinieZähler = 2 Then Prompt = "Kompilierung fehlgeschlagen!" & vbCrLf & "Einer der drei Befehle fehlt: " & vbCrLf & "SF.AktionsLinie oder SF.AktionsSpalte oder die Abfrage:" & vbCrLf & "If SF.AktionLinieUndSpalte" & Chr(7) & "sind erfüllt then!"

                If Not FSFZuM Then
                    Prompt = "Kompilierung fehlgeschlagen!" & vbCrLf & "Bei Verwendung des Befehls ""Spielprogrammierung"" fehlt der zugehörige" & vbCrLf & "Befehl ""SF.MsgBox"" innerhalb der Abfrageschleife!"
                    If System.IO.File.Exists(dBName & ".prx") Then My.Computer.FileSystem.DeleteFile(dBName & ".prx")
                End If


            End If

            ' PGeändert is cleared after the message in both the success and the game-mode failure
            ' cases.
            Spielen = False
            mld.ShowDialog()
            PGeändert = False
        Catch
            ' Any exception while writing the .prx or during the game-mode checks ends up in this
            ' message.
            Prompt = "Das Speichern der PRX-Datei" & IstNichtMöglich & vbCrLf & "Kompilierung fehlgeschlagen!"
            mld.ShowDialog()
        End Try

    End Sub

End Class
