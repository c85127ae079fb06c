' Builds serial mails, serial letters and address labels from the records listed in LsvTab, and
' maintains the Chr(7)-separated entries of Db. The mail, letter and label paths each write
' numbered smv files into Ppp. Mails then go on to account selection, while letters and labels are
' printed file by file. The other routines save Db after removing or inserting a field column,
' show and trim the statistics log, and list field names for deletion. Further routines search and
' jump inside RPro, and build the table rows whose trailing "DSN:" number the mail loop reads
' back.
Imports System.IO

Partial Public Class db
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marker strings that are assigned to AbstandH and put at the start of every label line; the
    ''' label loop compares AbstandH against them to decide which column comes next or whether the
    ''' sheet is full.
    ''' </summary>
    Private Const lRandStr As String = "*X010*"
    Private Const SpalteL As String = "*X075*"
    Private Const SpalteM As String = "*X110*"
    Private Const SpalteR As String = "*X145*"


    ''' <summary>
    ''' Writes one smv file per record for mails and letters, or one per filled label sheet,
    ''' numbered from 1000. Pure mail mode then fills LstKonten for account choice; letters and
    ''' labels read the files back in name order and print each one.
    ''' </summary>
    Private Sub SerienMailsZusammenstellen()
        '-------------Löschen der alten Mails----------
        Dim EinE As String
        ' Every top-level smv file in Ppp is removed first, so the print loop later reads only
        ' files written in this run.
        With My.Computer.FileSystem
            For Each EinE In .GetFiles(Ppp, FileIO.SearchOption.SearchTopLevelOnly, "smv*.*")
                .DeleteFile(EinE)
            Next EinE
        End With

        If EtikettenDruckIstAktiv Then
            EtikettenString = ""
        Else
            ' Mail needs an address field (MailFeldI = -1 means none); serial letters are allowed
            ' to continue without one.
            If MailFeldI = -1 And Not SerienBriefIstAktiv Then
                Prompt = "In der DB fehlt das MAIL-Feld!" & ChrW(13) & ChrW(10) & "Der Serienmailversand ist nicht möglich!"
                mld.ShowDialog()
                Exit Sub
            End If

            '-------------Zusammenstellen der Anwender der Serienbriefe----------
            Dim merkI As Boolean = Explorer
            Dim merkJokerES As String = JokerES
            Dim MerkDirektOrdner As String = DirektOrdner
            DirektOrdner = ppEditor
            If EditorOrdner.Length > 0 Then
                DirektOrdner = EditorOrdner
            End If
            ' EditorOrdner is cleared after being taken over once as the start folder.
            EditorOrdner = ""
            Explorer = True
            JokerES = "*.txt"
            SerienMailAktiv = True '-----------------------------SerienMail auf true --------------------------------
            DateiEinfügen.Close()
            DateiEinfügen.ShowDialog()
            DateiEinfügen.Close()
            Explorer = merkI
            JokerES = merkJokerES
            DirektOrdner = MerkDirektOrdner
            ' The err label is shared: the extension check below jumps here to show its own prompt
            ' and clear both mode flags.
            If EDatei = "" Then
                Prompt = "Du hast keine Datei gewählt. Funktion daher nicht möglich!"
