Imports System.IO
Imports System.IO.Compression
Imports System.Security.Permissions
Imports System.Text
Imports WMPLib
Imports Ionic.Zip
Imports Microsoft.VisualBasic.FileIO


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads Quelle line by line. Each non-empty line is one field, and a blank line ends a block.
    ''' The first block fixes the field count, and any later block of another size stops the import.
    ''' A block is stored only when a blank line follows it, so the last record is kept only if the
    ''' file ends with an empty line. The output goes to PpDaten under the source's name with the
    ''' extension .daten.
    ''' </summary>
    Private Sub FUndAStandardimport(Quelle As String)
        xW()
        rtf.Text = "" : rtf.Visible = False
        ' Slots 1 to 128000 hold one record each, so that is the number of blocks that fit.
        ReDim dm(128000)
        Dim si, zii, bmi As Integer
        ' si counts lines of the current block starting at -1, so at the blank line closing a
        ' block of n fields it equals n. zii is the source line number used in messages. bmi is
        ' the record number.
        si = -1 : zii = 0 : bmi = 0
        Dim DSN As String = PpDaten & My.Computer.FileSystem.GetFileInfo(Quelle).Name
        ' Only the part after the last dot is replaced, so adressen.txt becomes adressen.daten.
        DSN = DSN.Remove(DSN.LastIndexOf(".")) & ".daten"
        If IO.File.Exists(DSN) Then
            TimerWartenBeep.Enabled = False
            If WarnTonI = 1 Then Snd("janein.wav")
            Prompt = DSN & " " & "Datei existiert schon!" & vbCrLf & "Soll ich sie überschreiben?"
            Dim antw As DialogResult = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
            ' Declining jumps to RAUS, which still restores the view and shows the finished
            ' message.
            If antw = Windows.Forms.DialogResult.No Then GoTo Raus
            Kill(DSN)
        End If
        IstOkay = False
        Dim anzahlFelder As Integer = 0
        Dim zeilenstring As String = ""
        Dim importtextdateinummerstemp As Integer = FreeFile()
        FileOpen(importtextdateinummerstemp, Quelle, OpenMode.Input)

        While Not EOF(importtextdateinummerstemp)
            zZeile = LineInput(importtextdateinummerstemp)
            ' A UTF-8 byte order mark, read as three single-byte characters, is cut off the line.
            If zZeile.StartsWith("ï»¿") Then zZeile = zZeile.Substring(3)
            Asc2Windowds(zZeile)
            zZeile = zZeile.Replace(Chr(132), "ä")
            si += 1 : zii += 1
            If zZeile = "" Then
                ' Example: fields a, b, c and then a blank line make si go 0, 1, 2 and 3 at the
                ' blank line. This matches an anzahlFelder of 3.
                If si <> anzahlFelder Then
                    ' The file is closed here because RAUS does not close it.
                    FileClose(importtextdateinummerstemp)
                    Prompt = "Die bisherige Blockgröße betrug " & anzahlFelder.ToString & vbCrLf & "In Zeile " &
                             zii.ToString & " der Importdatei ändert sich die Blockgröße!" & vbCrLf & "Der Import wurde daher abgebrochen!"
                    mld.ShowDialog() : GoTo Raus
                End If
                si = -1 : bmi += 1
                ' Each record ends with the import time and, after Chr(7), its block number.
                ' Chr(7) separates values throughout the output.
                dm(bmi) = zeilenstring.ToString & Date.Now.ToString & Chr(7) & bmi.ToString
                IstOkay = True : zeilenstring = ""
            Else
                ' Field names Feld1, Feld2 … are generated only while the first block is read.
                ' IstOkay becomes True at the first blank line, which ends the counting.
                If IstOkay = False Then anzahlFelder += 1 : rtf.Text += "Feld" & anzahlFelder.ToString & vbLf
                zeilenstring = zeilenstring & Prompt & Chr(7)
            End If
        End While
        FileClose(importtextdateinummerstemp)
        ' Sorting orders the records by their text. The empty slots sort ahead of them, which is
        ' why writing starts at 1 and skips Nothing entries.
        Array.Sort(dm)
        ' The header starts with Chr(6) Chr(7), followed by each field name and Chr(7).
        Dim Inh As String = Chr(6) & Chr(7)
        Prompt = ""
        Dim TextLin() As String = rtf.Text.Split(vbLf)
        Dim DSNName As String = ""
        For Each F In TextLin
            ' DSNName takes the first line of rtf.Text, which is Feld1, or stays empty when no
            ' field was counted.
            If DSNName = "" Then DSNName = F
            If F <> "" Then Inh = Inh & F.ToString & Chr(7)
        Next
        ' A field name containing a space, ? or * aborts the import before the output file is
        ' created.
        If Inh.Contains(" ") Or Inh.Contains("?") Or Inh.Contains("*") Then
            Prompt = "In den Feldnamen dürfen keine Leerräume, Sterne oder Fragezeichen" & vbCrLf &
                     "enthalten sein. Der Import wurde abgeborchen." : mld.ShowDialog() : GoTo Raus
        End If
        Inh = Inh & "Letzte Änderung:" & Chr(7) & "DSN:" & vbCrLf & DSNName & Chr(7) & vbCrLf & "1" & Chr(7) & vbCrLf
        Using writer As StreamWriter = New StreamWriter(DSN)
            writer.Write(Inh)
            For z = 1 To 128000
                If dm(z) <> Nothing Then writer.Write(dm(z)) : writer.WriteLine()
            Next
            writer.Close()
        End Using
' Every path ends here, including a declined overwrite or an aborted import. The beep timer stops,
' the tree view gets focus and the finished message is shown.
RAUS:
        FUndAImportnachES = False
        If SprechblasenI = 1 Then LblHilfe.Visible = True
        TxtStatus.Visible = True : tv.Visible = True : tv.Focus() : Me.Focus()
        Application.DoEvents()
        TimerWartenBeep.Enabled = False
        Prompt = "Konvertierung beendet."
        mld.ShowDialog() : tv.Focus()
    End Sub


    ''' <summary>
    ''' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the result describes the
    ''' running process. A 32-bit process on 64-bit Windows returns Is32Bit.
    ''' </summary>
    Public Shared Function GetOSType() As OSType
        Return CInt(IIf(IntPtr.Size = 4, OSType.Is32Bit, OSType.Is64Bit))
    End Function


    ''' <summary>
    ''' Selects each character of the line in turn and keeps the largest SelectionFont height
    ''' measured with G. An empty line returns 0. The selection of rtfDruck is left on the line's
    ''' last character. Example: a line mixing 10pt and 16pt text returns the 16pt font's height.
    ''' </summary>
    Public Function GetZeilenhöhe(G As Graphics, Zeilenindex As Integer) As Single
        Dim Zeilenhöhe As Single = 0
        Dim xHöhe As Single = 0
        For iCharIndex As Integer = rtfDruck.GetFirstCharIndexFromLine(Zeilenindex) To rtfDruck.GetFirstCharIndexFromLine(Zeilenindex) + rtfDruck.Lines(Zeilenindex).Length - 1
            rtfDruck.Select(iCharIndex, 1)
            xHöhe = rtfDruck.SelectionFont.GetHeight(G)
            If xHöhe > Zeilenhöhe Then Zeilenhöhe = xHöhe
        Next iCharIndex
        Return Zeilenhöhe
    End Function


    ''' <summary>
    ''' Builds LwString with one line per drive: letter, type, used and free space, and file system.
    ''' Fixed and removable drives from the backup drive letter onward are also appended to
    ''' SsdOderUSBNochAmPC. Errors are caught per drive, so a drive that is not ready still gets a
    ''' line.
    ''' </summary>
    Private Sub LaufwerkeBereitUndIhreGröße()
        Dim Lw As String = ""
        Dim LwName As String = ""
        Dim LwTyp As String = ""
        Dim LwBezeichnung As String = ""
        LwString = vbCrLf & "## Laufwerke, belegter und freier Platz, Dateisystem" & vbCrLf
        With My.Computer.FileSystem
            Dim z As Integer = -1
            Dim volname As String
            For i As Integer = 0 To .Drives.Count - 1
                LwBezeichnung = .Drives(i).Name
                ' VolumeLabel throws for a drive that is not ready, which gives it the label Gerät
                ' nicht bereit.
                Try : volname = .Drives(i).VolumeLabel.ToString : Catch ex As Exception : volname = "Gerät nicht bereit" : End Try
                LwTyp = .Drives(i).DriveType.ToString
                LwTyp = LwTyp.Replace("Fixed", hdSsdC) : LwTyp = LwTyp.Replace("Removable", "Karte/Stick")
                LwName = " Nicht verfügbar!"
                Try
                    LwName = .Drives(i).VolumeLabel.ToString
                    ' A drive with no top-level folders is reported as not available.
                    If .GetDirectories(LwBezeichnung).Count = 0 Then LwName = " Nicht verfügbar!"
                    ' Sizes are whole decimal megabytes. For example, 250,000,000,000 bytes
                    ' gives 250000 before the thousands separator is added. A full drive shows its
                    ' whole size as used and 0 as free.
                    Lw = ((.GetDriveInfo(LwBezeichnung).TotalSize - .GetDriveInfo(LwBezeichnung).AvailableFreeSpace) \ 1000000).ToString
                    ' The formatted used size is taken from Prompt into Lw before the free size is
                    ' formatted, because both go through Prompt.
                    SetzeTausenderPunkt(Lw) : PrüfAufMbGbOderTb() : Lw = Prompt
                    LwName = (.GetDriveInfo(LwBezeichnung).AvailableFreeSpace \ 1000000).ToString
                    SetzeTausenderPunkt(LwName) : PrüfAufMbGbOderTb()
                    LwName = "  " & Lw & "  " & Prompt & "  " & .GetDriveInfo(LwBezeichnung).DriveFormat.ToString
                Catch : End Try
                ' A ready CD drive shows only verfügbar, replacing any sizes.
                If .Drives(i).DriveType.ToString = "CDRom" Then If .Drives(i).IsReady Then LwName = " verfügbar"
                If LwName.Trim = "MB" Then LwName = " Nicht verfügbar!"
                z = z + 1 : If volname = "" Then volname = "nicht festgelegt"
                Dim laufwerk As String = Strings.Left(LwBezeichnung, 2).ToUpper
                Dim externsicherung As String = ""
                Select Case SicherheitSndI
                    Case 1 : externsicherung = "D:"
                    Case 2 : externsicherung = "E:"
                    Case 3 : externsicherung = "F:"
                End Select
                ' This compares drive letters as strings. With SicherheitSndI 2 the limit is E:,
                ' so C: and D: are left out and E:, F: … pass. Any other value leaves the limit
                ' empty, and every available drive passes.
                If LwName.EndsWith(" Nicht verfügbar!") = False And laufwerk >= externsicherung Then
                    If LwTyp.Contains("Karte/Stick") = True Then SsdOderUSBNochAmPC &= LwBezeichnung & " Karte/Stick  Name: " & volname & vbCrLf
                    If LwTyp.Contains(hdSsdC) = True Then SsdOderUSBNochAmPC &= LwBezeichnung & " HD/SSD  Name: " & volname & vbCrLf
                End If
                LwString &= LwBezeichnung & "  " & Chr(7) & "  " & LwTyp & " " & LwName & vbCrLf
            Next
        End With
    End Sub


    Private Sub LblMoment_Click(sender As Object, e As EventArgs) Handles LblMoment.Click
        ' The click acts only while the label shows the cancel text. It then ends the wait and
        ' restores the main view.
        If LblMoment.Text = ScannenAbbrechen Then
            LblMoment.Text = "" : TimerWartenBeep.Enabled = False
            If SprechblasenI = 1 Then LblHilfe.Visible = True
            TxtStatus.Visible = True : tv.Visible = True : tv.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Loads the OCR text from scantxt and decides whether it is usable. A near-empty page ends
    ''' with a message. Text with too few common German fragments is taken as a badly oriented page:
    ''' the image is rotated and BackgroundWorker1 is started again. Once the rotations allowed by
    ''' DrehAktion are used up, the text is shown as it is.
    ''' </summary>
    Private Sub Lesen()
        ScanJob = False : b = "" : BNew = ""
        If IO.File.Exists(scantxt) = False Then Exit Sub
        b = IO.File.ReadAllText(scantxt, System.Text.Encoding.UTF8)
        Dim a, o As Integer, finp, zz As Integer, inhe As String
        a = 0 : o = 0 : finp = 1 : zz = 0 : inhe = ""
        ' Splits b at spaces with InStr, and zz counts the words found. A word stays in BNew only
        ' if at least Int(0.66 × length) of its characters, and at least one, are in gZ. Example:
        ' a 6-character word needs 3, since Int(3.96) is 3.
        Do
            o = InStr(finp, b, " ")
            If o > 0 Then inhe = Mid(b, finp, o - finp) : zz = zz + 1
            finp = o + 1
            If inhe <> vbLf Then
                a = 0
                For z = 1 To Len(inhe)
                    If gZ.Contains(Mid(inhe, z, 1)) Then a = a + 1
                Next z
                Dim xy As Single = Len(inhe) * 0.66
                xy = Int(xy)
                If a < xy Then inhe = ""
                If a = 0 Then inhe = ""
            End If
            BNew = BNew & inhe & " "
        Loop Until o = 0
        TimerWartenBeep.Enabled = False : LblMoment.Text = "" : LblMoment.Visible = False
        ' Fewer than 4 characters count as a blank page. The welcome text returns and the tree
        ' selects the node named s. If scannerZugriffI is 0, an s key press is sent as well.
        If Len(b) < 4 Then
            RausHier = True
            Prompt = "Leerseite - keine Texterkennung."
            mld.ShowDialog()
            rtf.Text = WillkommenText & DemoVersion
            If SprechblasenI = 1 Then LblHilfe.Visible = True
            TxtStatus.Visible = True : tv.Visible = True : tv.Focus()
            If scannerZugriffI = 0 Then SendKeys.Send("s")
            tv.SelectedNode = tv.Nodes.Find("s", True)(0)
            Exit Sub
        End If
        ' Each flag records whether a fragment occurs anywhere in the lowercased text as a
        ' substring, so short ones such as an or ch also match inside longer words.
        Dim buchstaben(50) As Boolean
        Dim gr As String = b.ToLower
        buchstaben(1) = InStr(gr, "an") <> 0
        buchstaben(2) = InStr(gr, "bei") <> 0
        buchstaben(3) = InStr(gr, "sich") <> 0
        buchstaben(4) = InStr(gr, "das") <> 0
        buchstaben(5) = InStr(gr, "den") <> 0
        buchstaben(6) = InStr(gr, "für") <> 0
        buchstaben(7) = InStr(gr, "gegen") <> 0
        buchstaben(8) = InStr(gr, "hat") <> 0
        buchstaben(9) = InStr(gr, "ihr") <> 0
        buchstaben(10) = InStr(gr, "jetzt") <> 0
        buchstaben(11) = InStr(gr, "kann") <> 0
        buchstaben(12) = InStr(gr, "las") <> 0
        buchstaben(13) = InStr(gr, "man") <> 0
        buchstaben(14) = InStr(gr, "nicht") <> 0
        buchstaben(15) = InStr(gr, "oder") <> 0
        buchstaben(16) = InStr(gr, "so") <> 0
        buchstaben(17) = InStr(gr, "voll") <> 0
        buchstaben(18) = InStr(gr, "der") <> 0
        buchstaben(19) = InStr(gr, "sie") <> 0
        buchstaben(20) = InStr(gr, "mit") <> 0
        buchstaben(21) = InStr(gr, "und") <> 0
        buchstaben(22) = InStr(gr, "von") <> 0
        buchstaben(23) = InStr(gr, "was") <> 0
        buchstaben(24) = InStr(gr, "immer") <> 0
        buchstaben(25) = InStr(gr, "stell") <> 0
        buchstaben(26) = InStr(gr, "zu") <> 0
        buchstaben(27) = InStr(gr, "tel") <> 0
        buchstaben(28) = InStr(gr, "fax") <> 0
        buchstaben(29) = InStr(gr, "herr") <> 0
        buchstaben(30) = InStr(gr, "frau") <> 0
        buchstaben(31) = InStr(gr, "int") <> 0
        buchstaben(32) = InStr(gr, "dem") <> 0
        buchstaben(33) = InStr(gr, "ist") <> 0
        buchstaben(34) = InStr(gr, "ch") <> 0
        buchstaben(35) = InStr(gr, "sch") <> 0
        buchstaben(36) = InStr(gr, "ein") <> 0
        buchstaben(37) = InStr(gr, "sein") <> 0
        Dim erk As Integer = 0
        For v = 1 To 37
            If buchstaben(v) = True Then erk = erk + 1
        Next v
        ' Fewer than 10 of the 37 fragments in a text of more than 30 words triggers a rotation.
        ' Texts of 30 words or fewer are never rotated.
        If erk < 10 And zz > 30 Then
            ' Durchlauf is kept between calls and counts the passes for one page. Every route to
            ' Weiter sets it back to 0.
            Durchlauf += 1
            Dim aktstr As String = UT
            If DrehAktion > 0 Then aktstr = BWG
            ' And binds tighter than Or. The label shows UT on the pass that gives up: Durchlauf 2
            ' with DrehAktion 1, or Durchlauf 4 with DrehAktion 2.
            If Durchlauf = 2 And DrehAktion = 1 Or Durchlauf = 4 And DrehAktion = 2 Then aktstr = UT
            If DrehAktion = 2 And Durchlauf = 2 Then aktstr = BWWG
            Me.Focus()
            LblMoment.Text = aktstr : LblMoment.Visible = True
            LblMoment.Show() : LblMoment.Focus()
            ' DrehAktion 0 never rotates. DrehAktion 1 rotates 180° once and gives up on the
            ' second pass. DrehAktion 2 or 3 rotates 90° on each pass, trying 90°, 180° and 270°
            ' before the fourth pass gives up. convert.exe overwrites the scan file in place and
            ' is waited for up to 30 seconds. Any other extension skips the rotation but still
            ' starts the next pass.
            Select Case DrehAktion
                Case 0 : Durchlauf = 0 : GoTo Weiter
                Case 1
                    If Durchlauf = 2 Then Durchlauf = 0 : GoTo Weiter
                    Select Case Erw
                        Case ".bmp" : iE = Shell("""convert.exe"" scan.bmp -rotate 180 scan.bmp", AppWinStyle.Hide, True, 30000)
                        Case ".jpg" : iE = Shell("""convert.exe"" scan.jpg -rotate 180 scan.jpg", AppWinStyle.Hide, True, 30000)
                        Case ".jpeg" : iE = Shell("""convert.exe"" scan.jpeg -rotate 180 scan.jpeg", AppWinStyle.Hide, True, 30000)
                        Case ".tif" : iE = Shell("""convert.exe"" scan.tif -rotate 180 scan.tif", AppWinStyle.Hide, True, 30000)
                    End Select
                Case 2, 3
                    If Durchlauf = 4 Then Durchlauf = 0 : GoTo Weiter
                    Select Case Erw
                        Case ".bmp" : iE = Shell("""convert.exe"" scan.bmp -rotate 90 scan.bmp", AppWinStyle.Hide, True, 30000)
                        Case ".jpg" : iE = Shell("""convert.exe"" scan.jpg -rotate 90 scan.jpg", AppWinStyle.Hide, True, 30000)
                        Case ".jpeg" : iE = Shell("""convert.exe"" scan.jpeg -rotate 90 scan.jpeg", AppWinStyle.Hide, True, 30000)
                        Case ".tif" : iE = Shell("""convert.exe"" scan.tif -rotate 90 scan.tif", AppWinStyle.Hide, True, 30000)
                    End Select
            End Select
            ' Lesen stops here without showing any text. BackgroundWorker1 gets 60000 as its
            ' argument.
            ScanJob = True : BackgroundWorker1.RunWorkerAsync(60000) : Exit Sub
        End If
Weiter:
        LblMoment.Text = "" : LblMoment.Visible = False
        ' The editor is made writable and receives the text b with the cursor at its start.
        If SprechblasenI = 1 Then LblHilfe.Text = "Kontext-Taste = Speichern oder" & vbCrLf & "EScAPE zum Verlassen." : LblHilfe.Refresh() : LblHilfe.Visible = True
        TimerWartenBeep.Enabled = False : ScanErfolg = True
        rtf.ReadOnly = False : rtf.Text = b
        rtf.SelectionStart = 0 : rtf.Focus()
    End Sub


    Private Sub LstNeue_LostFocus(sender As Object, e As EventArgs) Handles LstNeue.LostFocus
        ' Focus() while another window is active leaves Mono's ActiveControl on the hidden list, and the
        ' keys went there when the window came back (n, m, Escape, then b opened the snippets).
        LstNeue.Visible = False : tv.Visible = True : ActiveControl = tv : tv.Focus()
    End Sub


    ''' <summary>
    ''' e.KeyData includes modifier keys, so each letter shortcut fires only when pressed alone. D8
    ''' is the 8 on the top row. Enter and Space run the same actions for the selected entry,
    ''' matched by its text.
    ''' </summary>
    Private Sub LstNeue_KeyDown(sender As Object, e As KeyEventArgs) Handles LstNeue.KeyDown
        Select Case e.KeyData
            Case Keys.Enter, Keys.Space
                e.SuppressKeyPress = True : IgnorEnter = True : Dim sto As String = LstNeue.SelectedItem.ToString
                Select Case sto
                    Case N8MakroC
                        Achtgedrückt = True : makros.Show()
                    Case NTbsC
                        TBSAufrufAusStart = True : NTBSAnlegen = True : Bausteine.ShowDialog() : tv.Focus()
                    Case NDBC
                        ' The folder, the file pattern and the flags are set before DateiEinfügen
                        ' is shown.
                        NDBAnlegen = True : DirektOrdner = PpDaten : DatenbankOrdner = "" : Explorer = False : JokerES = "*.daten" : DateiEinfügen.Show()
                    Case NDMC
                        NDMAnlegen = True : DirektOrdner = PpDokumente : DokumentOrdner = "" : Explorer = False : JokerES = "*.esd"
                        ' Closing the default form instance disposes it, so Show opens a new one.
                        DateiEinfügen.Close() : DateiEinfügen.Show()
                    Case NEditC
                        NEditAnlegen = True : DirektOrdner = ppEditor : EditorOrdner = "" : Explorer = True : JokerES = "*.*" : DateiEinfügen.Show()
                    Case NMailC
                        ImapAktiv = False : ImapKontenzeigen = False
                        ' mails is closed first, so a new instance opens after the IMAP flags are
                        ' cleared.
                        NMailschreiben = True : mails.Close() : mails.Show()
                    Case NNotizC
                        notizen.Show()
                    Case NQuickC
                        e.SuppressKeyPress = True : EingabeES = "" : QDialog.ShowDialog() : tv.Focus()
                    Case NTermC
                        NTerminEintrag = True : Termin.Show()
                End Select
            Case Keys.Escape : TBSAufrufAusStart = False : tv.Visible = True : tv.Focus()
            Case Keys.D8 : e.SuppressKeyPress = True : Achtgedrückt = True : makros.Show()
            Case Keys.B : TBSAufrufAusStart = True : NTBSAnlegen = True : Bausteine.ShowDialog() : tv.Focus()
            Case Keys.D : NDBAnlegen = True : DirektOrdner = PpDaten : DatenbankOrdner = "" : Explorer = False
                JokerES = "*.daten" : DateiEinfügen.Show()
            Case Keys.K : NDMAnlegen = True : DirektOrdner = PpDokumente : DokumentOrdner = "" : Explorer = False
                JokerES = "*.esd" : DateiEinfügen.Close() : DateiEinfügen.Show()
            Case Keys.E : NEditAnlegen = True : DirektOrdner = ppEditor : EditorOrdner = "" : Explorer = True
                JokerES = "*.*" : DateiEinfügen.Show()
            Case Keys.M : ImapAktiv = False : ImapKontenzeigen = False
                NMailschreiben = True : mails.Close() : mails.Show()
            Case Keys.N : notizen.Show()
            Case Keys.Q : e.SuppressKeyPress = True : EingabeES = "" : QDialog.ShowDialog() : tv.Focus()
            Case Keys.T : NTerminEintrag = True : Termin.Show()
        End Select
    End Sub


    Private Sub MP3_Stop(sAlias As String)
        Dim bS, bA As String
        ' The MCI stop command is sent before close. Both results are ignored, and MusikLäuft is
        ' cleared regardless.
        bS = "stop " & sAlias : bA = 0 : mciSendString(bS, bA, 0, 0)
        bA = "close " & sAlias : bS = 0 : mciSendString(bA, bS, 0, 0) : MusikLäuft = False
    End Sub

    Private Sub LstWahl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LstWahl.KeyPress
        Dim knum As Integer
        knum = Asc(e.KeyChar)
        Select Case knum
            ' Space (32) or Enter (13) applies the choice: entry 0 appends and entry 1 overwrites.
            ' Any other entry only hides the list, and focus returns to rtf in every case.
            Case 32, 13
                If LstWahl.SelectedIndex = 0 Then Anhängen() Else If LstWahl.SelectedIndex = 1 Then Überschreiben()
                LstWahl.Visible = False : rtf.Visible = True : rtf.Focus()

        End Select
    End Sub
End Class
