' A partial form class that holds the state and handlers of a file window: a list view Lsv of
' files and folder nodes in Tv. Each Lsv item text holds a file name followed by two spaces,
' ChrW(7) and two spaces; several methods cut this marker off before joining the name to AktPfad.
' Folder commands find a neighbouring folder on disk by creation time and then select the Tv node
' with that name. File commands step through CListe, which ChronListeErstellen must fill first.
' CmdOk either opens the current file in Form1 or turns the field names typed into Rtf into a new
' ".daten" database file, with Prompt, EingabeES, AktPfad and Delname passing values between calls
' and dialogs.
Imports System.Runtime.InteropServices.Marshal
Imports OpenPop.Mime.Header

Partial Public Class DateiEinfügen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 2 when cm_ItemClicked swaps Tv for the burn list LstBrenner.
    ''' </summary>
    Dim Bereich As Integer = 0
    Dim BgBearbeitetI As Integer = 0
    Dim BgCounterI As Integer = 0
    Dim BgFehlerI As Integer = 0
    Dim BgFrequenz As Integer = 200
    Dim BgTeilI As Integer = 0
    Dim BgTotalI As Integer = 0
    Dim BgZählerI As Integer = 0
    Dim BKommando As String = Ppp & "cdbxpcmd.exe"
    Dim CListe As New List(Of String)
    Dim i_ViewProg As String = Ppp & "irfanview64\i_view64.exe"
    Dim i_ViewI_viewProg As String = Ppp & "irfanview64\irfanview64\i_view64.exe"
    Dim iE As Long = 0
    Dim LblInfo0 As String = ""
    ''' <summary>
    ''' A value of -1 means no block start is set, and BlockmarkierungVonDateien refuses to run
    ''' until this holds an Lsv index.
    ''' </summary>
    Dim LstIndex0 As Integer = -1
    Dim LsvMcIndex As Integer = 0

    Dim nFile = Ppp & "mcdir.txt"  'die Datenbank mit allen gelöschten Dateien

    Dim Header As String = "Computer  Easys " & ProgId.ToString    'für Kopf der Dateiliste = nFile
    Dim Mc1A As String = "<input type=""radio"" name=""auswahl"" value="
    Dim Mc1B As String = ""
    Dim Mc2A As String = "<label>"
    Dim Mc2B As String = "</label>" & vbCrLf
    Dim McIstLeer As String = "Deine Cloud ist leer!"
    Dim ODSDatei = Ppp & "tmp\content.xml"          'zum Aufbau einer DB via Open-Office Table
    Dim PppMachPdfDatei As String = Ppp & "machpdf.bat"       'Winword zum Machen von Pdfs

    Public Sub New()
        InitializeComponent()
        ' These flags are set after InitializeComponent so that they apply to the BgDos instance
        ' the designer code creates.
        BgDos.WorkerReportsProgress = True
        BgDos.WorkerSupportsCancellation = True
    End Sub

#Region "Für den Bereich '0 HOME'"

    ''' <summary>
    ''' Parent folder that the chronological folder commands scan. An empty value makes them exit,
    ''' and because node text is appended to it directly, it must end with a path separator.
    ''' </summary>
    Dim Pfad As String = ""
    Dim OhneDP As String = ""           'ohne Doppelpunkt
    Dim ResultFormat As Long = -1
    Dim ZielTyp As String = ""
    Private Sub ÄltesterOrdner()                    'Vorsicht: Die Auswahl setzt die volle Ordnerauswahl außer Kraft!
        If Pfad = "" Then Exit Sub
        ' Start bound for the minimum search: only a folder whose OLE creation date is below it
        ' can become the candidate.
        Dim FunktionsWert As Double = 60000
        Dim StringWert = ""
        'wir finden den ersten Ordner:
        For Each OrdnerName In FileIO.FileSystem.GetDirectories(Pfad)
            'Wir suchen den ältesten Ordner:
            If FileIO.FileSystem.GetDirectoryInfo(OrdnerName).CreationTimeUtc.ToOADate < FunktionsWert Then
                FunktionsWert = FileIO.FileSystem.GetDirectoryInfo(OrdnerName).CreationTimeUtc.ToOADate
                StringWert = FileIO.FileSystem.GetDirectoryInfo(OrdnerName).Name
            End If
        Next

        'Jetzt kann in der TreeView gesucht werden:
        If Tv.Nodes.Find(StringWert, True).Count > 0 Then

            'wir wollen den Ordnerinhalt gleich sehen:
            Tv.SelectedNode = Tv.Nodes.Find(StringWert, True)(0)

            'Zum sichtbar machen:
            Xk()
        End If

    End Sub
    ''' <summary>
    ''' Jumps to the first Lsv item whose text starts with Puste, selecting, focusing, scrolling to
    ''' and checking it, and stores its index in LBoxIndex.
    ''' </summary>
    Sub BittePusten()
        If Puste = "" Then Exit Sub
        'Eben zugefügten Elemente ansteuern:
        With Lsv
            For ad = 0 To .Items.Count - 1
                If .Items(ad).Text.StartsWith(Puste) Then                                 'den ers. Stern enthaltende Item suchen
                    LBoxIndex = ad
                    .Items(ad).Selected = True                                          'Selected sorgt für farblichen Unterschied untereinander
                    .Items(ad).Focused = True
                    .Items(ad).EnsureVisible()                                          'sorgt für Anzeige
                    .Items(ad).Checked = True                                           'Damit dort genau hingesprungen wird
                    ' Puste is cleared on a match and also after a failed search, so each value is
                    ' used for one jump only.
                    Puste = ""
                    Exit Sub
                End If
            Next
        End With
        Puste = ""
    End Sub
    Dim RichtigerOrdner As String = ""
#End Region

    Dim QuellTyp As String = ""
    Dim BytesInDerCloud As Single = 0.0F


    Dim ChronListe(10000) As String
    Dim chronStartIndex% = -1
    Dim MDOIndex As Integer = 0

    Dim Lw As String = ""             'Platzmeldung
    Dim PlatzMB As Long = 0
    Dim PlatzGB As Long = 0
    Dim PlatzTotal As Long = 0
    Dim PdfErzeugen = "Pdf erzeugen"        'enthält das Kommando

#Region "Markieren"

    ''' <summary>
    ''' Collects every Lsv entry as a full path, skipping duplicates, and offers the list on the
    ''' clipboard as dropped files; folder collection mode is switched off.
    ''' </summary>
    Private Sub AlleDateienMarkieren()
        OrdnerSammeln = False
        Dateiliste.Clear()
        Dateiensammeln = True
        For b = 0 To Lsv.Items.Count - 1
            ' Every item text must contain the marker: IndexOf returns -1 otherwise, and
            ' Remove(-1) throws.
            Dim d = AktPfad & Lsv.Items(b).Text.Remove(Lsv.Items(b).Text.IndexOf("  " & ChrW(7) & "  "))
            If Not Dateiliste.Contains(d) Then Dateiliste.Add(d)
        Next
        Clipboard.SetFileDropList(Dateiliste)
        Application.DoEvents()
        Xk()
    End Sub

    ''' <summary>
    ''' Marks the inclusive range LstIndex0 to LBoxIndex; for example, a start of 3 and an end of 5
    ''' put items 3, 4 and 5 into Dateiliste.
    ''' </summary>
    Private Sub BlockmarkierungVonDateien()
        If LstIndex0 = -1 Then
            Prompt = "Der Markierungsanfang wurde nicht mit ""Strg+F1"" gesetzt!"
            My.Forms.mld.ShowDialog()
            Exit Sub
        End If
        If LBoxIndex < LstIndex0 Then
            Prompt = "Das Markierungsende liegt vor dem Markierungsanfang!"
            My.Forms.mld.ShowDialog()
            Exit Sub
        End If

        If OrdnerSammeln Then
            Dateiliste.Clear()
            OrdnerSammeln = False
        End If
        Dateiensammeln = True
        ' Ensures each name is appended inside AktPfad rather than glued to its last folder name.
        If Not AktPfad.EndsWith("\") Then AktPfad &= "\"
        Dateiliste.Clear()
        For h = LstIndex0 To LBoxIndex
            LstElement = Lsv.Items(h).Text
            DateiOhnePfad = LstElement.Remove(LstElement.IndexOf("  " & ChrW(7) & "  "))
            Delname = AktPfad & DateiOhnePfad
            Dateiliste.Add(Delname)
        Next
        Clipboard.SetFileDropList(Dateiliste)
        SpielMarkierungsSnd = True
        xM()
    End Sub

#End Region

#Region "ChronoUmschaltung"

#Region "Chronologisch rückwärts-vorwärts"

    Dim TvIndex As Integer = 0

    ''' <summary>
    ''' Finds the current file in CListe by its two-space name suffix and passes the previous entry,
    ''' date prefix included, to GeheAufDatei. The first file, or a file not found, ends in xf
    ''' instead.
    ''' </summary>
    Private Sub ChronoRückwärts()
        HolAktuellenDateinamenMitPfad()
        For b = 0 To CListe.Count - 1
            If CListe(b).EndsWith("  " & DateiOhnePfad) Then
                If b > 0 Then
                    GeheAufDatei(CListe(b - 1).ToString)
                    Exit Sub
                End If
                Exit For
            End If
        Next
        xf()
    End Sub

    Private Sub ChronoVorwärts()
        HolAktuellenDateinamenMitPfad()
        ' Stops at Count - 2 so that b + 1 stays in range; the newest file, and an empty list,
        ' reach xf.
        For b = 0 To CListe.Count - 2
            If CListe(b).EndsWith("  " & DateiOhnePfad) Then
                GeheAufDatei(CListe(b + 1).ToString)
                Exit Sub
            End If
        Next
        xf()
    End Sub