err:
                mld.ShowDialog()
                SerienBriefIstAktiv = False
                SerienMailAktiv = False
                Exit Sub
            Else
                ' Only names ending in .txt are accepted, compared case-insensitively through
                ' ToLower.
                If Not EDatei.ToLower.EndsWith(".txt") Then
                    Prompt = "Der gewählte Dateityp ist als Serienmail-Dateiname unzulässig!"
                    GoTo err
                End If
                SerienBriefZusammenstellen()
                ' The subject is asked only in pure mail mode; input that is empty after Trim
                ' aborts and switches mail mode off.
                If SerienMailAktiv And Not SerienBriefIstAktiv Then ' Frage den Betreff nur beim ersten Mal ab
                    IgnorEnter = True
                    EingabeES = "   Welcher Betreff? "
                    WortEingabe.ShowDialog()
                    EingabeES = EingabeES.ToString.Trim
                    If EingabeES = "" Then
                        Prompt = "Bitte einen Betreff für die Mails eingeben!"
                        mld.ShowDialog()
                        SerienMailAktiv = False
                        Exit Sub
                    End If
                End If
            End If

        End If

        ' File numbers start at 1000, giving smv1000.smv, smv1001.smv and so on; with four digits
        ' the name sort in the print loop matches the order of writing.
        Dim smvI As Integer = 1000
        Dim DsN As Integer = 0
        ' The record on screen (R and Feld) is saved here and restored after the loop and on the
        ' early exit for an over-long name.
        Dim MerkR As Long = R, MerkFeld As Array = Feld

        ' Item 0 is skipped, since the list views built in this file put a header row there.
        For i = 1 To LsvTab.Items.Count - 1 'Die Schleife für die Anzahl der Datensätze
            ' The record number is taken from after the last colon, so a row ending "DSN:42" gives
            ' 42; Val yields 0 for text that is not numeric.
            DsN = Val(LsvTab.Items(i).Text.Substring(LsvTab.Items(i).Text.LastIndexOf(":") + 1))
            ' Db(R) is read right after this call, so R must point to the record for DsN at this
            ' point. R and Feld go back to the record on screen after the loop.
            GibtsDieDsn(DsN.ToString)
            Feld = Db(R).Split(Chr(7)) 'Mit der Begrenzung der Felder neu einlesen
            ' Every field but the last is cut at its first Chr(8); appending a Chr(8) first
            ' guarantees IndexOf finds one, so "Berlin" becomes "Berlin" & Chr(8) and is cut back
            ' to "Berlin". The last field, the record number, is left as is.
            For j As Integer = 0 To Feld.Length - 2 'Die Schleife, die über die einzelnen Datenfelder eines DS geht
                Feld(j) &= Chr(8)
                Feld(j) = Feld(j).ToString.Remove(Feld(j).ToString.IndexOf(Chr(8)))
            Next
            If EtikettenDruckIstAktiv Then
                ' Einzelwert(2) counts labels in the current column. With format 0 after 5 labels,
                ' or format 1 after 7, the left column moves on to SpalteM; from SpalteM the sheet
                ' is written out instead. Count 8 steps lRandStr or SpalteM to SpalteL and SpalteL
                ' to SpalteR, while SpalteR jumps to the write-out at wo.
                Select Case Einzelwert(2)
                    Case 5
                        If Einzelwert(0) = 0 Then
                            If AbstandH = SpalteM Then
                                ' Double line breaks are collapsed before the sheet goes to its
                                ' own smv file; the counter and vertical offset restart for the
                                ' next sheet.
                                EtikettenString = EtikettenString.Replace(vbCrLf & vbCrLf, vbCrLf)
                                My.Computer.FileSystem.WriteAllText(Ppp & "smv" & smvI.ToString & ".smv", EtikettenString, False)
                                smvI += 1
                                EtikettenString = ""
                                AbstandH = lRandStr
                                AbstandV = 0
                                Einzelwert(2) = 0
                            Else
                                AbstandH = SpalteM
                                AbstandV = 0
                                Einzelwert(2) = 0
                            End If
                        End If
                    Case 7
                        If Einzelwert(0) = 1 Then
                            If AbstandH = SpalteM Then
                                EtikettenString = EtikettenString.Replace(vbCrLf & vbCrLf, vbCrLf)
                                My.Computer.FileSystem.WriteAllText(Ppp & "smv" & smvI.ToString & ".smv", EtikettenString, False)
                                smvI += 1
                                EtikettenString = ""
                                AbstandH = lRandStr
                                AbstandV = 0
                                Einzelwert(2) = 0
                            Else
                                AbstandH = SpalteM
                                AbstandV = 0
                                Einzelwert(2) = 0
                            End If
                        End If
                    Case 8
                        If AbstandH = SpalteR Then GoTo wo
                        If AbstandH = SpalteL Then
                            AbstandH = SpalteR
                            Einzelwert(2) = 0
                        Else
                            AbstandH = SpalteL
                            Einzelwert(2) = 0
                        End If
                        AbstandV = 0
                        Exit Select
                    Case 597
