' Handles record navigation, an HTML export of the contacts with an FTP upload, and the commands
' of two context menus on this form. Record actions first call Sicherheit and stop if
' BackgroundWorker1 is busy or the sna dialog was cancelled. Messages are passed through the
' shared Prompt string, which must be set before mld or JaNein is shown. Both menu handlers
' dispatch on the clicked item's text, so a renamed menu entry must also be renamed in its Case.
' The block commands share MarkeEins, BisI, ImFeldStart, ImFeldLänge and BlockInhalt with the code
' that sets the block start.
Imports System.ComponentModel
Imports System.Text

Partial Public Class db
    Inherits Form

#Region "Dim"

    ''' <summary>
    ''' Field names are read 1-based: field index f4 uses fName(f4 + 1), and the command check runs
    ''' 1 to FMenge.
    ''' </summary>
    Private fName As Array
    ''' <summary>
    ''' Menu item text, compared directly in cm_ItemClicked.
    ''' </summary>
    Private Const ZaF As String = "Überblick aller Feiertage"

    Const DTZeigenC As String = "Dauertermine zeigen"


#End Region

#Region "ChronVor, ChronZurück"

    ''' <summary>
    ''' Scans upward from the current Dsn + 1 to GrößteDsn and shows the first number for which
    ''' GibtsDieDsn sets DsnVorhanden. For example, with current 5, 6 missing and 7 present, record
    ''' 7 is shown. If none is found, focus returns to RDS and xf runs.
    ''' </summary>
    Private Sub ChronVor() ' Such nach größerer Dsn in Dsn()
        Sicherheit()
        If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        Dim A As Integer, Y As Integer = Dsn.Item(R) + 1
        For A = Y To GrößteDsn
            GibtsDieDsn(A)
            If DsnVorhanden = False Then Continue For
            ZeigDs(R, bs)
            Exit Sub
        Next
        RDS.Focus()
        xf()
    End Sub

    ''' <summary>
    ''' Mirror of ChronVor: scans downward from Dsn - 1 to 0 and shows the first existing number.
    ''' </summary>
    Private Sub ChronZurück() ' Fester Wert in Dsn(R), aber Suche nach nächst kleineren vorne
        Sicherheit()
        If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        Dim Y As Integer = Dsn.Item(R) - 1, B As Integer
        For B = Y To 0 Step -1
            GibtsDieDsn(B)
            If DsnVorhanden = False Then Continue For
            ZeigDs(R, bs)
            Exit Sub
        Next
        RDS.Focus()
        xf()
    End Sub

#End Region

#Region "Html Datei erstellen"
    ''' <summary>
    ''' Walks Db(0 to 256000), skipping empty slots, and splits each entry on Chr(7) into Feld. A
    ''' heading is started whenever the first letter of field 0 changes. Only surname, first name,
    ''' phone, mobile, mail and the Geb field are written, each as its field name and value. The
    ''' text after the first Chr(8) in a field is cut off before output.
    ''' </summary>
    Private Sub CloudHtmlErstellen()
        Dim U As Long, DateiNr As Integer, HtmlBody As String, Buchst As String, auswahl As String, f4 As Integer
        HtmlBody = "<html>" + vbNewLine + "<Body>" + vbNewLine + "<h1>Meine Easys-Kontakte</h1>" + vbNewLine + "<p>" + vbNewLine
        Buchst = ""
        auswahl = " "
        For U = 0 To 256000
            If Db(U) = Nothing Then Continue For
            Feld = Db(U).ToString.Split(Chr(7))
            If Feld(0).ToString.Substring(0, 1) <> Buchst Then
                Buchst = Feld(0).ToString.Substring(0, 1)
                HtmlBody = HtmlBody + "<br><h1>BUCHSTABE   " + Buchst + " </h1><br>"
            End If
            For f4 = 0 To FMenge - 1
                Dim pos As Integer = Feld(f4).ToString.IndexOf(Chr(8))
                If Not pos = -1 Then Feld(f4) = Feld(f4).ToString.Remove(pos)
                If Feld(f4).ToString = "" Then
                    ' An empty first-name field still ends the line, so the next entries don't run
                    ' on after the surname's comma.
                    If f4 = VornameK Then HtmlBody = HtmlBody + "<br> "
                ElseIf f4 = ZunameK Or f4 = VornameK Or f4 = TelPrivatK Or f4 = TelBüroK Or f4 = MobilK Or
                    f4 = MailK Or f4 = GebK Then
                    auswahl = "   " + fName(f4 + 1).ToString + " " + Feld(f4).ToString
                    ' The surname is followed by a comma so the first name stays on the same line.
                    If f4 = ZunameK Then
                        HtmlBody = HtmlBody + auswahl + ", "
                    Else
                        HtmlBody = HtmlBody + auswahl + "<br> "
                    End If
                End If
            Next
            HtmlBody = HtmlBody + "<br>"
        Next
        HtmlBody = HtmlBody + "</p>" + vbNewLine
        HtmlBody = HtmlBody + "</body>" + vbNewLine
        HtmlBody = HtmlBody + "</html>" + vbNewLine
        ' Cleans up the padding from auswahl. For a first-name field labelled Vorname, ",
        ' Vorname Anna" becomes ", Vorname Anna" after both replaces, and then ", Anna" after the
        ' third.
        HtmlBody = HtmlBody.Replace("   ", " ")
        HtmlBody = HtmlBody.Replace("  ", " ")
        HtmlBody = HtmlBody.Replace(", Vorname", ",")
        ' Legacy VB file I/O: FreeFile gives a free file number, and Print writes the whole HTML
        ' string to KontaktDbFürCloud.
        DateiNr = FreeFile()
        FileOpen(DateiNr, KontaktDbFürCloud, OpenMode.Output)
        Print(DateiNr, HtmlBody)
        FileClose(DateiNr)
        Try
            If System.IO.File.Exists(KontaktDbFürCloud) Then
                ' Uploads the HTML and deletes the local copy. It then writes the current time as
                ' an OLE Automation date to kontakte.daten.upl and uploads that file and
                ' kontakte.daten, all named with the pW prefix. Any exception ends the sequence
                ' silently, so later uploads are skipped.
                My.Computer.Network.UploadFile(KontaktDbFürCloud, "ftp://FTP_USER@cloud.example/" + pW + "k.html", "FTP_USER", "FTP_PASSWORD")
                Kill(KontaktDbFürCloud)
                Prompt = DateTime.Now.ToOADate().ToString
                System.IO.File.WriteAllText(PpDaten + "kontakte.daten.upl", Prompt)
                My.Computer.Network.UploadFile(PpDaten + "kontakte.daten.upl", "ftp://FTP_USER@cloud.example/" + pW + "k.upl", "FTP_USER", "FTP_PASSWORD")
                My.Computer.Network.UploadFile(PpDaten + "kontakte.daten", "ftp://FTP_USER@cloud.example/" + pW + "k.pc", "FTP_USER", "FTP_PASSWORD")
            End If
        Catch
        End Try
    End Sub


#End Region
#Region "cm_ItemClicked"
    ''' <summary>
    ''' ToolStripItem.ToString returns the item text, so literal cases must match the menu text
    ''' exactly, including the shortcut hints and spacing.
    ''' </summary>
    Private Sub cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cm.ItemClicked
        cm.Close()
        Dim ob As String = e.ClickedItem.ToString
        Select Case ob
            Case DbAutoCheckC
                IgnorEnter = True
                ' DbAutoCheck 0 gives " aktivieren?" and 1 gives " deaktivieren?". The result is
                ' reset to None first, so a Yes left over from an earlier dialog can't toggle the
                ' setting.
                If DbAutoCheck = 0 Then Tmp = " " Else Tmp = " de"
                JaNein.DialogResult = Windows.Forms.DialogResult.None
                Prompt = DbAutoCheckC + Tmp + "aktivieren?"
                JaNein.ShowDialog()
                If JaNein.DialogResult = Windows.Forms.DialogResult.Yes Then
                    If DbAutoCheck = 1 Then DbAutoCheck = 0 Else DbAutoCheck = 1
                End If
            Case "Globale Websuche für Fokuswort oder markierten Text  Strg+G"
                GoogleSuche()

            Case DTZeigenC
                ErstelleUndZeigeDauertermine()

            Case "Programme / FAQs"
                ' The word at the caret is handed to MyApps through RskEs. The dialog's chosen
                ' text is inserted only when it sets GibMyAppsVarAus, and the flag is cleared
                ' right away.
                HolFokuswort(RDS.Text, RDS.SelectionStart)
                RskEs = FokusWort
                MyApps.ShowDialog()
                If GibMyAppsVarAus = True Then
                    GibMyAppsVarAus = False
                    DruckES = MyAppsVar
                    FügeTextEin()
                End If

            Case "Druckvorschau   Strg+Umschalt+P"
                DruckvorschauSub()

            Case "Drucken   Strg+P"
                AusdruckenDB()

            Case "Speichern   Strg+S"
                Korrektur()

            Case NeuerDs
                NeuenDsAnlegen()
            Case "Mail schreiben   Strg+M"
                AlsMailVersenden()

            Case TerminzumDS
                Sicherheit()
                If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
                ' The value is Chr(7), the database file name without its folder, a colon and the
                ' record number, e.g. Chr(7) + "adressen.db:42".
                DbNameUndDSNFürTermin = Chr(7) + My.Computer.FileSystem.GetFileInfo(dBName).Name + ":" + Dsn(R).ToString
                Termin.ShowDialog()

            Case "Speichere Datensatz für ExportTabelle   Strg+Umschalt+S"
                BehaltRFürTabelle()

            Case StatistikC

                StatistikZeigen()

            Case "Tabellenaufbau der markierten Datensätze   Strg+Umschalt+Z"
                ' The table is built only when records were marked before.
                If BehaltR.Count > 0 Then
                    MachDSTabelle = True
                    TabelleZusammenstellen()
                End If

            Case pdl
                ' A field name clashes if the command list holds it at the start of a line
                ' followed by a space. The first clash is reported and the program file is not
                ' loaded.
                AlleBefehle = System.IO.File.ReadAllText(Ppp + "befehlsliste.txt")
                SupressSound = False
                Dim n As Integer
                For n = 1 To FMenge
                    If AlleBefehle.ToLower.Contains(Chr(10) + fName(n).ToString.ToLower + " ") Then
                        Prompt = "Der Feldname " + ChrW(34) + fName(n).ToString + ChrW(34) + " ist ein Programmierbefehl." + vbNewLine +
                        "Bitte ändere den Feldnamen, sonst ist eine Programmierung nicht möglich!"
                        mld.ShowDialog()
                        Exit Sub
                    End If
                Next
                If AlleBefehle.ToLower.Contains(Chr(10)) Then Prompt = "Programmierbefehle sind als Variablennamen unzulässig!"
                PDateiLaden()
                Lsv.Visible = False
            Case VornamenSpeichern
                ' Requires an existing Anrede field holding "Frau" or "Herrn" and a non-empty
                ' first name.
                If VornameFeldIstAktiv = True Then
                    If AnredeFeld = -1 Then
                        Prompt = "Das Anrede-Feld  existiert nicht!"
                        mld.ShowDialog()
                        Exit Sub
                    End If
                    Sicherheit()
                    If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
                    Dim anrede As String = Feld(AnredeFeld).ToString.Trim, Vornam As String = Feld(VornameFeld).ToString.Trim,
                        w As Integer
                    If Not anrede = "Frau" And Not anrede = "Herrn" Or Vornam = "" Then
                        Prompt = "Im Anredefeld muss " + ChrW(34) + "Herrn" + ChrW(34) + " oder " + ChrW(34) + "Frau" + ChrW(34) + " stehen" + vbNewLine +
                            "das Anrede-Feld muss einen Namen enthalten!"
                        mld.ShowDialog()
                        Exit Sub
                    End If
                    ' Entries are stored as first name, two spaces and the Anrede, e.g. "Anna
                    ' Frau". An exact duplicate leaves the list unchanged and is not saved again.
                    Vornam = Vornam + "  " + anrede
                    For w = 0 To LSVVorname.Items.Count - 1
                        If LSVVorname.Items(w).Text = Vornam Then Exit Sub
                    Next
                    LSVVorname.BeginUpdate()
                    LSVVorname.Items.Add(Vornam)
                    LSVVorname.EndUpdate()
                    SpeicherVornamen()
                    Call Xk()
                End If
            Case Alphabetrückwärts
                f11()
            Case Alphabetvorwärts
                F12()
            Case ChronolRückwärts
                ChronZurück()
            Case ChronolVorwärts
                ChronVor()
            Case ZeigDieDsn
                F6()
            Case AnfangDerDb
                a()
            Case EndeDerDb
                eTaste()

            Case GInsFeld

                FeldSprung = True
                F4Gedrückt = True
                StellDichInDieFeldNamen()

            Case JüngsterDS
                Sicherheit()
                If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
                ' Jumps to the highest record number, with bs forced to 1.
                GibtsDieDsn(GrößteDsn)
                bs = 1
                ZeigDs(R, bs)

            Case ÄltesterDS
                ÄDokument()

            Case "Suche nach       Strg+F "
                TextsucheVorwärts()

            Case "Tabellenaufbau   F1 "
                Sicherheit()
                If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
                SupressSound = True
                ' EingabeES presets the text for the WortEingabe dialog before the table is built.
                EingabeES = "Tabellenaufbau   F1 "
                WortEingabe.ShowDialog()
                TabelleZusammenstellen()

            Case TabellenAufbauMitFiltern

                FilterTabelle()

            Case FeldErweiterungC

                ZeigFeldErweiterung()

            Case FeldHilfeMenü

                HilfsTextZumAktuellenFeld()

            Case "Bearbeitungsoptionen ..."
                CMX.Show()
                CMX.Items(0).Select()
            Case "Verlauf rückwärts   Alt+Pfeillinks"
                VRückwärts()
            Case "Verlauf vorwärts   Alt+Pfeilrechts"
                VVorwärts()

            Case "Weitersuchen      F3"
                ' Marks the search as a continuation, so TextsucheVorwärts can tell F3 from a new
                ' search.
                KommeVonF3 = True
                TextsucheVorwärts()
            Case ZeigNurFeldErwDatensätzeC
                ' Lists records 1 to Total that contain a Chr(8) other than one directly before a
                ' field separator. For example, "A" + Chr(8) + Chr(7) is not listed, but "A" +
                ' Chr(8) + "x" is. Record numbers are stored as strings in BehaltR.
                BehaltMax = 0
                BehaltR.Clear()
                Dim Nr As Integer
                For Nr = 1 To Total
                    EingabeES = Db(Nr).ToString.Replace(Chr(8) + Chr(7), "")
                    If EingabeES.Contains(Chr(8)) Then BehaltR.Add(Nr.ToString)
                Next
                If Not BehaltR.Count = 0 Then
                    MachDSTabelle = True
                    TabelleZusammenstellen()
                Else
                    Prompt = "In der DB sind keine Felderweiterungen!"
                    mld.ShowDialog()
                End If
            Case ZaF

                Prompt = ""
                Dim lst As New List(Of String)
                For Each s As String In ArrayAllerFeiertage
                    lst.Add(s)
                Next
                For Each Linie As String In lst
                    ' Each holiday line starts with a 5-digit OLE Automation day number followed
                    ' by its text. It is shown as the abbreviated weekday, the short date, two
                    ' spaces and the text.
                    Dim i As Integer = CInt(Linie.Substring(0, 5)), d As Date = Date.FromOADate(i)
                    Linie = Format(d, "ddd.") + d.ToShortDateString + "  " + Linie.Substring(5, Linie.Length - 5)
                    Prompt = Prompt + Linie + vbNewLine
                Next
                mld.ShowDialog()
                Call Xk()

        End Select
    End Sub

    ''' <summary>
    ''' Enter inside the menu sets IgnorEnter, the same flag the DbAutoCheck case sets before its
    ''' dialog.
    ''' </summary>
    Private Sub cm_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles cm.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Enter
                IgnorEnter = True
        End Select
    End Sub
#End Region

#Region "ContextMenu für die Blockbefehle im Textfeld"
    ''' <summary>
    ''' Unless the block came from Ctrl+A, the block end is the current field (Linie + Abfeld), and
    ''' the two markers are swapped if needed. For example, MarkeEins 5 and end 2 become 2 and 5.
    ''' </summary>
    Private Sub CmBlock_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmBlock.ItemClicked
        CmBlock.Close()
        If KommeVonStrgA = False Then
            BisI = Linie + Abfeld
            If BisI < MarkeEins Then
                Dim Tausch As Integer = MarkeEins
                MarkeEins = BisI
                BisI = Tausch
            End If
            BsInsArray()
            BlockInhalt = ""
            ImFeldLänge = RDS.SelectionStart - ImFeldStart
            ' If the caret lies before the start, the start moves to the caret and the length
            ' becomes positive. For example, start 10 and caret 4 become start 4 and length 6.
            If ImFeldLänge < 0 Then ImFeldStart = RDS.SelectionStart : ImFeldLänge = -ImFeldLänge
            ' Inside one field the block runs between ImFeldStart and the caret. Across fields it is
            ' the whole fields MarkeEins..BisI, each ending in LF.
            If MarkeEins = BisI Then
                BlockInhalt = RDS.Text.Substring(ImFeldStart, ImFeldLänge)
                RDS.SelectionStart = ImFeldStart
                RDS.SelectionLength = ImFeldLänge
            Else
                For Nr As Integer = MarkeEins To BisI
                    BlockInhalt = BlockInhalt + Feld(Nr).ToString + vbLf
                Next
            End If
        End If
        ' Cleared every time, so the next click recomputes the block from the markers.
        KommeVonStrgA = False
        If BlockInhalt = "" Then
            Prompt = "Kein Block markiert." + vbNewLine + "Der Blockanfang und das Blockende sind identisch!"
            mld.ShowDialog()
            Exit Sub
        End If
        Select Case e.ClickedItem.ToString
            Case "C Kopieren"

                Clipboard.SetText(BlockInhalt)
                Call Xk()

            Case "Speichere Block"

                ' JaNein is reset to None, so when the file does not exist yet, None counts as
                ' consent to write.
                texte.SichernUnter()
                SuffixundOrdnerDran()
                JaNein.DialogResult = DialogResult.None
                If System.IO.File.Exists(TxtName) Then
                    Prompt = " Datei existiert schon! Überschreiben?"
                    JaNein.ShowDialog()
                End If
                If JaNein.DialogResult = DialogResult.Yes Or JaNein.DialogResult = DialogResult.None Then
                    ' For RTF, the block temporarily replaces the box text so RichTextBox.SaveFile
                    ' can write it, and the old text is restored afterwards.
                    If TxtName.ToLower.EndsWith(".rtf") Then
                        Dim IOInhalt = RDS.Text
                        RDS.Text = BlockInhalt
                        RDS.SaveFile(TxtName)
                        RDS.Text = IOInhalt
                    Else
                        ' Line breaks are normalised to CRLF by dropping every CR and expanding
                        ' each LF.
                        BlockInhalt = BlockInhalt.Replace(Chr(13), "")
                        BlockInhalt = BlockInhalt.Replace(Chr(10), vbNewLine)
                        My.Computer.FileSystem.WriteAllText(TxtName, BlockInhalt,
                                    False, Encoding.Default)
                    End If
                    Call Xk()
                End If

            Case "X Ausschneiden"

                ' aus dem Feld entfernen
                Clipboard.SetText(BlockInhalt)
                If MarkeEins = BisI Then
                    ' A cut within a field edits RDS directly. A cut across fields hands the field
                    ' range to ZeigDs through the deletion flags, and the record is redisplayed
                    ' without reloading from disk.
                    RDS.Text = RDS.Text.Remove(ImFeldStart, ImFeldLänge)
                    RDS.SelectionStart = ImFeldStart
                    RDS.SelectionLength = 0
                Else
                    AlleFeldinhalteLöschen = True
                    LöschAnfang = MarkeEins
                    LöschEnde = BisI
                    LadeVonPlatte = False
                    ZeigDs(R, 1)
                End If
                Geändert = True
                Call Xk()

            Case "Y Löschen   Entf."


                BlockImDSLöschen()


            Case "Drucken   Strg+P"

                ' The block is passed as the print text, and its print commands are converted
                ' before Form1 prints it.
                DruckES = BlockInhalt
                TauscheEasysDruckbefehle()
                Form1.Druck()
        End Select
    End Sub
#End Region

End Class