#End Region

    ''' <summary>
    ''' Builds CListe entries as "last write time as OLE date, two spaces, name", then sorts them as
    ''' strings. With the current culture's decimal separator, "45123.5  a.txt" sorts before
    ''' "45123.75  b.txt" because '5' &lt; '7', which matches numeric order while the whole-day
    ''' parts have the same digit count.
    ''' </summary>
    Private Sub ChronListeErstellen()

        'Wir erstellen unten eine Datei-Liste mit dem Erstelldatum
        CListe.Clear()
        Try
            If Not AktPfad.EndsWith("\") Then AktPfad &= "\"            'damit der Cursor am richtigen Ort angehoben wird
            For Each item As ListViewItem In Lsv.Items
                Delname = item.Text.Substring(0, item.Text.IndexOf("  " & ChrW(7) & "  "))                ' Markierung entf.
                ' If any file fails, the catch leaves the entries added so far in CListe,
                ' unsorted, since Sort is skipped.
                CListe.Add(FileIO.FileSystem.GetFileInfo(AktPfad & Delname).LastWriteTime.ToOADate & "  " & Delname)
            Next
            CListe.Sort()
        Catch
            xf()
            MessageBox.Show(ErrorToString, "Information")
        End Try
    End Sub

    ''' <summary>
    ''' Selects the folder under Pfad whose creation time is the latest one still earlier than the
    ''' current folder's. If none is earlier, OHD keeps the current name, and the name comparison
    ''' below ends in xf.
    ''' </summary>
    Private Sub ChronoOrdnerRückwärts()

        If Pfad = "" Then Exit Sub

        'wir notieren uns die Bez. des aktuell angewählten Ordners
        Dim Bez = Tv.SelectedNode.Text.Replace("   ", "")
        Dim OHD = Bez                           'OHD = ordner höchstes datum. Vorschlagswert
        'Wir definieren den augenblicklich angewählten Ordner:
        AktPfad = Pfad & Bez
        ' Strips the file marker if the node text carries one, so that GetDirectoryInfo gets a
        ' plain folder path.
        If AktPfad.Contains("  " & ChrW(7) & "  ") Then AktPfad = AktPfad.Substring(0, AktPfad.IndexOf("  " & ChrW(7) & "  "))

        Dim FunktionsWert As Double = 0
        Dim Wert As Double = FileIO.FileSystem.GetDirectoryInfo(AktPfad).CreationTimeUtc.ToOADate      'das erstellungsdatum des akteullen Ordners
        ' Starts at 0, below any real creation date, so the first earlier folder always becomes
        ' the candidate.
        Dim höchstesDatum As Double = 0
        'wir finden den Ordner, der am nächsten vor dem Aktuellen liegt:
        For Each OrdnerName In FileIO.FileSystem.GetDirectories(Pfad)
            ' The OLE date is compared as the full Double, so folders created close together
            ' still compare as different.
            FunktionsWert = FileIO.FileSystem.GetDirectoryInfo(OrdnerName).CreationTimeUtc.ToOADate    'kürzer zefasst, um Zeit zu sparen
            If FunktionsWert < Wert Then
                If höchstesDatum < FunktionsWert Then
                    höchstesDatum = FunktionsWert
                    OHD = FileIO.FileSystem.GetDirectoryInfo(OrdnerName).Name   'wir merken uns den NAMEN des Ordners
                End If
            End If
        Next

        'Jetzt kann in der TreeView gesucht werden:
        If Tv.Nodes.Find(OHD, True).Count > 0 Then
            'Weil bei Ordnerauswahl kein Verlassen d. Programms möglich ist:
            If Tv.SelectedNode.Text.Trim = OHD.Trim Then
                xf()
                Exit Sub
            End If

            'wir wollen den Ordnerinhalt gleich sehen:
            Tv.SelectedNode = Tv.Nodes.Find(OHD, True)(0)
        End If
        'Um alles sichtbar zu machen:
        Xk()
    End Sub
    ''' <summary>
    ''' Mirror of ChronoOrdnerRückwärts: it picks the folder with the smallest creation time still
    ''' later than the current one. Here Xk runs only when a matching node was found.
    ''' </summary>
    Private Sub ChronoOrdnerVorwärts()

        If Pfad = "" Then Exit Sub

        'wir notieren uns die Bez. des aktuell angewählten Ordners
        Dim Bez = Tv.SelectedNode.Text.Replace("   ", "")
        Dim OHD = Bez               'OHD = ordner höchstes datum. Vorschlagswert
        'Wir definieren den augenblicklich angewählten Ordner:
        AktPfad = Pfad & Bez
        If AktPfad.Contains("  " & ChrW(7) & "  ") Then AktPfad = AktPfad.Substring(0, AktPfad.IndexOf("  " & ChrW(7) & "  "))

        Dim FunktionsWert As Double = 0
        Dim Wert As Double = FileIO.FileSystem.GetDirectoryInfo(AktPfad).CreationTimeUtc.ToOADate() 'das Erstellungsdatum des aktuell angewählten Ordners
        ' Start bound for the minimum search; only a later folder whose OLE date is below it can
        ' become the candidate.
        Dim niedrigstesDatum As Double = 99999                  'wir suchen den Ordner mit dem niedrigsten Erstellungsdatum, das aber höher als der Wert oben ist
        'wir finden den Ordner, der am nächsten nach dem Aktuellen liegt:
        For Each OrdnerName In FileIO.FileSystem.GetDirectories(Pfad)
            FunktionsWert = FileIO.FileSystem.GetDirectoryInfo(OrdnerName).CreationTimeUtc.ToOADate    'kürzer zefasst, um Zeit zu sparen
            If FunktionsWert > Wert Then
                If niedrigstesDatum > FunktionsWert Then
                    niedrigstesDatum = FunktionsWert
                    OHD = FileIO.FileSystem.GetDirectoryInfo(OrdnerName).Name   'wir merken uns den NAMEN des Ordners
                End If
            End If
        Next

        'Jetzt kann in der TreeView gesucht werden:
        If Tv.Nodes.Find(OHD, True).Count > 0 Then
            'Weil bei Ordnerauswahl kein Verlassen d. Programms möglich ist:
            If Tv.SelectedNode.Text.Trim = OHD.Trim Then
                xf()
                Exit Sub
            End If

            'wir wollen den Ordnerinhalt gleich sehen:
            Tv.SelectedNode = Tv.Nodes.Find(OHD, True)(0)

            'Um alles sichtbar zu machen:
            Xk()
        End If
    End Sub

#End Region

#Region "Kontextmenü"

    ''' <summary>
    ''' Dispatches on the clicked item's text, which ToString returns. Each Case compares it with a
    ''' constant or a literal caption including its shortcut hint, so any caption change must be
    ''' matched here.
    ''' </summary>
    Private Sub cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cm.ItemClicked
        ' The menu is closed first so that dialogs opened by the commands below do not appear over
        ' it.
        cm.Close()
        Dim a = e.ClickedItem.ToString
        Select Case a
            Case Brennen
                BrennerVon = Tv
                ' The burn list takes Tv's place and gets the focus; BrennerVon records Tv as the
                ' source.
                Tv.Visible = False
                Bereich = 2
                LstBrenner.Visible = True
                LstBrenner.Focus()
            Case "Eigenschaftendialog   Alt+Enter"
                EigenschaftenAufOrdnerebene()
            Case ÄOrdnerC
                ÄltesterOrdner()
            Case jOrdnerC
                JüngsterOrdner()
            Case Chronrück
                ChronoOrdnerRückwärts()
            Case ChronVor
                ChronoOrdnerVorwärts()
            Case OrdnerEinfügen
                OrdnerEinfügenSub()
            Case "C Markieren und Kopieren   Leertaste"
                OrdnerKopierenSub()
            Case CopieAnfertigenC
                ErstelleKopieVomOrdner()
            Case "Ordner löschen   Entf."
                OrdnerSammeln = False
                ' OrdnerSammeln is true exactly when Dateiliste already holds entries as
                ' OrdnerLöschenSub starts.
                If Dateiliste.Count > 0 Then OrdnerSammeln = True
                OrdnerLöschenSub()
            Case NWOAnlegenC
                IgnorEnter = True
                ' Asks again after each syntax message until the entry starts with \\; an empty
                ' entry or Cancel leaves the Select without adding anything.
                Do
                    EingabeES = "   Netzwerkordner? \\"
                    My.Forms.WortEingabe.ShowDialog()
                    EingabeES = EingabeES.Trim
                    If Not (EingabeES <> "" And Not My.Forms.WortEingabe.DialogResult = DialogResult.Cancel) Then Exit Select
                    If EingabeES.StartsWith("\\") Then Exit Do
                    Prompt = "Syntaxfehler. Ein Netzwerkordner beginnt mit ""\\"" und endet mit ""\""!"
                    My.Forms.mld.ShowDialog()
                Loop
                ' A path that does not exist or cannot be reached ends the command after the
                ' message, without changing NWO.
                If Not FileIO.FileSystem.DirectoryExists(EingabeES) Then
                    Prompt = "Der Netzwerkordner """ & EingabeES & """ ist unbekannt oder" & vbCrLf & "Easys kann auf ihn nicht zugreifen! Hast Du den Ordner unter Windows" & vbCrLf & "für die Verwendung im Netzwerk auch freigegeben?"
                    My.Forms.mld.ShowDialog()
                    Exit Sub
                End If
                ' A folder already in NWO, compared case-insensitively, is not added twice; Xk
                ' still runs.
                For j = 0 To NWOMax
                    If NWO(j).ToString.ToLower = EingabeES.ToLower Then
                        Xk()
                        Exit Sub
                    End If
                Next
                ' The new folder goes into the next free slot after NWOMax and is saved through
                ' SchreibeNWOrdner.
                NWOMax += 1
                NWO(NWOMax) = EingabeES
                SchreibeNWOrdner()
                Xk()
            Case "Ordner anlegen   Strg+N"
                IgnorEnter = True
                OrdnerNeuAnlegenSub()
            Case "Ordner umbenennen   F2"
                IgnorEnter = True
                OrdnerUmbenennenSub()
            Case "X Markierte Elemente ausschneiden   Strg+X"
                AusSchneidenUmschalter()
            Case MarkierungAufheben
                LöscheMarkierung()
            Case "Quickstartverknüpfung erstellen   Strg+Umschalt+Q"
                IgnorEnter = True
                MachQuickverbindungOrdner()
            Case ZippenC
                OrdnerZippen()
        End Select
    End Sub

#End Region

#Region "Schaltflächen"

    ''' <summary>
    ''' Leaves the Rtf editor: it empties and hides it, hides both buttons and restores the status
    ''' line from LblInfo0 before returning focus to Lsv.
    ''' </summary>
    Private Sub cmdAbbruch_Click(sender As Object, e As EventArgs) Handles cmdAbbruch.Click
        cmdAbbruch.Visible = False
        CmdOk.Visible = False
        Rtf.Text = ""
        Rtf.Visible = False
        TxtStatus.Text = LblInfo0
        TxtStatus.Visible = True
        Lsv.Visible = True
        Lsv.Focus()
    End Sub

    Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles CmdOk.Click
        ' A non-empty StartMakro selects open mode: it is cleared, the window closes and Form1
        ' opens the current file.
        If StartMakro <> "" Then
            StartMakro = ""
            CmdOk.Visible = False
            HolAktuellenDateinamenMitPfad()
            Close()
            My.Forms.Form1.ÖffneDatei(Delname)
        Else
            ' The header text a begins with ChrW(6) ChrW(7) and grows by name plus ChrW(7) per
            ' field; it also serves as the list for the duplicate check.
            Dim a As String = ChrW(6) & ChrW(7)
            Prompt = ""
            Dim b As Array = Rtf.Text.Split(CChar(vbLf))
            Dim d As Integer = 0
            Dim f As String = ""
            For Each i As String In b
                ' FeldnameOkay reports a rejected name through Prompt, which is why Prompt is
                ' emptied before the loop.
                FeldnameOkay(i.Trim)
                If Prompt <> "" Then
                    Prompt &= vbCrLf & "Die Maximale Feldlänge beträgt 18 Zeichen." & vbCrLf & "Unzulässig sind: Leeräume und *?/:\""!" & vbCrLf & "Folgende Feldnamen sind reserviert:" & vbCrLf & " Datensatznummer EingabeBox Ergebnis LdD LdDMax Total  Zähler Zähler.hochzählen Zähler.runterzählen !"
                    My.Forms.mld.ShowDialog()
                    Rtf.Focus()
                    Exit Sub
                End If
                ' Empty lines pass the name check but are neither counted nor stored.
                If i.Length > 0 Then
                    d += 1
                    If f = "" Then f = i
                    Dim l = a.ToLower & ChrW(7)
                    ' Wrapping the name in ChrW(7) on both sides matches whole field names only,
                    ' so "ort" is a duplicate of "Ort" but not of "Wohnort".
                    If l.Contains(ChrW(7) & i.ToLower & ChrW(7)) Then
                        Prompt = "Der Feldname """ & i.ToString & """ ist mehrfach vorhanden." & vbCrLf & "Bitte korrigieren, da dies unzulässig ist!"
                        My.Forms.mld.ShowDialog()
                        Rtf.Focus()
                        Exit Sub
                    End If
                    a = a & i.ToString & ChrW(7)
                End If
                ' From the 25th non-empty name on, ANREDE, MAIL, MGNR, ORT and VORNAME are
                ' refused, matched case-insensitively as whole words.
                If d > 24 Then
                    If " ANREDE MAIL MGNR ORT VORNAME ".Contains(" " & i.ToUpper & " ") Then
                        Prompt = "Der Feldname " & i & " ist nur auf Seite eins Deiner DB zulässig!"
                        My.Forms.mld.ShowDialog()
                        Rtf.Focus()
                        Exit Sub
                    End If
                End If
            Next
            ' Appends the fixed header cells and the first field name. For fields Name and Ort,
            ' the text then continues with two bare ChrW(7) separators, the current time and "1".
            a = a & "Letzte Änderung:" & ChrW(7) & "DSN:" & vbLf & f & ChrW(7) & vbLf & "1" & ChrW(7) & vbLf
            For s = 1 To d
                a &= ChrW(7)
            Next
            a = a & DateTime.Now.ToString & ChrW(7) & "1"

            IgnorEnter = True
            EingabeES = " Name der neuen DB? "
            My.Forms.WortEingabe.ShowDialog()
            EingabeES = EingabeES.Trim
            If EingabeES.Length > 0 And Not My.Forms.WortEingabe.DialogResult = DialogResult.Cancel Then
                Try
                    ' FileInfo.Name keeps only the last path segment, so typed folders are
                    ' dropped; a name that FileInfo rejects lands in the catch.
                    EingabeES = FileIO.FileSystem.GetFileInfo(EingabeES).Name
                Catch
                    Prompt = """" & EingabeES & """ ist als Name unzulässig!"
                    My.Forms.mld.ShowDialog()
                    Exit Sub
                End Try
                ' ".daten" is added unless already present in any letter case, and an existing
                ' file stops the command rather than being overwritten.
                If Not EingabeES.ToLower.EndsWith(".daten") Then EingabeES &= ".daten"
                If IO.File.Exists(PpDaten & EingabeES) Then
                    Prompt = EingabeES & "  Datei existiert schon!"
                    My.Forms.mld.ShowDialog()
                    Exit Sub
                End If
                Try
                    Using x As New IO.StreamWriter(PpDaten & EingabeES)
                        x.Write(a)
                        x.Close()
                    End Using
                    ' dBName must be set before db is shown, since it names the file just written.
                    dBName = PpDaten & EingabeES
                    ' Closed before the database is shown: Mono ignores Close on a form that a
                    ' dialog disables, so db_FormClosed could not show the database folder anew.
                    Close()
                    ' Closing the default instance makes My.Forms create a fresh one, and
                    ' ShowDialog cannot be called on a form that is already visible.
                    My.Forms.db.Close()
                    My.Forms.db.ShowDialog()
                Catch
                    Prompt = "Das Schreiben auf den Datenträger ist leider nicht möglich!"
                    My.Forms.mld.ShowDialog()
                End Try
            End If
        End If
    End Sub

#End Region

End Class