wo:
                        EtikettenString = EtikettenString.Replace(vbCrLf & vbCrLf, vbCrLf)
                        My.Computer.FileSystem.WriteAllText(Ppp & "smv" & smvI.ToString & ".smv", EtikettenString, False)
                        smvI += 1
                        EtikettenString = ""
                        AbstandH = lRandStr
                        AbstandV = 0
                        Einzelwert(2) = 0
                End Select
                Dim Absender As String = ""
                ' NeueZeileBerechnen is called before each label line is added, and YString is put
                ' at the start of each of those lines.
                NeueZeileBerechnen() ' ----------------------->
                ' Einzelwert(1) chooses the first line (sender caption, bare position, or the
                ' BLINDENSENDUNG mark); any other value leaves Absender empty.
                Select Case Einzelwert(1)
                    Case 0 'kein Absender
                        Absender = YString & AbstandH & "Absender:"
                        NeueZeileBerechnen() ' ----------------------->
                    Case 1 'PC-Zeile
                        Absender = YString & AbstandH
                        NeueZeileBerechnen() ' ----------------------->
                    Case 2 'Blinde Sendung
                        Absender = YString & AbstandH & "BLINDENSENDUNG"
                        NeueZeileBerechnen() ' ----------------------->
                End Select

                Dim Etikett As String ' jeweils ein Element aus dem Brief wird in das Label Etikett eingefügt.
                Etikett = Absender & vbCrLf & YString & AbstandH & Feld(AnredeFeld).ToString & vbCrLf
                NeueZeileBerechnen() ' ----------------------->

                Etikett &= YString & AbstandH & Feld(VornameFeld).ToString & " " & Feld(Zunamefeld).ToString & vbCrLf

                ' The c/o line, and its extra NeueZeileBerechnen call, appear only when that field
                ' is not empty.
                If Not Feld(cOFeld).ToString = "" Then
                    NeueZeileBerechnen() ' ----------------------->
                    Etikett &= YString & AbstandH & Feld(cOFeld).ToString & vbCrLf
                End If

                NeueZeileBerechnen() ' ----------------------->
                Etikett &= YString & AbstandH & Feld(StraßeFeld).ToString & vbCrLf

                NeueZeileBerechnen() ' ----------------------->
                Etikett &= YString & AbstandH & Feld(OrtsFeld).ToString

                ' Only format 2 checks the name length; for example 15 + 20 = 35 characters
                ' exceeds 33, so label mode ends with R and Feld restored and no files printed.
                If Einzelwert(0) = 2 And Len(Feld(VornameFeld)) + Len(Feld(Zunamefeld)) > 33 Then
                    'Prüfung, ob Vor- und Zunamen nicht länger als 33 Zeichen gesamt sind
                    Prompt = "Das Etikett an:" & vbCrLf & Feld(AnredeFeld).ToString & vbCrLf & Feld(VornameFeld).ToString & " " & Feld(Zunamefeld).ToString & vbCrLf
                    Prompt &= "passt nicht auf das Etikett." & vbCrLf
                    Prompt &= "Vor- und Zuname dürfen maximal 33 Zeichen nicht übersteigen." & vbCrLf
                    Prompt &= "Nutze zusätzlich das C.O-Feld!"
                    mld.ShowDialog()
                    EtikettenDruckIstAktiv = False
                    R = MerkR : Feld = MerkFeld
                    Exit Sub
                End If

                Etikett &= vbCrLf
                ' A line made only of the AbstandH marker becomes a true empty line.
                Etikett = Etikett.Replace(vbCrLf & AbstandH & vbCrLf, vbCrLf) 'Leerzeilen mit ABstandH durch echte Leerzeilen ersetzen
                EtikettenString &= Etikett

                Einzelwert(2) += 1 'Das 2. Element ist das Spaltenfeld, das nach jedem Eintrag um eine Einheit erhöht wird.
                ' The vertical offset grows with the count in the column; after the third label it
                ' is 3 * EtikettenHöhe.
                AbstandV = EtikettenHöhe * Einzelwert(2)
            Else
                SerienBriefZusammenstellen()

                Dim Str As String = If(MailFeldI = -1, "", Feld(MailFeldI).ToString)
                Str = Str.Replace(Chr(7), "")
                Str = Str.Replace(Chr(8), "")
                Str = Str & Chr(7) & EingabeES & Chr(7) 'Neuen Betreff hinzufügen
                If SerienBriefIstAktiv Then Str = ""
                My.Computer.FileSystem.WriteAllText(Ppp & "smv" & smvI.ToString & ".smv", Str & DruckES, False)
                smvI += 1
            End If
        Next
        R = MerkR : Feld = MerkFeld
        TxtStatus.Visible = False

        ' Only pure mail mode continues with account selection, since letters and labels are
        ' printed below instead.
        If Not SerienBriefIstAktiv And Not EtikettenDruckIstAktiv Then 'Muss am Ende kommen, da auch Serienbriefe und Etiketten hier nicht gesendet werden sollen
            Prompt = "Die Serienmails sind zusammengestellt." & ChrW(13) & ChrW(10) & "Im nächsten Schritt wähle mit den Pfeiltasten das Absenderkonto und" & ChrW(13) & ChrW(10) & "beende Deine Auswahl mit Enter."
            mld.ShowDialog()
            Prompt = ""
            mld.Close()
            LstKonten.Items.Clear()
            Dim MeinFile As String
            ' One entry is listed per account file from Kontodateien; with none, mail mode is
            ' switched off and nothing is selected.
            For Each MeinFile In Kontodateien()
                LstKonten.Items.Add("Über das " & My.Computer.FileSystem.GetFileInfo(MeinFile).Name)
            Next
            If LstKonten.Items.Count = 0 Then
                SerienMailAktiv = False
                Prompt = "Du musst zuerst ein Mailkonto einrichten!"
                mld.ShowDialog()
                Exit Sub
            End If
            LsvTab.Visible = False
            LstKonten.Visible = True
            LstKonten.SelectedIndex = 0
            LstKonten.Focus()
        End If

        ' Mail mode skips printing; at etikettenRest the label flag is false, so the routine ends
        ' there.
        If Not SerienBriefIstAktiv Then
            GoTo etikettenRest
        End If
