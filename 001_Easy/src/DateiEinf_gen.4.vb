' Lets a keyboard user move from a drive tree (TVLW) to a folder tree (Tv) and then to a file list
' (Lsv), and rename files from that list. The key handler and the display routines share the path
' fields Pfad, Lw and AktPfad: the handler fills them from the selected row, then
' ZeigAktuellenOrdner or Zeigdateien reads them to refill the controls from the file system.
' Drive, network and file rows all use the text form "name  Chr(7)  details", and the code cuts
' each row at that BEL separator to get back a path. Slow listings show a "Moment bitte" label and
' a Braille message, and both are cleared afterwards.
Imports System.IO

Partial Public Class DateiEinfügen
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles the drive tree's shortcuts; e.KeyData holds the key plus its modifier flags, so each
    ''' Case matches only that exact combination. Every branch except Alt+Enter sets
    ''' SuppressKeyPress so the TreeView does not also act on the key.
    ''' </summary>
    Private Sub TVLW_KeyDown(sender As Object, e As KeyEventArgs) Handles TVLW.KeyDown

        Select Case e.KeyData

            Case Keys.Control + Keys.Z
                e.SuppressKeyPress = True
                LaufwerkZippen()
            Case Keys.Control + Keys.V
                e.SuppressKeyPress = True
                OrdnerEinfügenSub()
            Case Keys.F5
                e.SuppressKeyPress = True
                notizen.ShowDialog()
            Case Keys.Control + Keys.N
                e.SuppressKeyPress = True
                OrdnerNeuAnlegenSub()
            Case Keys.Apps, Keys.Shift + Keys.F10
                e.SuppressKeyPress = True
                CmLW.Show()
                CmLW.Focus()

            Case Keys.Alt + Keys.Enter
                EigenschaftenAufOrdnerebene()

            Case Keys.Enter
                e.SuppressKeyPress = True
                ' The MDIDC entry is matched by its full text before any parsing, because it has
                ' no separator and is not a path.
                If TVLW.SelectedNode.Text = MDIDC Then
                    MeineCloud()
                    Exit Sub
                End If
                If TVLW.Nodes.Count > 0 Then
                    Dim str As String
                    str = TVLW.SelectedNode.Text
                    If str.EndsWith(" Nicht verfügbar!") Then
                        str = ""
                        Exit Sub
                    End If
                    ' Example: the row "C:\  Chr(7)  HD  120 GB" is cut to "C:\", and Pfad is
                    ' reset so the drive starts a new path. AktPfad then becomes "C:\\", and the
                    ' check below collapses that to "C:\".
                    If str.Length > 2 Then
                        If str.Contains("  " & Chr(7)) Then
                            str = str.Remove(str.IndexOf("  " & Chr(7))).TrimEnd("/"c)
                            Pfad = ""
                        End If
                    End If
                    AktPfad = Pfad + str + "\"
                    AktPfad = AktPfad.Replace("   ", "")
                    ' A UNC path has its "\\" at index 0, so pos > 0 leaves "\\server\share\"
                    ' unchanged while a doubled backslash after a drive letter is collapsed.
                    Dim pos As Integer = AktPfad.IndexOf("\\")
                    If pos > 0 Then
                        AktPfad = AktPfad.Replace("\\", "\")
                    End If
                    ' For a UNC path ending in "NetzwerkOrdner\", everything from the separator
                    ' onward is removed.
                    If AktPfad.StartsWith("\\") And AktPfad.EndsWith("NetzwerkOrdner\") Then
                        AktPfad = AktPfad.Remove(AktPfad.IndexOf("  " + Chr(7) + "  "))
                    End If
                    TVLW.Visible = False
                    ' Entries starting with ftp are handed to explorer.exe instead of being
                    ' listed, so the drive tree is shown again.
                    If str.ToLower.StartsWith("ftp") Then
                        System.Diagnostics.Process.Start("explorer.exe", str)
                        TVLW.Visible = True
                        Exit Sub
                    End If
                    ' Zeigdateien lists AktPfad, so AktPfad has to be set before this call.
                    Zeigdateien()
                End If
            Case Keys.Escape
                e.SuppressKeyPress = True
                Me.Close()
                Exit Sub
            Case Keys.Right
                ' Mono's TreeView has already expanded the node, which SuppressKeyPress prevents on Windows.
                e.SuppressKeyPress = True : TVLW.SelectedNode.Collapse()
                If TVLW.SelectedNode.Text = MDIDC Then
                    MeineCloud()
                    Exit Sub
                End If
                ' Runs of three spaces are removed from the row text before it is parsed, so
                ' padding never reaches the path.
                OhneDP = TVLW.SelectedNode.Text.Replace("   ", "")
                If OhneDP.EndsWith(" Nicht verfügbar!") Then
                    Lw = ""
                    Exit Sub
                End If

                If OhneDP.ToLower.StartsWith("ftp") Then
                    System.Diagnostics.Process.Start("explorer.exe", OhneDP)
                    Exit Sub
                End If
                Try


                    ' Entries with the Chr(7) separator are drive or network rows. For a drive the
                    ' text before the separator ("C:\"; Linux "/" gives the root "\", a mount such as
                    ' "/media/cd" stays) is kept; a UNC entry keeps everything before the separator.
                    If OhneDP.Contains("  " + Chr(7) + "  ") Then
                        Pfad += OhneDP.Remove(OhneDP.IndexOf("  " + Chr(7))).TrimEnd("/"c)
                        ' For a UNC row Pfad is replaced rather than appended to, so any earlier
                        ' content is discarded.
                        If OhneDP.StartsWith("\\") Then
                            Pfad = OhneDP
                            If Pfad.Contains("  " + Chr(7) + "  ") Then Pfad = Pfad.Remove(Pfad.IndexOf("  " + Chr(7) + "  "))
                        End If
                    Else
                        Pfad += OhneDP
                    End If
                    ' A trailing backslash is needed because folder names are later appended
                    ' directly, as in AktOrd & node text.
                    If Pfad.EndsWith("\") = False Then Pfad += "\"
                    ' Lw is set only once. For "C:\Users\" it becomes "C:\". For a UNC path the
                    ' first backslash is at index 0, which would give just "\", so the whole Pfad
                    ' is used instead.
                    If Lw = "" Then
                        Lw = Pfad.Substring(0, Pfad.IndexOf("\") + 1)
                        If Pfad.StartsWith("\\") Then Lw = Pfad '18.01.2024
                    End If
                    ' With RichtigerOrdner empty, ZeigAktuellenOrdner selects the first folder it
                    ' lists.
                    RichtigerOrdner = ""
                    TVLW.Visible = False
                    Tv.Visible = True
                    ZeigAktuellenOrdner(Pfad)

                Catch
                    ' ErrorToString returns the message of the current Err object. The drive view
                    ' is then shown again.
                    xf()
                    MessageBox.Show(ErrorToString)
                    ZeigLaufwerkeUndOrdner()
                End Try
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Renames the selected file in two steps: first to the temporary name "Easys92vx.tmp" in the
    ''' same folder, then to the typed name. If the user declines to overwrite or the final rename
    ''' fails, the temporary file is renamed back to AlterName.
    ''' </summary>
    Private Sub UmbenennenEinerDatei()
        cmLstBox.Close()
        HolAktuellenDateinamenMitPfad()
        If Delname = "" Then Exit Sub
        Dim Ext As String
        Ext = FileIO.FileSystem.GetFileInfo(Delname).Extension.ToLower
        ' For example, ".txt" stores 4.
        ExtLängeBeimUmbenennenMitF2 = Ext.Length
        ' EingabeES passes the prompt into WortEingabe and comes back holding the typed name.
        EingabeES = "   Neuer Dateiname? " + FileIO.FileSystem.GetFileInfo(Delname).Name
        WortEingabe.Close()
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        If EingabeES.Length > 0 And WortEingabe.DialogResult <> DialogResult.Cancel Then
            Dim AlterName As String = Delname
            Dim akt As String = AktPfad + "Easys92vx.tmp"
            ' Any leftover temporary file is removed first so the rename to it can succeed.
            If File.Exists(akt) Then Kill(akt)
            Rename(Delname, akt)

            Delname = akt
            ' This check runs after the original has been moved away. If the new name equals the
            ' old one, no file exists there, so the user gets no overwrite prompt.
            If File.Exists(AktPfad + EingabeES) Then
                Prompt = "Zieldatei ist schon vorhanden. Überschreiben?"
                JaNein.DialogResult = DialogResult.None
                JaNein.ShowDialog()
                If JaNein.DialogResult = DialogResult.Yes Then
                    Kill(AktPfad + EingabeES)
                Else
                    Rename(akt, AlterName)
                    Exit Sub
                End If
            End If
            Try
                Rename(Delname, AktPfad + EingabeES)
            Catch
                MessageBox.Show(ErrorToString)
                Rename(akt, AlterName)
                Delname = AlterName
                Exit Sub
            End Try
            ' The old list row is removed by LBoxIndex and a new row is built by putting the new
            ' name into LstElement. That row is added at the end and found again by its text so it
            ' can get focus.
            Lsv.Items.Remove(Lsv.Items(LBoxIndex))
            LstElement = LstElement.Replace(DateiOhnePfad, EingabeES)
            Lsv.Items.Add(LstElement)
            LBoxIndex = Lsv.FindItemWithText(LstElement, False, 0, False).Index
            Lsv.Items(LBoxIndex).Focused = True
            Lsv.Items(LBoxIndex).EnsureVisible()
            Lsv.Focus()
            Lsv.Focus()
            ChronListeErstellen()
            Xk()
        End If
    End Sub
    ''' <summary>
    ''' Leaves the LsvMc list and returns focus to the drive tree.
    ''' </summary>
    Private Sub VonMcZurückInLaufwerke()
        TxtStatus.Text = "Laufwerke"
        LsvMc.Visible = False
        TVLW.Visible = True
        TVLW.Focus()
    End Sub
    ''' <summary>
    ''' If a local folder has no subfolders, the tree shows its parent instead. For example,
    ''' "C:\Daten\Leer\" loses its last character, becoming "C:\Daten\Leer"; the last backslash is
    ''' at index 8, so the result is "C:\Daten\". UNC paths are never moved up.
    ''' </summary>
    Private Sub ZeigAktuellenOrdner(ByVal AktOrd As String)
        BrailleMeldung_MomentBitte()

        LblMoment.Text = "Moment bitte"
        LblMoment.AccessibleName = "Moment bitte"
        LblMoment.Visible = True
        LblMoment.Focus()
        If AktOrd.StartsWith("\\") = False Then 'Bei Netzwerkordnern eine Ebene höher nicht nötig!
            If Not FileIO.FileSystem.GetDirectories(AktOrd).Count > 0 Then
                AktOrd = AktOrd.Remove(AktOrd.Length - 1)
                Dim p As Integer = AktOrd.LastIndexOf("\")
                If p <> -1 Then AktOrd = AktOrd.Remove(p + 1)
            End If
        End If
        Dim i As Integer

        ' Entries 0 to 10000 are cleared, so ChronListe must have at least 10001 elements.
        For i = 0 To 10000
            ChronListe(i) = ""
        Next i
        Tv.Visible = False
        Tv.Nodes.Clear()
        Tv.Sort()
        ' From here on, errors are skipped silently. For example, a subfolder that cannot be read
        ' in the loop below just gets no marker.
        On Error Resume Next
        Dim I0 As Integer = -1
        Tv.Update()

        ' In name order, as Windows lists them; Linux keeps the folder's own order.
        For Each JOrdner In FileIO.FileSystem.GetDirectories(AktOrd).OrderBy(Function(d) d)
            I0 = I0 + 1
            Tv.Nodes.Add(FileIO.FileSystem.GetDirectoryInfo(JOrdner).Name)
            If RichtigerOrdner = "" Then RichtigerOrdner = FileIO.FileSystem.GetDirectoryInfo(JOrdner).Name
            ' Each entry starts with the creation time as an OLE Automation date number, so
            ' Array.Sort orders the entries by that text. The empty entries sort ahead of the
            ' filled ones.
            ChronListe(I0) = FileIO.FileSystem.GetDirectoryInfo(JOrdner).CreationTimeUtc.ToOADate & "  " & FileIO.FileSystem.GetDirectoryInfo(JOrdner).Name
        Next JOrdner
        TxtStatus.Text = Pfad & " " & Tv.Nodes.Count.ToString & " Ordner"
        Array.Sort(ChronListe)
        ' Moves chronStartIndex forward past the empty entries until it reaches a filled one.
        Do
            chronStartIndex += 1
        Loop Until ChronListe(chronStartIndex).ToString <> ""
        ' Nodes that have subfolders get three trailing spaces and a placeholder child
        ' "Unterordner", which makes them expandable.
        For J = 0 To Tv.Nodes.Count - 1
            If FileIO.FileSystem.GetDirectories(AktOrd & Tv.Nodes(J).Text).Count > 0 Then
                Tv.Nodes(J).Text &= "   "
                Tv.Nodes(J).Nodes.Add("Unterordner")
            End If
        Next J
        Tv.EndUpdate()
        LblMoment.Text = ""
        LblMoment.Visible = False
        JawsBefehl("BrailleClearMessage ()")
        If SprechblasenI = 1 Then LblHilfe.Text = hTextOrdner
        Tv.Visible = True
        ' Node names are set to the trimmed text so that Find can locate a folder by its plain
        ' name despite the marker.
        For j = 0 To Tv.Nodes.Count - 1
            Tv.Nodes(j).Name = Tv.Nodes(j).Text.Trim
        Next j
        'THEMA Unterordner
        If RichtigerOrdner <> "" Then
            If Tv.Nodes.Find(RichtigerOrdner, True).Count > 0 Then Tv.SelectedNode = Tv.Nodes.Find(RichtigerOrdner, True)(0)
            Tv.Focus()
            RichtigerOrdner = ""
        End If
    End Sub
    ''' <summary>
    ''' Lists the files in AktPfad that match JokerES as "name  Chr(7)  size date". At the same time
    ''' CListe collects "lastWriteOADate  name" and is sorted for a chronological order. If the
    ''' folder is empty, a placeholder row is shown and OilI = 1 keeps it out of the count, so the
    ''' status reads "1 von 0 Elemente".
    ''' </summary>
    Private Sub Zeigdateien()
        Try
            If SprechblasenI = 1 Then LblHilfe.Text = hTextDateien '07.04.2022
            OilI = 0
            If File.Exists(ppEditor + "Unbenannt.rtf") Then Kill(ppEditor + "Unbenannt.rtf")
            BrailleMeldung_MomentBitte()
            LblMoment.Text = "Moment bitte"
            LblMoment.Visible = True

            LblMoment.Focus()
            Delname = ""
            CListe.Clear()
            Lsv.Items.Clear()
            Lsv.Update()

            For Each JDatei As String In FileIO.FileSystem.GetFiles(AktPfad, FileIO.SearchOption.SearchTopLevelOnly, JokerES)
                Dim DateiGröße As Long = FileLen(JDatei)
                ' GrößeUmrechnen sets GrößeEs, which the next line uses.
                GrößeUmrechnen(DateiGröße)
                Dim DateiName As String = IO.Path.GetFileName(JDatei)
                Lsv.Items.Add(DateiName & "  " & Chr(7) & "  " & GrößeEs & " " & File.GetLastWriteTime(JDatei))
                CListe.Add(File.GetLastWriteTime(JDatei).ToOADate() & "  " & DateiName)
            Next JDatei
            Lsv.EndUpdate()
            CListe.Sort()
            LblMoment.Text = ""
            JawsBefehl("BrailleClearMessage ()")
            LBoxIndex = 0
            LblMoment.Visible = False
            If Lsv.Items.Count = 0 Then
                Lsv.Items.Add(".  **  Der Ordner ist leer!")
                OilI = 1
                If SprechblasenI = 1 Then

                    LblHilfe.Text = "Rückschritt-Taste für die Ordneransicht," & vbCrLf &
                                    "Strg+Leerschritt = Kontextsensitive Hilfe"
                    LblHilfe.Visible = True '10.03.2024
                End If
            End If

            TxtStatus.Text = (LBoxIndex + 1).ToString() & " von " & (Lsv.Items.Count - OilI).ToString() & " Elemente  " & AktPfad


            TxtStatus.Visible = True


            ' When StartMakro is set, Puste gets its text after the first character, and CmdOk is
            ' clicked after the list is shown.
            If StartMakro <> "" Then Puste = StartMakro.Substring(1)
            Lsv.Visible = True
            Lsv.Focus()
            If StartMakro <> "" Then
                CmdOk.Visible = True
                CmdOk.PerformClick()
            End If
        Catch
            LblMoment.Visible = False
            MessageBox.Show(ErrorToString)
            ZeigLaufwerkeUndOrdner()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the drive tree only when it is empty; otherwise it just switches back to it. Logical
    ''' drives come first, then the reachable network folders from NWO(0..NWOMax), then the MDIDC
    ''' entry. J0 always holds the index of the node added last, so its Name and child can be set.
    ''' </summary>
    Private Sub ZeigLaufwerkeUndOrdner()
        If TVLW.Nodes.Count = 0 Then
            If SprechblasenI = 1 Then LblHilfe.Text = hTextLaufwerk
            Dim LwStatus As String = ""
            Dim J0 As Integer = -1
            Dim LwTyp As String = ""
            Dim wo As Integer = DriveInfo.GetDrives.Count - 1
            Dim J As Integer = 0
            TVLW.Nodes.Clear()
            TVLW.Visible = True
            TVLW.Update()
            For Each Laufwerk As String In Environment.GetLogicalDrives()
                LwTyp = ""
                Dim vlw As String = Laufwerk.ToString
                Dim k As Long = GetDriveType(vlw)
                Select Case k
                    Case IO.DriveType.NoRootDirectory
                        Exit Select
                    Case IO.DriveType.Removable
                        LwTyp = "Karte/Stick"
                    Case IO.DriveType.Fixed
                        LwTyp = "HD"
                    Case IO.DriveType.Network
                        LwTyp = "Netzlaufwerk"
                    Case IO.DriveType.CDRom
                        LwTyp = "CD/DVD/Blu-ray"
                End Select

                ' Each drive starts as unavailable. It becomes available if it has subfolders or
                ' if free space can be read. FreierLWPlatz works on AktPfad, which is why AktPfad
                ' is overwritten with the drive root here.
                LwStatus = " Nicht verfügbar!"


                Try
                    J = Directory.GetDirectories(Laufwerk).Count
                    If J = 0 Then
                        LwStatus = " Nicht verfügbar!"
                    Else
                        LwStatus = "verfügbar"
                    End If
                    AktPfad = Laufwerk

                    FreierLWPlatz()
                    If PlatzTotal > 0 Then
                        ZerlegePlatzTotal()
                        LwStatus = "  " & TmpES
                    End If
                Catch
                End Try

                If k = IO.DriveType.CDRom Then
                    CdLaufwerkIstDa = True
                    ' J0 has not yet been incremented for this drive, so J0 + 1 is the index of
                    ' the node it is about to get.
                    If FileIO.FileSystem.Drives(J0 + 1).IsReady Then
                        CdLaufwerkIstBereit = True
                        LwStatus = " verfügbar"
                    End If
                End If
                ' A size text of just "MB", with no number, counts as unavailable.
                If LwStatus.Trim = "MB" Then LwStatus = " Nicht verfügbar!"

                J0 += 1
                If Laufwerk = "A:\" Then LwTyp = "Diskettenlaufwerk"
                TVLW.Nodes.Add(Laufwerk & "  " & Chr(7) & "  " & LwTyp & " " & LwStatus)
                TVLW.Nodes(J0).Name = Laufwerk
                ' Unavailable rows get no placeholder child, so they cannot be expanded.
                If LwStatus = " Nicht verfügbar!" Then Continue For
                If J > 0 Then

                    Try
                        If FileIO.FileSystem.GetDirectoryInfo(Laufwerk).CreationTime.ToOADate > 0 Then
                            TVLW.Nodes(J0).Nodes.Add("Unterordner")
                        End If
                    Catch
                    End Try
                End If
            Next Laufwerk
            Dim NC As String = ""
            ' For each configured folder, the host is taken from the text after the leading "\\"
            ' up to the next backslash, so "\\nas\daten" gives "nas". The folder is shown only if
            ' that host answers a ping, in which case Prompt becomes NWOC. Entries starting with
            ' ftp skip this requirement.
            For i = 0 To NWOMax
                Prompt = " Nicht verfügbar!"
                If FileIO.FileSystem.DirectoryExists(NWO(i)) Then
                    NC = NWO(i).Substring(2).ToString
                    Dim pos As Integer = NC.IndexOf("\")
                    If pos <> -1 Then NC = NC.Substring(0, pos).ToString
                    Prompt = " Nicht verfügbar!"
                    Try
                        If My.Computer.Network.Ping(NC) Then Prompt = NWOC
                    Catch
                    End Try
                End If
                If Prompt = NWOC OrElse InStr(NWO(i), "ftp", CompareMethod.Text) = 1 Then

                    Try
                        If Directory.GetDirectories(NWO(i)).Count > 0 Then
                            J0 += 1
                            AktPfad = NWO(i).ToString
                            FreierLWPlatz()
                            ZerlegePlatzTotal()
                            TVLW.Nodes.Add(NWO(i) & "  " & Chr(7) & "  " & Prompt & " " & TmpES)
                            TVLW.Nodes(J0).Name = NWO(i).ToString
                            TVLW.Nodes(J0).Nodes.Add("Unterordner")
                        End If

                    Catch
                        ' An ftp entry that cannot be listed is still added as plain text without
                        ' a separator, so Enter and Right can pass it to explorer.exe.
                        If NWO(i).ToLower.StartsWith("ftp") Then
                            J0 += 1 : TVLW.Nodes.Add(NWO(i))
                            Continue For
                        End If
                        ' Only the first inaccessible network folder is reported while
                        ' EinmalInfoGenügt stays True.
                        If EinmalInfoGenügt = False Then
                            EinmalInfoGenügt = True
                            Prompt = "Auf den Netzwerkordner " & NWO(i).ToString & " kann nicht zugegriffen werden!"
                            mld.ShowDialog()
                        End If
                    End Try
                End If
            Next i
            TVLW.Nodes.Add(MDIDC)
            TVLW.Focus()
            If RichtigerOrdner <> "" Then
                If TVLW.Nodes.Find(RichtigerOrdner, True).Count > 0 Then TVLW.SelectedNode = TVLW.Nodes.Find(RichtigerOrdner, True)(0)
                RichtigerOrdner = ""
            End If
            TxtStatus.Text = "Laufwerke"
            Exit Sub
        End If
        Tv.Visible = False
        TVLW.Visible = True
        TVLW.Focus()
    End Sub
    ''' <summary>
    ''' Stops at the first node whose text equals TvElement exactly, including any three-space
    ''' marker.
    ''' </summary>
    Private Sub ZumTvPunkt(ByVal TvElement As String)
        For i = 0 To Tv.Nodes.Count - 1
            If Tv.Nodes(i).Text = TvElement Then Exit For
        Next i
    End Sub
    ''' <summary>
    ''' Reads the Windows shell detail columns for the file whose full path is in Prompt, using
    ''' Shell32 Folder.GetDetailsOf with i as the column number, and builds JpgInfo as lines of
    ''' "label  value". Heading supplies German labels for some columns; a column without one gets
    ''' an empty label. Columns 4, 5, 19, 58, 62 and 170 and any empty value are left out. The
    ''' OpenFileDialog only holds the file name.
    ''' </summary>
    Private Sub ZeigEchtesDatumDesBildes()
        'THEMA Bild öffnen

        Dim Heading(0 To 300) As String ' Array For holding the 301 heading as UNICODE strings

        Heading(0) = "Dateiname      "
        Heading(1) = "Größe          "
        Heading(2) = "ElementTyp     "
        Heading(3) = "Erstellt am    "
        Heading(4) = "Letzter Zugriff" '04.02.2023
        Heading(5) = "Geändert am    "
        Heading(6) = "Attribute      "

        Heading(9) = "DateiTyp       "
        Heading(10) = "Besitzer       "
        Heading(11) = "Inhalt         "

        Heading(13) = "Mitwirkende Interpreten"
        Heading(15) = "Jahr           "
        Heading(16) = "Genre          "

        Heading(19) = "Bewertung      "
        Heading(20) = "Autoren        "
        Heading(21) = "Titel          "

        Heading(26) = "Titel Nummer   "
        Heading(27) = "Spielzeit      "
        Heading(28) = "Bitrate        "
        Heading(29) = "Geschützt      "

        Heading(43) = "Programm       "
        Heading(58) = "Größe total    "
        Heading(62) = "Computer       "
        Heading(153) = "Erstellt am    "
        Heading(155) = "Geändert am    "
        Heading(158) = "Seitenanzahl   "
        Heading(161) = "Wortanzahl     " '(mit Leerzeichen)

        Heading(165) = "Erweiterung    "
        Heading(166) = "Name           "
        Heading(170) = "Freier Speicher"

        Heading(188) = "Skalierung     "
        Heading(191) = "Type           "
        Heading(192) = "Zielordner     "
        Heading(193) = "Oberordner     "

        Heading(195) = "Vollständig    "
        Heading(197) = "Inhalt         "

        Heading(198) = "Wortanzahl     "

        Dim file = New OpenFileDialog()
        Dim shell = New Shell32.Shell()
        file.FileName = Prompt
        Dim folder As Shell32.Folder = shell.NameSpace(Path.GetDirectoryName(file.FileName))
        Dim FolderItem As Shell32.FolderItem = folder.ParseName(Path.GetFileName(file.FileName))
        JpgInfo = ""

        For i = 0 To 200
            ' DoEvents keeps the form responsive during the 201 shell queries.
            Application.DoEvents()
            If i = 4 Then Continue For
            If i = 5 Then Continue For

            If i = 19 Then Continue For

            If i = 58 Then Continue For
            If i = 62 Then Continue For
            If i = 170 Then Continue For
            If folder.GetDetailsOf(FolderItem, i) = "" Then Continue For
            JpgInfo += Heading(i) & "  " & folder.GetDetailsOf(FolderItem, i) & vbNewLine
        Next i
    End Sub
End Class
