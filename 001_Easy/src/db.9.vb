' Loads, edits and restructures a record database shown on this form. Laden parses the file into a
' header holding field names and help texts, a form line, a settings line, and records in Db with
' their numbers in Dsn; the field count FMenge and page size DefBSI set there drive paging in the
' other methods. Korrektur and the field insert and delete handlers first refuse while
' BackgroundWorker1 is busy, then set LadeVonPlatte and start the worker with argument 0.
' Korrektur also keeps up to 50 numbered copies in the security folder and prepends a line to a
' statistics file. The Lade… routines fill the shared list view Lsv with commands, fields or
' variables, and the key handlers move between these lists and the record view RDS.
Imports System.CodeDom
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class db
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs after a record edit in a fixed order: backup copy, ProgrammierLauf, then a duplicate
    ''' check, and only a record that differs from every stored one is saved and logged.
    ''' </summary>
    Private Sub Korrektur()

        ' Edits are refused for files inside the security folder, where the backups below are
        ' kept, and Geändert is cleared so the edit counts as dropped.
        If dBName.ToLower.StartsWith(pppSecurity.ToLower) Then
            Prompt = "Die Änderung von daten sind in diesem Sicherheitsordner nicht erlaubt!"
            mld.ShowDialog()
            Geändert = False
            Exit Sub
        End If

        ' RunWorkerAsync throws while the worker is still running, so the edit is rejected here
        ' before anything is changed.
        If BackgroundWorker1.IsBusy Then
            Prompt = "Speicherung aktuell nicht möglich. Bitte später wiederholen!"
            mld.ShowDialog()
            Exit Sub
        End If

        ' Despite its name this holds the file name with extension; backups are named "<name>
        ' skNN.daten" in the security folder.
        Dim DateiOhneEndung As String = My.Computer.FileSystem.GetFileInfo(dBName).Name
        Dim sckA As String = pppSecurity & DateiOhneEndung & " sk50.daten"
        Dim I As String = "0"
        Dim II As Integer
        Dim Puf As String

        If File.Exists(sckA) Then
            If File.Exists(pppSecurity & DateiOhneEndung & " sk01.daten") Then Kill(pppSecurity & DateiOhneEndung & " sk01.daten")
            For II = 2 To 50
                If II > 9 Then I = ""
                Try
                    Rename(pppSecurity & DateiOhneEndung & " sk" & I & II.ToString & ".daten", pppSecurity & DateiOhneEndung & " sk" & I & (II - 1).ToString & ".daten")
                Catch
                End Try
            Next
            Try
                Rename(pppSecurity & DateiOhneEndung & " sk9.daten", pppSecurity & DateiOhneEndung & " sk09.daten")
            Catch

            End Try
        End If

        II = 0
        I = "0"

        ' Copies the current file into the lowest free number, e.g. with sk01 and sk02 present it
        ' writes sk03.
        Do
            II += 1
            If II > 9 Then I = ""
            sckA = pppSecurity & DateiOhneEndung & " sk" & I & II.ToString & ".daten"
            If File.Exists(sckA) = False Then
                FileCopy(dBName, sckA)
                Exit Do
            End If
        Loop


        NichtVCountHochzählen = True
        ZeitAcht = TimeOfDay
        ZeitFünf = TimeOfDay.ToShortTimeString
        RDS.Visible = False

        FeldHilfeZusammenstellen()

        ' Keeps the record as it was before ProgrammierLauf, so it can be restored and compared
        ' below.
        ZerstörtesDBElement = Db(R).ToString

        ProgrammierLauf()
        Programmierungläuftgerade = False

        Controls.Remove(Rtb)
        Form1.TimerWartenBeep.Enabled = False
        RDS.Visible = True
        ' NichtSpeichern skips the save for this one run and is reset, so the next edit saves
        ' normally.
        If NichtSpeichern Then NichtSpeichern = False : RDS.Focus() : Exit Sub
        RDS.Focus()

        Dim ModifiziertesDBE As String = Db(R).ToString
        ' Cuts the record off 19 characters before its last Chr(7), dropping that tail and the
        ' DSN, so records are compared without those parts.
        Dim UnModifiziertesDBE As String = Db(R).ToString.Remove(Db(R).ToString.LastIndexOf(Chr(7)) - 19)
        ' The original record goes back into Db(R) during the search; if a stored record starts
        ' with the edited content and no field or help change is pending, the method exits with
        ' the original kept and nothing saved.
        Db(R) = ZerstörtesDBElement
        For DsIndex As Long = 1 To Total
            If Db(DsIndex).ToString.StartsWith(UnModifiziertesDBE) And Geändert = False And FHGeändert = False Then RDS.SelectionStart = 20 : Exit Sub
        Next
        ' No match was found, so the edited record replaces the original and is saved.
        Db(R) = ModifiziertesDBE

        LadeVonPlatte = True
        BsInsArray()
        ' The newest log entry goes in front of the existing text and ends with Chr(7). The whole
        ' file is rewritten on every edit. Feld(0) holds the name from the screen before the save
        ' in the background adds the separators to it.
        Puf = Now & "  Korrektur  " & Feld(0).ToString.TrimEnd & "  DSN:" + Dsn(R).ToString & Chr(7)

        BackgroundWorker1.RunWorkerAsync(0)
        FHGeändert = False
        Geändert = False
        DbDatumZeit = ""

        ' When the statistics file doesn't exist yet, it is created holding only this entry.
        If File.Exists(DbNameStatistik) Then Puf = Puf & File.ReadAllText(DbNameStatistik)
        File.WriteAllText(DbNameStatistik, Puf)

    End Sub

    ''' <summary>
    ''' Val turns non-numeric input into 0, so it is rejected like any value outside 1 to 9; the
    ''' column then falls back to 1 and Xk is not called.
    ''' </summary>
    Private Sub LeseAbSpalteWertAngeben()

        EingabeES = "JAWS Lese ab Spalte "
        WortEingabe.ShowDialog()
        AbSpalteLesen = Val(EingabeES)
        If AbSpalteLesen < 1 Or AbSpalteLesen > 9 Then
            Prompt = "Hier sind nur Werte zwischen 1 und 9 zulässig!"
            mld.ShowDialog()
            AbSpalteLesen = 1
            Exit Sub
        End If
        Xk()

    End Sub

    ''' <summary>
    ''' Searches forward from just after the cursor for a colon followed by a line break; when none
    ''' is found up to the end, the search restarts at position 0, so it wraps around. A text with
    ''' no ":" + LF calls Xf instead.
    ''' </summary>
    Private Sub LabelAnspringen()
        Dim I As Integer
        If Not RPro.Text.Contains(":" & vbLf) Then Xf() : Exit Sub
Weiter:
        I = Finde(RPro, ":" & vbCr, RPro.SelectionStart + 1, RPro.Text.Length, RichTextBoxFinds.MatchCase)
        If I <> -1 Then Xk() : Exit Sub
        RPro.SelectionStart = 0
        GoTo Weiter

    End Sub

    Private Sub Laden()

        GeburtstagsFeld = -1
        GedenkFeld = -1
        HochZeitsFeld = -1
        ReDim Db(256000)
        ReDim ExDb(256000)
        ReDim FeldErw(10000)
        ReDim uV(500)
        ReDim uVName(500)
        AlleFeldnamenStringmitC8 = ""
        AlleFeldinhalteLöschen = False
        BitteEinfügen = False
        DSLöschen = False
        ' Index 0 of Dsn gets a placeholder, so Dsn(n) lines up with Db(n), whose records also
        ' start at index 1.
        Dsn.Clear()
        Dsn.Add(0)
        fEAktiv = False
        fHAktiv = False
        fHilfeBlock = ""
        GrößteDsn = 0
        KeineFelderSammeln = False
        KillFeldIndex = -1
        KopfZeile = ""
        MailFeldI = -1
        MGNRFeld = -1
        nEFelder = 0
        NeuerFeldIndex = -1
        NichtSpeichern = False
        NichtVCountHochzählen = False
        pL = False
        Programmierungläuftgerade = False
        ZeigDirektDSN = False
        AnredeFeld = -1
        cOFeld = -1
        OrtsFeld = -1
        ssFZeile = ""
        StraßeFeld = -1
        VornameFeld = -1
        Zunamefeld = -1
        Dim TotalHat0drin As Boolean
        Dim TrennChar As Long = 0
        Dim I As Integer
        Dim II As Integer
        Dim Puffer As String
        Dim Zeile As Integer
        Dim Teile As Array

        ' A bare file name is taken as relative to PpDaten; AktVerz gets the directory with a
        ' trailing backslash.
        If dBName.Contains("\") = False Then dBName = PpDaten & dBName
        AktVerz = My.Computer.FileSystem.GetFileInfo(dBName).DirectoryName.ToString & "\"

        Using StreamReader As New StreamReader(dBName)

            KopfZeile = StreamReader.ReadLine

            ' In Analyse mode each part of the file is also written to its own text file in PppTmp
            ' (00a, 00b, 00c, then one per record numbered from 10001) for inspection.
            If Analyse Then
                xW()
                My.Computer.FileSystem.WriteAllText(PppTmp & My.Computer.FileSystem.GetFileInfo(dBName).Name & ".00a.txt", KopfZeile.ToString, False)
            End If

            ' Everything from the first Chr(8) on, that Chr(8) included, becomes the help block;
            ' the header keeps only what comes before it.
            If KopfZeile.Contains(Chr(8)) Then
                fHilfeBlock = KopfZeile.Substring(KopfZeile.IndexOf(Chr(8)))
                KopfZeile = KopfZeile.Remove(KopfZeile.IndexOf(Chr(8)))
            Else
                'Es muß doch auch DBs geben, die nur eine Hilfezeile enthalten!
            End If

            ssFZeile = StreamReader.ReadLine
            ssFZeile = ssFZeile.Replace(StdTabFormularAltC, StdTabFormularC)
            If Analyse Then My.Computer.FileSystem.WriteAllText(PppTmp & My.Computer.FileSystem.GetFileInfo(dBName).Name & ".00b.txt", ssFZeile.ToString, False)

            DsBeimVerlassen = StreamReader.ReadLine
            ' The settings are DsBeimVerlassen, DefBSI and DbAutoCheck, separated by Chr(7). A
            ' line without Chr(7) gets defaults. When only two parts exist, the loop appends the
            ' current DbAutoCheck, e.g. "5", "20" becomes three parts and DbAutoCheck keeps its
            ' value; three or more parts exit at once.
            If DsBeimVerlassen.ToString.Contains(Chr(7)) = False Then DsBeimVerlassen = "1" & Chr(7) & "23"
            Do
                Teile = DsBeimVerlassen.ToString.Split(Chr(7))
                If Teile.Length <> 2 Then Exit Do
                DsBeimVerlassen = DsBeimVerlassen & Chr(7) & DbAutoCheck.ToString
            Loop

            DsBeimVerlassen = Teile(0).ToString
            DefBSI = Val(Teile(1).ToString)
            ' A missing or non-positive page size falls back to 23 fields per page.
            If DefBSI <= 0 Then DefBSI = 23
            DbAutoCheck = Val(Teile(2).ToString)
            If Analyse Then My.Computer.FileSystem.WriteAllText(PppTmp & My.Computer.FileSystem.GetFileInfo(dBName).Name & ".00c.txt", DsBeimVerlassen.ToString, False)

            Total = 0
            Zeile = 10000
            TotalHat0drin = False

            Do
                ' Total is raised before each read, so at end of file it stands one past the last
                ' record; the decrement after the cleanup corrects this.
                Total += 1
                Db(Total) = StreamReader.ReadLine
                If Db(Total) = Nothing Then Exit Do
                If Db(Total) = ChrW(0) Then TotalHat0drin = True
                If Analyse Then
                    Puffer = Db(Total).ToString
                    Puffer = Puffer.Replace(Chr(7), vbLf)
                    Puffer = Puffer.Replace(Chr(8), "Felderweiterung:")
                    Zeile += 1
                    My.Computer.FileSystem.WriteAllText(PppTmp & My.Computer.FileSystem.GetFileInfo(dBName).Name & "." & Zeile.ToString & ".txt", Puffer, False)
                End If
                TrennChar = Db(Total).LastIndexOf(Chr(7))
                ' Mid is 1-based, so TrennChar + 2 starts right after the last Chr(7). For
                ' "Meier", "Hans", "42" the separator sits at index 10 and Mid(…, 12) yields "42".
                ' GrößteDsn tracks the highest number seen.
                Dsn.Add(Val(Mid(Db(Total), TrennChar + 2)))
                If Val(Mid(Db(Total), TrennChar + 2)) > GrößteDsn Then GrößteDsn = Val(Mid(Db(Total), TrennChar + 2))
            Loop

            StreamReader.Close()
        End Using

        ' Records that consist only of ChrW(0) are removed by shifting the later records up and
        ' dropping the matching Dsn entry; II steps back, so the record moved into that slot is
        ' checked too.
        If TotalHat0drin Then
            II = 0
            Do
                II += 1
                If Db(II) = ChrW(0) Then
                    For J As Integer = II To Total - 1
                        Db(J) = Db(J + 1)
                    Next
                    Dsn.RemoveAt(II) : II -= 1 : Total -= 1
                End If
                If II = Total Then Exit Do
            Loop
            TotalHat0drin = False
        End If

        If Analyse Then
            Form1.TimerWartenBeep.Enabled = False
            MessageBox.Show("Die defekte Datenbank wurde in lauter einzelne Dateien zerlegt." & vbLf & "Du findest Sie im Ordner: " & PppTmp, "Information")
            Close()
        End If

        Total -= 1

        ' An empty database counts as destroyed: the file itself is deleted after the message.
        If Total < 1 Then
            Prompt = "Diese DB ist zerstört und kann nicht geöffnet werden!" & vbNewLine & "Bitte erstelle eine neue Datenbank." & vbNewLine & "Vielleicht gibt es in deinem Security-Ordner noch eine ältere Kopie dieser DB!"
            mld.ShowDialog()
            My.Computer.FileSystem.DeleteFile(dBName)
            Close()
        End If

        fName = KopfZeile.Split(Chr(7))
        SsF = ssFZeile.ToString.Split(Chr(9))

        ' The default form line is built from StdTabFormularC and the first field name. Contact
        ' databases whose form line has exactly two tab parts get a list of fields 1, 3, 7 and 11
        ' instead. Any form line without Chr(8) is replaced by this default.
        SsfZeileES = StdTabFormularC & Chr(8) & fName(1).ToString & Chr(8) & vbTab

        If SsF.Length = 2 Then
            If KontaktDBAktiv Then
                ssFZeile = ""
                SsfZeileES = "Standardreportliste Zuname Vorname Telefon Mail" & Chr(8) & fName(1).ToString & Chr(8) & fName(3).ToString & Chr(8) & fName(7).ToString & Chr(8) & fName(11).ToString & Chr(8) & vbTab
            End If
        End If

        If ssFZeile.ToString.Contains(Chr(8)) = False Then ssFZeile = SsfZeileES

        SsF = ssFZeile.ToString.Split(Chr(9))
        ' The header ends with the "Letzte Änderung:" and "DSN:" entries, as the rebuilds below
        ' write it, and fName(0) comes before the fields, so the fields are fName(1) to
        ' fName(FMenge); 5 parts give FMenge 2.
        FMenge = fName.Length - 3

        ' Without a help block, one empty help text is made per field: for FMenge 3 the block is
        ' three Chr(8), Substring(1) leaves two, and Split gives three empty entries, so fHilfe(M
        ' - 1) belongs to field M.
        If fHilfeBlock = "" Then
            For I = 1 To FMenge
                fHilfeBlock = fHilfeBlock & Chr(8)
            Next
        End If

        DbDatumZeit = My.Computer.FileSystem.GetFileInfo(dBName).LastWriteTime.ToString
        fHilfe = fHilfeBlock.Substring(1).Split(Chr(8))
        ' Pages needed for the fields: a fractional quotient adds a page, e.g. 50 fields at 23 per
        ' page give 2.17 and then 3.
        bSTotal = FMenge / DefBSI
        If bSTotal > Int(bSTotal) Then bSTotal += 1
        bSTotal = Int(bSTotal)

        If KontaktDBAktiv Then

            ' Date field indices are stored zero-based relative to the fields (fName(I) becomes I
            ' - 1), like fHilfe; the -1 from the reset means the field is absent.
            For I = 0 To FMenge
                If fName(I).ToString = "Geburtstag" Then GeburtstagsFeld = I - 1

                If fName(I) = "Gedenktag" Then GedenkFeld = I - 1
                If fName(I).ToString = "Hochzeitstag" Then HochZeitsFeld = I - 1
            Next

        End If

    End Sub

    ''' <summary>
    ''' Fills Lsv with the lines of befehlsliste.txt. TeileLaden 1 keeps only lines without the
    ''' assignment marker and without "()", 2 keeps only lines with either of them, and any value up
    ''' to 0 keeps all.
    ''' </summary>
    Private Sub LadeBefehle()

        Lsv.Visible = False
        Lsv.Clear()
        If Jaws Then Lsv.AccessibleName = "Befehle"
        Lsv.Update()

        Dim Puffer As String = ""

        Using Streamreader As StreamReader = New StreamReader(Ppp & "befehlsliste.txt")
            Do
                Puffer = Streamreader.ReadLine
                If Puffer = Nothing Then Exit Do
                If TeileLaden > 0 Then
                    If TeileLaden = 1 Then
                        If Puffer.Contains(FeldOderVariablenZuweisung) = False And Puffer.Contains("()") = False Then
                            Lsv.Items.Add(Puffer.Trim)
                        End If
                    End If
                    If TeileLaden = 2 Then
                        If Puffer.Contains(FeldOderVariablenZuweisung) = True Or Puffer.Contains("()") = True Then
                            Lsv.Items.Add(Puffer.Trim)
                        End If
                    End If
                Else
                    Lsv.Items.Add(Puffer.Trim)
                End If
            Loop
            Lsv.EndUpdate()
            Streamreader.Close()
        End Using

        ' While BefehleFelderVariablenSammeln is set the list stays hidden, and LadeFelder and
        ' LadeVariablen append to it instead of clearing it, building one combined list.
        If BefehleFelderVariablenSammeln = False Then Lsv.Visible = True : Lsv.Items(0).Checked = True


    End Sub

    ''' <summary>
    ''' Adds fields 1 to FMenge, each with a trailing space; Items(0) is checked only when the list
    ''' is shown directly.
    ''' </summary>
    Private Sub LadeFelder()
        Dim I As Integer
        Lsv.Visible = False
        If BefehleFelderVariablenSammeln = False Then Lsv.Clear()
        Lsv.BeginUpdate()
        If Jaws Then Lsv.AccessibleName = "Felder"

        For I = 1 To FMenge
            Lsv.Items.Add(fName(I).ToString & " ")
        Next

        Lsv.EndUpdate()
        If BefehleFelderVariablenSammeln = False Then Lsv.Items(0).Checked = True : Lsv.Visible = True


    End Sub

    ''' <summary>
    ''' Reads the program file next to the database up to the pEndezeichen line; each line whose
    ''' first space-separated word equals ddV declares a variable, listed both plain and with
    ''' ".Länge".
    ''' </summary>
    Private Sub LadeVariablen()

        Lsv.Visible = False
        If BefehleFelderVariablenSammeln = False Then Lsv.Clear()
        If Jaws Then Lsv.AccessibleName = "Variablen"
        Lsv.Update()

        Dim Puf As String = ""

        Using Streamreader As New StreamReader(dBName & ".pro")

            Do
                Puf = Streamreader.ReadLine
                If Puf = pEndezeichen Then Exit Do
                Dim sF As Array
                sF = Puf.ToString.Split(" ")
                If sF(0) = ddV Then
                    Lsv.Items.Add(sF(1).ToString & " ")
                    Lsv.Items.Add(sF(1).ToString & ".Länge ")
                End If
            Loop

            Lsv.Update()

            Streamreader.Close()
        End Using

        If BefehleFelderVariablenSammeln = False Then
            ' The count check matters because a program may declare no variables.
            If Lsv.Items.Count > 0 Then Lsv.Items(0).Checked = True
            Lsv.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Makes sure the name/salutation list exists in PpVerschiedenes, copying the template from Ppp
    ''' or else creating a one-line file, then loads its trimmed lines until end of file.
    ''' </summary>
    Private Sub LadeVornamen()
        Dim Pu As String
        Dim Puf As String = "vornamen-anrede.txt"
        If File.Exists(PpVerschiedenes & Puf) = False Then
            If File.Exists(Ppp & Puf) Then
                FileCopy(Ppp & Puf, PpVerschiedenes & Puf)
            Else
                File.WriteAllText(PpVerschiedenes & Puf, "Peter  Herrn" & vbNewLine)
            End If
        End If

        LSVVorname.Clear()
        Pu = ""
        Using sr As New StreamReader(PpVerschiedenes & Puf)
            Do
                Pu = sr.ReadLine
                If Pu = Nothing Then Exit Do
                LSVVorname.Items.Add(Pu.Trim)
            Loop

            sr.Close()
        End Using

    End Sub

    ''' <summary>
    ''' The text after the last ":" of the selected table entry is read as a DSN, e.g. "Meier : 17"
    ''' gives 17, which goes to GibtsDieDsn before ZeigDs(R, bs).
    ''' </summary>
    Private Sub ListenElementZeigen()
        LsvTab.Visible = False
        BehalteLstIndex = LsvTabellenIndex
        Dim Puffer As String
        Puffer = LsvTab.Items(LsvTabellenIndex).Text
        Puffer = Puffer.Remove(0, Puffer.LastIndexOf(":") + 1)
        GibtsDieDsn(Val(Puffer))
        RDS.Visible = True
        ZeigDs(R, bs)
        RDS.Focus()
    End Sub

    ''' <summary>
    ''' Returns from a list to the record view without showing another record and turns both timers
    ''' back on.
    ''' </summary>
    Private Sub ListenElementNichtZeigen()
        Timer1Status.Enabled = True
        LsvTab.Visible = False
        TxtStatus.Visible = True
        RDS.Visible = True
        RDS.Focus()
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Inserts a new field named by EingabeES: entry 0 puts it first, and entry M places it after
    ''' field M. The header and help block are rebuilt with an empty help text in the new slot, and
    ''' NeuerFeldIndex gets the new field's position in fName.
    ''' </summary>
    Private Sub LstAlleFeldnamen_KeyDown(sender As Object, e As KeyEventArgs) Handles LstAlleFeldnamen.KeyDown

        Select Case e.KeyData
            Case Keys.Space, Keys.Enter
                ' RunWorkerAsync throws while the worker is running, so this is checked before the
                ' header is touched.
                If BackgroundWorker1.IsBusy Then
                    Prompt = "Speicherung aktuell nicht möglich. Bitte später wiederholen!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                If LstAlleFeldnamen.SelectedIndex = 0 Then
                    NeuerFeldIndex = 1
                    LstAlleFeldnamen.SelectedIndex = -1
                    fHilfeBlock = Chr(8) & fHilfeBlock
                    ' For the first position, the first two characters of the old header are
                    ' replaced by Chr(6), Chr(7), the new name and Chr(7), and an empty help entry
                    ' goes in front.
                    KopfZeile = Chr(6) & Chr(7) & EingabeES & Chr(7) & KopfZeile.Substring(2)
                Else
                    fHilfeBlock = ""
                    Dim ntv As String = fName(0) & Chr(7)
                    ' Rebuilds fName(0) and the fields in order; selecting entry 2 gives field 1,
                    ' field 2, the new field, field 3 and so on, with NeuerFeldIndex 3, and the
                    ' trailer entries are written fresh.
                    For M As Integer = 1 To fName.Length - 3
                        ntv = ntv & fName(M) & Chr(7)
                        fHilfeBlock = fHilfeBlock & Chr(8) & fHilfe(M - 1).ToString
                        If LstAlleFeldnamen.SelectedIndex = M Then NeuerFeldIndex = M + 1 : LstAlleFeldnamen.SelectedIndex = -1 : ntv = ntv & EingabeES & Chr(7) : fHilfeBlock = fHilfeBlock + Chr(8)
                    Next
                    ntv = ntv + "Letzte Änderung:" & Chr(7) & "DSN:"
                    KopfZeile = ntv

                End If
                LstAlleFeldnamen.Visible = False
                TxtStatus.Visible = True
                OriginalDsOhneDatumundDSN = "ojeminne"
                LblMoment.Text = "Moment bitte"
                LblMoment.Visible = True
                LblMoment.Focus()
                LadeVonPlatte = True
                RDS.Visible = True
                BackgroundWorker1.RunWorkerAsync(0)
            ' Escape discards the choice and returns to the record view.
            Case Keys.Escape
                IgnorSubAlleFelderSammeln = False
                LstAlleFeldnamen.Items.Clear()
                LstAlleFeldnamen.Visible = False
                ListenElementNichtZeigen()
        End Select

    End Sub

    ''' <summary>
    ''' The text before the first space of the chosen entry goes into DruckES, and FügeTextEin runs
    ''' once RTFfE is visible again; Escape returns to RTFfE without inserting.
    ''' </summary>
    Private Sub LstDSB_KeyDown(sender As Object, e As KeyEventArgs) Handles LstDSB.KeyDown

        Select Case e.KeyData
            Case Keys.Enter, Keys.Space
                If LstDSB.SelectedIndex = -1 Then Exit Sub
                DruckES = LstDSB.SelectedItem.ToString.Substring(0, LstDSB.SelectedItem.ToString.IndexOf(" "))
                LstDSB.Visible = False
                RTFfE.Visible = True
                FügeTextEin()
                RTFfE.Focus()
                Exit Sub
            Case Keys.Escape
                LstDSB.Visible = False
                RTFfE.Visible = True
                RTFfE.Focus()
        End Select

    End Sub
    ''' <summary>
    ''' Has two uses: with FeldSprung set it jumps to the chosen field, otherwise it deletes that
    ''' field from the header and starts the background worker.
    ''' </summary>
    Private Sub LstFNamen_KeyDown(sender As Object, e As KeyEventArgs) Handles LstFNamen.KeyDown

        Select Case e.KeyData
            Case Keys.Enter, Keys.Space

                If FeldSprung Then
                    MerkDirAktuellenFeldIndex = LstFNamen.SelectedIndex
                    LstFNamen.Visible = False
                    RDS.Visible = True
                    TxtStatus.Visible = True
                    bs = 1
                    ' Turns the list index into a page and line: index 50 with DefBSI 23 becomes
                    ' 27, then 4, so bs is 3 and Linie is 4.
                    Do Until MerkDirAktuellenFeldIndex < DefBSI
                        MerkDirAktuellenFeldIndex -= DefBSI
                        bs += 1
                    Loop
                    Linie = MerkDirAktuellenFeldIndex
                    ZeigDs(R, bs)
                    RDS.Focus()
                    Exit Select
                End If

                If BackgroundWorker1.IsBusy Then
                    Prompt = "Speicherung aktuell nicht möglich. Bitte später wiederholen!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                Dim Puf As String = ""
                Puf = fName(0) & Chr(7)
                ' The selected index is only a fallback; matching the item text against each field
                ' name plus a space gives the field's position in fName.
                KillFeldIndex = LstFNamen.SelectedIndex
                For I As Integer = 1 To FMenge
                    If LstFNamen.SelectedItem.StartsWith(fName(I).ToString & " ") Then KillFeldIndex = I : Exit For
                Next
                fHilfeBlock = ""
                For M As Integer = 1 To fName.Length - 3
                    If KillFeldIndex <> M Then
                        Puf = Puf & fName(M) & Chr(7)
                        fHilfeBlock = fHilfeBlock & Chr(8) & fHilfe(M - 1).ToString
                    End If
                Next
                LstFNamen.Items.Clear()
                LstFNamen.Visible = False
                TxtStatus.Visible = True
                Puf = Puf & "Letzte Änderung:" & Chr(7) & "DSN:"
                KopfZeile = Puf
                OriginalDsOhneDatumundDSN = "oje"
                bs = 1
                Linie = 0
                MerkDirAktuellenFeldIndex = 0
                RDS.Visible = True
                LblMoment.Text = "Moment bitte"
                LblMoment.Visible = True
                LblMoment.Focus()
                LadeVonPlatte = True
                BackgroundWorker1.RunWorkerAsync(0)

            ' Escape clears FeldSprung and IgnorSubAlleFelderSammeln and returns to the record
            ' view.
            Case Keys.Escape
                IgnorSubAlleFelderSammeln = False
                FeldSprung = False
                LstFNamen.Items.Clear()
                LstFNamen.Visible = False
                ListenElementNichtZeigen()
        End Select

    End Sub


End Class
