' Loads the editor's RSK word lists, saves several small data files, and provides helpers for
' formatting and checking numbers, reading network adapters and looking up sun and moon data. The
' routines do not return values; they write their results into shared module variables, mostly
' Prompt, but also ZahlenJa, AdapterDesPC, SonnenSuche and the RSK lists. A caller must therefore
' read Prompt right after the call, before another routine overwrites it. Runde2 first calls
' SindEsZahlen and relies on the ZahlenJa flag that it sets.
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Net.Mime
Imports S22.Imap
Imports System.Net.NetworkInformation

Partial Module Module1

    Public Const AbFrage As String = "Abfrage"

    ''' <summary>
    ''' The value is 1024. SpeicherTextMarken uses it as the cap on how many lines it reads from the
    ''' old marker file.
    ''' </summary>
    Public Const Tausend As Int32 = 1024

    ''' <summary>
    ''' Clears and rebuilds the RSK lists from rsk.exe and then from the user's word file. RCheck
    ''' receives every raw line. Rsk, RskGenau and RskZahlen are filled together, one entry each per
    ''' valid line, so that the same index refers to the same entry in all three lists.
    ''' </summary>
    Public Sub RSKLaden()
        nichtDatei = PpVerschiedenes & "NichtDurchRSKPrüfen.txt"
        If File.Exists(nichtDatei) Then
            NichtInsWB = File.ReadAllText(nichtDatei)
        End If
        ' An empty exclusion text is replaced by a single space, so NichtInsWB is never empty
        ' after loading.
        If NichtInsWB = "" Then NichtInsWB = " "
        RCheck.Clear()
        Rsk.Clear()
        RskGenau.Clear()
        RskZahlen.Clear()

        Dim FehlEr = "", k = "", DoLo As Array
        Using Rsk0 As New System.IO.StreamReader(Ppp & "rsk.exe")
            Do
                k = Rsk0.ReadLine()
                ' ReadLine returns Nothing at end of file, and in VB Nothing = "" is True. So
                ' reading ends at end of file or at the first blank line, and any lines after a
                ' blank line are ignored.
                If k = "" Then Exit Do
                RCheck.Add(k.ToString)
                ' "Wort 12" gives two parts and leaves an empty RskGenau entry. "Wort x 12" gives
                ' three parts. Any other count is only recorded in FehlEr, although the line was
                ' already added to RCheck.
                DoLo = k.Split(" "c)
                If DoLo.Length = 2 Then
                    Rsk.Add(DoLo(0).ToString)
                    RskGenau.Add("")
                    RskZahlen.Add(DoLo(1).ToString)
                ElseIf DoLo.Length = 3 Then
                    Rsk.Add(DoLo(0).ToString)
                    RskGenau.Add(DoLo(1).ToString)
                    RskZahlen.Add(DoLo(2).ToString)
                Else
                    FehlEr += k & vbNewLine
                End If

            Loop
            Rsk0.Close()
        End Using
        ' The error report is written and announced only when IchBins is set.
        If IchBins And FehlEr.Length > 0 Then
            My.Computer.FileSystem.WriteAllText(ppEditor & "rskfehler.txt", FehlEr, False)
            MsgBox("Meldung nur für mich. I editor die Datei rskfehler.txt lesen!")
        End If
        UserWorte = 0
        Dim DoLo2 As Array
        If File.Exists(NeueWorteDatei) Then
            Using Rsk5 As New System.IO.StreamReader(NeueWorteDatei)
                Do
                    k = Rsk5.ReadLine()
                    If k = "" Then Exit Do

                    RCheck.Add(k.ToString)
                    UserWorte += 1
                    DoLo2 = k.Split(" "c)
                    ' Unlike the main list, a malformed user line is skipped silently here. It
                    ' still counts in UserWorte and still goes into RCheck.
                    If DoLo2.Length = 2 Then
                        Rsk.Add(DoLo2(0).ToString)
                        RskGenau.Add("")
                        RskZahlen.Add(DoLo2(1).ToString)
                    End If
                    If DoLo2.Length = 3 Then
                        Rsk.Add(DoLo2(0).ToString)
                        RskGenau.Add(DoLo2(1).ToString)
                        RskZahlen.Add(DoLo2(2).ToString)
                    End If
                Loop
                Rsk5.Close()
            End Using
            ' Only RCheck is sorted. The three parallel lists keep their load order, so their
            ' indexes stay aligned.
            RCheck.Sort()
        End If

        ' The flag is set before asking, so the mail offer appears at most once while
        ' RskWorteSenden stays True, whatever the user answers.
        If RskWorteSenden = False Then
            RskWorteSenden = True
            If UserWorte > 200 Then
                Prompt = ("Du hast mehr als 200 RSK-Worte gesammelt." & vbNewLine & "Möchtest Du mir diese jetzt zumailen zur Einarbeitung in die Haupt-RSK?")
                Dim FragZur As DialogResult = MessageBox.Show(Prompt, AbFrage, MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                If FragZur = DialogResult.Yes Then
                    ' These flags and DruckES are set before Gießkanne runs. The body of the mail
                    ' is read from NeueWorte.txt in PpVerschiedenes.
                    NeueWorteDateiBitteLöschen = True
                    MailenAusFE = True
                    DruckES = My.Computer.FileSystem.ReadAllText(PpVerschiedenes & "NeueWorte.txt")
                    MailAdresseAusDS = "rskworte@editor-hilfe.example"
                    Gießkanne(MailAdresseAusDS)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Toggles RskAktiv. Any value other than 1 counts as off and is switched to 1. Switching off
    ''' saves SilbTrennI in SilbTrennI0 and clears it. Switching on restores SilbTrennI only when
    ''' the saved value was 1.
    ''' </summary>
    Public Sub RskSwitsch()
        If RskAktiv = 1 Then
            RskAktiv = 0
            SilbTrennI0 = SilbTrennI
            SilbTrennI = 0
            If RskHotkeySound = 1 Then
                Form1.Snd(RskAusDatei)
            End If

        Else
            RskAktiv = 1
            If SilbTrennI0 = 1 Then SilbTrennI = 1

            If RskHotkeySound = 1 Then
                Form1.Snd(RskEinDatei)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rounds a German-style number (comma for decimals, dot for thousands) to two decimals and
    ''' puts the result in Prompt. Prompt is left unchanged when SindEsZahlen rejects the text with
    ''' its dots removed.
    ''' </summary>
    Public Sub Runde2(ByVal Opfer As String)
        'rundet zahlen auf zwei kommastellen
        Opfer = Opfer.ToString.Trim
        ' The index of the first dot is taken before the dots are stripped, and a dot is put back
        ' at that same index at the end. For example, "1.234,5" becomes "1234,50" and then
        ' "1.234,50".
        Dim Kommaposition As Integer = Opfer.ToString.IndexOf(".")

        SindEsZahlen(Opfer.ToString.Replace(".", ""))

        If ZahlenJa = True Then
            Opfer = Opfer.ToString.Replace(".", "")
            If Opfer.ToString.Contains(",") = False Then
                ' Whole numbers just get ",00" appended, so "12" becomes "12,00".
                Prompt = Opfer & ",00"
            Else
                ' Appending seven zeros and cutting at comma index + 7 leaves exactly six
                ' decimals. For example, "3,14159" becomes "3,141590".
                Opfer &= "0000000" : Dim anfang As String = Opfer.ToString.Remove(Opfer.IndexOf(",") + 7)
                Dim fub As Decimal
                Dim Ziffer As String = anfang.ToString.Substring(anfang.Length - 1, 1)

                ' Digits are compared as strings, so only 5 to 9 round up. Each carry goes through
                ' Decimal and back to text, so the comma is the current culture's decimal
                ' separator. With a comma culture, "12,345" becomes "12,355" here, and "12,35" is
                ' what ends up in Prompt.
                If Ziffer > "4" Then : fub = CDec(anfang) + 0.00001D : anfang = fub : End If
                ' Each step drops the last digit and tests the new last digit, which may carry
                ' into the digit before it. "3,141590" goes to "3,14159", then the 9 carries to
                ' give "3,14169" and then "3,1416". The 6 carries to "3,1426" and then "3,142",
                ' and the final cut gives "3,14".
                anfang = anfang.ToString.Remove(anfang.Length - 1)
                Ziffer = anfang.ToString.Substring(anfang.Length - 1, 1)
                If Ziffer > "4" Then : fub = CDec(anfang) + 0.0001D : anfang = fub : End If
                anfang = anfang.ToString.Remove(anfang.Length - 1)
                Ziffer = anfang.ToString.Substring(anfang.Length - 1, 1)
                If Ziffer > "4" Then : fub = CDec(anfang) + 0.001D : anfang = fub : End If
                anfang = anfang.ToString.Remove(anfang.Length - 1)
                Ziffer = anfang.ToString.Substring(anfang.Length - 1, 1)
                If Ziffer > "4" Then : fub = CDec(anfang) + 0.01D : anfang = fub : End If
                Prompt = anfang.ToString.Remove(anfang.Length - 1)
            End If
            If Kommaposition <> -1 Then Prompt = Prompt.Insert(Kommaposition, ".")
        End If
    End Sub
    ''' <summary>
    ''' Overwrites nwo.txt with NWO(0) to NWO(NWOMax) inclusive, one per line. Every entry up to
    ''' NWOMax must be set.
    ''' </summary>
    Public Sub SchreibeNWOrdner()
        'es wird der Neuworteordner geschrieben
        Using Neuworteokey As StreamWriter = New StreamWriter(PpVerschiedenes & "nwo.txt")
            For i As Integer = 0 To NWOMax
                Neuworteokey.Write(NWO(i).ToString)
                Neuworteokey.WriteLine()
            Next
            Neuworteokey.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Puts dots as thousands separators into the integer part and leaves the result in Prompt. For
    ''' example, "-1234567,5" splits into "-", "1234567" and ",5", and becomes "-1.234.567,5".
    ''' </summary>
    Public Sub SetzeTausenderPunkt(ByVal Tau As String)
        'tausender punkte werden gesetzt
        Prompt = "" : Dim PZ As String = ""
        If Tau.StartsWith("+") Or Tau.StartsWith("-") Then
            ' No Case below matches an empty integer part or one longer than nine digits. Then
            ' Prompt ends up empty, or, with a sign, as the sign plus the unchanged rest of the
            ' input set here.
            PZ = Tau.Substring(0, 1) : Tau = Tau.Substring(1) : Prompt = Tau
        End If
        Tau = Tau.Replace(".", "") : Dim Zz As String = ""
        Dim K As Integer = Tau.ToString.IndexOf(",")
        If K <> -1 Then
            Zz = Tau.Substring(K) : Tau = Tau.ToString.Remove(K)
        End If
        Select Case Tau.Length
            Case 1, 2, 3
                Prompt = Tau & Zz
            Case 4, 5, 6
                Prompt = Tau.Insert(Tau.Length - 3, ".") & Zz
            Case 7, 8, 9
                Tau = Tau.Insert(Tau.Length - 6, ".")
                Prompt = Tau.Insert(Tau.Length - 3, ".") & Zz
        End Select
        Prompt = PZ & Prompt
    End Sub
    ''' <summary>
    ''' Writes a list of each adapter's name and description into AdapterDesPC. An adapter that has
    ''' a DHCP server is marked as the connection, with the host name and IP address of its first
    ''' DHCP server.
    ''' </summary>
    Public Sub ShowAdapter()
        'In dieser Prozedur werden die Netzwerkadapter des PCs ermittelt
        Dim ipProperties As IPGlobalProperties = IPGlobalProperties.GetIPGlobalProperties()
        Dim tAdaptersUN As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()
        If tAdaptersUN Is Nothing OrElse tAdaptersUN.Length < 1 Then
            AdapterDesPC = "Kein Netzwerkadapter vorhanden!"
            Exit Sub
        End If
        ' Prompt is cleared so that an empty Prompt afterwards means no exception occurred. If
        ' Dns.GetHostEntry throws, AdapterDesPC keeps whatever was added up to that point.
        Prompt = ""
        Try
            AdapterDesPC = "Folgende Netzwerkadapter sind vorhanden:" & vbNewLine
            For Each tAdaNa As NetworkInterface In tAdaptersUN
                AdapterDesPC &= tAdaNa.Name & Lzz & tAdaNa.Description.ToString
                If tAdaNa.GetIPProperties().DhcpServerAddresses.Count > 0 Then
                    AdapterDesPC &= vbNewLine & "  Hierüber läuft derzeit Deine Internetverbindung" & vbNewLine & "  Router: " & Dns.GetHostEntry(tAdaNa.GetIPProperties().DhcpServerAddresses(0)).HostName & "  mit der Ip-Adresse: "
                    AdapterDesPC &= tAdaNa.GetIPProperties().DhcpServerAddresses(0).ToString
                End If
                AdapterDesPC &= vbNewLine
            Next
        Catch
            Prompt = vbNewLine & "Der Netzwerkadapter kann nicht ermittelt werden." & vbNewLine & "Vermutlich hast Du aktuell via Hotspot eine Internetverbindung." & vbNewLine
        End Try
    End Sub
    ''' <summary>
    ''' Sets ZahlenJa only when the text, after removing € and trimming, is non-empty and contains
    ''' nothing but digits, commas, "-" and "+". ProblemZeichen holds the last character that failed
    ''' this test.
    ''' </summary>
    Public Sub SindEsZahlen(ZahlenString As String)
        'sind es zahlen?
        'wird bei Suchersetzung nur geprüft, wenn das Ziel - der Ersetzung auch nur als Zahl sein kann.
        ZahlenJa = False
        ZahlenString = ZahlenString.Replace("€", "").Trim
        Dim SSL As Integer = ZahlenString.Length
        If SSL > 0 Then
            ZahlenJa = True
            Dim SSL2 As Integer = SSL - 1
            ProblemZeichen = ""
            For D As Integer = 0 To SSL2
                If "0123456789,-+".Contains(ZahlenString.ToString.Substring(D, 1)) = False Then
                    ProblemZeichen = ZahlenString.ToString.Substring(D, 1)
                    ZahlenJa = False
                End If
            Next
            ' A lone sign or a lone comma is rejected, but combinations such as "+-" or ",," pass
            ' this check.
            If ZahlenString = "-" Or ZahlenString = "+" Or ZahlenString = "," Then
                ZahlenJa = False
            End If
            ' A stricter check runs only when NurFürEditorPrüfen is True and AddiereSpalte is
            ' False. It rejects a text whose first "-" or "+" is not at position 1 (InStr counts
            ' from 1), such as "12-3". It then resets NurFürEditorPrüfen, so the stricter check
            ' applies to one call only.
            If NurFürEditorPrüfen = False Or AddiereSpalte = True Then Exit Sub
            Dim I As Integer = InStr(ZahlenString, "-")
            If I > 1 Then ZahlenJa = False
            Dim P As Integer = InStr(ZahlenString, "+")
            If P > 1 Then ZahlenJa = False
            NurFürEditorPrüfen = False
        End If
    End Sub
    ''' <summary>
    ''' Characters 6 to 9 of WannIstDas choose the yearly file, for example "sasu" plus the year
    ''' plus ".txt" when the date is written as dd.mm.yyyy. A shorter string throws, and the Catch
    ''' then sets Prompt and ends the application.
    ''' </summary>
    Public Sub Sonnenaufgang(ByVal WannIstDas As String)
        Try
            Dim SaSuDaName As String = Ppp & "sasu" & WannIstDas.Substring(6, 4).ToString & ".txt"
            If File.Exists(SaSuDaName) = True Then
                ' The month searched for comes from today's date, not from WannIstDas. For May it
                ' is ".05.".
                Dim ErsatzPunktMo As String = DateTime.Now.Month.ToString 'Ermitteln des heutigen Monats für den Suchmonat
                If Len(ErsatzPunktMo) = 1 Then ErsatzPunktMo = "0" & ErsatzPunktMo
                ErsatzPunktMo = "." & ErsatzPunktMo & "."
                MondJahresString = "" : MondMonatsanfang = 0
                SonnenSuche = "" : Dim abSu As String = ""
                Using SDa1 As New System.IO.StreamReader(SaSuDaName)
                    Do
                        abSu = SDa1.ReadLine()
                        If abSu = Nothing Then Exit Do
                        If abSu.Contains("ond") Then
                            ' Records the length of MondJahresString before the current line is
                            ' appended, so it gives the offset at which the current month's moon
                            ' entries begin. A value of 0 means that no offset has been found yet.
                            If abSu.Contains(ErsatzPunktMo) And MondMonatsanfang = 0 Then MondMonatsanfang = Len(MondJahresString)
                            ' A moon line is stored as its first six characters plus everything
                            ' from column 31. Lines of 32 characters or fewer are not stored.
                            If abSu.Length > 32 Then MondJahresString &= abSu.Substring(0, 6) & abSu.Substring(31) & vbNewLine
                        End If
                        If SonnenSuche = "" Then
                            ' Only the first line that starts with WannIstDas is used, and
                            ' SonnenSuche receives everything from column 11 on.
                            If abSu.StartsWith(WannIstDas) And abSu.Length > 11 Then
                                SonnenSuche = abSu.Substring(11)
                            End If
                        End If
                    Loop
                    SDa1.Close()
                End Using
            Else
                ' When the year file is missing, SonnenSuche is filled with spaces instead of
                ' data.
                SonnenSuche = "                                  "
            End If
        Catch ex As Exception
            Prompt = "Schwerer Fehler in der Routine Sonnenaufgang!" & vbNewLine & "Dieser routine wurde kein Wert übergeben. Installationsfehler bei Easys" & vbNewLine & "Easys wird beendet!"
            Application.Exit()
        End Try
    End Sub
    ''' <summary>
    ''' Sorts dm in place and writes a header line followed by the non-empty entries at indexes 1 to
    ''' 64000. dm must therefore have at least 64001 elements.
    ''' </summary>
    Public Sub SpeicherDM(ByVal DokuName As String)
        'die Daten werden komplett - obwohl meist leer - gespeichert. Um sie in die Position zu bringen, benötigt man sie als Array.
        'es ist zwar so umständlich, bietet aber die Möglichkeit auch größere Dokumente zu speichern
        Array.Sort(dm)
        ' The default header is LetzteBesuchteR, OffsetimDS and "0", separated by Chr(6). A preset
        ' ErsteDmZeileString is kept for a single save, because the flag is reset right after.
        If ErsteDmZeileSoLassen = False Then ErsteDmZeileString = LetzteBesuchteR.ToString & Chr(6) & OffsetimDS.ToString & Chr(6) & "0"
        ErsteDmZeileSoLassen = False
        Using dem = New System.IO.StreamWriter(DokuName)
            dem.Write(ErsteDmZeileString)
            dem.WriteLine()
            For i As Long = 1 To 64000
                ' In VB, an empty string equals Nothing, so empty strings are skipped as well.
                ' Array.Sort puts Nothing entries before all strings, so the filled entries end up
                ' at the higher indexes.
                If dm(CInt(i)) <> Nothing Then
                    dem.Write(dm(CInt(i)))
                    dem.WriteLine()
                End If
            Next
            dem.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Saves the nine markers Tm(1) to Tm(9) for one file. It writes the new record first, then
    ''' copies every old line except the one for the same file name, so the old record is replaced.
    ''' </summary>
    Public Sub SpeicherTextMarken(ByVal WelcheDatei As String)
        WelcheDatei = WelcheDatei.ToLower 'wir speichern immer klein
        Dim Z As Integer = 1 'die Tempdatei kann nicht mehr als Tausend Zeilen enthalten'die alten Textmarken-Daten und die neuen werden zusammengelegt und dann abgespeichert
        Dim ZW As String = ""
        Dim ZWs As String = WelcheDatei & vbTab
        For x2 As Integer = 1 To 9
            ZWs &= Tm(x2).ToString & vbTab
        Next
        ZWs = ZWs.Substring(0, ZWs.Length - 1) 'das letzte Trennzeichen raus.
        ' OpenOrCreate lets the first save work when no marker file exists yet.
        Using tMarkenWas As New System.IO.StreamReader(New FileStream(tMarkenDatei, FileMode.OpenOrCreate))
            Using tMarkenNeu As New System.IO.StreamWriter(tMarkenDatei & ".tmp")
                tMarkenNeu.Write(ZWs) : tMarkenNeu.WriteLine()
                Do
                    Z += 1
                    ZW = tMarkenWas.ReadLine
                    ' Z starts at 1 and is increased before each read, so at most 1022 old lines
                    ' are copied. Copying also ends at the first blank line, because "" equals
                    ' Nothing.
                    If ZW = Nothing Or Z >= Tausend Then Exit Do
                    If ZW.ToString.StartsWith(WelcheDatei & vbTab) = False Then
                        tMarkenNeu.Write(ZW) : tMarkenNeu.WriteLine()
                    End If
                Loop
            End Using
        End Using
        ' The temporary file is renamed to tMarken.txt in PpVerschiedenes. The next load finds the
        ' data only if tMarkenDatei names that same path.
        Kill(tMarkenDatei) : Rename(tMarkenDatei & ".tmp", PpVerschiedenes & "tMarken.txt")
    End Sub
    ''' <summary>
    ''' Changes Quelle in place (ByRef) by replacing each code of a backslash and two digits with
    ''' one special character. All codes have the same length, so none of them is a prefix of
    ''' another.
    ''' </summary>
    Public Sub StreamNachAnsi(ByRef Quelle As String)
        'stream nach ansi, der Rückweg zur Unicode-Datei.
        Quelle = Quelle.Replace("\01", "ä")
        Quelle = Quelle.Replace("\02", "ö")
        Quelle = Quelle.Replace("\03", "ü")
        Quelle = Quelle.Replace("\04", "Ä")
        Quelle = Quelle.Replace("\05", "Ö")
        Quelle = Quelle.Replace("\06", "Ü")
        Quelle = Quelle.Replace("\07", "ß")
        Quelle = Quelle.Replace("\08", "§")
        Quelle = Quelle.Replace("\09", "ç")
        Quelle = Quelle.Replace("\20", "à")
        Quelle = Quelle.Replace("\21", "À")
        Quelle = Quelle.Replace("\22", "é")
        Quelle = Quelle.Replace("\23", "è")
        Quelle = Quelle.Replace("\24", "ê")
        Quelle = Quelle.Replace("\30", "æ")
        Quelle = Quelle.Replace("\31", "ó")
        Quelle = Quelle.Replace("\32", "³")
        Quelle = Quelle.Replace("\33", "œ")
        Quelle = Quelle.Replace("\34", "¹")
        Quelle = Quelle.Replace("\35", "ñ")
        Quelle = Quelle.Replace("\36", "ú")
    End Sub
    ''' <summary>
    ''' Searches DN for the first line that starts with dS and puts the rest of that line in Prompt,
    ''' so "dudaWert" searched with "duda" gives "Wert". Reading ends at the first blank line or at
    ''' end of file, and Prompt stays empty when there is no match.
    ''' </summary>
    Public Sub SuchinDatei(DN As String, dS As String)
        'Sucht in Dokumenten und übergibt den Inhalt
        'DN=Dokumenten-Name, DS=Das suchende String.
        'Wenn in einer Suchdatei eine Suchangabe-namens duda stehen würde, würde beim Suchstring duda genau diese Zeile Mittels suchefertig übergeben
        Prompt = ""
        Dim k As String = ""
        Using dvd As New System.IO.StreamReader(DN)
            Do
                k = dvd.ReadLine()
                If k = "" Then Exit Do
                If k.StartsWith(dS) Then
                    Prompt = k.Substring(Len(dS))
                    Exit Do
                End If
            Loop
            dvd.Close()
        End Using
    End Sub
End Module
