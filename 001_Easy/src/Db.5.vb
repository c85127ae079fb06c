' Adds the context-menu, key and closing handlers to the database form. The menu handler matches
' the clicked item's text against item constants and runs the chosen task: renaming or adding
' fields, setting fields per page, renumbering records, creating an empty copy of the database,
' appending another database, or running the compiled ".prx" program over records. Records live in
' the in-memory Db array as Chr(7)-separated fields, each split by Chr(8) into a value and an
' extension, followed by a timestamp and the record number. Structural changes end by rebuilding
' the field help and reloading through BackgroundWorker1. On closing, the form writes the data out
' and reopens the file dialog on the database's folder.
Imports System.IO
Imports System.IO.FileSystemWatcher
Imports System.Windows.Forms.HtmlElement
Imports CommonMark
Imports Easy.db
Imports Easy.F2
Imports Easy.ö
Imports Easy.User
Imports S22.Imap
Imports Wortprozessor

Partial Public Class db
    Inherits System.Windows.Forms.Form

#Region "Events"

    ''' <summary>
    ''' Closes the menu and restarts the status timer, then dispatches on the clicked item's text.
    ''' Each Case compares against a caption constant, so a caption that differs from its constant
    ''' runs nothing.
    ''' </summary>
    Private Sub CMX_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles CMX.ItemClicked
        CMX.Close()
        Timer1Status.Enabled = True

        Dim selectedItem As String = e.ClickedItem.ToString()

        Select Case selectedItem

            Case FeldAnalyseC
                Feldanalyse()

            Case DatensatzLöschen
                DSEndgültigLöschen()

            Case DefBSC
                Sicherheit()
                ' Stops if a background load is still running or the safety dialog was cancelled,
                ' because a second RunWorkerAsync on a busy worker would throw.
                If BackgroundWorker1.IsBusy Or sna.DialogResult = vbCancel Then Exit Sub
Wieder:
                EingabeES = " Felderzahl pro BS? " & DefBSI.ToString
                WortEingabe.ShowDialog()
                If WortEingabe.DialogResult = vbCancel Then Exit Sub
                EingabeES = EingabeES.Trim
                ' Val returns 0 for non-numeric input, so "abc", "0" and "31" all show the message
                ' and jump back to Wieder to ask again.
                If Val(EingabeES) = 0 Or Val(EingabeES) > 30 Then
                    Prompt = "Erlaubt sind Werte zwischen 1und 30!"
                    mld.ShowDialog()
                    GoTo Wieder
                End If
                DefBSI = Val(EingabeES)
                ' The new page size takes effect only after the field help is rebuilt and the
                ' database is reloaded from disk, starting at page 1.
                IgnorSubAlleFelderSammeln = True
                FeldHilfeZusammenstellen()
                bs = 1
                LadeVonPlatte = True
                BackgroundWorker1.RunWorkerAsync(0)
                Geändert = False

            Case DsnNeu
                Dim Sicherheitsnetz As Integer = vbYes
                Prompt = "Alle DSN neu vergeben?"
                JaNein.DialogResult = Windows.Forms.DialogResult.None
                JaNein.ShowDialog()
                If JaNein.DialogResult = vbYes Then
                    DsnNeuVergeben()
                End If

            Case DSIFEA
                DSInklusiveMarkieren()

            Case DSIFEV
                DSInklusiveFEEinfügen()

            Case LöscheFeld
                F4Gedrückt = False
                IgnorSubAlleFelderSammeln = True
                StellDichInDieFeldNamen()

            Case FUmbenennen
                Dim UmbennenKontaktDB As Boolean
                If KontaktDBAktiv Then
                    ' Both name lists are padded with spaces and the field name is wrapped in
                    ' spaces, so only whole names match. "Mail" matches, but "Mai" does not.
                    If (" Anrede Vorname Zuname Telefon-Privat Telefon-Büro " & vbCrLf & " Fax Mobil Mail Geburtstag Hochzeitstag Gedenktag ").ToLower.Contains(" " & fName(Abfeld + Linie + 1).ToString.ToLower & " ") Then
                        UmbennenKontaktDB = True
                    End If
                End If
                SupressSound = True
                ' Abfeld + Linie + 1 is the index in fName of the field under the cursor on the
                ' current page.
                EingabeES = "  Neuer Feldname?   " & fName(Abfeld + Linie + 1)
                WortEingabe.ShowDialog()
                FeldnameOkay(EingabeES.Trim)
                ' A mandatory contact field may only be renamed to another name from the same
                ' list, so the contact layout keeps all its required names.
                If UmbennenKontaktDB Then
                    If Not (" Anrede Vorname Zuname Telefon-Privat Telefon-Büro " & vbCrLf & " Fax Mobil Mail Geburtstag Hochzeitstag Gedenktag ").ToLower.Contains(" " & EingabeES.Trim.ToLower & " ") Then
                        Prompt = "Dies ist ein Pflichtfeld der Kontakte-DB. Umbenennen ist nicht möglich!"
                        mld.ShowDialog()
                        Exit Sub
                    End If
                End If
                ' KopfZeile holds every field name between Chr(7) marks, so wrapping the new name
                ' in Chr(7) finds only an exact existing name.
                If KopfZeile.Contains(Chr(7) & EingabeES & Chr(7)) Then
                    SupressSound = False
                    Prompt = "Doppelte Feldnamen sind unzulässig!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                ' These names may only be given on page 1, matched in upper case. On any other
                ' page the rename stops here.
                If " ANREDE MAIL MGNR ORT VORNAME ".Contains(" " & EingabeES.ToUpper & " ") Then
                    If bs <> 1 Then
                        Prompt = "Der gewählte Feldname ist nur auf Seite eins Deiner DB zulässig!"
                        mld.ShowDialog()
                        Exit Sub
                    End If
                End If
                ' A non-empty Prompt at this point means a check above failed. The naming rules
                ' are appended to it before it is shown.
                If Prompt <> "" Then
                    Prompt &= vbCrLf & "Die Maximale Feldlänge beträgt 18 Zeichen." & vbCrLf & "Unzulässig sind: Leeräume und *?/:\""!" & vbCrLf & "Folgende Feldnamen sind reserviert:" & vbCrLf & " Datensatznummer EingabeBox Ergebnis LdD LdDMax Total  Zähler Zähler.hochzählen Zähler.runterzählen !"
                    mld.ShowDialog()
                    SupressSound = True
                    Exit Sub
                End If
                ' The compiled program file refers to fields by name, so it is deleted and the
                ' user is told to recompile it.
                If IO.File.Exists(dBName & ".prx") Then
                    My.Computer.FileSystem.DeleteFile(dBName & ".prx")
                    Prompt = "Die Programmierdatei muss neu kompiliert werden!"
                    mld.ShowDialog()
                End If
                ' The header replacement is bounded by Chr(7) and changes only the exact name. The
                ' ssFZeile replacement has no delimiters, so it changes every occurrence of the
                ' old text.
                KopfZeile = KopfZeile.Replace(Chr(7) & fName(Abfeld + Linie + 1) & Chr(7), Chr(7) & EingabeES.Trim & Chr(7))
                ssFZeile = ssFZeile.Replace(fName(Abfeld + Linie + 1), EingabeES.Trim)
                Geändert = True
                Korrektur()

            Case NeuesFeldzufügen
                LstAlleFeldnamen.Items.Clear()
                ' The list offers insert positions: before the first field, then after each field
                ' from 1 to FMenge. The user picks one once the list gets the focus.
                LstAlleFeldnamen.Items.Add(fName(1) & DavorEinF)
                For i As Integer = 1 To FMenge
                    LstAlleFeldnamen.Items.Add(fName(i) & DaHinterEinF)
                Next
                SupressSound = True
                EingabeES = NeuerFeldname
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.Trim
                FeldnameOkay(EingabeES)
                If Prompt <> "" Then
                    Prompt &= vbCrLf & "Die Maximale Feldlänge beträgt 18 Zeichen." & vbCrLf & "Unzulässig sind: Leeräume und *?/:\""!" & vbCrLf & "Folgende Feldnamen sind reserviert:" & vbCrLf & " Datensatznummer EingabeBox Ergebnis LdD LdDMax Total  Zähler Zähler.hochzählen Zähler.runterzählen !"
                    mld.ShowDialog()
                    Exit Sub
                End If
                If KopfZeile.Contains(Chr(7) & EingabeES & Chr(7)) Then
                    SupressSound = False
                    Prompt = "Doppelte Feldnamen sind unzulässig!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                ' The position list is only shown for names of 1 to 18 characters. An empty input
                ' leaves the form unchanged.
                If EingabeES.Length > 0 And EingabeES.Length < 19 Then
                    RDS.Visible = False
                    TxtStatus.Text = ""
                    TxtStatus.Visible = False
                    LstAlleFeldnamen.Visible = True
                    SupressSound = True
                    IgnorSubAlleFelderSammeln = True
                    LstAlleFeldnamen.Focus()
                End If

            Case PLaufVonDSNBisDSN
                Dim TrennZeichen As Integer
Feld:
                WortEingabe.DialogResult = Windows.Forms.DialogResult.None
                EingabeES = "     Von DSN - DSN? 1 - " & GrößteDsn.ToString
                WortEingabe.ShowDialog()
                If WortEingabe.DialogResult <> vbOK Then Exit Sub
                EingabeES = EingabeES.Trim
                ' Spaces are removed and the text is split at the first "-". For example, "33 -
                ' 276" becomes "33-276", giving vonDsn 33 and BisDsn 276.
                EingabeES = EingabeES.Replace(" ", "")
                If EingabeES.Contains("-") = False Then GoTo Fehler
                TrennZeichen = EingabeES.IndexOf("-")
                vonDsn = Val(EingabeES.Substring(0, TrennZeichen))
                BisDsn = Val(EingabeES.Substring(TrennZeichen + 1))
                ' A missing number, a 0, or a start that is not below the end (such as "50-50")
                ' jumps to Fehler. There the help text is shown and the input is asked again.
                If vonDsn = 0 Or BisDsn = 0 Then GoTo Fehler
                If vonDsn >= BisDsn Then
Fehler:             Prompt = "Syntaxfehler bei der Eingabe." & vbCrLf
                    Prompt &= "Beispiel: 33 - 276" & vbCrLf
                    Prompt &= "Zuerst ist die kleinere, dann die größere DSN anzugeben." & vbCrLf
                    Prompt &= "Nicht vorhandene DSN werden übersprungen." & vbCrLf
                    Prompt &= "Eine DSN mit der Nummer 0 gibt es nicht." & vbCrLf
                    Prompt &= "Die größte DSN hat die Nummer " & GrößteDsn.ToString & "!"
                    mld.ShowDialog()
                    GoTo Feld
                End If
                ' The range flag tells PLauf to collect only record numbers that exist between
                ' vonDsn and BisDsn. PLaufFürDieDB clears it so every record is used.
                VonDsnBisDsnIstAktiv = True
                GoTo PLauf
            Case PLaufFürDieDB
                VonDsnBisDsnIstAktiv = False
                GoTo PLauf
            Case yLösch
                ' Sets up deletion of all field contents from 0 to FMenge, without reloading from
                ' disk. ZeigDs and Xk then run on the current record R, and the record is marked
                ' changed.
                bs = 1
                MerkDirAktuellenFeldIndex = 0
                AlleFeldinhalteLöschen = True
                LöschAnfang = 0
                LöschEnde = FMenge
                LadeVonPlatte = False
                ZeigDs(R, 1)
                Geändert = True
                Xk()
            Case ZweiteDBAnlegen
                Dim MM As String
                EingabeES = "Neuer DB-Name?      "
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.Trim
                ' Adds the ".daten" extension and, when no folder is given, places the file in
                ' PpDaten. For example, "Test" becomes PpDaten & "Test.daten".
                If Not EingabeES.ToString.ToLower.EndsWith(".daten") Then EingabeES &= ".daten"
                If Not EingabeES.ToString.Contains("\") Then EingabeES = PpDaten & EingabeES
                JaNein.DialogResult = Windows.Forms.DialogResult.None
                If IO.File.Exists(EingabeES) Then
                    Prompt = "DB existiert schon. Überschreiben?"
                    JaNein.ShowDialog()
                    If JaNein.DialogResult = Windows.Forms.DialogResult.No Then Exit Sub
                    Kill(EingabeES)
                End If
                ' Builds one empty record: FMenge empty fields each ended by Chr(7), then the
                ' current time and record number 1.
                MM = ""
                For i As Integer = 0 To FMenge - 1
                    MM &= Chr(7)
                Next
                MM &= Now.ToString & Chr(7) & "1"
                ' The new file has four lines: the header with the field help, ssFZeile, the
                ' record count "1", and the empty record.
                Using sWtr As New StreamWriter(EingabeES)
                    sWtr.Write(KopfZeile & fHilfeBlock)
                    sWtr.WriteLine()
                    sWtr.Write(ssFZeile)
                    sWtr.WriteLine()
                    sWtr.Write("1")
                    sWtr.WriteLine()
                    sWtr.Write(MM)
                    sWtr.WriteLine()
                    sWtr.Close()
                End Using
                ' The source and compiled program files are copied next to the new database under
                ' its full name plus ".pro" or ".prx".
                If IO.File.Exists(dBName & ".pro") Then
                    FileCopy(dBName & ".pro", EingabeES & ".pro")
                End If
                If IO.File.Exists(dBName & ".prx") Then
                    FileCopy(dBName & ".prx", EingabeES & ".prx")
                End If
                Prompt = "Die neue DB ist angelegt."
                mld.ShowDialog()
            Case AndereDBDazu
                'Diese Routine sucht eine weitere DB, öffnet diese und nimmt sie
                'so, wie die DB ist, an die neue did noch unbenutzen Nummern an.
                Dim Zeile As String
                Prompt = "Die DB, die Du an die aktuelle DB " & vbCrLf &
                dBName.ToString & " anhängen möchtest," & vbCrLf &
                "muss weniger oder dieselbe Felderzahl wie hier die DB haben." & vbCrLf &
                "Ferner muss die Reihenfolge der Felder identisch sein," & vbCrLf &
                "damit Du später keine Verschiebungen in der Zuordnung" & vbCrLf &
                "der Felder mit ihrem Inhalt hast! Beim Einfügen der anderen DB findet " & vbCrLf &
                "keine Programmierung statt! Aus Gründen der Betriebssicherheit" & vbCrLf &
                "werden die Datensatznummern DSN neu vergeben! Ferner wird nicht geprüft," & vbCrLf &
                "ob doppelte Datensätze entstehen."
                mld.ShowDialog()
                DateiEinfügen.Close()
                DirektOrdner = ""
                Explorer = False
                JokerES = "*.daten"
                MMailZufügen = True
                ' MMailZufügen is set only while the file dialog is open. The chosen path comes
                ' back in EDatei, and an empty EDatei skips the append.
                DateiEinfügen.ShowDialog()
                MMailZufügen = False
                Dateiliste.Clear() : Clipboard.Clear()
                Prompt = ""
                If EDatei <> "" And EDatei.ToString.ToLower.EndsWith(".daten") Then
                    Using SR As New System.IO.StreamReader(EDatei)
                        Zeile = SR.ReadLine
                        ' Anything from the first Chr(8) on is cut away, leaving only the
                        ' Chr(7)-separated field names for the count check.
                        If Zeile.Contains(Chr(8)) Then
                            Zeile = Zeile.Remove(Zeile.IndexOf(Chr(8)))
                        End If
                        Dim Feld() As String = Zeile.ToString.Split(Chr(7))
                        ' The header splits into FMenge + 3 parts. For example, with FMenge = 10
                        ' the other file must also give 13 parts, otherwise nothing is appended.
                        If Not FMenge + 3 = Feld.Length Then
                            Prompt = "Die Felderanzahl macht Probleme!" & vbCrLf &
                        "Felderzahl Deiner aktuellen DB: " & FMenge.ToString & vbCrLf &
                        "Felderzahl der anzuhängenden DB: " & (Feld.Length - 3).ToString & "!" & vbCrLf
                            If Feld.Length - 3 > FMenge Then
                                Prompt &= "Die einfachste Lösung ist, hier an die DB ein weiteres Feld" & vbCrLf &
                            "am Ende einzufügen und anschließend das Anhängen zu wiederholen!"
                            End If
                        Else
                            ' Skips the second and third lines of the file, then appends each
                            ' record line after Total until ReadLine returns Nothing.
                            Zeile = SR.ReadLine
                            Zeile = SR.ReadLine
                            Do
                                Total += 1
                                Db(Total) = SR.ReadLine
                                If Db(Total) = Nothing Then Exit Do
                            Loop
                        End If
                        SR.Close()
                    End Using
                    If Prompt <> "" Then
                        mld.ShowDialog()
                        Exit Sub
                    End If
                    FeldHilfeZusammenstellen()
                    bs = 1
                    LadeVonPlatte = True
                    BackgroundWorker1.RunWorkerAsync(0)
                    Geändert = False
                    Prompt = "Die Datenbank ist eingefügt." & vbCrLf &
                "Jetzt werden die Datensatznummern neu vergeben."
                    mld.ShowDialog()
                    ' The appended records keep their old numbers, so all record numbers are given
                    ' out again after the reload.
                    DsnNeuVergeben()
                    Prompt = "Die DB ist eingefügt."
                    mld.ShowDialog()
                End If
        End Select
        Exit Sub
PLauf:
        ' Without the compiled ".prx" file there is nothing to run, so no record is touched.
        If IO.File.Exists(dBName & ".prx") = False Then
            Prompt = "Keine Programmierung zur DB vorhanden! Funktion nicht möglich!"
            mld.ShowDialog()
            Exit Sub
        End If

        Dim dsnL As New List(Of Integer)
        If VonDsnBisDsnIstAktiv Then
            For vonDsn = vonDsn To BisDsn
                ' GibtsDieDsn sets DsnVorhanden and R for the number it finds. Numbers that do not
                ' exist are skipped, and the list stores the record index R rather than the
                ' number.
                GibtsDieDsn(vonDsn)
                If DsnVorhanden Then
                    dsnL.Add(R.ToString)
                End If
            Next
        Else
            For i As Integer = 1 To Total
                dsnL.Add(i.ToString)
            Next
        End If


        ' The first page of the current record is shown before the count is confirmed.
        Linie = 0
        BsInsArray()
        bs = 1
        MerkDirAktuellenFeldIndex = 0
        ZeigDs(R, bs)
        Prompt = dsnL.Count.ToString & " Datensätze bearbeiten?"
        JaNein.DialogResult = Windows.Forms.DialogResult.None
        JaNein.ShowDialog()
        If JaNein.DialogResult <> vbYes Then Exit Sub
        ' PLaufAktiv and pL stay set for the whole run. The loop stops at the next record if
        ' PLaufAktiv becomes False.
        PLaufAktiv = True
        pL = True
        RDS.Visible = False
        Timer1Status.Enabled = False
        TxtStatus.Visible = False
        LblMoment.Text = "Moment bitte"
        LblMoment.Visible = True
        LblMoment.Focus()
        For y = 0 To dsnL.Count - 1
            iPLauf = Val(dsnL(y))
            Feld = Db(iPLauf).ToString.Split(Chr(7))
            ' Removes Chr(8) from the part at index fName.Length - 3 before the fields are split.
            Feld(fName.Length - 3) = Feld(fName.Length - 3).Replace(Chr(8), "")
            RDS.Text = ""
            ' Extensions are cleared for each record, so one record's extensions never carry over
            ' to the next.
            ReDim FeldErw(10000)
            For x As Integer = 0 To FMenge
                ' The special fields are located again for every record. The Mail and Ort indexes
                ' are stored one lower than their fName index, while Anrede, MGNR and Vorname are
                ' not.
                If fName(x).ToString.ToUpper = "ANREDE" Then
                    AnredeFeld = x
                End If
                If fName(x).ToString.ToUpper = "MAIL" Then
                    MailFeldI = x - 1
                End If
                If fName(x).ToString = "MGNR" Then
                    MGNRFeld = x
                End If
                If fName(x).ToString.ToUpper = "ORT" Then
                    OrtsFeld = x - 1
                End If
                If fName(x).ToString.ToUpper = "VORNAME" Then
                    VornameFeld = x
                End If
                ' Splits each field at its first Chr(8). For example, "Meier" & Chr(8) & "x" gives
                ' Feld "Meier" and FeldErw "x", and a field without Chr(8) gets an empty
                ' extension.
                Dim Stelle As Integer = Feld(x).ToString.IndexOf(Chr(8))
                If Stelle <> -1 Then
                    FeldErw(x) = Feld(x).ToString.Remove(0, Stelle + 1)
                    Feld(x) = Feld(x).ToString.Remove(Stelle)
                Else
                    FeldErw(x) = ""
                End If
                RDS.Text &=
                            Space(20) & Feld(x).ToString & vbLf
            Next
            ' ProgrammierLauf works on record R and the Feld/FeldErw arrays filled above.
            R = iPLauf
            If PLaufAktiv = False Then Exit For
            ProgrammierLauf()
            EDKVariable = ""
            ' Rebuilds the record from the possibly changed fields in the stored layout: value,
            ' Chr(8), extension and Chr(7) for each field, then a new timestamp and the unchanged
            ' record number.
            Db(R) = ""
            For X As Single = 0 To FMenge - 1
                Db(R) &= Feld(X) & Chr(8) & FeldErw(X) & Chr(7)
            Next
            Db(R) &= Now.ToString & Chr(7) & Dsn(R).ToString

        Next
        PLaufAktiv = False
        pL = False
        Programmierungläuftgerade = False
        LblMoment.Visible = False
        Form1.TimerWartenBeep.Enabled = False
        RDS.Visible = True
        ' The records are reloaded without collecting field names, then the form is shown again
        ' and marked unchanged.
        LadeVonPlatte = True
        KeineFelderSammeln = True
        BackgroundWorker1.RunWorkerAsync(0)
        Geändert = False
        Prompt = "Der Programmierlauf ist beendet."
        mld.ShowDialog()
        ' Mono leaves the focus on the hidden LblMoment.
        RDS.Focus()
        Timer1Status.Enabled = True
    End Sub

    Private Sub CMX_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles CMX.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Enter
                ' Enter in the menu only sets IgnorEnter. Other key handling can read it so the
                ' same key press does not act twice.
                IgnorEnter = True
        End Select
    End Sub

    Private Sub db_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' KopfZeile starts with a Chr(7) mark, so dropping its first character leaves the names
        ' for form letters. A header of one character or less is left as it is.
        If KopfZeile.Length > 1 Then FeldNamenFürSerienBrief = KopfZeile.Substring(1)
        FeldHilfeZusammenstellen()
        WegSchreiben()
        MerkDirAktuellenFeldIndex = 0
        ' Unless suppressed, the file dialog reopens in explorer mode on the closed database's
        ' folder with its file name given. The flag is reset afterwards so only one close is
        ' suppressed.
        If Not ZeigeNichtDateieinfügenDialog Then
            DirektOrdner = My.Computer.FileSystem.
            GetFileInfo(dBName).Directory.
            ToString & "\"
            Puste = My.Computer.FileSystem.GetFileInfo(dBName).Name
            SerienMailAktiv = False
            Explorer = True
            JokerES = "*.daten"
            DateiEinfügen.Close()
            DateiEinfügen.Show()
        End If
        ZeigeNichtDateieinfügenDialog = False
    End Sub

    Private Sub db_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If KontaktUploadIstNötig Then
            ' Runs before FormClosed and builds the cloud HTML only when a contact upload is
            ' pending.
            CloudHtmlErstellen()
        End If
    End Sub

    Private Sub db_GiveFeedback(sender As Object, e As GiveFeedbackEventArgs) Handles Me.GiveFeedback

    End Sub

    Private Sub db_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Alt + Keys.Z

                ' SuppressKeyPress keeps these shortcuts from also reaching the focused control as
                ' typed input.
                e.SuppressKeyPress = True
                ZWLeeren()
            Case Keys.Control + Keys.Shift + Keys.T

                e.SuppressKeyPress = True
                TöneAnAus()
        End Select

    End Sub

#End Region

End Class
