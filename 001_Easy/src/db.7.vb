' Resolves tokens of a command line into values, inserts text into the editor or record, edits a
' field's help text, and checks whether a word names a field, variable, command or record. Results
' go into shared form state rather than return values: VFKette holds the resolved text, IstOkay
' the outcome of a check, and DsnVorhanden and R the record lookup. The checks that consult Lsv
' first run the loaders with BefehleFelderVariablenSammeln set, then scan Lsv.Items. Every value
' appended to VFKette is followed by a space, plus an extra newline when SpeicherArtI is 2.
Partial Public Class db
    Inherits System.Windows.Forms.Form

#Region "PublicModuleVariablen"

#End Region

    Sub FUndVZusammenstellen(Aktion As String)
        RechtsStehtEasyVarName = False
        RechtsStehtFeld = False
        RechtsStehtVariable = False
        VFKette = ""
        ' Tokens 0 and 1 are skipped and each later token is tested against every rule below with
        ' no early exit, so a token matching two rules adds two values and an unmatched token adds
        ' nothing. For example, with fName(1) = "Name", Feld(0) = "Meier" and EVar(3) = 4, the
        ' Aktion "a b Name Zähler" gives "Meier 4".
        RTeile = Aktion.ToString.Split(" "c)
        For i = 2 To RTeile.Length - 1
            For j As Integer = 0 To FMenge
                ' Names are offset by one from values: fName(j + 1) selects Feld(j).
                If RTeile(i) = fName(j + 1) Then
                    VFKette &= Feld(j).ToString & " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                End If
            Next
            If RTeile(i) = FNameSchleife Then
                VFKette &= fName(Schleife).ToString & " "
                If SpeicherArtI = 2 Then VFKette &= vbNewLine
            End If
            If RTeile(i) = FNameZähler Then
                VFKette &= fName(EVar(3)).ToString & " "
                If SpeicherArtI = 2 Then VFKette &= vbNewLine
            End If
            If RTeile(i) = FSchleife Then
                VFKette &= Feld(Schleife - 1).ToString & " "
                If SpeicherArtI = 2 Then VFKette &= vbNewLine
            End If
            If RTeile(i) = FZähler Then
                VFKette &= Feld(EVar(3) - 1).ToString & " "
                If SpeicherArtI = 2 Then VFKette &= vbNewLine
            End If
            For j = 0 To UvNameI
                If RTeile(i) = uVName(j) Then
                    ' A user variable name ending in L yields the length of the preceding entry,
                    ' uV(j - 1), instead of its own value.
                    If uVName(j).EndsWith(L) Then '10.5.18
                        VFKette &= uV(j - 1).Length.ToString & " "
                    Else
                        VFKette &= uV(j).ToString & " "
                    End If
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                End If
            Next
            Select Case RTeile(i)
                Case CDSN '28.4.20
                    VFKette &= Dsn(R).ToString & " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case CFokusPos
                    VFKette &= EVar(12).ToString & " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Datum.Index" '20.11.15
                    Try '21.10.17
                        ' EVar(8) is read as an OLE Automation date serial and printed as a short
                        ' date; a value that cannot convert shows the message and the run goes on
                        ' without appending anything.
                        VFKette &= Date.FromOADate(EVar(8)).ToShortDateString & " " '21.10.17
                        If SpeicherArtI = 2 Then VFKette &= vbNewLine
                    Catch
                        Prompt = "Als Parameter muss ein 10stelliges Datum vorliegen!" &
                                 vbNewLine & "Aktueller Wert: " & Prompt &
                                 vbNewLine & "Der Programmierlauf wird fortgesetzt!"
                        mld.ShowDialog()
                    End Try
                Case "Datum.Index.Ausgeben"
                    VFKette &= EVar(8).ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Datum.Sechsstellig.OhneJahr"
                    VFKette &= Datum6 & " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Datum.Wochentag.Kurz"
                    VFKette &= Datum11 & " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Datum.Wochentag.Lang"
                    VFKette &= Datum20 & " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Datum.Zehnstellig"
                    VFKette &= Datum10 & " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Ergebnis"
                    VFKette &= Ergebnis.ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case Mathz1
                    VFKette &= Zufallszahl(1, 9).ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case Mathz2
                    VFKette &= Zufallszahl(10, 99).ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case Mathz3
                    VFKette &= Zufallszahl(100, 999).ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Schleife"
                    VFKette &= Schleife.ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "SF.AktionsLinie"
                    VFKette &= EVar(9).ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "SF.AktionsSpalte"
                    VFKette &= EVar(10).ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "SF.Linie"
                    VFKette &= SFLinie.ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "SF.Spalte"
                    VFKette &= SFSpalte.ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                '28.5.18
                Case "SuchergebnisAusDatei"
                    VFKette &= EVar(5).ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Total"
                    VFKette &= Total.ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "VergleichsErgebnis"
                    VFKette &= EVar(4).ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Zähler"
                    VFKette &= EVar(3).ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Zeit.Kurz"
                    ZeitFünf = TimeOfDay.ToShortTimeString
                    VFKette &= ZeitFünf.ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Zeit.Lang"
                    ZeitAcht = CStr(TimeOfDay)
                    VFKette &= ZeitAcht.ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "Zwischenablage"
                    ' The clipboard text is also kept in EVar(11).
                    EVar(11) = Clipboard.GetText.ToString
                    VFKette &= EVar(11).ToString + " "
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
                Case "<ENTER>"
                    VFKette &= vbNewLine
                    If SpeicherArtI = 2 Then VFKette &= vbNewLine
            End Select
        Next
        ' Trim drops the trailing space or newline left by the last token.
        VFKette = VFKette.Trim
    End Sub
    Private Sub FügeTextEin()
        Xa()
        If RPro.Visible Then
            ' The caret is saved before Text is replaced and moved to just after the inserted
            ' text.
            Dim S = RPro.SelectionStart
            RPro.Text = RPro.Text.Insert(RPro.SelectionStart, DruckES)
            RPro.SelectionStart = S + DruckES.Length
        Else
            Dim S = RDS.SelectionStart
            ' DruckES is split on line feeds, giving one element per target field.
            Dim T As Array = DruckES.Split(vbLf) 'letzteZ<LF>füss
            Dim U = Linie
            ' The block must end before field FMenge. For example, Linie 3, Abfeld 10 and 5 lines
            ' give 3 + 10 + 4 = 17, so an FMenge of 17 rejects it.
            If U + Abfeld + T.Length - 1 >= FMenge Then
                Prompt = "Der Block passt nicht in den Datensatz!"
                mld.ShowDialog()
            Else
                ' A single line is inserted at the caret, while several lines overwrite
                ' consecutive fields starting at Feld(Linie + Abfeld), after which ZeigDs redraws
                ' record R.
                If T.Length = 1 Then
                    RDS.Text = RDS.Text.Insert(RDS.SelectionStart, DruckES)
                    RDS.SelectionStart = S + DruckES.Length
                Else
                    U += Abfeld
                    For i = 0 To T.Length - 1
                        Feld(i + U) = T(i).ToString
                    Next
                    ZeigDs(R, 1)
                End If
            End If
        End If
    End Sub
    Private Sub GibtEsFeldVariableBefehl(Rein As String)
        IstOkay = False
        ' The flag is held True only while the three loaders run, and Lsv.Items is scanned
        ' afterwards.
        BefehleFelderVariablenSammeln = True
        LadeBefehle()
        LadeFelder()
        LadeVariablen()
        BefehleFelderVariablenSammeln = False
        For Each Wort As ListViewItem In Lsv.Items
            ' Requiring a trailing space makes this a whole-word match on the first word, so
            ' "Feld" does not match an item starting with "Feldname".
            If Wort.Text.StartsWith(Rein.ToString + " ") Then
                IstOkay = True
                Exit Sub
            End If
        Next
    End Sub
    Private Sub GibtsDieDsn(Nr As Integer)
        DsnVorhanden = False
        ' Only a match at an index above 0 selects the record, setting R and marking it for
        ' loading from disk.
        Dim I = Dsn.IndexOf(Nr)
        If I > 0 Then
            R = I
            DsnVorhanden = True
            LadeVonPlatte = True
        End If
    End Sub
    Private Sub GoogleSuche()
        HolFokuswort(RDS.Text, RDS.SelectionStart)
        GeöffneteDatei = dBName
        ' A selection takes precedence over the word found around the caret.
        If RDS.SelectionLength > 0 Then FokusWort = RDS.SelectedText
        ' The search word is appended to SuchMaschinenHP as the q parameter of a search URL before
        ' being handed to Gießkanne.
        FokusWort = SuchMaschinenHP & "search?q=" & FokusWort
        Gießkanne(FokusWort)
    End Sub
    Private Sub HilfsTextZumAktuellenFeld()
        ' While the background worker is busy, the method only shows a message and leaves the help
        ' text untouched.
        If BackgroundWorker1.IsBusy Then
            Prompt = "Eine Aufgabe im Hintergrund läuft noch." & vbNewLine &
                     "Bitte nach 2 oder 3 Sekunden den Arbeitsschritt wiederholen!"
            mld.ShowDialog()
        Else
            fEAktiv = False
            ' Help texts are stored with Chr(7) as line separator; it becomes a line feed for
            ' editing and is turned back into Chr(7) on saving.
            MerkDirFeldHilfe = CStr(fHilfe(Linie + Abfeld).Replace(Chr(7), vbLf))
            DruckES = MerkDirFeldHilfe
            FHGeändert = False
            Do
                fHAktiv = True
                ' RDS stays hidden while the texte dialog is open.
                RDS.Visible = False
                texte.Close()
                texte.ShowDialog()
                fEAktiv = False
                fHAktiv = False
                ' Carriage returns and backspace characters are removed so that the comparison and
                ' the stored text depend only on line feeds.
                DruckES = DruckES.Replace(vbCr, "")
                DruckES = DruckES.Replace(vbBack, "")
                RDS.Visible = True
                ' An unchanged text leaves the loop at once. If the text changed, sna decides: OK
                ' saves it and calls Korrektur, Cancel reopens the editor, and any other result
                ' leaves without saving.
                If MerkDirFeldHilfe <> DruckES Then
                    sna.DialogResult = Windows.Forms.DialogResult.None
                    sna.ShowDialog()
                    If sna.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    ElseIf sna.DialogResult = Windows.Forms.DialogResult.OK Then
                        DruckES = DruckES.Replace(vbLf, Chr(7))
                        fHilfe(Linie + Abfeld) = DruckES
                        FHGeändert = True
                        Korrektur()
                        Exit Do
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop
            ' These steps run after the loop whichever way the dialog ended.
            If EDK Then EDKAuslösen()
            Xk()
        End If
    End Sub
    Private Sub IstEsEinFeldname(TestFeld As String)
        IstOkay = False
        ' Matches are exact and case-sensitive against fName(0) through fName(FMenge), and the
        ' counter name FZähler is also accepted.
        For i As Single = 0 To FMenge
            If TestFeld = fName(i).ToString Then IstOkay = True
        Next
        If TestFeld = FZähler Then IstOkay = True
    End Sub
    Private Sub IstEsUserOderProgVariable(Prüfe As String)
        IstOkay = False
        BefehleFelderVariablenSammeln = True
        ' Only the variable loader runs here, so only the entries it puts into Lsv are tested,
        ' with the same first-word match as above.
        LadeVariablen()
        BefehleFelderVariablenSammeln = False
        For Each LvWort As ListViewItem In Lsv.Items
            If LvWort.Text.StartsWith(Prüfe + " ") Then
                IstOkay = True
                Exit Sub
            End If
        Next
    End Sub
    Private Sub IstEsUserVariable(Prüfe As String)
        IstOkay = False
        ' Unlike the Lsv-based check, this compares the word exactly with the user variable names
        ' uVName(0) through uVName(UvNameI).
        For i = 0 To UvNameI
            If Prüfe = uVName(i) Then IstOkay = True
        Next
    End Sub
End Class
