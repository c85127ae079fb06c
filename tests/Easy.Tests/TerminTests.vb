Imports System.IO
Imports System.Reflection
Imports Easy

' J36 calendar: Termin opened with Ctrl+T from the main tree (day view with birthdays and name day,
' entry by date shorthand, move, search, delete into the bin, monthly and day-interval series,
' weekday in month, eternal weekday entries) and feiertage (holidays of a year, added to the calendar).
Public Class TerminTests
    ''' <summary>
    ''' Public is included with NonPublic because the handlers and fields looked up by name may have
    ''' either visibility.
    ''' </summary>
    Private Const Bf As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>
    ''' Calls a method by name through reflection. A name that isn't found gives Nothing from
    ''' GetMethod, and the call then throws, so a renamed handler fails the test loudly.
    ''' </summary>
    Private Shared Function Rufe(f As Object, n As String, ParamArray a() As Object) As Object
        Return f.GetType.GetMethod(n, Bf).Invoke(f, a)
    End Function

    ''' <summary>
    ''' Feeds a key straight into the form's rtf_KeyDown handler, with its rtf control as sender,
    ''' instead of sending it through the window system. The 50 ms pause lets queued UI work run.
    ''' </summary>
    Private Shared Sub Taste(f As Form, k As Keys)
        Rufe(f, "rtf_KeyDown", f.GetType.GetProperty("rtf", Bf).GetValue(f), New KeyEventArgs(k))
        Ui.Warte(50)
    End Sub

    ''' <summary>WortEingabe gets the inputs in turn; MessageBox and JaNein are answered Yes (their owner kept in Besitzer).</summary>
    Private Shared Besitzer As Form
    ''' <summary>
    ''' Each call replaces the hook, so the queue starts fresh. With no arguments, every WortEingabe
    ''' gets "", and once the queue runs dry later inputs also get "". The owner is kept so tests
    ''' can check which form a question belonged to.
    ''' </summary>
    Private Shared Sub Antworten(ParamArray eingaben() As String)
        Dim q As New Queue(Of String)(eingaben)
        Ui.Vorher = Function(d As Form) As Boolean
                        If TypeOf d Is WortEingabe Then
                            Module1.EingabeES = If(q.Count > 0, q.Dequeue(), "")
                            d.DialogResult = DialogResult.OK
                            Return True
                        End If
                        If TypeOf d Is JaNein OrElse d.GetType.FullName.Contains("MessageBox") Then Besitzer = d.Owner : d.DialogResult = DialogResult.Yes : Return True
                        Return False
                    End Function
    End Sub

    ''' <summary>
    ''' Whole days of the OLE Automation date. For example #1/20/2030# gives "47503", so each line
    ''' of the termine file begins with a five-digit day number followed directly by the text.
    ''' </summary>
    Private Shared Function Oa(d As Date) As String
        Return CInt(d.ToOADate).ToString
    End Function

    ''' <summary>Opens the calendar with Ctrl+T on the main tree, with empty termine files; restores them after.</summary>
    Private Shared Sub MitKalender(a As Action(Of Termin))
        Ui.Starte()
        Dim alt = {Module1.terminDatei, Module1.terminDateiBak}.Select(Function(d) If(File.Exists(d), File.ReadAllText(d), Nothing)).ToArray()
        File.WriteAllText(Module1.terminDatei, "")
        File.WriteAllText(Module1.terminDateiBak, "")
        Try
            Dim f1 = Global.Easy.My.MyProject.Forms.Form1
            ' Ctrl+T goes through Form1's tree handler, the same path a user takes, and the
            ' calendar needs a moment to come up before its default instance is handed to the
            ' action.
            Rufe(f1, "Tv_KeyDown", f1.tv, New KeyEventArgs(Keys.T Or Keys.Control))
            Ui.Warte(300)
            a(Global.Easy.My.MyProject.Forms.Termin)
        Finally
            Ui.Vorher = Nothing
            If Global.Easy.My.MyProject.Forms.Termin.Visible Then Global.Easy.My.MyProject.Forms.Termin.Close()
            Ui.Warte(100)
            ' Each pair holds a file path and its saved content; Nothing means the file didn't
            ' exist and is deleted again.
            For Each d In {({Module1.terminDatei, alt(0)}), ({Module1.terminDateiBak, alt(1)})}
                If d(1) Is Nothing Then File.Delete(d(0)) Else File.WriteAllText(d(0), d(1))
            Next
        End Try
    End Sub

    Private Shared Function Termine() As String
        ' Carriage returns are dropped so comparisons with vbLf hold whether the program writes
        ' CRLF or LF.
        Return File.ReadAllText(Module1.terminDatei).Replace(vbCr, "")
    End Function

    ''' <summary>
    ''' The fourth record of the contacts file is copied with a new surname and today's day and
    ''' month, and its last field is replaced by "99". This lets the day view show a birthday, with
    ''' DSN:99 taken from that field.
    ''' </summary>
    <Fact>
    Public Sub J36_HeuteMitGeburtstagUndNamenstag()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim k = File.ReadAllText(Module1.KontaktDB)
                   Dim z = k.Split(ControlChars.Lf)(3)
                   Dim neu = z.Replace("Mustermann", "Sonnig").Replace("24.12.1960", Format(Now, "dd.MM.") & "1980")
                   File.WriteAllText(Module1.KontaktDB, k.TrimEnd(ControlChars.Lf) & ControlChars.Lf & neu.Substring(0, neu.LastIndexOf(Chr(7)) + 1) & "99" & ControlChars.Lf)
                   Try
                       MitKalender(Sub(f)
                                       ' The name-day line for today is the one starting with
                                       ' "dd.MM."; its first seven characters, the six-character
                                       ' date and the one after it, are cut before the name is
                                       ' compared.
                                       Dim nt = File.ReadAllLines(Module1.Ppp & "nt.txt").First(Function(l) l.StartsWith(Format(Now, "dd.MM.")))
                                       Assert.StartsWith(Format(Now, "ddd.dd.MM.yyyy") & "  Keine Termine!", f.rtf.Text)
                                       Assert.Contains("Geburtstag Max Sonnig " & Format(Now, "dd.MM.") & "1980  DSN:99", f.rtf.Text)
                                       Assert.Contains(nt.Substring(7) & " Namenstag!", f.rtf.Text)
                                   End Sub)
                       ' A record that can't be read resets the contacts; the user's file is kept in the security folder.
                       File.AppendAllText(Module1.KontaktDB, "Kaputt" & Chr(7) & "98" & ControlChars.Lf)
                       ' The exact text before reloading must reappear in the security folder,
                       ' which shows the damaged file is saved as it was before the contacts are
                       ' reset.
                       Dim kaputt = File.ReadAllText(Module1.KontaktDB)
                       Module1.LadeKontakte()
                       Assert.Equal(kaputt, File.ReadAllText(Module1.pppSecurity & "kontakte beschädigt.daten"))
                       Assert.DoesNotContain("Sonnig", File.ReadAllText(Module1.KontaktDB))
                   Finally
                       File.Delete(Module1.pppSecurity & "kontakte beschädigt.daten")
                       ' The original contacts text is written back whatever happened.
                       File.WriteAllText(Module1.KontaktDB, k)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' Shorthand "200130" means 20.01.2030. N asks for the date, then the text. SelectionStart 0
    ''' puts the caret on the first entry, which U (move) and Y (delete) act on.
    ''' </summary>
    <Fact>
    Public Sub J36_KürzelUmsetzenSuchenLöschen()
        Ui.Run(Sub()
                   MitKalender(Sub(f)
                                   Antworten("200130", "Zahnarzt 10 Uhr")
                                   Taste(f, Keys.N)
                                   Assert.Equal(Oa(#1/20/2030#) & "Zahnarzt 10 Uhr", Termine.Trim)
                                   f.rtf.SelectionStart = 0
                                   Antworten("220130")
                                   Taste(f, Keys.U)
                                   Assert.Equal(Oa(#1/22/2030#) & "Zahnarzt 10 Uhr", Termine.Trim)
                                   Antworten("210130")
                                   Taste(f, Keys.D)
                                   Taste(f, Keys.F)
                                   ' After D jumps to the 21st and F is pressed, the view begins
                                   ' with the 22nd and its moved entry.
                                   Assert.StartsWith(Format(#1/22/2030#, "ddd.") & "22.01.2030  Zahnarzt 10 Uhr", f.rtf.Text)
                                   Taste(f, Keys.T)
                                   Antworten("zahnarzt")
                                   ' The lower-case search "zahnarzt" still finds "Zahnarzt".
                                   Taste(f, Keys.F Or Keys.Control)
                                   Assert.StartsWith(Format(#1/22/2030#, "ddd.") & "22.01.2030  Zahnarzt 10 Uhr", f.rtf.Text)
                                   f.rtf.SelectionStart = 0
                                   Antworten()
                                   Taste(f, Keys.Y)
                                   ' Y deletes with its question answered Yes; the entry leaves
                                   ' termine but stays in the backup file.
                                   Assert.Equal("", Termine.Trim)
                                   Assert.Contains(Oa(#1/22/2030#) & "Zahnarzt 10 Uhr", File.ReadAllText(Module1.terminDateiBak))
                                   ' An edit (B) left with Escape deletes nothing when the next new entry is saved.
                                   Antworten("230130", "Physio")
                                   Taste(f, Keys.N)
                                   f.rtf.SelectionStart = 0
                                   ' With the hook removed, the edit dialog is answered through
                                   ' Ui.Antwort with Cancel. It is set back to OK before the next
                                   ' new entry, whose save must keep "Physio".
                                   Ui.Antwort = DialogResult.Cancel
                                   Ui.Vorher = Nothing
                                   Taste(f, Keys.B)
                                   Ui.Antwort = DialogResult.OK
                                   Antworten("240130", "Kino")
                                   Taste(f, Keys.N)
                                   Assert.Equal(Oa(#1/23/2030#) & "Physio" & vbLf & Oa(#1/24/2030#) & "Kino", Termine.Trim)
                                   Taste(f, Keys.F)
                                   Taste(f, Keys.Escape)
                                   ' Escape closes the calendar.
                                   Assert.False(f.Visible)
                               End Sub)
               End Sub)
    End Sub

    ''' <summary>
    ''' The list indices are pinned by the expected dates: day index 4 is the 5th, month index 8 is
    ''' September, and year index 3 is next year. The series runs from September to December of that
    ''' year, four entries in all.
    ''' </summary>
    <Fact>
    Public Sub J36_MonatsserieUndEwigerWochentag()
        Ui.Run(Sub()
                   MitKalender(Sub(f)
                                   Dim j = Now.Year + 1
                                   Taste(f, Keys.D1)
                                   f.LstMTage.SelectedIndex = 4
                                   f.LstMonatsnamen.SelectedIndex = 8
                                   f.LstJahr.SelectedIndex = 3
                                   Antworten("Abrechnung")
                                   f.CmdWeiter.PerformClick()
                                   Dim soll = String.Join("", From m In {9, 10, 11, 12} Select Oa(New Date(j, m, 5)) & "Abrechnung" & vbLf)
                                   Assert.Equal(soll, Termine)
                                   Assert.True(f.lblStatus.Visible)
                                   Taste(f, Keys.M)
                                   f.CmdWeiter.PerformClick()
                                   ' After M and Weiter, the keyboard focus is back in the rtf
                                   ' view.
                                   Assert.Same(f.rtf, f.ActiveControl)
                                   ' The eternal-entry editor is filled and saved with Ctrl+S from
                                   ' inside the hook. The saved line is stored behind the same
                                   ' five-character prefix seen in the termine file.
                                   Ui.Vorher = Function(d As Form) As Boolean
                                                   If Not TypeOf d Is ewigeTermineBearbeiten Then Return False
                                                   Dim e = CType(d, ewigeTermineBearbeiten)
                                                   e.rtf.Text = "2. Mi. Kegeln" & vbLf
                                                   Rufe(e, "rtf_KeyDown", e.rtf, New KeyEventArgs(Keys.S Or Keys.Control))
                                                   Return True
                                               End Function
                                   Taste(f, Keys.E)
                                   Assert.EndsWith("655552. Mi. Kegeln" & vbLf, Termine)
                                   Dim mi = New Date(j, 3, 8)
                                   ' The first Wednesday on or after March 8 is the second
                                   ' Wednesday of March, because days 8 to 14 always hold the
                                   ' second weekday of each kind. Jumping to that day (D) must
                                   ' show the eternal entry.
                                   While mi.DayOfWeek <> DayOfWeek.Wednesday : mi = mi.AddDays(1) : End While
                                   Antworten(Format(mi, "ddMMyy"))
                                   Taste(f, Keys.D)
                                   Assert.StartsWith(Format(mi, "ddd.dd.MM.yyyy") & "  Kegeln", f.rtf.Text)
                               End Sub)
               End Sub)
    End Sub

    <Fact>
    Public Sub J36_FeiertageEinesJahresEintragen()
        Ui.Run(Sub()
                   ' The holidays form is shown on top of the open calendar. B asks for the year,
                   ' and "2030" is answered; Easter 2030 falls on 21 April.
                   MitKalender(Sub(t)
                                   Dim f = Global.Easy.My.MyProject.Forms.feiertage
                                   f.Show()
                                   Ui.Warte(200)
                                   Antworten("2030")
                                   Taste(f, Keys.B)
                                   Assert.Contains("Ostersonntag".PadRight(33) & "So.21.04.2030", f.rtf.Text)
                                   Ui.Vorher = Nothing
                                   ' An empty line in the calendar file: the entries after it stay.
                                   File.WriteAllText(Module1.terminDatei, Oa(#1/2/2031#) & "Eins" & vbCrLf & vbCrLf & Oa(#1/3/2031#) & "Zwei" & vbCrLf)
                                   Taste(f, Keys.I)
                                   Assert.Contains("Die Feiertage 2030 sind im Terminkalender eingetragen.", Ui.Gezeigt.Last)
                                   ' The 22 non-empty lines include the pre-written entries as
                                   ' well as the holidays added for 2030.
                                   Assert.Equal(22, Termine.Split(ControlChars.Lf).Count(Function(l) l <> ""))
                                   Assert.Contains(Oa(#1/3/2031#) & "Zwei", Termine)
                                   Assert.Contains(Oa(#4/21/2030#) & "Ostersonntag", Termine)
                                   Assert.Contains(Oa(#12/26/2030#) & "Zweiter Weihnachtstag", Termine)
                                   f.Close()
                                   ' The calendar opened again reads past an empty line too, so a new entry keeps those after it.
                                   t.Close()
                                   File.WriteAllText(Module1.terminDatei, Oa(#1/2/2031#) & "Eins" & vbCrLf & vbCrLf & Oa(#1/3/2031#) & "Zwei" & vbCrLf)
                                   Dim f1 = Global.Easy.My.MyProject.Forms.Form1
                                   Rufe(f1, "Tv_KeyDown", f1.tv, New KeyEventArgs(Keys.T Or Keys.Control))
                                   Ui.Warte(300)
                                   Antworten("040131", "Drei")
                                   Taste(Global.Easy.My.MyProject.Forms.Termin, Keys.N)
                                   Assert.Equal(Oa(#1/2/2031#) & "Eins" & vbLf & Oa(#1/3/2031#) & "Zwei" & vbLf & Oa(#1/4/2031#) & "Drei", Termine.Trim)
                               End Sub)
               End Sub)
    End Sub

    ' Date shorthand of the entry dialogs (ZweiVierSechsAufZehn) and its error path.
    <Fact>
    Public Sub Datumskürzel()
        ' ZweiVierSechsAufZehn is called directly, and its result is read from EingabeES. The
        ' cases give the shorthand rules: empty means today; two digits are a day in the current
        ' month; four are day and month in the current year; six are ddMMyy with 20yy, so 070822
        ' becomes 07.08.2022; eight are a full date; and dotted dates get padded, so 7.8.2022
        ' becomes 07.08.2022.
        Ui.Run(Sub()
                   MitKalender(Sub(f)
                                   Dim heute = Now.ToString("dd.MM.yyyy")
                                   For Each p In {({"", heute}), ({"09", "09" & heute.Substring(2)}), ({"0908", "09.08." & Now.Year}),
                                                  ({"070822", "07.08.2022"}), ({"01021908", "01.02.1908"}), ({"7.8.2022", "07.08.2022"}),
                                                  ({"1.12.2024", "01.12.2024"}), ({"12.1.2024", "12.01.2024"}), ({"3102", ""})}
                                       Rufe(f, "ZweiVierSechsAufZehn", p(0))
                                       Assert.Equal(p(1), Module1.EingabeES)
                                   Next
                                   Assert.Equal("Ungültiges Datumsformat!", Ui.Gezeigt.Last)
                               End Sub)
               End Sub)
    End Sub

    ' Series rules: fixed day interval with a count, and the n-th weekday of each month. The question
    ' after the text is the calendar's own, so the calendar gets the keys back when it closes.
    <Fact>
    Public Sub SerienTagesabstandUndWochentagImMonat()
        ' The indices are pinned by the expected dates: interval index 13 is 14 days, count index
        ' 3 gives three entries, and year index 3 is next year. So the entries are 1, 15 and 29
        ' January.
        Ui.Run(Sub()
                   MitKalender(Sub(f)
                                   Dim j = Now.Year + 1
                                   Taste(f, Keys.D2)
                                   f.LstAbstand.SelectedIndex = 13
                                   f.LstWieOft.SelectedIndex = 3
                                   f.LstJahr.SelectedIndex = 3
                                   Antworten("Training")
                                   f.CmdWeiter.PerformClick()
                                   Assert.Equal(String.Join("", From d In {1, 15, 29} Select Oa(New Date(j, 1, d)) & "Training" & vbLf), Termine)
                                   Assert.Same(f, Besitzer)
                                   ' The file and the loaded list are both cleared, so the second
                                   ' series is counted alone.
                                   File.WriteAllText(Module1.terminDatei, "")
                                   Rufe(f, "Laden")
                                   Taste(f, Keys.D3)
                                   f.LstEinsBisVier.SelectedIndex = 1
                                   f.LstWochentage.SelectedIndex = 4
                                   f.LstJahr.SelectedIndex = 3
                                   Antworten("Stammtisch")
                                   f.CmdWeiter.PerformClick()
                                   ' The first five characters of each line are the OA day number,
                                   ' which is turned back into a date.
                                   Dim tage = Termine.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) Date.FromOADate(CInt(l.Substring(0, 5)))).ToList()
                                   Assert.Equal(12, tage.Count)
                                   Assert.Same(f, Besitzer)
                                   ' Twelve Fridays, each between the 8th and the 14th of its
                                   ' month, so exactly the second Friday of every month of that
                                   ' year.
                                   Assert.All(tage, Sub(d)
                                                        Assert.Equal(DayOfWeek.Friday, d.DayOfWeek)
                                                        Assert.InRange(d.Day, 8, 14)
                                                    End Sub)
                               End Sub)
               End Sub)
    End Sub

    ' Eternal entries: the syntax check refuses bad lines, "Abbrechen und zurück" leaves termine as it was.
    <Fact>
    Public Sub EwigeTermineSyntaxUndAbbruch()
        Ui.Run(Sub()
                   MitKalender(Sub(f)
                                   ' One dated entry and one eternal line. The editor must get
                                   ' only the eternal line, without its five-character prefix.
                                   File.WriteAllText(Module1.terminDatei, Oa(#1/22/2030#) & "Zahnarzt" & vbCrLf & "65555UW Mo. Tonne" & vbCrLf)
                                   Rufe(f, "Laden")
                                   Dim fehler As New List(Of String), drin As Boolean
                                   Ui.Vorher = Function(d As Form) As Boolean
                                                   If Not TypeOf d Is ewigeTermineBearbeiten Then Return False
                                                   ' The drin flag lets the hook act on the first
                                                   ' showing of the editor only; any later one is just
                                                   ' marked as handled.
                                                   If drin Then Return True
                                                   drin = True
                                                   Dim e = CType(d, ewigeTermineBearbeiten)
                                                   fehler.Add(e.rtf.Text)
                                                   ' BeginInvoke queues the edits on the UI thread, so
                                                   ' they run once the hook has returned and the editor
                                                   ' is open. Each of the four bad lines is saved with
                                                   ' Ctrl+S and the prompt text is collected.
                                                   e.BeginInvoke(Sub()
                                                                     For Each z In {"6. Mo. Sport", "2.Mi. Sport", "2. Xy. Sport", "GW Fr"}
                                                                         e.rtf.Text = z
                                                                         Rufe(e, "rtf_KeyDown", e.rtf, New KeyEventArgs(Keys.S Or Keys.Control))
                                                                         fehler.Add(Module1.Prompt)
                                                                     Next
                                                                     ' A valid line is put in before cancelling, so the
                                                                     ' unchanged termine file proves the cancel discards
                                                                     ' even correct edits.
                                                                     e.rtf.Text = "GW Fr. Sport"
                                                                     Rufe(e, "cm_ItemClicked", e.cm, New ToolStripItemClickedEventArgs(New ToolStripMenuItem("Abbrechen und zurück   Escape")))
                                                                 End Sub)
                                                   Return True
                                               End Function
                                   Taste(f, Keys.E)
                                   Assert.Equal("UW Mo. Tonne" & vbLf, fehler(0))
                                   ' Five entries: the starting text plus one syntax error for
                                   ' each of the four bad lines.
                                   Assert.Equal(5, fehler.Count)
                                   Assert.All(fehler.Skip(1), Sub(p) Assert.StartsWith("Syntaxfehler in Zeile 1!", p))
                                   Assert.Equal(Oa(#1/22/2030#) & "Zahnarzt" & vbLf & "65555UW Mo. Tonne" & vbLf, Termine)
                               End Sub)
               End Sub)
    End Sub

    ' Holidays of a year: Easter (Gauss, with the April 19/18 exceptions) and the dates hung on it,
    ' Buß- und Bettag and the first Advent.
    <Fact>
    Public Sub FeiertageEinesJahres()
        ' A new feiertage form that is never shown; it is disposed at the end. 1954 and 2049 give
        ' April 18, 1981 and 2076 give April 19, and 2285 gives March 22.
        Ui.Run(Sub()
                   Dim f As New feiertage
                   For Each p In {({1954, #4/18/1954#}), ({1981, #4/19/1981#}), ({2024, #3/31/2024#}), ({2025, #4/20/2025#}), ({2049, #4/18/2049#}), ({2076, #4/19/2076#}), ({2285, #3/22/2285#})}
                       Assert.Equal(CDate(p(1)), f.Ostersonntag(CInt(p(0))))
                   Next
                   ' Dates hung on Easter 2024 (March 31): 12 February is 48 days before it, and
                   ' 30 May is 60 days after it.
                   Assert.Equal(#2/12/2024#, f.Feiertagsdatum(feiertage.Feiertage.fTRosen, 2024))
                   Assert.Equal(#5/30/2024#, f.Feiertagsdatum(feiertage.Feiertage.ftFronleichnam, 2024))
                   Rufe(f, "Zusammenstellen", 2022)
                   ' In both years, Buß- und Bettag falls 11 days before the first Advent: 16 and
                   ' 27 November 2022, and 20 November and 1 December 2024.
                   Assert.Contains("Buß- und Bettag (regional)".PadRight(33) & "Mi.16.11.2022", f.rtf.Text)
                   Assert.Contains("Erster Advent".PadRight(33) & "So.27.11.2022", f.rtf.Text)
                   Rufe(f, "Zusammenstellen", 2024)
                   Assert.Contains("Buß- und Bettag (regional)".PadRight(33) & "Mi.20.11.2024", f.rtf.Text)
                   Assert.Contains("Erster Advent".PadRight(33) & "So.01.12.2024", f.rtf.Text)
                   f.Dispose()
               End Sub)
    End Sub
End Class
