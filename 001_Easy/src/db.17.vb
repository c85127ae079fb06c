Partial Public Class db
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index into pArray; it starts at -1 because the loop increments first, and Abbruch sets it to
    ''' pArray.Length to stop the run.
    ''' </summary>
    Dim PZeile As Integer = 0                   'aktuelle Zeile der Prx
    ''' <summary>
    ''' Set from PLaufAktiv after each run, so the next record of a batch run finds the variables
    ''' still set up.
    ''' </summary>
    Dim pVarDa As Boolean                   'im Stapellauf bleiben die Variablen von Datensatz zu Datensatz erhalten
    Dim pMs As Integer = 0                  'MsgBox.Millisekunden
    Dim pTasten As String = ""              'MsgBox.erlaubteTasten
    Dim pEbMld As String = ""               'EingabeBoxMeldung
    Dim pPrxZeile As Boolean                'PrxZeileEinschalten
    Dim LetzteTaste As String = ""
    ''' <summary>
    ''' Treated as square: rows are cut to SfZ.Length characters, so the row count is also the row
    ''' width.
    ''' </summary>
    Dim SfZ() As String                     'Spielfeld

    ''' <summary>
    ''' Runs the compiled program (.prx, one command a line) on the record in Feld/FeldErw. Alone it
    ''' collects the record first and shows it afterwards; in the batch run the caller does both.
    ''' </summary>
    Private Sub ProgrammierLauf()
        ' Without a .prx file beside the database nothing runs and the record stays as it is.
        If Not IO.File.Exists(dBName & ".prx") Then Exit Sub
        ' Only a single run re-reads record R; each field is split at its first BSP into Feld
        ' (before) and FeldErw (after), so "Meier" & BSP & "x" gives "Meier" and "x".
        If Not PLaufAktiv Then
            AlleFeldersammeln()
            Feld = Db(R).Split(BEL)
            For i As Integer = 0 To FMenge - 1
                Dim p As Integer = Feld(i).IndexOf(BSP)
                FeldErw(i) = ""
                If p > -1 Then FeldErw(i) = Feld(i).Substring(p + 1) : Feld(i) = Feld(i).Remove(p)
            Next
        End If
        pArray = IO.File.ReadAllLines(dBName & ".prx")
        Programmierungläuftgerade = True
        ' Variables are rebuilt unless a batch run continues with variables already set up; a
        ' uVName shorter than 502 also forces the rebuild.
        If Not (PLaufAktiv And pVarDa) OrElse uVName.Length < 502 Then
            UvNameI = -2 : ReDim uV(501) : ReDim uVName(501) : ReDim EVar(eVarMax)
            For Each s As String In pArray
                ' Each declaration takes two slots: its name (from char 21 on) with value "", and
                ' name & L with "0"; UvNameI starts at -2, so the first pair lands at 0 and 1.
                If s.StartsWith(ddV & " ") Then UvNameI += 2 : uVName(UvNameI) = s.Substring(21) : uVName(UvNameI + 1) = uVName(UvNameI) & L : uV(UvNameI) = "" : uV(UvNameI + 1) = "0"
            Next
            EVar(3) = "0" : EVar(8) = Today.ToOADate.ToString
            ' The default Spielfeld is 10 rows of 10 blanks.
            pMs = 0 : pTasten = "" : pEbMld = "" : pPrxZeile = False : eSchrittAktiv = False : SfZ = Enumerable.Repeat(Space(10), 10).ToArray
        End If
        pVarDa = PLaufAktiv
        ' Caret column minus 20, at least 1: Spalte 25 gives "5".
        EVar(12) = Math.Max(Spalte - 20, 1).ToString
        ' DoSt holds the line indexes of open Do lines; For loops keep a single Schleife,
        ' SchleifeBis and start line, so only one For counter is tracked at a time.
        Dim DoSt As New Stack(Of Integer), s1 As String = ""
        PZeile = -1
        Try
            Do
                PZeile += 1
                If PZeile >= pArray.Length Then Exit Do
                s1 = pArray(PZeile)
                ' Empty lines, comment lines and labels (one word ending in ":") are skipped;
                ' labels serve only as goto targets.
                If s1 = "" OrElse s1.StartsWith("'") OrElse (s1.EndsWith(":") And Not s1.Contains(" ")) Then Continue Do
                If eSchrittAktiv Then
                    Prompt = "Einzelschritt PRX-Zeile " & (PZeile + 1) & ":" & vbCrLf & s1.Replace(BEL, " ")
                    mld.ShowDialog()
                    ' Cancel in single-step mode ends the run: Abbruch moves PZeile past the end
                    ' and the next pass exits.
                    If mld.DialogResult = DialogResult.Cancel Then Abbruch() : Continue Do
                End If
                ' Words are split at single blanks; BEL joins words within one token, as the
                ' MsgBox.erlaubteTasten case shows.
                Dim T As String() = s1.Split(" "c), c As String = T(0)
                Select Case c
                    Case "If"
                        ' A false If jumps to its else or EndIf at the same depth; a true one runs
                        ' on until else, which skips to EndIf.
                        If Not Bedingung(s1, T) Then PZeile = Such(PZeile, "If", "EndIf", "else", "EndIf")
                    Case "else"
                        PZeile = Such(PZeile, "If", "EndIf", "EndIf")
                    Case SCConst
                        ' The Select value is computed once, then each Case line at the same depth
                        ' is compared with "=" until one holds; CaseElse and EndSelect stop the
                        ' search because they do not start with "Case ".
                        Dim w As String = Wert(T(1))
                        Do
                            PZeile = Such(PZeile, SCConst, "EndSelect", "Case", "CaseElse", "EndSelect")
                            If PZeile >= pArray.Length OrElse Not pArray(PZeile).StartsWith("Case ") Then Exit Do
                            Erfüllt = False
                            VergleicheZweiVariablen(w, "=", Werte(pArray(PZeile), 1))
                        Loop Until Erfüllt
                    Case "Case", "CaseElse"
                        ' Reaching the next Case while running a matched branch ends the Select.
                        PZeile = Such(PZeile, SCConst, "EndSelect", "EndSelect")
                    Case "Do"
                        DoSt.Push(PZeile)
                    Case "Loop"
                        ' Jumping to the Do line minus 1 makes the increment land on Do, which
                        ' pushes it again, so each pass pops and re-pushes.
                        If DoSt.Count > 0 Then PZeile = DoSt.Pop() - 1
                    Case "ExitLoop"
                        If DoSt.Count > 0 Then DoSt.Pop()
                        ' The Do is dropped from DoSt and execution resumes after the Loop at the
                        ' same depth.
                        PZeile = Such(PZeile, "Do", "Loop", "Loop")
                    Case "For"
                        ' Start is word 3 and end word 5, as in "For i = 1 To 3"; a start above
                        ' the end skips the body entirely.
                        Schleife = CInt(Val(Wert(T(3)))) : SchleifeBis = CInt(Val(Wert(T(5)))) : MDSchleifenStartPz = PZeile
                        If Schleife > SchleifeBis Then PZeile = Such(PZeile, "For", "Next", "Next")
                    Case "Next"
                        Schleife += 1
                        ' Back at the For line, the increment moves on to the first body line; 1
                        ' To 3 runs the body three times and leaves Schleife at 4.
                        If Schleife <= SchleifeBis Then PZeile = MDSchleifenStartPz
                    Case "ExitFor"
                        PZeile = Such(PZeile, "For", "Next", "Next")
                    Case "goto"
                        PZeile = Array.IndexOf(pArray, T(1) & ":") : DoSt.Clear()
                    Case "ExitSub"
                        PZeile = Such(PZeile, "Sub", "EndSub", "EndSub")
                    Case "End"
                        Exit Do
                    Case pAbbruch
                        Abbruch()
                    Case "Pause"
                        WarteEineSekunde()
                    Case "Stop"
                        My.Computer.Audio.Stop()
                    Case "EinzelschrittBeginn", "EinzelschrittEnde"
                        eSchrittAktiv = c = "EinzelschrittBeginn"
                    Case "PrxZeileEinschalten", "PrxZeileAusschalten"
                        pPrxZeile = c = "PrxZeileEinschalten"
                    Case pFehlerton, pKontrollton, pWarnton
                        ' SupressSound is cleared before each of these sounds.
                        SupressSound = False
                        Form1.Snd(If(c = pFehlerton, FTon, If(c = pKontrollton, KTon, Alarm)))
                    Case PSpielSoundC
                        SoundOhneEnde(Wert(T(1)))
                    Case JSA, JSE
                        JawsBefehl(If(c = JSA, "SpeechOff", "SpeechOn"))
                    Case J6PTE, J78PTE
                        JawsBefehl("BrailleSetCursorShape(" & If(c = J6PTE, "6", "8") & ")")
                    Case KDSAlleLinksbündig, KDsGroß, KDsKlein
                        For i As Integer = 0 To FMenge - 1
                            ' Upper case, lower case, or otherwise leading blanks removed, for all
                            ' fields.
                            Feld(i) = If(c = KDsGroß, Feld(i).ToUpper, If(c = KDsKlein, Feld(i).ToLower, Feld(i).TrimStart))
                        Next
                    Case FInhalteÄndern
                        ' Fields are passed joined with a BEL after each; an empty EingabeES after
                        ' the dialog keeps the fields unchanged.
                        EingabeES = ""
                        For i As Integer = 0 To FMenge - 1
                            EingabeES &= Feld(i) & BEL
                        Next
                        feldinhalteändern.ShowDialog()
                        If EingabeES <> "" Then
                            Dim e As String() = EingabeES.Split(BEL)
                            For i As Integer = 0 To FMenge - 1
                                Feld(i) = e(i)
                            Next
                        End If
                    Case "MsgBox"
                        Meldung(Werte(s1, 2))
                    Case MsgAutoCloseC
                        ' A value above 0 makes Meldung use Fenster, which closes itself after
                        ' that many milliseconds.
                        pMs = CInt(Val(Literal(s1)))
                    Case "MsgBox.erlaubteTasten" & BEL & "="
                        pTasten = Literal(s1)
                    Case eBMld
                        pEbMld = Werte(s1, 2)
                    Case SFGC
                        ' A size n gives n rows of n blanks.
                        SfZ = Enumerable.Repeat(Space(CInt(Val(Literal(s1)))), CInt(Val(Literal(s1)))).ToArray
                    Case SFFüllenMit, SFLeeren
                        ' Appending " " to the literal guarantees a character at index 0, so an
                        ' empty literal fills with blanks; each row is refilled at its full width.
                        SfZ = Enumerable.Repeat(New String(If(c = SFLeeren, " ", Literal(s1) & " ")(0), SfZ.Length), SfZ.Length).ToArray
                    Case SfMsg
                        ' The pressed key is kept in LetzteTaste for later "If Taste" conditions.
                        LetzteTaste = Fenster(String.Join(vbLf, SfZ), Nothing, True)
                    Case SFFokusAufPos
                        SFLinie = CInt(Val(Wert(T(1)))) : SFSpalte = CInt(Val(Wert(T(2))))
                    Case SFAbPosZeichen, SFAufPosZeich, SFLesePosZeich
                        ' Row and column are 1-based in the program and 0-based here.
                        Dim z As Integer = CInt(Val(Wert(T(1)))) - 1, sp As Integer = CInt(Val(Wert(T(2)))) - 1, w As String = Wert(T(3))
                        If c = SFLesePosZeich Then
                            Setze(T(3), SfZ(z).Substring(sp, 1))
                        Else
                            If c = SFAufPosZeich Then w = Strings.Left(w, 1)
                            ' w overwrites as many characters as it is long, and the row is cut
                            ' back to its width: blanks with sp 2 and "ab" give "  ab" followed by
                            ' blanks.
                            SfZ(z) = (SfZ(z).Substring(0, sp) & w & Mid(SfZ(z), sp + w.Length + 1)).Substring(0, SfZ.Length)
                        End If
                    Case SpiegeleDS
                        Dim a As Integer = Dsn.IndexOf(CInt(Val(Wert(T(1))))), b As Integer = Dsn.IndexOf(CInt(Val(Wert(T(2)))))
                        ' Both numbers must belong to records (index above 0); record b gets a's
                        ' content without its last two parts, then the current time and b's own
                        ' number.
                        If a > 0 And b > 0 Then Db(b) = Db(a).Substring(0, Db(a).LastIndexOf(BEL, Db(a).LastIndexOf(BEL) - 1) + 1) & Now.ToString & BEL & Dsn(b).ToString
                    Case "Rechne"
                        ' Dots are removed before Rechne; its result comes back in ErgebnisES.
                        Rechne(Werte(s1, 1).Replace(".", ""))
                        Ergebnis = ErgebnisES
                    Case "ErsetzeImFeld"
                        If Wert(T(2)) <> "" Then Setze(T(1), Wert(T(1)).Replace(Wert(T(2)), Wert(T(3))))
                    Case "ErsetzeImDatensatz"
                        For i As Integer = 0 To FMenge - 1
                            If Wert(T(1)) <> "" Then Feld(i) = Feld(i).Replace(Wert(T(1)), Wert(T(2)))
                        Next
                    Case "AsciiWertErmitteln"
                        ' AscW gives the code of the first character only; an empty value gives
                        ' "".
                        Setze(T(2), If(Wert(T(1)) = "", "", AscW(Wert(T(1))).ToString))
                    Case "KopiereAusDateiDieZeilenVonBis"
                        Dim a As Integer = CInt(Val(Wert(T(1)))), b As Integer = Math.Min(CInt(Val(Wert(T(2)))), LdDMax)
                        ' Lines a to b are 1-based and b is capped at LdDMax; a negative count
                        ' becomes 0, so a=2, b=4 joins three lines starting at index 1.
                        Setze(T(3), String.Join(vbCrLf, CType(LdD, String()), a - 1, Math.Max(b - a + 1, 0)))
                    Case LVAL
                        ' Only the first character of the separator word is used, or a blank when
                        ' the word is lZAlsWort.
                        LdD = Wert(T(1)).Split(If(T(2) = lZAlsWort, " ", T(2))(0)) : LdDMax = LdD.Length
                    Case ZVAL
                        Setze(T(1), Fenster("", LdD))
                    Case SpeicherFE
                        ' Extension pieces separated by BSP come out as separate lines.
                        Setze(T(2), FeldErw(FeldIndex(T(1))).Replace(BSP, vbCrLf))
                    Case LöschFE, VFEInFeld, VFeldinFE
                        Dim f As Integer = FeldIndex(T(1))
                        If c = VFEInFeld Then Feld(f) = FeldErw(f).Replace(BSP, " ")
                        ' VFeldinFE moves the field in front of the existing extension and clears
                        ' the field; LöschFE and VFEInFeld clear the extension, so VFEInFeld moves
                        ' it into the field.
                        If c = VFeldinFE Then FeldErw(f) = Feld(f) & If(FeldErw(f) = "", "", BSP & FeldErw(f)) : Feld(f) = "" Else FeldErw(f) = ""
                    Case AFVonDsBisDsC
                        Dim Summe As Double = 0, f As Integer = FeldIndex(T(1))
                        For i As Integer = 1 To Total
                            ' Sums the main part of field f over records whose Dsn lies between
                            ' both bounds inclusive; non-numbers count as 0 through Zahl.
                            If Dsn(i) >= Val(Wert(T(3))) And Dsn(i) <= Val(Wert(T(4))) Then Summe += Zahl((Db(i).Split(BEL)(f) & BSP).Split(BSP)(0))
                        Next
                        Ergebnis = Summe.ToString : Setze(T(2), Ergebnis)
                    Case JahresAbstandC, MonatsAbstandC, TagesAbstandC, WAbstandC
                        If Not IsDate(Wert(T(1))) Or Not IsDate(Wert(T(2))) Then
                            ' The message names whichever word does not hold a date.
                            Meldung(UDatImFeld & If(IsDate(Wert(T(1))), T(2), T(1)))
                        Else
                            EVar(8) = CDate(Wert(T(1))).ToOADate.ToString
                            Dim d As Long = DateDiff(DateInterval.Day, CDate(Wert(T(1))), CDate(Wert(T(2))))
                            ' Year and month counts are DateDiff boundary counts; weeks are whole
                            ' days divided by 7, so 10 days give 1.
                            If c = JahresAbstandC Then d = DateDiff(DateInterval.Year, CDate(Wert(T(1))), CDate(Wert(T(2))))
                            If c = MonatsAbstandC Then d = DateDiff(DateInterval.Month, CDate(Wert(T(1))), CDate(Wert(T(2))))
                            If c = WAbstandC Then d \= 7
                            Setze(T(3), d.ToString)
                        End If
                    Case TeilVarAus
                        ' Start is raised to at least 1 and length to at least 0; "Beispiel" from
                        ' 3 for 2 gives "is".
                        Setze(T(4), Mid(Wert(T(1)), Math.Max(CInt(Val(Wert(T(2)))), 1), Math.Max(CInt(Val(Wert(T(3)))), 0)))
                    Case VdF, VdV
                        ' Splits at the first separator: "a-b-c" with "-" gives "a" and "b-c";
                        ' without a separator the whole value goes to word 2 and "" to word 3.
                        Dim w As String = Wert(T(1)), tz As String = If(T(4) = lZAlsWort, " ", T(4)), p As Integer = w.IndexOf(tz)
                        Setze(T(2), If(p < 0, w, w.Remove(Math.Max(p, 0))))
                        Setze(T(3), If(p < 0, "", w.Substring(p + tz.Length)))
                    Case FügeAnVar
                        Setze(T(1), Wert(T(1)) & Wert(T(2)))
                    Case "SuchinDatei"
                        Dim w As String = Wert(T(2))
                        ' A missing file throws, which ends the run through the outer Catch.
                        EVar(5) = If(IO.File.ReadAllLines(Pfad(Wert(T(1)))).FirstOrDefault(Function(x) x.Contains(w)), "")
                    Case VglZweiVariablenC
                        ' EVar(4) becomes "<" or "=" when that holds, otherwise ">".
                        EVar(4) = ">"
                        For Each o As String In {"<", "="}
                            Erfüllt = False
                            VergleicheZweiVariablen(Wert(T(1)), o, Wert(T(2)))
                            If Erfüllt Then EVar(4) = o : Exit For
                        Next
                    Case AmiDatum, AmiDatumZurück
                        Dim d As Date
                        If c = AmiDatum And IsDate(Wert(T(1))) Then Setze(T(2), CDate(Wert(T(1))).ToString("yyyy-MM-dd"))
                        ' Three invariant formats are accepted and the result is written as
                        ' day.month.year.
                        If c = AmiDatumZurück AndAlso Date.TryParseExact(Wert(T(1)), {"yyyy-MM-dd", "MM/dd/yyyy", "M/d/yyyy"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Setze(T(2), d.ToString("dd.MM.yyyy"))
                    Case WTagKurz, WTagLang
                        If IsDate(Wert(T(1))) Then Setze(T(2), CDate(Wert(T(1))).ToString(If(c = WTagKurz, "ddd", "dddd")))
                    Case lddConst, LadeauswahlDateiC, LadeUndZeigeDatei
                        Dim d As String = Pfad(Wert(T(1)))
                        ' The lowercased extension plus "." is looked up, so the list entries must
                        ' end with "."; an unloadable file ends the run.
                        If unzulässigeEndung.Contains(IO.Path.GetExtension(d).ToLower & ".") Or Not IO.File.Exists(d) Then
                            Meldung("Die Datei " & d & " kann nicht geladen werden!") : Abbruch() : Continue Do
                        End If
                        ' Carriage returns are dropped before the split at line feeds, so CRLF and
                        ' LF files both give one entry per line.
                        LdD = IO.File.ReadAllText(d).Replace(vbCr, "").Split(vbLf(0)) : LdDMax = LdD.Length
                        If c = LadeUndZeigeDatei Then Meldung(String.Join(vbCrLf, CType(LdD, String())))
                    Case LöschDieDatei
                        If IO.File.Exists(Pfad(Wert(T(1)))) Then IO.File.Delete(Pfad(Wert(T(1))))
                    Case SICDatei
                        EVar(5) = ""
                        Try
                            ' Searches the user profile recursively for the first match of the
                            ' pattern; a search error leaves EVar(5) empty.
                            EVar(5) = If(IO.Directory.EnumerateFiles(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), Wert(T(1)), IO.SearchOption.AllDirectories).FirstOrDefault, "")
                        Catch
                        End Try
                        If EVar(5) <> "" Then Setze(T(1), EVar(5))
                    Case ExpInDB, ImpAusDB
                        FremdDb(c, Pfad(Wert(T(1))), Wert(T(2)), T(3), If(c = ExpInDB, T(4), ""))
                    Case SuchFreieMGNR
                        ' The lowest number from 1 upward that no record uses as MGNR: with 1, 2
                        ' and 4 taken it gives 3.
                        Dim n As Integer = 1
                        Do While MgnrDs(n.ToString) > 0
                            n += 1
                        Loop
                        Ergebnis = n.ToString
                    Case SuchMgnrDS
                        GMgnrDs = MgnrDs(Wert(T(1)))
                        Ergebnis = If(GMgnrDs > 0, Dsn(GMgnrDs).ToString, "0")
                        If GMgnrDs > 0 Then ZerlegeGesuchtenMgnrDS()
                    Case SpeicherMgnrImFeld, SpeicherMgnrDSInFE
                        Dim w As String = ""
                        If GMgnrDs > 0 Then
                            For i As Integer = 0 To FMenge - 1
                                ' Collects the non-empty main parts of the fields found, joined by
                                ' blanks for a variable or BSP for a field extension.
                                If (GFelder(i) & BSP).Split(BSP)(0) <> "" Then w &= (GFelder(i) & BSP).Split(BSP)(0) & If(c = SpeicherMgnrImFeld, " ", BSP)
                            Next
                        End If
                        If c = SpeicherMgnrImFeld Then Setze(T(1), w.Trim) Else FeldErw(FeldIndex(T(1))) = w.TrimEnd(BSP)
                    Case SpeicherInDS
                        ' fName position minus 1 is the field index, so fName(0) and unknown names
                        ' both fall below 0 and are refused.
                        Dim f As Integer = Array.IndexOf(fName, Wert(T(1))) - 1
                        If GMgnrDs > 0 And f >= 0 Then
                            Dim t2 As String() = Db(GMgnrDs).Split(BEL)
                            ' The new value replaces only the main part; any extension from the
                            ' first BSP on is kept.
                            t2(f) = Werte(s1, 2).Replace(vbCrLf, " ") & If(t2(f).Contains(BSP), t2(f).Substring(t2(f).IndexOf(BSP)), "")
                            Db(GMgnrDs) = String.Join(BEL, t2)
                        End If
                    Case SpeicherInEZ, SpeicherInMZ, SpeicherInEZA, SpeicherInMZA
                        ' "mehr" in the command puts each word's value on its own line, "anhängen"
                        ' appends instead of overwriting; each write ends with a line break.
                        Dim w As String = Werte(s1, 2, If(c.Contains("mehr"), vbCrLf, " ")) & vbCrLf
                        If c.EndsWith("anhängen") Then IO.File.AppendAllText(Pfad(Wert(T(1))), w) Else IO.File.WriteAllText(Pfad(Wert(T(1))), w)
                    Case EDKNachProgC
                        EDKVariable = Wert(T(1))
                    Case ZhZ, ZrZ
                        ' EVar(3) is the counter that FZähler reads as a 1-based field number.
                        EVar(3) = (Val(EVar(3)) + If(c = ZhZ, 1, -1)).ToString
                    Case Else
                        ' Names are padded with blanks on both sides, so only whole names match.
                        If Klaviertöne.Contains(" " & c & " ") Then
                            SupressSound = False : Form1.Snd(c.ToLower & ".wav")
                        ElseIf T.Length > 2 AndAlso T(1) = "=" Then
                            Zuweisung(s1, T)
                        End If
                End Select
            Loop
        Catch ex As Exception
            ' Any exception stops the run and reports the 1-based line and its text.
            Meldung("Fehler im Programmierlauf in der PRX-Zeile " & (PZeile + 1) & ":" & vbCrLf & s1.Replace(BEL, " ") & vbCrLf & ex.Message)
            Abbruch()
        End Try
        ' In a batch run or after Abbruch the record is not written back here.
        If PLaufAktiv Or NichtSpeichern Then Exit Sub
        ' The record is rebuilt as main part, BSP, extension and BEL for each field, then the time
        ' and the record number, the layout SpiegeleDS cuts at its last two parts.
        Db(R) = ""
        For i As Integer = 0 To FMenge - 1
            Db(R) &= Feld(i) & BSP & FeldErw(i) & BEL
        Next
        Db(R) &= Now.ToString & BEL & Dsn(R).ToString
        LadeVonPlatte = True
        ZeigDs(R, bs)
    End Sub

    Private Sub Abbruch()
        ' NichtSpeichern blocks the write-back, the batch run ends, and PZeile past the end stops
        ' the loop at its next check.
        NichtSpeichern = True
        PLaufAktiv = False
        PZeile = pArray.Length
    End Sub

    ''' <summary>
    ''' Index of the line that closes the block opened before ab: the first of ziel met at the same
    ''' depth, where auf opens and zu closes an inner block.
    ''' </summary>
    Private Function Such(ab As Integer, auf As String, zu As String, ParamArray ziel() As String) As Integer
        ' Targets are checked before the depth changes, so EndIf at depth 0 is found while inner
        ' ones only lower t: in "If a / If b / EndIf / else", the else is returned; no match gives
        ' pArray.Length, ending the run.
        Dim t As Integer = 0
        For j As Integer = ab + 1 To pArray.Length - 1
            Dim w As String = pArray(j).ToString.Split(" "c)(0)
            If t = 0 AndAlso ziel.Contains(w) Then Return j
            If w = auf Then t += 1 Else If w = zu Then t -= 1
        Next
        Return pArray.Length
    End Function

    Private Function Bedingung(s As String, T As String()) As Boolean
        ' "Taste" plus BEL is six characters; the rest is compared with the last key from Fenster.
        If T(1).StartsWith("Taste" & BEL) Then Return LetzteTaste = T(1).Substring(6)
        If T(1).StartsWith("SF.AktionLinieUndSpalte") Then Return SFLinie = Val(EVar(9)) And SFSpalte = Val(EVar(10))
        If T(1) = "Datei.Exist" Then Return IO.File.Exists(Pfad(Wert(T(2))))
        ' Word 1 is the left value and word 2 the operator; the right value is taken from word 3
        ' on, after dropping the line's last five characters.
        Dim a As String = Wert(T(1)), b As String = Werte(s.Substring(0, s.Length - 5), 3)
        ' "<> Keine Zahl" is true when the values are numbers, "= Keine Zahl" when they are not.
        If T(3) = "Keine" & BEL & "Zahl" Then SindEsZahlen(a) : Return ZahlenJa = (T(2) = "<>")
        Erfüllt = False
        VergleicheZweiVariablen(a, T(2), b)
        Return Erfüllt
    End Function

    ''' <summary>
    ''' Ziel = Wert: a text in quotes, a conversion of the target itself (NurDreiMembersZulässig),
    ''' LdD n, one of the conversions of another value, or the values of the words joined by blanks.
    ''' </summary>
    Private Sub Zuweisung(s As String, T As String())
        Dim w As String
        ' Any quote in the line makes the quoted text the value, whatever else the line holds.
        If s.Contains("""") Then
            w = Literal(s)
        ElseIf T.Length = 3 AndAlso NurDreiMembersZulässig.Contains(" " & T(2) & " ") Then
            w = Wert(T(0))
            Select Case T(2)
                Case eB
                    ' The first 20 characters carry the question, matching WortEingabe_Load;
                    ' Escape leaves EingabeES empty, so w becomes "".
                    EingabeES = Strings.Left(pEbMld & Space(20), 20) & w
                    WortEingabe.ShowDialog()
                    w = EingabeES.Trim
                Case "Konvert.Anfang.Groß" : If w <> "" Then w = w.Substring(0, 1).ToUpper & w.Substring(1)
                Case "Konvert.EntferneLeerräume" : w = w.Replace(" ", "")
                Case "Konvert.Gesperrt" : w = String.Join(" ", w.ToCharArray)
                Case "Konvert.Groß" : w = w.ToUpper
                Case "Konvert.Klein" : w = w.ToLower
                Case "Konvert.Wortanfänge.Groß" : w = StrConv(w, VbStrConv.ProperCase)
                ' Fix cuts toward zero: -2.7 gives -2.
                Case MathNKW : w = Fix(Zahl(w)).ToString
                Case MathR2 : w = Math.Round(Zahl(w), 2).ToString
            End Select
        ElseIf T(2) = "LdD" Then
            ' LdD is numbered from 1 here.
            w = CType(LdD, String())(CInt(Val(Wert(T(3)))) - 1)
        ElseIf T(2) = KZahlInDatum Then
            EVar(8) = Val(Wert(T(3))).ToString
            w = Date.FromOADate(Val(Wert(T(3)))).ToShortDateString
        ElseIf T(2) = KonZeichZuVar Then
            ' Indirect: takes the value of the name held in word 3.
            w = Wert(Wert(T(3)))
        ElseIf T(2) = "ZeigeAuswahlDatei" Then
            w = Fenster("", LdD)
        Else
            w = Werte(s, 2)
        End If
        Setze(T(0), w)
    End Sub

    Private Sub Setze(n As String, w As String)
        Dim f As Integer = FeldIndex(n)
        ' Fields come first, then user variables, then EVar names; field text loses line breaks
        ' because each field takes one line in RDS.
        If f >= 0 Then Feld(f) = w.Replace(vbCrLf, " ").Replace(vbLf, " ") : Exit Sub
        For j As Integer = 0 To UvNameI
            If n = uVName(j) Then uV(j) = w : Exit Sub
        Next
        For v As Integer = 0 To eVarMax
            ' No early exit, so every EVar slot with this name is set.
            If n = EVarName(v) Then EVar(v) = w
        Next
        ' Writing non-empty text to EVarName(11) also puts it on the clipboard.
        If n = EVarName(11) And w <> "" Then Clipboard.SetText(w)
    End Sub

    Private Function FeldIndex(n As String) As Integer
        ' Returns -1 for fName(0) and -2 for an unknown name, so callers test for >= 0.
        If n = FZähler Then Return CInt(Val(EVar(3))) - 1
        If n = FSchleife Then Return Schleife - 1
        Return Array.IndexOf(fName, n) - 1
    End Function

    Private Function Wert(t As String) As String
        If t = "LdDMax" Then Return LdDMax.ToString
        If t = "<ENTER>" Then Return vbCrLf
        SpeicherArtI = 0
        FUndVZusammenstellen("x = " & t)
        ' When the built chain is empty, t itself is the value if it is a number or no known name;
        ' a known name with an empty chain gives "".
        If VFKette = "" AndAlso (IsNumeric(t) OrElse Not (FeldIndex(t) >= 0 Or uVName.Contains(t) Or EVarName.Contains(t) Or t.Contains("."))) Then Return t
        Return VFKette
    End Function

    ''' <summary>
    ''' The values of the words of s from word ab on, joined by sep; a text in quotes is taken as it
    ''' stands.
    ''' </summary>
    Private Function Werte(s As String, ab As Integer, Optional sep As String = " ") As String
        If s.Contains("""") Then Return Literal(s)
        ' With ab 1, "MsgBox a b" gives the values of a and b joined by sep.
        Return String.Join(sep, s.Split(" "c).Skip(ab).Select(Function(x) Wert(x)))
    End Function

    Private Function Literal(s As String) As String
        ' Takes everything from the first quote and drops all quotes, so text after the closing
        ' quote stays in the value.
        Return s.Substring(s.IndexOf("""")).Replace("""", "")
    End Function

    Private Function Pfad(d As String) As String
        ' A name without a backslash is put after AktVerz.
        Return If(d.Contains("\"), d, AktVerz & d)
    End Function

    Private Function Zahl(w As String) As Double
        ' Same rule as in Feldanalyse: dots removed, non-numbers give 0, so "1.250" is 1250.
        Return If(IsNumeric(w.Replace(".", "")), CDbl(w.Replace(".", "")), 0)
    End Function

    Private Function MgnrDs(w As String) As Integer
        For i As Integer = 1 To Total
            ' MGNRFeld is 1-based; the first record whose trimmed main part matches wins, 0 means
            ' none.
            If (Db(i).Split(BEL)(MGNRFeld - 1) & BSP).Split(BSP)(0).Trim = w.Trim Then Return i
        Next
        Return 0
    End Function

    Private Sub Meldung(t As String)
        If pPrxZeile Then t &= ZidPrxDatei & (PZeile + 1).ToString
        ' With a timeout or allowed keys the own window is used and its key goes to Ergebnis.
        If pMs > 0 Or pTasten <> "" Then
            Ergebnis = Fenster(t)
        Else
            Prompt = t
            mld.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Export: in the other DB the record whose MGNR is Such gets the value of FeldN of this record
    ''' in its field of the same name, as Aktion (ExParam) says. Import: FeldN gets that field.
    ''' </summary>
    Private Sub FremdDb(c As String, d As String, Such As String, FeldN As String, Aktion As String)
        ' A missing file counts as one empty line, so no column is found and the message follows.
        Dim Z As String() = If(IO.File.Exists(d), IO.File.ReadAllLines(d), {""})
        Dim k As Array = Z(0).Split(BSP)(0).Split(BEL), m As Integer = Array.IndexOf(k, "MGNR") - 1, f As Integer = Array.IndexOf(k, FeldN) - 1
        For i As Integer = 3 To Z.Length - 1
            ExDb = Z(i).Split(BEL)
            If m < 0 Or f < 0 OrElse (ExDb(m) & BSP).Split(BSP)(0).Trim <> Such.Trim Then Continue For
            ' Alt is the main part and Rest the extension from the first BSP on.
            Dim Alt As String = (ExDb(f) & BSP).Split(BSP)(0), Rest As String = Mid(ExDb(f), Alt.Length + 1), w As String = Wert(FeldN)
            If c = ImpAusDB Then Setze(FeldN, Alt) : Exit Sub
            Select Case Aktion
                Case "Ersetzen" : Alt = w
                Case "FügeAn" : Alt &= w
                Case "Felderweiterung" : Rest = If(Rest = "", BSP, Rest & BSP) & w
                Case Else
                    ' The action's position picks the operator: Subtrahieren is index 1, so 10 and
                    ' 3 go to Rechne as "10 - 3".
                    Rechne(Zahl(Alt) & " " & "+-*/"("Addieren Subtrahieren Multiplizieren Dividieren".Split(" "c).ToList.IndexOf(Aktion)) & " " & Zahl(w))
                    Alt = ErgebnisES
            End Select
            ExDb(f) = Alt & Rest
            Z(i) = String.Join(BEL, CType(ExDb, String()))
            ' Only the first record with this MGNR is changed, and the whole file is rewritten.
            IO.File.WriteAllLines(d, Z)
            Exit Sub
        Next
        Meldung(d & vbCrLf & "Kein Datensatz mit der MGNR " & Such & " oder kein Feld MGNR oder " & FeldN & "!" & If(c = ExpInDB, DENM, DINM))
        Abbruch()
    End Sub

    ''' <summary>
    ''' A window of its own for SF.MsgBox, a timed or key-bound MsgBox and the choice from a list.
    ''' Returns the key (Enter, Escape, Space, PfeilLinks ... or an allowed letter) or the chosen line.
    ''' </summary>
    Private Function Fenster(t As String, Optional li As Array = Nothing, Optional Sf As Boolean = False) As String
        Dim f As New Form With {.KeyPreview = True, .WindowState = FormWindowState.Maximized, .Text = "Programmierlauf  Easys " & ProgId.ToString}
        Dim rt As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .Text = t, .AccessibleName = If(Sf, "Spielfeld", "Meldung")}
        Dim lb As New ListBox With {.Dock = DockStyle.Fill, .AccessibleName = "Auswahl"}
        Dim Namen As String() = {"Enter", "Escape", "Space", "PfeilLinks", "PfeilRechts", "PfeilOben", "PfeilUnten"}
        Dim Tasten As Keys() = {Keys.Enter, Keys.Escape, Keys.Space, Keys.Left, Keys.Right, Keys.Up, Keys.Down}
        ' Timer intervals must be at least 1 ms.
        Dim erg As String = "", tm As New System.Windows.Forms.Timer With {.Interval = Math.Max(pMs, 1)}
        If li Is Nothing Then
            f.Controls.Add(rt)
        Else
            For Each o As Object In li
                lb.Items.Add(o)
            Next
            f.Controls.Add(lb)
            If lb.Items.Count > 0 Then lb.SelectedIndex = 0
        End If
        AddHandler f.Shown, Sub()
                                ' Each row is SfZ.Length characters plus one line feed: row 2,
                                ' column 3 of a 10-wide field is offset 1 * 11 + 2 = 13.
                                If Sf Then rt.SelectionStart = Math.Max(SFLinie - 1, 0) * (SfZ.Length + 1) + Math.Max(SFSpalte - 1, 0)
                                ' The timer runs only for plain messages, never for lists or the
                                ' Spielfeld.
                                If pMs > 0 And li Is Nothing And Not Sf Then tm.Start()
                            End Sub
        AddHandler tm.Tick, Sub()
                                tm.Stop()
                                f.Close()
                            End Sub
        AddHandler f.KeyDown, Sub(o As Object, e As KeyEventArgs)
                                  Dim k As Integer = Array.IndexOf(Tasten, e.KeyData)
                                  ' Lists accept only Enter, Escape and Space; with allowed
                                  ' letters set, a message takes only Escape among these keys,
                                  ' while the Spielfeld takes all.
                                  If k < 0 OrElse (li IsNot Nothing And k > 2) OrElse (pTasten <> "" And k <> 1 And Not Sf) Then Exit Sub
                                  ' A message returns the key's name; a list returns "" on Escape,
                                  ' otherwise the selected line.
                                  erg = If(li Is Nothing, Namen(k), If(k = 1, "", CStr(lb.SelectedItem)))
                                  e.SuppressKeyPress = True
                                  f.Close()
                              End Sub
        AddHandler f.KeyPress, Sub(o As Object, e As KeyPressEventArgs)
                                   ' Allowed letters match case-insensitively and the typed
                                   ' character itself is returned.
                                   If pTasten <> "" AndAlso li Is Nothing AndAlso pTasten.ToLower.Contains(Char.ToLower(e.KeyChar)) Then erg = e.KeyChar : f.Close()
                               End Sub
        f.ShowDialog()
        ' The caret position after closing becomes the new 1-based Spielfeld position.
        If Sf Then SFLinie = rt.GetLineFromCharIndex(rt.SelectionStart) + 1 : SFSpalte = rt.SelectionStart - rt.GetFirstCharIndexOfCurrentLine() + 1
        tm.Dispose()
        f.Dispose()
        Return erg
    End Function

End Class
