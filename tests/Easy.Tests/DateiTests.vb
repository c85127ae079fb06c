Imports System.Drawing
Imports System.Reflection
Imports Easy

' J24 picture viewer and slide show, J31 new database, J38 file manager (folders, files, properties, open),
' J39 zip and unzip, J40 converters (PNG->PDF, WAV->MP3), J41 my cloud over the local FTP server, J42 burning onto the
' CD drive stand-in (EASYS_BURNER_DIR, set by run-tests.sh), J43 MP3 in the video form and the CD player.
' Each test works in a folder of its own under Anwenderdaten and closes the forms it opened.
Public Class DateiTests

    ''' <summary>
    ''' Each test drives the file manager DateiEinfügen, and the forms it opens, the way a user
    ''' would: Ordner starts the program and makes a fresh folder, Liste points the module globals
    ''' at it and selects an entry, and Taste sends keys. Prompts and confirmations are answered by
    ''' setting Ui.Eingabe, Ui.Antwort or a Ui.Vorher function before the key that brings them up.
    ''' The messages shown are read back from Ui.Gezeigt. Private handlers, methods and constants of
    ''' the forms are reached through reflection, and work on forms runs inside Ui.Run.
    ''' </summary>
    Private Shared Function F() As Global.Easy.My.MyProject.MyForms
        Return Global.Easy.My.MyProject.Forms
    End Function

    Private Shared Sub Taste(c As Control, k As Keys)
        Ui.Taste(c, k)
        ' The pause after every key lets the form finish handling it before the next step reads
        ' files, controls or messages.
        Ui.Warte(200)
    End Sub

    ''' <summary>A text the file manager keeps in a private constant (menu items, the new-database notice).</summary>
    Private Shared Function Konstante(name As String) As String
        ' GetField also finds a Const, since a VB Const is a static literal field. A wrong name
        ' makes GetField return Nothing, and the test then fails with a NullReferenceException.
        Return CStr(GetType(DateiEinfügen).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing))
    End Function

    ''' <summary>Clicks the item of a menu of the file manager through the menu's own handler.</summary>
    Private Shared Sub Menü(d As DateiEinfügen, handler As String, m As ContextMenuStrip, text As String)
        ' First throws if no item of the menu has exactly this text, so a changed menu text fails
        ' the test here.
        Dim i = m.Items.Cast(Of ToolStripItem).First(Function(x) x.Text = text)
        ' Calling the private ItemClicked handler with the strip as sender and the item in the
        ' arguments acts like a click without opening the menu on screen.
        GetType(DateiEinfügen).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d, {m, New ToolStripItemClickedEventArgs(i)})
        Ui.Warte(300)
    End Sub

    ''' <summary>A new folder under Anwenderdaten with the given files; the program started, no form of an earlier test open.</summary>
    Private Shared Function Ordner(ParamArray dateien() As String) As String
        Ui.Run(Sub()
                   Ui.Starte()
                   ' ToList takes a copy first: closing a form removes it from
                   ' Application.OpenForms, which would break a loop over the live collection.
                   For Each x In Application.OpenForms.Cast(Of Form).Where(Function(f2) f2 IsNot F.Form1).ToList
                       x.Close()
                   Next
               End Sub)
        ' Eight hex digits of a new GUID name the folder, e.g. PpA & "dt3f9a1c07\". The trailing
        ' backslash lets callers write o & "a.txt" directly.
        Dim o = Module1.PpA & "dt" & Guid.NewGuid.ToString("N").Substring(0, 8) & "\"
        IO.Directory.CreateDirectory(o)
        For Each d In dateien
            ' Each file holds "Inhalt " and its own name, so a.txt holds "Inhalt a.txt", 12 bytes.
            ' The tests compare these texts after copy, move, rename or unzip.
            IO.File.WriteAllText(o & d, "Inhalt " & d)
        Next
        Return o
    End Function

    ''' <summary>The file list of a folder, opened as the tree's Editor entry does; sel is selected.</summary>
    Private Shared Function Liste(o As String, Optional sel As String = "") As DateiEinfügen
        ' The globals are set before Show, the order every test here keeps when it opens the list.
        Module1.DirektOrdner = o : Module1.Explorer = True : Module1.JokerES = "*.*"
        F.DateiEinfügen.Show()
        Ui.Warte(500)
        ' The name gets two trailing spaces, the same name-then-two-spaces form the cloud list's
        ' item texts begin with ("wolke.txt  16  "). With sel empty, Puste is just the two spaces.
        Module1.Puste = sel & "  "
        F.DateiEinfügen.BittePusten()
        Return F.DateiEinfügen
    End Function

    Private Shared Sub Warten(bis As Func(Of Boolean), Optional sek As Integer = 30)
        Dim ende = Now.AddSeconds(sek)
        ' Polls every 100 until bis holds or sek seconds pass. A timeout returns silently, so the
        ' assertion after the call is what reports the failure.
        While Not bis() AndAlso Now < ende
            Ui.Warte(100)
        End While
    End Sub

    Private Shared Sub Ton(datei As String, Optional format As String = "")
        ' ffmpeg's lavfi sine source makes a 2-second tone, and -y overwrites an older file. A
        ' format such as "-c:a pcm_s24le " goes just before the output name, so it acts as an
        ' output option, and its trailing space separates it from that name. Backslashes become
        ' slashes for ffmpeg, and WaitForExit makes sure the file is complete before the test uses
        ' it.
        Process.Start("ffmpeg", "-loglevel error -y -f lavfi -i sine=duration=2 " & format & """" & datei.Replace("\", "/") & """").WaitForExit()
    End Sub

    Private Shared Sub Bild(datei As String, farbe As Color)
        ' A 40×30 picture of one colour, always written as PNG. Different colours keep a.png and
        ' b.png different files.
        Using b As New Bitmap(40, 30), s As IO.Stream = IO.File.Create(datei)
            Graphics.FromImage(b).Clear(farbe)
            b.Save(s, Imaging.ImageFormat.Png)
        End Using
    End Sub

    <Fact>
    Public Sub J38_Ordner_anlegen_umbenennen_kopieren_zippen_löschen()
        Dim o = Ordner()
        IO.Directory.CreateDirectory(o & "a")
        IO.Directory.CreateDirectory(o & "a-b")
        IO.File.WriteAllText(o & "a\x.txt", "x")
        Ui.Run(Sub()
                   Ui.Starte()
                   ' Ctrl+N below makes the new folder at o & "b", beside a, not inside it.
                   Module1.DirektOrdner = o & "a\" : Module1.NurOrdnerZeigen = True
                   F.DateiEinfügen.Show()
                   Ui.Warte(500)
                   Dim d = F.DateiEinfügen
                   Assert.False(F.Form1.Visible)
                   ' Ui.Eingabe is set before the key as the answer the name prompt will get.
                   Ui.Eingabe = "b" : Taste(d.Tv, Keys.Control Or Keys.N)
                   Assert.True(IO.Directory.Exists(o & "b"))
                   ' F2 renames the folder just made, which is still selected, from b to c.
                   Ui.Eingabe = "c" : Taste(d.Tv, Keys.F2)
                   Assert.True(IO.Directory.Exists(o & "c") And Not IO.Directory.Exists(o & "b"))
                   d.Tv.SelectedNode = d.Tv.Nodes.Find("a", False)(0)
                   ' Ctrl+K copies the selected folder with its contents under the name "Kopie von
                   ' a".
                   Taste(d.Tv, Keys.Control Or Keys.K)
                   Assert.True(IO.File.Exists(o & "Kopie von a\x.txt"))
                   ' a letter selects the folder whose name begins with it (Windows' TreeView does so, Mono's not)
                   Taste(d.Tv, Keys.C)
                   Assert.Equal("c", d.Tv.SelectedNode.Text.Trim)
                   ' letters typed one after another, also "-" (Mono's keyboard gives its character)
                   Ui.Warte(1100) : Taste(d.Tv, Keys.A) : Taste(d.Tv, Keys.OemMinus)
                   Assert.Equal("a-b", d.Tv.SelectedNode.Text.Trim)
                   d.Tv.SelectedNode = d.Tv.Nodes.Find("a", False)(0)
                   ' The zip prompt takes the archive path and, after " pw:", the password. The
                   ' archive is written to o & "a.zip".
                   Ui.Eingabe = o & "a pw:geheim" : Taste(d.Tv, Keys.Control Or Keys.Z)
                   Using z = Ionic.Zip.ZipFile.Read(o & "a.zip")
                       Dim x = z.Entries.First(Function(n) n.FileName.EndsWith("x.txt"))
                       ' a password gives AES-256, as for zipped files
                       Assert.Equal(Ionic.Zip.EncryptionAlgorithm.WinZipAes256, x.Encryption)
                   End Using
                   d.Tv.SelectedNode = d.Tv.Nodes.Find("Kopie von a", False)(0)
                   ' Ui.Antwort answers the delete confirmation with Yes.
                   Ui.Antwort = DialogResult.Yes : Taste(d.Tv, Keys.Delete)
                   Assert.False(IO.Directory.Exists(o & "Kopie von a"))
                   ' An empty name for a new folder must produce the message that is then read
                   ' back from Ui.Gezeigt.
                   Ui.Antwort = DialogResult.OK : Ui.Eingabe = "" : Taste(d.Tv, Keys.Control Or Keys.N)
                   Assert.Equal("Der Datei- oder Ordnername wurde nicht angegeben!", Ui.Gezeigt.Last)
                   ' Up past Anwenderdaten: the run folder's path has "/" (StartupPath), still a folder, not a drive.
                   Taste(d.Tv, Keys.Back) : Taste(d.Tv, Keys.Back) : Taste(d.Tv, Keys.Back)
                   Assert.Equal(IO.Path.GetFileName(Environ("EASYS_RUN")), d.Tv.SelectedNode.Text.Trim)
                   d.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub J38_Dateien_öffnen_markieren_einfügen_umbenennen_Eigenschaften_Papierkorb()
        Dim o = Ordner("a.txt", "a.pdf")
        ' z is a second, empty folder, the target of the paste.
        Dim z = Ordner()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim d = Liste(o, "a.txt")
                   ' Enter on a .txt opens it in the texte editor, and TxtName holds its full
                   ' path.
                   Taste(d.Lsv, Keys.Enter)
                   Assert.True(F.texte.Visible)
                   Assert.Equal(o & "a.txt", Module1.TxtName)
                   F.texte.Close()
                   ' A PDF goes to the system's program (explorer.exe) and the program goes on.
                   d = Liste(o, "a.pdf")
                   Taste(d.Lsv, Keys.Enter)
                   d = Liste(o, "a.txt")
                   ' Space marks a.txt for copying, so Ctrl+V in z pastes a copy and leaves the
                   ' original in o, as the two asserts check.
                   Taste(d.Lsv, Keys.Space)
                   d.Close()
                   d = Liste(z)
                   Taste(d.Lsv, Keys.Control Or Keys.V)
                   Assert.Equal("Inhalt a.txt", IO.File.ReadAllText(z & "a.txt"))
                   Assert.True(IO.File.Exists(o & "a.txt"))
                   ' Selects the pasted a.txt in z so that F2 renames it.
                   Module1.Puste = "a.txt  " : d.BittePusten()
                   Ui.Eingabe = "b.txt" : Taste(d.Lsv, Keys.F2)
                   Assert.True(IO.File.Exists(z & "b.txt") And Not IO.File.Exists(z & "a.txt"))
                   ' A name the folder can't take leaves the file under its old name.
                   Ui.Eingabe = "fehlt\c.txt" : Taste(d.Lsv, Keys.F2)
                   ' Besides the old name being kept, the check wants no Easys92vx.tmp left behind
                   ' in z after the failed rename.
                   Assert.True(IO.File.Exists(z & "b.txt") And Not IO.File.Exists(z & "Easys92vx.tmp"))
                   Dim eig = ""
                   ' For an EigDialog this returns True while its rtf is hidden, and once rtf is
                   ' visible it copies the text into eig and returns False. Any other form gets
                   ' False.
                   Ui.Vorher = Function(f2)
                                   If TypeOf f2 IsNot EigDialog Then Return False
                                   If Not CType(f2, EigDialog).rtf.Visible Then Return True
                                   eig = CType(f2, EigDialog).rtf.Text
                                   Return False
                               End Function
                   Taste(d.Lsv, Keys.Alt Or Keys.Enter)
                   Assert.Contains("b.txt", eig)
                   Assert.Contains("12 Bytes", eig)
                   ' The creation date must appear in the dd.MM.yyyy form.
                   Assert.Contains(IO.File.GetCreationTime(z & "b.txt").ToString("dd.MM.yyyy"), eig)
                   ' A b.txt already in the recycle bin stays; the deleted one comes beside it.
                   IO.File.WriteAllText(Module1.PppPapierkorb & "b.txt", "alt")
                   ' Removing a "Kopie von b.txt" left by an earlier run frees that name, so the
                   ' deleted file must land exactly there.
                   IO.File.Delete(Module1.PppPapierkorb & "Kopie von b.txt")
                   Ui.Antwort = DialogResult.Yes : Taste(d.Lsv, Keys.Delete)
                   Assert.False(IO.File.Exists(z & "b.txt"))
                   Assert.Equal("alt", IO.File.ReadAllText(Module1.PppPapierkorb & "b.txt"))
                   ' The deleted b.txt holds "Inhalt a.txt" because it was renamed from the pasted
                   ' a.txt.
                   Assert.Equal("Inhalt a.txt", IO.File.ReadAllText(Module1.PppPapierkorb & "Kopie von b.txt"))
                   d.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub J38_Ausschneiden_und_Einfügen_zählt_die_verschobenen_Dateien()
        Dim o = Ordner("a.txt", "b.txt")
        Dim z = Ordner()
        Ui.Run(Sub()
                   Dim d = Liste(o)
                   ' Ctrl+A marks both files and Ctrl+X cuts them, so the paste into z moves
                   ' rather than copies them.
                   Taste(d.Lsv, Keys.Control Or Keys.A)
                   Taste(d.Lsv, Keys.Control Or Keys.X)
                   d.Close()
                   d = Liste(z)
                   Ui.Vorher = Function(f2) TypeOf f2 Is kopieren
                   Taste(d.Lsv, Keys.Control Or Keys.V)
                   d.Close()
               End Sub)
        Assert.True(IO.File.Exists(z & "b.txt") And Not IO.File.Exists(o & "a.txt"))
        ' Two files were moved, a.txt and b.txt, so the count in the message is 2.
        Assert.StartsWith("2 Elemente kopiert bzw. verschoben!", Ui.Gezeigt.Last)
    End Sub

    ''' <summary>A file copied or cut and pasted into its own folder stays whole, and the problem file is named.</summary>
    <Fact>
    Public Sub J38_Einfügen_in_den_eigenen_Ordner_lässt_die_Datei_ganz()
        Dim o = Ordner("a.txt")
        Ui.Run(Sub()
                   ' Two rounds: Space alone marks a.txt for copying, and Space then Ctrl+X marks
                   ' it for cutting. Each round pastes a.txt back into o itself.
                   For Each t In {Keys.Space, Keys.Control Or Keys.X}
                       Dim d = Liste(o, "a.txt")
                       Taste(d.Lsv, Keys.Space)
                       If t <> Keys.Space Then Taste(d.Lsv, t)
                       ' Clearing Gezeigt makes the Problemdatei check see only this round's
                       ' messages.
                       Ui.Gezeigt.Clear()
                       Ui.Vorher = Function(f2) TypeOf f2 Is kopieren
                       Taste(d.Lsv, Keys.Control Or Keys.V)
                       Assert.Equal("Inhalt a.txt", IO.File.ReadAllText(o & "a.txt"))
                       Assert.Contains(Ui.Gezeigt, Function(p) p.Contains("Problemdatei: " & o & "a.txt"))
                       d.Close()
                   Next
               End Sub)
    End Sub

    ''' <summary>A file picked for the editor's "Datei einfügen" stays unmarked: Delete in the file list takes the file in focus.</summary>
    <Fact>
    Public Sub J38_Datei_einfügen_im_Editor_lässt_keine_Markierung()
        Dim o = Ordner("a.txt", "b.txt")
        Ui.Run(Sub()
                   ' An empty dt.txt in the editor folder gives texte a document to insert into.
                   IO.File.WriteAllText(Module1.ppEditor & "dt.txt", "")
                   F.Form1.ÖffneDatei(Module1.ppEditor & "dt.txt")
                   Ui.Warte(800)
                   Dim t = F.texte
                   ' When the file list comes up for the insert, the first call points it at o,
                   ' refills it through the private Zeigdateien, selects a.txt and picks it with
                   ' Enter. A later call, with AktPfad already o, only returns True.
                   Ui.Vorher = Function(p)
                                   If TypeOf p IsNot DateiEinfügen Then Return False
                                   If Module1.AktPfad = o Then Return True
                                   Module1.AktPfad = o
                                   GetType(DateiEinfügen).GetMethod("Zeigdateien", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p, Nothing)
                                   Module1.Puste = "a.txt  " : CType(p, DateiEinfügen).BittePusten()
                                   Taste(CType(p, DateiEinfügen).Lsv, Keys.Enter)
                                   Return True
                               End Function
                   ' Item 0 of CmB is clicked through its private handler. The Contains on rtf
                   ' shows that this entry inserted a.txt.
                   GetType(texte).GetMethod("CmB_ItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, {t.CmB, New ToolStripItemClickedEventArgs(t.CmB.Items(0))})
                   Assert.Contains("Inhalt a.txt", t.rtf.Text)
                   t.Close() : F.DateiEinfügen.Close()
                   ' Had the pick left a.txt marked, Delete on b.txt would take a.txt as well. The
                   ' asserts after Ui.Run want a.txt kept and b.txt gone.
                   Dim d = Liste(o, "b.txt")
                   Ui.Antwort = DialogResult.Yes : Taste(d.Lsv, Keys.Delete)
                   d.Close()
               End Sub)
        Assert.True(IO.File.Exists(o & "a.txt"))
        Assert.False(IO.File.Exists(o & "b.txt"))
    End Sub

    ''' <summary>"öffnen mit" hands the program the document's path with the system's separators; its only entry is chosen by Down and Enter.</summary>
    <Fact>
    Public Sub J38_Öffnen_mit_gibt_dem_Programm_den_Pfad()
        Dim o = Ordner()
        ' The file holds one entry, a label and a command, here touch, which only creates the file
        ' it is given.
        IO.File.WriteAllText(Module1.PpVerschiedenes & "öffnenmit.txt", "Anlegen /usr/bin/touch" & vbCrLf)
        Ui.Run(Sub()
                   ' ÖffneDieDatei is the document handed to the chosen program. neu.txt only
                   ' appears if touch gets this path with the system's separators.
                   Module1.ÖffneDieDatei = o & "neu.txt"
                   Ui.Vorher = Function(f2)
                                   If TypeOf f2 IsNot öffnen Then Return False
                                   Ui.Taste(CType(f2, öffnen).lsv, Keys.Down)
                                   Ui.Taste(CType(f2, öffnen).lsv, Keys.Enter)
                                   Return True
                               End Function
                   F.öffnen.ShowDialog()
               End Sub)
        ' touch runs as a process of its own, so the test polls for up to 5 seconds before
        ' asserting.
        Warten(Function() IO.File.Exists(o & "neu.txt"), 5)
        Assert.True(IO.File.Exists(o & "neu.txt"))
    End Sub

    ''' <summary>Right on a drive, then Backspace out of its folders: the drive list comes back with the drive closed, as on Windows.</summary>
    <Fact>
    Public Sub J38_Laufwerksliste_kommt_mit_geschlossenem_Laufwerk_zurück()
        Ordner()
        Ui.Run(Sub()
                   Module1.DirektOrdner = "" : Module1.Explorer = True : Module1.JokerES = "*.*"
                   Dim d = F.DateiEinfügen
                   d.Show()
                   Ui.Warte(500)
                   ' Right on the first drive opens it in the folder tree Tv. Backspace there must
                   ' bring TVLW back with that node collapsed.
                   d.TVLW.SelectedNode = d.TVLW.Nodes(0)
                   Taste(d.TVLW, Keys.Right)
                   Taste(d.Tv, Keys.Back)
                   Assert.True(d.TVLW.Visible)
                   Assert.False(d.TVLW.Nodes(0).IsExpanded)
               End Sub)
    End Sub

    <Fact>
    Public Sub J39_Dateien_zippen_und_Archiv_entpacken()
        Dim o = Ordner("a.txt", "b.txt")
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim d = Liste(o)
                   Taste(d.Lsv, Keys.Control Or Keys.A)
                   ' With both files marked, Ctrl+Z zips them into the archive named at the
                   ' prompt, which gains the .zip extension.
                   Ui.Eingabe = o & "arch" : Taste(d.Lsv, Keys.Control Or Keys.Z)
                   Assert.True(IO.File.Exists(o & "arch.zip"))
                   d.Close()
                   d = Liste(o, "arch.zip")
                   ' Enter on a .zip unpacks it into the folder typed at the prompt. The search
                   ' runs through AllDirectories because the archive may keep a folder above
                   ' b.txt, and Single also fails on a duplicate.
                   Ui.Eingabe = o & "aus" : Taste(d.Lsv, Keys.Enter)
                   Assert.Equal("Inhalt b.txt", IO.File.ReadAllText(IO.Directory.GetFiles(o & "aus", "b.txt", IO.SearchOption.AllDirectories).Single))
                   Assert.Contains("entpackt", Ui.Gezeigt.Last)
                   d.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub J40_Konverter_PNG_nach_PDF_und_WAV_nach_MP3()
        Dim o = Ordner()
        Bild(o & "bild.png", Color.Red)
        Ton(o & "ton.wav")
        ' A second tone as 24-bit PCM, kept byte for byte in ton24 for the comparison after
        ' maximising.
        Ton(o & "ton24.wav", "-c:a pcm_s24le ")
        Dim ton24 = IO.File.ReadAllBytes(o & "ton24.wav")
        Ui.Run(Sub()
                   Ui.Starte()
                   ' Each entry holds the source file, the name of the private constant holding
                   ' the menu text, and the expected output. bild.png.pdf keeps .png in its name,
                   ' while ton.mp3 replaces .wav.
                   For Each t In {New String() {"bild.png", "PngNachPdfC", "bild.png.pdf"}, New String() {"ton.wav", "WavNachMp3", "ton.mp3"}}
                       Dim d = Liste(o, t(0))
                       ' Alt+K opens the converter menu CmKonv, whose item is then clicked through
                       ' its handler.
                       Taste(d.Lsv, Keys.Alt Or Keys.K)
                       Menü(d, "CmKonv_ItemClicked", d.CmKonv, Konstante(t(1)))
                       ' The conversion runs on BgDos. Waiting until the worker is idle and the
                       ' output exists, and then pausing once more, avoids reading a file that is
                       ' still being written.
                       Warten(Function() Not d.BgDos.IsBusy And IO.File.Exists(o & t(2)))
                       Ui.Warte(500)
                       Assert.True(IO.File.Exists(o & t(2)), t(2))
                       d.Close()
                   Next
                   ' Maximising leaves a 24-bit wave, whose samples it doesn't handle, as it was.
                   Dim d3 = Liste(o, "ton24.wav")
                   Taste(d3.Lsv, Keys.Alt Or Keys.K)
                   Menü(d3, "CmKonv_ItemClicked", d3.CmKonv, Konstante("WavMaxC"))
                   ' With no output file to wait for, only the worker's end is awaited.
                   Warten(Function() Not d3.BgDos.IsBusy)
                   Ui.Warte(500)
                   Assert.Equal(ton24, IO.File.ReadAllBytes(o & "ton24.wav"))
                   d3.Close()
                   ' A list line without a date makes the worker throw: the message shows the error and the count, not an empty text.
                   IO.File.WriteAllText(Module1.ppEditor & "Dateiliste.txt", "bild.png ohne Datumsangabe")
                   Dim d2 = Liste(o, "bild.png")
                   Taste(d2.Lsv, Keys.Alt Or Keys.K)
                   Menü(d2, "CmKonv_ItemClicked", d2.CmKonv, Konstante("DatDatumAusListeNehmenC"))
                   Warten(Function() Not d2.BgDos.IsBusy)
                   Ui.Warte(500)
                   IO.File.Delete(Module1.ppEditor & "Dateiliste.txt")
                   ' The pattern wants text containing "Datumsangabe", then CR LF, and the count 0
                   ' at the very end of the message.
                   Assert.Matches("Datumsangabe.*\r\nAnzahl bearbeiteter Dateien: 0$", Ui.Gezeigt.Last)
                   d2.Close()
               End Sub)
        ' Checked after Ui.Run: a PDF begins with the ASCII bytes "%PDF".
        Assert.Equal("%PDF", System.Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(o & "bild.png.pdf"), 0, 4))
        ' ffprobe prints only the container's format name, which must be "mp3", so a wrong format
        ' under the right extension fails.
        Dim p = Process.Start(New ProcessStartInfo("ffprobe", "-v error -show_entries format=format_name -of csv=p=0 """ & (o & "ton.mp3").Replace("\", "/") & """") With {.RedirectStandardOutput = True, .UseShellExecute = False})
        Assert.Equal("mp3", p.StandardOutput.ReadToEnd.Trim)
    End Sub

    <Fact>
    Public Sub J41_Meine_Cloud_hochladen_auflisten_herunterladen_löschen()
        Dim o = Ordner("wolke.txt")
        ' McOrdner is kept so it can be put back at the end, since other tests read this global.
        Dim alt = Module1.McOrdner
        Ui.Run(Sub()
                   Ui.Starte()
                   ' A user's own folder and quota (the test server's sizecloud.txt gives 0 bytes, which refuses every upload).
                   Module1.McOrdner = "dt" & Guid.NewGuid.ToString("N").Substring(0, 8) & "/" : Module1.CloudGröße = 2000000000
                   Dim d = Liste(o, "wolke.txt")
                   Ui.Vorher = Function(f2) TypeOf f2 Is kopieren
                   ' Ctrl+Shift+S uploads the selected file, and the message shown names it.
                   Taste(d.Lsv, Keys.Control Or Keys.Shift Or Keys.S)
                   Assert.Contains("wolke.txt", Ui.Gezeigt.Last)
                   d.Close()
                   Module1.DirektOrdner = ""
                   d = F.DateiEinfügen
                   d.Show()
                   Ui.Warte(500)
                   ' The last node of the drive list opens the cloud list LsvMc.
                   d.TVLW.SelectedNode = d.TVLW.Nodes.Cast(Of TreeNode).Last
                   Taste(d.TVLW, Keys.Enter)
                   ' 16 is the file's size: "Inhalt wolke.txt" is 16 bytes.
                   Assert.StartsWith("wolke.txt  16  ", d.LsvMc.Items(0).Text)
                   ' Removing an earlier download makes the next assert prove this one.
                   If IO.File.Exists(Module1.ppDownloads & "wolke.txt") Then IO.File.Delete(Module1.ppDownloads & "wolke.txt")
                   ' Ctrl+H downloads the selected cloud file into ppDownloads.
                   Taste(d.LsvMc, Keys.Control Or Keys.H)
                   Assert.Equal("Inhalt wolke.txt", IO.File.ReadAllText(Module1.ppDownloads & "wolke.txt"))
                   Ui.Antwort = DialogResult.Yes : Taste(d.LsvMc, Keys.Delete)
                   ' With the only file deleted, the list shows its empty-cloud line as item 0.
                   Assert.Equal("Deine Cloud ist leer!", d.LsvMc.Items(0).Text)
                   d.Close()
                   Module1.McOrdner = alt
               End Sub)
    End Sub

    <Fact>
    Public Sub J42_Brennerordner_auf_CD_brennen()
        Dim o = Ordner("a.txt")
        ' The burn lands in EASYS_BURNER_DIR/brenner. Deleting cd.txt first makes the later read
        ' prove this burn.
        Dim cd = Environ("EASYS_BURNER_DIR") & "/brenner/cd.txt"
        If IO.File.Exists(cd) Then IO.File.Delete(cd)
        ' A file placed in pppBrenner, whose contents the burn is expected to copy onto the disc.
        IO.File.WriteAllText(Module1.pppBrenner & "cd.txt", "auf CD")
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim d = Liste(o, "a.txt")
                   ' The Brennen item of cmLstBox shows LstBrenner. Entry 1 is then chosen and
                   ' Enter starts the burn.
                   Menü(d, "cmLstBox_ItemClicked", d.cmLstBox, Konstante("Brennen"))
                   Assert.True(d.LstBrenner.Visible)
                   d.LstBrenner.SelectedIndex = 1
                   Taste(d.LstBrenner, Keys.Enter)
                   Assert.Equal("Der Brennvorgang ist beendet.", Ui.Gezeigt.Last)
                   Assert.Equal("auf CD", IO.File.ReadAllText(cd))
                   Assert.True(d.Lsv.Visible)
                   d.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub J31_Neue_Datenbank_aus_dem_Dateimanager()
        Dim n = "dt" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Ordner()
        Ui.Run(Sub()
                   Ui.Starte()
                   Module1.NDBAnlegen = True : Module1.DirektOrdner = Module1.PpDaten : Module1.Explorer = False : Module1.JokerES = "*.daten"
                   F.DateiEinfügen.Show()
                   Dim d = F.DateiEinfügen
                   ' The new-database notice appears in Rtf; the test waits up to 5 seconds for
                   ' it.
                   Warten(Function() d.Rtf.Visible, 5)
                   Assert.Equal(Konstante("DbNeueDBInfo"), d.Rtf.Text)
                   ' The field names, one per line, which the file then keeps separated by
                   ' ChrW(7).
                   d.Rtf.Text = "Name" & vbLf & "Ort"
                   Ui.Eingabe = n
                   d.CmdOk.PerformClick()
                   Ui.Warte(300)
                   If F.DateiEinfügen.Visible Then F.DateiEinfügen.Close()
               End Sub)
        Dim z = IO.File.ReadAllLines(Module1.PpDaten & n & ".daten")
        IO.File.Delete(Module1.PpDaten & n & ".daten")
        ' The first line starts with ChrW(6), then each field after a ChrW(7), then "Letzte
        ' Änderung:". The third line, z(2), starts with record number 1.
        Assert.StartsWith(ChrW(6) & ChrW(7) & "Name" & ChrW(7) & "Ort" & ChrW(7) & "Letzte Änderung:", z(0))
        Assert.StartsWith("1" & ChrW(7), z(2))
    End Sub

    <Fact>
    Public Sub J43_MP3_spielt_im_Videofenster_und_stoppt()
        Dim o = Ordner()
        Ton(o & "lied.mp3")
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim d = Liste(o, "lied.mp3")
                   Taste(d.Lsv, Keys.Enter)
                   Dim v = F.video
                   ' Playback starts asynchronously, so the test polls for up to 5 seconds.
                   Warten(Function() v.AxWindowsMediaPlayer1.playState = WMPLib.WMPPlayState.wmppsPlaying, 5)
                   Assert.EndsWith("lied.mp3", v.AxWindowsMediaPlayer1.URL)
                   Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, v.AxWindowsMediaPlayer1.playState)
                   ' p keeps the player, whose state is read after ButStop has hidden the form.
                   Dim p = v.AxWindowsMediaPlayer1
                   v.ButStop.PerformClick()
                   Ui.Warte(300)
                   Assert.False(v.Visible)
                   Assert.NotEqual(WMPLib.WMPPlayState.wmppsPlaying, p.playState)
                   ' S keeps the spot in the marks file, each time in the same one.
                   For i = 1 To 2
                       Taste(Liste(o, "lied.mp3").Lsv, Keys.Enter)
                       Ui.Warte(500)
                       Taste(F.video, Keys.S)
                   Next
                   ' Single with this predicate fails on zero files ending in sndmarken.txt as
                   ' well as on two.
                   Assert.Single(IO.Directory.GetFiles(Module1.PpVerschiedenes), Function(x) x.ToLower.EndsWith("sndmarken.txt"))
               End Sub)
    End Sub

    ''' <summary>The disc in the drive (EASYS_BURNER_DIR): Enter on the drive lists it, Enter on Track02.cda plays its second audio file.</summary>
    <Fact>
    Public Sub J43_CD_aus_dem_Laufwerk_spielt_Titel_2()
        Dim cd = Environ("EASYS_BURNER_DIR")
        Ordner()
        ' Two wave files stand for the disc's tracks, and Track02.cda is the list entry for the
        ' second one.
        Ton(cd & "/Track01.wav") : Ton(cd & "/Track02.wav")
        IO.File.WriteAllText(cd & "/Track02.cda", "")
        Dim titel = ""
        Ui.Run(Sub()
                   Module1.DirektOrdner = ""
                   Dim d = F.DateiEinfügen
                   d.Show()
                   Ui.Warte(500)
                   ' The drive node is found by its key, the burner folder's path.
                   d.TVLW.SelectedNode = d.TVLW.Nodes.Find(cd, False)(0)
                   Taste(d.TVLW, Keys.Enter)
                   Module1.Puste = "Track02.cda  " : d.BittePusten()
                   ' Reads the title label only once playback runs, which the play button shows by
                   ' reading "Pause", and then stops the player.
                   Ui.Vorher = Function(f2)
                                   Dim c = TryCast(f2, CdPlayer)
                                   If c Is Nothing Then Return False
                                   If c.CmdPlay.Text <> "Pause" Then Return True
                                   titel = c.LblTitelNr.Text
                                   c.CmdStop.PerformClick()
                                   Return True
                               End Function
                   Taste(d.Lsv, Keys.Enter)
               End Sub)
        ' The track files are removed before the assert, so a failure still leaves the drive
        ' folder empty for later tests.
        For Each n In {"Track01.wav", "Track02.wav", "Track02.cda"}
            IO.File.Delete(cd & "/" & n)
        Next
        Assert.Equal("Titel 2 von 2", titel)
    End Sub

    ''' <summary>Slide show from the file menu: the two pictures of the folder, one after the other, by its timer.</summary>
    <Fact>
    Public Sub J24_Diaschau_zeigt_alle_Bilder_des_Ordners()
        Dim o = Ordner("c.txt")
        Bild(o & "a.png", Color.Red) : Bild(o & "b.png", Color.Blue)
        ' gesehen records each picture shown once, and zähler keeps the counter text at the start.
        Dim gesehen As New List(Of String), zähler = ""
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim d = Liste(o)
                   Ui.Vorher = Function(f2)
                                   If TypeOf f2 IsNot grafik Then Return False
                                   Dim g = CType(f2, grafik)
                                   ' On the first call it keeps the counter, picks the first entry
                                   ' of LstP and presses OK to start the show.
                                   If gesehen.Count = 0 Then zähler = g.Lbl.Text : g.LstP.SelectedIndex = 0 : g.CmdOK.PerformClick()
                                   ' KopierDatei holds the path of the picture being shown, and
                                   ' each path is added only once.
                                   If g.PictureBox1.Image IsNot Nothing And Not gesehen.Contains(Module1.KopierDatei) Then gesehen.Add(Module1.KopierDatei)
                                   Return True
                               End Function
                   Menü(d, "cmLstBox_ItemClicked", d.cmLstBox, Konstante("DiaSchauC"))
                   ' A second show, after mld closed the first one: Escape closes the slide window (a later call means it stayed).
                   Dim blieb = False, esc = False
                   Ui.Vorher = Function(f2)
                                   If TypeOf f2 IsNot grafik Then Return False
                                   If esc Then blieb = True : CType(f2, grafik).CmdEnde.PerformClick() : Return True
                                   esc = True
                                   Ui.Taste(f2, Keys.Escape)
                                   ' The form's protected OnKeyUp is also called with Escape, so
                                   ' handling on key-up sees the key as well.
                                   GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f2, {New KeyEventArgs(Keys.Escape)})
                                   Return True
                               End Function
                   Menü(d, "cmLstBox_ItemClicked", d.cmLstBox, Konstante("DiaSchauC"))
                   Assert.True(esc And Not blieb, "Escape ließ das Diafenster offen")
                   d.Close()
               End Sub)
        ' The show must visit a.png and then b.png, in this order, and pass over c.txt.
        Assert.Equal({o & "a.png", o & "b.png"}, gesehen)
        Assert.Contains("Alle 2 Dias wurden gezeigt.", Ui.Gezeigt.Last)
        ' "1/2 " means the first picture of two.
        Assert.StartsWith("1/2 ", zähler)
    End Sub

    ''' <summary>The slide show's "next" button reaches the last picture (GDateienMax is the last index).</summary>
    <Fact>
    Public Sub Diaschau_Weiter_erreicht_das_letzte_Bild()
        Dim o = Ordner()
        Bild(o & "a.png", Color.Red) : Bild(o & "b.png", Color.Blue)
        Dim letztes = ""
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim d = Liste(o)
                   Ui.Vorher = Function(f2)
                                   ' Only the first call acts: CmdVor steps forward and the path
                                   ' reached is kept. With two pictures, that step must reach
                                   ' b.png.
                                   If TypeOf f2 IsNot grafik OrElse letztes <> "" Then Return False
                                   CType(f2, grafik).CmdVor.PerformClick()
                                   letztes = Module1.KopierDatei
                                   Return False
                               End Function
                   Menü(d, "cmLstBox_ItemClicked", d.cmLstBox, Konstante("DiaSchauC"))
                   d.Close()
               End Sub)
        Assert.Equal(o & "b.png", letztes)
    End Sub

    ''' <summary>Renaming onto an existing name and answering No keeps both files as they were.</summary>
    <Fact>
    Public Sub Umbenennen_auf_vorhandenen_Namen_mit_Nein_lässt_beide_Dateien()
        Dim o = Ordner("a.txt", "b.txt")
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim d = Liste(o, "a.txt")
                   Ui.Vorher = Function(f2)
                                   ' JaNein, the question about replacing b.txt, is answered No.
                                   If TypeOf f2 Is JaNein Then f2.DialogResult = DialogResult.No : Return True
                                   Return False
                               End Function
                   Ui.Eingabe = "b.txt" : Taste(d.Lsv, Keys.F2)
                   d.Close()
               End Sub)
        Assert.Equal("Inhalt a.txt", IO.File.ReadAllText(o & "a.txt"))
        Assert.Equal("Inhalt b.txt", IO.File.ReadAllText(o & "b.txt"))
    End Sub

    ''' <summary>Deleting a file that is already in the bin removes it for good instead of moving it onto itself.</summary>
    <Fact>
    Public Sub Löschen_im_Papierkorb_löscht_endgültig()
        Dim n = "dt" & Guid.NewGuid.ToString("N").Substring(0, 8) & ".txt"
        Ordner()
        IO.File.WriteAllText(Module1.PppPapierkorb & n, "x")
        Ui.Run(Sub()
                   Ui.Starte()
                   ' The list opens on the bin itself, so Delete must remove the file rather than
                   ' move it into its own folder.
                   Dim d = Liste(Module1.PppPapierkorb, n)
                   Ui.Antwort = DialogResult.Yes : Taste(d.Lsv, Keys.Delete)
                   d.Close()
               End Sub)
        Assert.False(IO.File.Exists(Module1.PppPapierkorb & n))
    End Sub
End Class