nextBrief:
        Dim zähler As Integer = 0
        ' The files are read in path order and passed one at a time through DruckES to
        ' Form1.Druck. In label mode the directory is counted again after each print, to prompt
        ' for a new sheet while files remain.
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(Ppp, FileIO.SearchOption.SearchTopLevelOnly, "smv*.*").OrderBy(Function(d) d)
            DruckES = My.Computer.FileSystem.ReadAllText(foundFile)
            Form1.Druck()
            zähler += 1
            If EtikettenDruckIstAktiv And My.Computer.FileSystem.GetFiles(Ppp, FileIO.SearchOption.SearchTopLevelOnly, "smv*.*").Count > zähler Then
                Prompt = "Bitte das nächste Etikettenblatt einlegen"
                mld.ShowDialog()

            End If
        Next
        ' After printing, all mode flags are cleared, so falling through into etikettenRest does
        ' nothing.
        EtikettenDruckIstAktiv = False
        SerienBriefIstAktiv = False
        SerienMailAktiv = False
        Form1.PrinterDialogNichtZeigen = False
        Xk()
etikettenRest:
        ' Labels arrive here first: the last partly filled sheet is written out and
        ' SerienBriefIstAktiv is set so that nextBrief prints all sheets.
        If EtikettenDruckIstAktiv Then
            EtikettenString = EtikettenString.Replace(vbCrLf & vbCrLf, vbCrLf)
            My.Computer.FileSystem.WriteAllText(Ppp & "smv" & smvI.ToString & ".smv", EtikettenString, False)
            SerienBriefIstAktiv = True
            GoTo nextBrief
        End If
    End Sub
    ''' <summary>
    ''' Asks through sna whether to save changes and calls Korrektur on OK; databases whose name
    ''' starts with the pppSecurity path skip the question. Geändert is cleared on every path.
    ''' </summary>
    Private Sub Sicherheit()
        ' Bei Pflege der KontaktDB und der Smv-DB darf es keine Sondersicherung oder -Wiederherstellung geben.
        If dBName.ToLower.StartsWith(pppSecurity.ToLower) Then
            Geändert = False
            Exit Sub
        End If
        sna.DialogResult = System.Windows.Forms.DialogResult.None
        If Geändert Then ' Ist die DB geändert?
            sna.ShowDialog() 'Speichern?
            If sna.DialogResult = System.Windows.Forms.DialogResult.OK Then
                Korrektur()
            End If
        End If
        Geändert = False
    End Sub
    ''' <summary>
    ''' Names without a backslash are taken relative to AktVerz. Mode 2 is
    ''' AudioPlayMode.BackgroundLoop, so the sound repeats without blocking until stopped, and a
    ''' failed play stops any sound.
    ''' </summary>
    Private Sub SoundOhneEnde(ByVal melodie As String)
        'Sound abspielen, jedoch ohne zu warten
        If Not melodie.Contains(ChrW(92)) Then melodie = AktVerz & melodie
        Dim Option2 As Integer = 2
        Try
            My.Computer.Audio.Play(melodie, Option2)
        Catch
            My.Computer.Audio.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: collect fields, honour the one-shot NichtSpeichern skip, and
    ''' blank the entry when a record is deleted. Then a pending field column is removed or inserted
    ''' in every entry 1..Total, and Db is sorted and written out.
    ''' </summary>
    Private Sub Speichern()
        If KeineFelderSammeln = False Then AlleFeldersammeln()
        If NichtSpeichern Then
            NichtSpeichern = False 'Dieser Zwang scheint ganz gut zu sein. Bei der Korrektur wurde gespeichert und die Meldung DB verändert kam trotzdem
            Exit Sub
        End If
        If DSLöschen Then
            Db(R) = ""
            DSLöschen = False
            NichtSpeichern = False
        End If
        'Muss am Anfang stehen!!!!

        'Löschen eines Feldes
        If Not KillFeldIndex = -1 Then
            ' The field to remove is located by counting Chr(7) separators, and it is cut from its
            ' leading separator up to the next one. With KillFeldIndex 2, "A"&7&"B"&7&"C" sets
            ' merk 1 at the first separator and at the second calls Remove(1, 2), giving
            ' "A"&7&"C".
            Dim SpeichertKorr As Integer = 0
            Dim i As Long
            For i = 1 To Total
                Dim fcount As Integer = 0
                Dim merk As Integer = -1
                For j As Integer = 1 To Db(i).Length - 1
                    If Db(i).Substring(j, 1) = Chr(7) Then
                        fcount += 1
                        ' For the first field no leading separator exists, so the removal starts
                        ' at 0 and takes one more character; "A"&7&"B" gives Remove(0, 2) and
                        ' leaves "B".
                        If KillFeldIndex = 1 Then
                            merk = 0
                            SpeichertKorr = 1
                        End If
                        If merk <> -1 Then
                            Db(i) = Db(i).Remove(merk, j - merk + SpeichertKorr) ' Aufgrund der obigen Korrektur bei KillFeldindex = 1
                            Exit For
                        End If
                    End If
                    If fcount + 1 = KillFeldIndex And merk = -1 Then
                        merk = j
                    End If
                Next
            Next
            KillFeldIndex = -1
            MerkDirAktuellenFeldIndex = 0
        End If

        ' A new empty field, holding only Chr(8), is inserted before the separator that ends field
        ' NeuerFeldIndex - 1. With index 2, "A"&7&"B" becomes "A"&7&8&7&"B", while index 1 just
        ' prepends a separator.
        If Not NeuerFeldIndex = -1 Then ' Einfügen eines Leerfeldes
            Dim merk As Integer = 0
            For k As Integer = 1 To Total
                Dim merk2 As Integer = 1
                For i = 1 To Db(k).Length
                    If NeuerFeldIndex = 1 Then
                        Db(k) = Chr(7) & Db(k)
                        Exit For
                    End If
                    If Db(k).Substring(i, 1) = Chr(7) Then merk2 += 1
                    If merk2 = NeuerFeldIndex Then 'Einfügen in DB
                        Db(k) = Db(k).Insert(i, Chr(7) & Chr(8))
                        Exit For
                    End If
                Next
            Next
            NeuerFeldIndex = -1
        End If

        Array.Sort(Db)
        WegSchreiben()
        ' An upload is flagged only for the contact database in online mode 1 when pW is not
        ' empty.
        If KontaktDBAktiv And KontakteOnlineI = 1 And pW <> "" Then
            KontaktUploadIstNötig = True
        End If
    End Sub
    ''' <summary>
    ''' Writes the Text of each LSVVorname item on its own line, replacing any earlier
    ''' vornamen-anrede.txt in PpVerschiedenes.
    ''' </summary>
    Private Sub SpeicherVornamen()
        ' Offensichtlich wird die Funktion Speichern nicht getriggert
        Dim Vornamen As String = ""
        Using writer As New StreamWriter(PpVerschiedenes & "vornamen-anrede.txt")
            For i As Integer = 0 To LSVVorname.Items.Count - 1
                writer.Write(LSVVorname.Items(i).Text)
                writer.WriteLine()
            Next
            writer.Close()
        End Using

    End Sub
    ''' <summary>
    ''' The log is Chr(7)-separated with a trailing separator, so the last split piece is empty and
    ''' Length - 2 indexes the last entry. Above 1001 entries it is cut back to its first 500 and
    ''' rewritten; for example 1200 entries give Length 1201, and 1199 &gt; 1000.
    ''' </summary>
    Private Sub StatistikZeigen()
        If Not File.Exists(DbNameStatistik) Then Exit Sub
        Dim theLog As String = File.ReadAllText(DbNameStatistik)
        Dim theLog1 As Array = theLog.ToString.Split(Chr(7))
        If theLog1.Length - 2 > 1000 Then
            theLog = ""
            For i As Integer = 0 To 499
                theLog &= theLog1(i).ToString & Chr(7)
            Next
            theLog1 = theLog.ToString.Split(Chr(7))
            File.WriteAllText(DbNameStatistik, theLog)
        End If
        LsvTab.Items.Clear()
        LsvTabellenIndex = 0   ' as in TabelleZusammenstellen
        LsvTab.Sorting = SortOrder.None
        ' The header goes in as item 0, which loops over LsvTab skip.
        TabellenKopf = " " & Chr(7) & "Datum/Uhrzeit  Aktion  Erstes Feld  DSN:"
        LsvTab.BeginUpdate()
        LsvTab.Items.Add(TabellenKopf)
        For h = 0 To theLog1.Length - 2
            LsvTab.Items.Add(theLog1(h).ToString)
        Next
        LsvTab.EndUpdate()
        RDS.Visible = False
        TxtStatus.Text = (LsvTab.Items.Count - 1).ToString & " Elemente gefunden."
        LsvTab.Visible = True
        Refresh()
        LsvTab.Focus()
        If LsvTab.Items.Count > 1000 Then 'Bei großer Elementzahl nicht löschen
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Fills LstFNamen with field names 1..FMenge, adding the delete question unless FeldSprung is
    ''' set. In the contact database, unless F4 was pressed, the fixed contact fields are hidden;
    ''' they are matched with surrounding spaces so only whole names count.
    ''' </summary>
    Private Sub StellDichInDieFeldNamen()
        Dim RichText0 As String = " Feld aus der DB endgültig löschen?"
        If FeldSprung Then RichText0 = ""
        LstFNamen.Items.Clear()
        For i As Integer = 1 To FMenge

            If KontaktDBAktiv And Not F4Gedrückt Then
                If (" Anrede Vorname Zuname Telefon-Privat Telefon-Büro " & ChrW(13) & ChrW(10) & " Fax Mobil Mail Geburtstag Hochzeitstag Gedenktag ").Contains(" " & fName(i).ToString & " ") Then Continue For
            End If

            LstFNamen.Items.Add(fName(i) & RichText0)
        Next
        ' One entry or fewer means nothing that can be deleted is listed, so FeldSprung is cleared
        ' and the list is not shown.
        If LstFNamen.Items.Count < 2 Then ' Nur der Index oder nur der Index und der T-Strich
            FeldSprung = False
            Prompt = "Keine zu löschenden Felder verfügbar!"
            mld.ShowDialog()
            Exit Sub
        End If
        RDS.Visible = False
        TxtStatus.Text = ""
        TxtStatus.Visible = False
        LstFNamen.Visible = True
        SupressSound = True ' um bei Ersatz -> Löschung des Restes des Feldes einen Signalton aussetzen
        LstFNamen.Focus()
    End Sub
    ''' <summary>
    ''' Moves the caret to the next line starting with "Sub " after the caret. If the search fails
    ''' it restarts from position 0 and notes the wrap, and a wrap plays a sound when ErstesElementI
    ''' is 1.
    ''' </summary>
    Private Sub SubAnspringen()

        If Not RPro.Text.Contains(ChrW(10) & "Sub ") Then
            xf()
            Exit Sub
        End If
        Dim SelS As Integer
        Dim subfound As Boolean
        Do
            SelS = Finde(RPro, ChrW(13) & "Sub ", RPro.SelectionStart + 1, RPro.Text.Length, RichTextBoxFinds.MatchCase)
            If SelS = -1 Then
                RPro.SelectionStart = 0
                subfound = True
            Else
                Exit Do
            End If
        Loop ' Bis "Sub" gefunden ist
        ' The caret is advanced by one, past the carriage return that the search pattern includes.
        RPro.SelectionStart = RPro.SelectionStart + 1
        Xk()
        If subfound Then
            subfound = False
            If ErstesElementI = 1 Then
                Form1.Snd("erstesdatenfeld.wav")
            End If
        End If
    End Sub
    ''' <summary>
    ''' After F3 the previous search word is reused without asking; otherwise the input dialog opens
    ''' with the previous word already shown.
    ''' </summary>
    Private Sub SuchInRPro()
        If KommeVonF3 And SuchWort <> Nothing Then
            'Taste schon zuvor mit Escape deaktiviert
        Else
            SupressSound = True
            EingabeES = "        Suche nach: " & SuchWort
            WortEingabe.ShowDialog()
            SuchWort = EingabeES
        End If
        KommeVonF3 = False
        SuchWort = SuchWort.ToLower
        If SuchWort.Trim = "" Then ' Falls die Eingabe nur aus Blanks besteht:
            ' Nix passiert
        Else
            ' Line-start search prefixes a carriage return, so only text at the start of a line
            ' matches.
            If ZeilenAnfangssucheIstAktiv Then If Not SuchWort.StartsWith(ChrW(13)) Then SuchWort = ChrW(13) & SuchWort
            ' Searching begins one character after the caret, so repeating the search finds the
            ' next match rather than the current one.
            Dim selS As Integer = Finde(RPro, SuchWort, RPro.SelectionStart + 1, RPro.Text.Length, RichTextBoxFinds.None)
            If selS = -1 Then xf()
        End If
    End Sub
    ''' <summary>
    ''' Builds one LsvTab row from the columns named in SsF, each taken from the record at the
    ''' position where fName matches. Each value is trimmed, cut at Chr(8) and shown as "." when
    ''' empty, and values are joined with two spaces, ending with "DSN:" and the record number.
    ''' </summary>
    Private Sub TabellenZeileZusammenstellen(ByVal FoundDs As Integer)
        ' A local Feld: the form's Feld holds the record on screen, whose fields a later save and
        ' the other pages take from it.
        Dim Feld As Array = Db(FoundDs).Split(Chr(7))
        Dim Datenausgabe As String = ""
        For i = 0 To SsF.Length - 2
            'Mit Zuweisung c nach der Position in der DB
            Dim c As Integer = -1
            ' fName is counted from 1 and Feld from 0, so a match with fName(c + 1) uses Feld(c).
            ' If no name matches within FMenge, DbIstKaputt is set and no row is added.
            Do
                c += 1
                If c = FMenge Then 'Wenn loop durchLaufen, DB nicht in Ordnung, daher out.
                    DbIstKaputt = True
                    Exit Sub
                End If
            Loop Until SsF(i) = fName(c + 1)
            ' A record with fewer fields than the column index throws, and that column is then
            ' left out of the row.
            Try
                Dim dd As String = Feld(c).ToString.Trim
                If dd.Contains(ChrW(8)) Then
                    dd = dd.Remove(dd.IndexOf(ChrW(8)))
                End If

                If dd = "" Then dd = "."
                Datenausgabe &= dd.Trim & "  "
            Catch ex As Exception
            End Try
        Next
        LsvTab.Items.Add(Datenausgabe & "DSN:" & Feld(Feld.Length - 1).ToString)
    End Sub
End Class
