Partial Public Class DateiEinfügen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Base FTP address of the cloud. Every cloud path in this class is built as McFtp &amp;
    ''' McOrdner &amp; a file name. No separator is added between McOrdner and the file name.
    ''' </summary>
    Private Const McFtp As String = "ftp://FTP_USER@cloud.example/"

    ''' <summary>
    ''' Rows of Lsv begin with the file name, then two spaces, BEL (ChrW(7)) and two spaces. This
    ''' returns the text before that marker, e.g. "brief.txt  " &amp; BEL &amp; "  12 KB" gives
    ''' "brief.txt". A row without the marker gives "", and callers treat that as "no file here".
    ''' </summary>
    Private Function LsvName(i As Integer) As String
        Dim t As String = Lsv.Items(i).Text
        If Not t.Contains("  " & ChrW(7) & "  ") Then Return ""
        Return t.Remove(t.IndexOf("  " & ChrW(7) & "  "))
    End Function

    ''' <summary>
    ''' LsvBefehl calls this before every command, and many commands stop when Delname is "".
    ''' Delname is cleared first, so an out-of-range LBoxIndex or a row without the marker leaves it
    ''' empty. LstElement and DateiOhnePfad are filled on the way.
    ''' </summary>
    Private Sub HolAktuellenDateinamenMitPfad()
        Delname = ""
        If LBoxIndex < 0 Or LBoxIndex >= Lsv.Items.Count Then Exit Sub
        LstElement = Lsv.Items(LBoxIndex).Text
        DateiOhnePfad = LsvName(LBoxIndex)
        If DateiOhnePfad = "" Then Exit Sub
        ' This changes AktPfad itself, not a copy, so later concatenations such as AktPfad &
        ' EingabeES get their backslash.
        If Not AktPfad.EndsWith("\") Then AktPfad &= "\"
        Delname = AktPfad & DateiOhnePfad
    End Sub

    Private Sub GeheAufDatei(ByVal ChronEintrag As String)
        ' The text after the first double space is taken as the file name, e.g. "x  brief.txt"
        ' gives "brief.txt". Puste then gets the same "name, two spaces, BEL" form that Lsv rows
        ' begin with, and BittePusten runs on that.
        Puste = ChronEintrag.Substring(ChronEintrag.IndexOf("  ") + 2) & "  " & ChrW(7)
        BittePusten()
        Xk()
    End Sub

    ''' <summary>
    ''' Picks the subfolder of Pfad with the latest creation time, comparing CreationTimeUtc as
    ''' OADate doubles. The strict "&gt;" keeps the first of equal times. Starting at 0 lets any
    ''' real folder win. The node is then looked up by key (TreeNodeCollection.Find matches Name,
    ''' searching all levels), so it is only found if Tv's nodes carry the folder name as key.
    ''' </summary>
    Private Sub JüngsterOrdner()
        If Pfad = "" Then Exit Sub
        Dim FunktionsWert As Double = 0
        Dim StringWert = ""
        For Each OrdnerName In FileIO.FileSystem.GetDirectories(Pfad)
            If FileIO.FileSystem.GetDirectoryInfo(OrdnerName).CreationTimeUtc.ToOADate > FunktionsWert Then
                FunktionsWert = FileIO.FileSystem.GetDirectoryInfo(OrdnerName).CreationTimeUtc.ToOADate
                StringWert = FileIO.FileSystem.GetDirectoryInfo(OrdnerName).Name
            End If
        Next
        If Tv.Nodes.Find(StringWert, True).Count > 0 Then
            Tv.SelectedNode = Tv.Nodes.Find(StringWert, True)(0)
            Xk()
        End If
    End Sub

    ''' <summary>
    ''' The folder selected in Tv (without a trailing "\"), or the drive root selected in TVLW.
    ''' </summary>
    Private Function OrdnerPfad() As String
        ' In tree view Pfad already ends with "\" (see ZeigOrdnerVon and Tv_AfterExpand), so only
        ' the trimmed node text is appended.
        If Tv.Visible AndAlso Tv.SelectedNode IsNot Nothing Then Return Pfad & Tv.SelectedNode.Text.Trim
        Dim s As String = TVLW.SelectedNode.Text
        ' Drive entries carry the same "  " & BEL marker as file rows; cutting it off and turning
        ' "/" into "\" gives e.g. "C:\".
        If s.Contains("  " & Chr(7)) Then s = s.Remove(s.IndexOf("  " & Chr(7)))
        Return s.Replace("/", "\")
    End Function

    ''' <summary>
    ''' Shows the folder level that holds o, with o selected; from a root back to the drives.
    ''' </summary>
    Private Sub ZeigOrdnerVon(ByVal o As String)
        ' Separators are trimmed first, so "C:\Daten\Briefe\" yields RichtigerOrdner "Briefe" and
        ' Pfad "C:\Daten\". Both lists are hidden so that only the folder or drive view stays
        ' visible.
        o = o.TrimEnd("\"c, "/"c)
        Lsv.Visible = False
        LsvMc.Visible = False
        ' No separator left, or o plus "\" equal to the drive root Lw (e.g. "C:" with Lw "C:\"),
        ' means there is no parent folder, so the drive list is shown instead.
        If o.LastIndexOfAny("\/") < 0 Or o & "\" = Lw Then
            Pfad = "" : Lw = "" : Tv.Visible = False
            ZeigLaufwerkeUndOrdner()
            Exit Sub
        End If
        RichtigerOrdner = o.Substring(o.LastIndexOfAny("\/") + 1)
        Pfad = o.Remove(o.LastIndexOfAny("\/") + 1)
        ZeigAktuellenOrdner(Pfad)
    End Sub

    ''' <summary>
    ''' Runs the kopieren dialog on Dateiliste. The job it does depends on the flags the caller sets
    ''' around this call (BitteZippen, BitteHochladen, OrdnerLöschenBool, ...). Close comes before
    ''' ShowDialog because ShowDialog throws on a form that is already visible. Returns True when
    ''' kopieren left KopierFehler False. On failure the text in EingabeES is shown as Prompt.
    ''' </summary>
    Private Function KopierenOk() As Boolean
        CountES = 0
        KopierFehler = False
        kopieren.Close()
        kopieren.ShowDialog()
        Form1.TimerWartenBeep.Enabled = False
        If KopierFehler Then
            Prompt = EingabeES
            mld.ShowDialog()
        End If
        Return Not KopierFehler
    End Function

    Private Sub EinfügenNach(ByVal Ziel As String)
        ' SindDateienInDerZWA leaves Prompt non-empty when the paste must not go on.
        SindDateienInDerZWA()
        If Prompt <> "" Then Exit Sub
        ' Marks made in this window win; only without them does the clipboard's file drop list
        ' supply the sources.
        If Dateiliste.Count = 0 Then
            For Each d As String In Clipboard.GetFileDropList
                Dateiliste.Add(d)
            Next
        End If
        If Dateiliste.Count = 0 Then Exit Sub
        AktPfad = Ziel
        If Not AktPfad.EndsWith("\") Then AktPfad &= "\"
        ' Folder or file mode is decided by the first entry alone.
        OrdnerSammeln = IO.Directory.Exists(Dateiliste(0))
        LöschOderMoveDatei = False
        If KopierenOk() Then mld.ShowDialog()
        ' After a cut-and-paste the clipboard is emptied, so the same cut items cannot be pasted a
        ' second time.
        If Ausgeschnitten Then Clipboard.Clear()
        Ausgeschnitten = False
        OrdnerSammeln = False
        Dateiliste.Clear()
    End Sub

    Private Sub OrdnerEinfügenSub()
        Dim Ziel As String = OrdnerPfad()
        EinfügenNach(Ziel)
        If Tv.Visible Then
            ' In tree view the target folder becomes the preselected node when Pfad is redrawn.
            RichtigerOrdner = Ziel.Substring(Ziel.LastIndexOfAny("\/") + 1)
            ZeigAktuellenOrdner(Pfad)
        End If
    End Sub

    ''' <summary>
    ''' Toggles the selected folder in the folder marking list. The first folder mark discards any
    ''' file marks, since OrdnerSammeln False means Dateiliste held files. Each addition puts the
    ''' whole list on the clipboard. A second toggle removes the folder and hands the list to
    ''' DateilisteAblegen.
    ''' </summary>
    Private Sub OrdnerKopierenSub()
        Dim Ordner As String = OrdnerPfad()
        If Not OrdnerSammeln Then
            Dateiliste.Clear()
            OrdnerSammeln = True
        End If
        If Dateiliste.Contains(Ordner) = False Then
            Dateiliste.Add(Ordner)
            My.Computer.Clipboard.SetFileDropList(Dateiliste)
            If DateiMarkierungI = 1 Then Form1.Snd("DateiMarkierung.wav")
        Else
            Dateiliste.Remove(Ordner)
            DateilisteAblegen()
        End If
    End Sub

    ''' <summary>
    ''' Relies on OrdnerPfad returning Pfad plus the folder name, as it does in tree view, so
    ''' Substring(Pfad.Length) is the bare name.
    ''' </summary>
    Private Sub ErstelleKopieVomOrdner()
        Dim Quelle As String = OrdnerPfad()
        Dim Ziel As String = Pfad & KopieVon & Quelle.Substring(Pfad.Length)
        ' KopieVon is prefixed again until the name is free: "Briefe", then KopieVon & "Briefe",
        ' then KopieVon & KopieVon & "Briefe".
        While IO.Directory.Exists(Ziel)
            Ziel = Pfad & KopieVon & Ziel.Substring(Pfad.Length)
        End While
        Dateiliste.Clear()
        ' With BitteOrdnerkopieErstellen set, kopieren gets exactly two entries: the source and
        ' then the target.
        Dateiliste.Add(Quelle)
        Dateiliste.Add(Ziel)
        OrdnerSammeln = False
        BitteOrdnerkopieErstellen = True
        KopierenOk()
        BitteOrdnerkopieErstellen = False
        Dateiliste.Clear()
        RichtigerOrdner = Ziel.Substring(Pfad.Length)
        ZeigAktuellenOrdner(Pfad)
    End Sub

    ''' <summary>
    ''' Deletes the marked folders (OrdnerSammeln) or else AktPfad (mails) or the selected folder.
    ''' </summary>
    Public Sub OrdnerLöschenSub()
        ' When MailOrdnerLöschen is set, the caller has already put the folder into AktPfad.
        If Not MailOrdnerLöschen Then AktPfad = OrdnerPfad()
        If Not OrdnerSammeln Then
            Dateiliste.Clear()
            Dateiliste.Add(AktPfad.TrimEnd("\"c))
        End If
        Prompt = Dateiliste.Count.ToString & " Ordner mit allen Inhalten löschen?" & vbCrLf & Dateiliste(0)
        ' The result is reset to None before showing, so a Yes left over from an earlier use of
        ' JaNein cannot confirm this delete.
        JaNein.DialogResult = DialogResult.None
        JaNein.ShowDialog()
        If JaNein.DialogResult = DialogResult.Yes Then
            ' OrdnerSammeln is forced True so kopieren treats every entry as a folder, even the
            ' single one added above.
            OrdnerSammeln = True
            OrdnerLöschenBool = True
            KopierenOk()
            OrdnerLöschenBool = False
        End If
        OrdnerSammeln = False
        Dateiliste.Clear()
        If MailOrdnerLöschen Then
            MailOrdnerLöschen = False
        ElseIf IO.Directory.GetDirectories(Pfad).Length = 0 Then
            ZeigOrdnerVon(Pfad)
        Else
            ZeigAktuellenOrdner(Pfad)
        End If
    End Sub

    Private Sub OrdnerNeuAnlegenSub()
        ' In tree view the new folder goes next to the others in Pfad; otherwise it goes into the
        ' selected drive or folder.
        Dim Ort As String = If(Tv.Visible, Pfad, OrdnerPfad())
        If Not Ort.EndsWith("\") Then Ort &= "\"
        ' WortEingabe shows EingabeES as its prompt, and the typed answer is read back from
        ' EingabeES after the dialog.
        EingabeES = "        Ordnername: "
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        If WortEingabe.DialogResult = DialogResult.Cancel Then Exit Sub
        If EingabeES = "" Then
            Prompt = "Der Datei- oder Ordnername wurde nicht angegeben!"
            mld.ShowDialog()
            Exit Sub
        End If
        Try
            My.Computer.FileSystem.CreateDirectory(Ort & EingabeES)
            Pfad = Ort
            RichtigerOrdner = EingabeES
            TVLW.Visible = False
            ZeigAktuellenOrdner(Pfad)
        Catch
            xf()
            MessageBox.Show(ErrorToString())
        End Try
    End Sub

    Private Sub OrdnerUmbenennenSub()
        Dim Ordner As String = OrdnerPfad()
        Dim AlterName As String = Ordner.Substring(Ordner.LastIndexOfAny("\/") + 1)
        ' The old name follows the label, so the input starts with the current name.
        EingabeES = "        Ordnername: " & AlterName
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        If WortEingabe.DialogResult = DialogResult.Cancel Then Exit Sub
        If EingabeES = "" Then
            Prompt = "Der Datei- oder Ordnername wurde nicht angegeben!"
            mld.ShowDialog()
            Exit Sub
        End If
        With My.Computer.FileSystem
            Try
                ' A change of letter case only goes through EasysTmpDir.
                If EingabeES.ToLower = AlterName.ToLower Then
                    ' The second rename assumes the folder lies directly in Pfad, where the
                    ' temporary name EasysTmpDir now is.
                    .RenameDirectory(Ordner, EasysTmpDir)
                    .RenameDirectory(Pfad & EasysTmpDir, EingabeES)
                Else
                    ' RenameDirectory takes only the new name, not a path, so the folder stays in
                    ' its parent.
                    .RenameDirectory(Ordner, EingabeES)
                End If
                RichtigerOrdner = EingabeES
                ZeigAktuellenOrdner(Pfad)
            Catch
                xf()
                MessageBox.Show(ErrorToString())
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Resets every kind of marking: the list, folder and file mode, the cut flag, the block start
    ''' (-1 = none) and the clipboard.
    ''' </summary>
    Private Sub LöscheMarkierung()
        Dateiliste.Clear()
        OrdnerSammeln = False
        Dateiensammeln = False
        Ausgeschnitten = False
        LstIndex0 = -1
        Clipboard.Clear()
        Xk()
    End Sub

    Private Sub MachQuickverbindungOrdner()
        EingabeES = OrdnerPfad()
        ' QDialog receives the folder in EingabeES, with a trailing backslash.
        If Not EingabeES.EndsWith("\") Then EingabeES &= "\"
        QDialog.Close()
        QDialog.ShowDialog()
    End Sub

    Private Sub OrdnerZippen()
        ' A marked folder list is used only in folder marking mode; otherwise the selected folder
        ' or drive alone is zipped.
        If Not OrdnerSammeln Or Dateiliste.Count = 0 Then
            Dateiliste.Clear()
            Dateiliste.Add(OrdnerPfad())
        End If
        ZipPasswort = ""
        Dim n As String = Dateiliste(0).TrimEnd("\"c)
        ' The default archive name is the last path segment of the first entry.
        EingabeES = "  Archivname (pw:)? " & n.Substring(n.LastIndexOfAny("\/") + 1)
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        If EingabeES = "" Or WortEingabe.DialogResult = DialogResult.Cancel Then Exit Sub
        ' A " pw:" suffix, matched without regard to case, splits off the password with its case
        ' kept. For "Fotos pw:geheim", InStr gives 6, Substring(9) is "geheim" and Remove(5)
        ' leaves "Fotos".
        Dim x As Integer = InStr(EingabeES.ToLower, " pw:")
        If x > 0 Then
            ZipPasswort = EingabeES.Substring(x + 3)
            EingabeES = EingabeES.Remove(x - 1)
        End If
        ' A bare name goes into PpGezippt; a name with a path is kept. ".zip" is always appended.
        If EingabeES.Contains("\") = False Then EingabeES = PpGezippt & EingabeES
        EingabeES &= ".zip"
        OrdnerSammeln = False
        BitteZippen = True
        Dim ok As Boolean = KopierenOk()
        BitteZippen = False
        Dateiliste.Clear()
        If Not ok Then Exit Sub
        Prompt = "Das ZIP-Archiv findest du unter: " & vbCrLf & EingabeES
        mld.ShowDialog()
    End Sub

    Private Sub LaufwerkZippen()
        ' Clearing OrdnerSammeln makes OrdnerZippen ignore any marked folders and zip the drive
        ' selected in TVLW.
        OrdnerSammeln = False
        OrdnerZippen()
    End Sub

    ''' <summary>
    ''' Sends one FTP command with the cloud credentials and closes the response unread. It returns
    ''' False on any exception instead of throwing.
    ''' </summary>
    Private Function McFtpBefehl(ByVal Url As String, ByVal Methode As String) As Boolean
        Try
            Dim r As Net.FtpWebRequest = CType(Net.WebRequest.Create(Url), Net.FtpWebRequest)
            r.Method = Methode
            r.Credentials = New Net.NetworkCredential(FtpCloudBN, FtpCloudPW)
            r.GetResponse().Close()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists mcdir.txt of the user's cloud folder in LsvMc.
    ''' </summary>
    Private Sub MeineCloud()
        ' OnlinePasswort gets a chance to supply McOrdner; if it is still empty, nothing is
        ' listed.
        If McOrdner = "" Then OnlinePasswort()
        If McOrdner = "" Then Exit Sub
        LsvMc.Items.Clear()
        Try
            ' Arguments are showUI False, a 30000 ms connection timeout and overwrite True, so a
            ' stale nFile is replaced.
            My.Computer.Network.DownloadFile(McFtp & McOrdner & "mcdir.txt", nFile, FtpCloudBN, FtpCloudPW, False, 30000, True)
            For Each z As String In IO.File.ReadAllLines(nFile)
                If z.Trim <> "" Then LsvMc.Items.Add(z)
            Next
        Catch
            ' FTP reply 550 (file unavailable) means no mcdir.txt exists yet; it is treated as an
            ' empty cloud rather than an error.
            If Not ErrorToString.Contains("(550)") Then
                Prompt = ErrorToString()
                mld.ShowDialog()
                Exit Sub
            End If
        End Try
        ' The McIstLeer placeholder guarantees that item 0 exists for the selection below.
        If LsvMc.Items.Count = 0 Then LsvMc.Items.Add(McIstLeer)
        TVLW.Visible = False
        LsvMcIndex = 0
        LsvMc.Visible = True
        LsvMc.Items(0).Selected = True
        LsvMc.Items(0).Focused = True
        LsvMc.Focus()
        TxtStatus.Text = MDIDC & "  " & LsvMc.Items.Count.ToString
    End Sub

    ''' <summary>
    ''' Zeilen becomes the new mcdir.txt. Each non-empty line's first space-separated token is the
    ''' file name used as link target, e.g. "bild.png  3 KB" links "bild.png". Both files are
    ''' written locally first, then uploaded.
    ''' </summary>
    Private Sub McListeHochladen(ByVal Zeilen As String)
        Dim h As String = "<html><head><meta charset=""utf-8""><title>" & MDIDC & "</title></head><body>" & McDreiLz
        For Each z As String In Zeilen.Split(CChar(vbLf))
            z = z.Trim
            If z = "" Then Continue For
            Dim n As String = z.Split(" "c)(0)
            h &= Mc1A & """" & n & """>" & Mc1B & Mc2A & "<a href=""" & n & """>" & z & "</a>" & Mc2B & "<br>"
        Next
        IO.File.WriteAllText(nFile, Zeilen)
        IO.File.WriteAllText(Ppp & "meinecloud.html", h & "</body></html>")
        Try
            My.Computer.Network.UploadFile(nFile, McFtp & McOrdner & "mcdir.txt", FtpCloudBN, FtpCloudPW)
            My.Computer.Network.UploadFile(Ppp & "meinecloud.html", McFtp & McOrdner & "meinecloud.html", FtpCloudBN, FtpCloudPW)
        Catch
            xf()
            Prompt = ErrorToString()
            mld.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Uploads the marked files into the user's cloud folder and updates mcdir.txt and meinecloud.html.
    ''' </summary>
    Private Sub McAbInMeineCloud()
        SindDateienInDerZWA()
        If Prompt <> "" Then Exit Sub
        If McOrdner = "" Then OnlinePasswort()
        If McOrdner = "" Then Exit Sub
        If Dateiliste.Count = 0 Then
            For Each d As String In Clipboard.GetFileDropList
                Dateiliste.Add(d)
            Next
        End If
        Dim Alt As String = ""
        ' Creates the user's cloud folder; an error, e.g. when it already exists, is swallowed in
        ' McFtpBefehl.
        McFtpBefehl(McFtp & McOrdner, Net.WebRequestMethods.Ftp.MakeDirectory)
        Try
            ' A missing or unreadable mcdir.txt leaves Alt "", so the upload starts from an empty
            ' list.
            My.Computer.Network.DownloadFile(McFtp & McOrdner & "mcdir.txt", nFile, FtpCloudBN, FtpCloudPW, False, 30000, True)
            Alt = IO.File.ReadAllText(nFile)
        Catch
        End Try
        McMitZählen = 0
        For Each z As String In Alt.Split(CChar(vbLf))
            ' Lines have the form name, two spaces, number. Splitting on single spaces puts the
            ' number at index 2, e.g. "a.mp3  1200" gives "a.mp3", "", "1200" and adds 1200.
            If z.Split(" "c).Length > 2 Then McMitZählen += Val(z.Split(" "c)(2))
        Next
        ErfolgreicherMcUpload = ""
        OrdnerSammeln = False
        Ausgeschnitten = False
        LöschOderMoveDatei = False
        EingabeES = McFtp & McOrdner
        BitteHochladen = True
        NurExeMp3PdfZipMöglich = True
        Dim ok As Boolean = KopierenOk()
        BitteHochladen = False
        NurExeMp3PdfZipMöglich = False
        Dateiliste.Clear()
        Dim Neu As String = ""
        For Each z As String In Alt.Split(CChar(vbLf))
            z = z.TrimEnd(CChar(vbCr))
            ' Old lines whose name reappears at a line start in ErfolgreicherMcUpload are dropped,
            ' so a re-uploaded file is listed once. The leading vbLf lets the first line match,
            ' and the "  " after the name keeps "a.mp3" from matching "a.mp3.bak".
            If z <> "" AndAlso Not (vbLf & ErfolgreicherMcUpload).Contains(vbLf & z.Split(" "c)(0) & "  ") Then Neu &= z & vbNewLine
        Next
        ' The list is updated whenever something was uploaded, even when kopieren reported an
        ' error for other files.
        If ErfolgreicherMcUpload <> "" Then McListeHochladen(Neu & ErfolgreicherMcUpload)
        If Not ok Then Exit Sub
        Prompt = "Hochgeladen in " & MDIDC & ":" & vbCrLf & ErfolgreicherMcUpload
        mld.ShowDialog()
    End Sub

End Class
