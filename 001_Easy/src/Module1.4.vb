' Checks whether a document's lines fit the print width, converts text to Braille through an
' external program, maps characters between a 256-entry table and Unicode, and loads autotext,
' contacts and a mail account. All results go into module-wide fields rather than return values:
' KlapptDerDruck sets Fehler and the print font fields, and the loaders fill arrays and account
' fields. Every user message is built in Prompt and then shown with mld.ShowDialog. Font-dependent
' widths come from zZ, which ZumEmenüZeichenproZeileUndSeiteBerechnen recomputes after each change
' to DruckFontI or DruckGrößeI.
Imports System.IO

Partial Module Module1

    ''' <summary>
    ''' Sets Fehler to True if any line is wider than its allowed width, and then suggests the
    ''' largest Arial size from 20 down to 8 at which the widest line would fit. Each line is
    ''' expected to carry a "*X" marker followed by a three-digit position. An optional "*NN*" size
    ''' tag may follow six characters after the marker.
    ''' </summary>
    Public Sub KlapptDerDruck(ByVal pString As String)

        Fehler = False
        Dim hinweis As String
        ' Appended to the dialog only if no Arial size fits; it is cleared as soon as a size is
        ' found.
        hinweis = vbCrLf + "Leider muss das Dokument umformatiert werden!" + vbCrLf +
            "Auch die Änderung der Schriftwahl oder -größe hilft nicht weiter," + vbCrLf +
            "denn Easys hat diese Möglichkeit bereits geprüft!"
        Dim Letzter As Single
        Letzter = 0.0! ' der soeben ausgewertete Fließtext
        Dim maxÜberlauf, hi As Integer

        DieZuLangeZeile = 0
        Dim i, UmbruchAb As Integer
        Dim PosDesErstenX As Single

        PosDesErstenX = 0.0!
        Dim LetzeZeile As String
        i = 0

        LetzeZeile = "" ' die SUPER-Lange Ziele
        hi = -1 ' die gewählte Schriftgröße
        maxÜberlauf = -1
        Dim XX, ÜberLauf As Integer
        XX = -1
        ÜberLauf = -1
        pString = pString.Replace(Chr(12), vbLf) ' Formfeed durch LF ersetzen
        ' Starting from the preset font and size means size tags from an earlier run don't carry
        ' over.
        DruckFontI = DruckFonti0
        DruckGrößeI = DruckGrößeI0

        If BrailleDruck = False Then ZumEmenüZeichenproZeileUndSeiteBerechnen()
        ' XX keeps the preset's characters per line for the message, since zZ changes with later
        ' size tags.
        XX = zZ

        Dim Emma As Array
        Emma = pString.Split(vbLf)
        For i = 0 To Emma.Length - 1
            If Emma(i).ToString <> "" Then
                UmbruchAb = Emma(i).ToString.LastIndexOf("*X")
                Try
                    hi = -1
                    If Emma(i).ToString.Length > 9 Then
                        ' The four characters six positions after the last "*X" are checked
                        ' against the tags *08* to *20*. A match sets the size for this line and
                        ' every following line until the next tag.
                        Select Case Emma(i).ToString.Substring(UmbruchAb + 6, 4)
                            Case "*08*", "*09*", "*10*", "*11*", "*12*", "*13*", "*14*", "*15*", "*16*", "*17*", "*18*", "*19*", "*20*"
                                'welcher Font-Wert?
                                hi = Val(Emma(i).ToString.Substring(UmbruchAb + 7, 2))
                                DruckGrößeI = hi : ZumEmenüZeichenproZeileUndSeiteBerechnen()
                        End Select
                    End If
                Catch
                    ' Any exception while reading the tag ends the whole check without setting
                    ' Fehler.
                    Prompt = "Syntaxfehler in Zeile:" + vbLf + Emma(i).ToString
                    mld.ShowDialog()
                    Exit Sub
                End Try

                '1. Die eingestellte Maximalzeichenzahl einer Zeile ist zZ
                '2. die Zielbreite berechnen
                PosDesErstenX = Val(Emma(i).ToString.Substring(UmbruchAb + 2, 3))
                ' The marker position reduces the usable width proportionally. For example, zZ =
                ' 80 and position 050 give (200-50)/200 = 0.75, so Int(80*0.75) = 60 characters.
                PosDesErstenX = (200 - PosDesErstenX) / 200
                PosDesErstenX = Int(zZ * PosDesErstenX)
                ' Text is counted from six characters after the marker, so a size tag counts
                ' toward the length. A 70-character tail against 60 allowed gives an overflow of
                ' 10.
                If Len(Emma(i)) > UmbruchAb + 6 Then Letzter = Len(Emma(i).ToString.Substring(UmbruchAb + 6))
                If Letzter > PosDesErstenX Then ÜberLauf = Letzter - PosDesErstenX
                ' Only a strictly larger overflow replaces the record, so on ties the earlier line
                ' is kept. DieZuLangeZeile is 1-based.
                If maxÜberlauf < ÜberLauf Then maxÜberlauf = ÜberLauf : DieZuLangeZeile = i + 1
            End If
        Next

        If maxÜberlauf <> -1 Then
            'Hinweis des Überlaufs noch ausgeben
            Dim MeldDG As String = "Du hast voreingestellt: "
            If DruckFonti0 = 0 Then MeldDG = MeldDG + "Arial " Else MeldDG = MeldDG + "Courier "
            MeldDG = MeldDG + DruckGrößeI0.ToString + " mit " + XX.ToString + " Zeichen pro Zeile!" + vbCrLf

            Prompt = "Der geplante Ausdruck wird nicht perfekt!" & vbCrLf + MeldDG +
                "Zeile " + DieZuLangeZeile.ToString + " des Dokuments ist inklusive Rand " + maxÜberlauf.ToString +
                " Zeichen zu breit und lautet:" & vbCrLf
            ' The untouched line is kept for the size trial below, before the copy for display is
            ' cut.
            LetzeZeile = Emma(DieZuLangeZeile - 1).ToString()
            ' For display, the first six characters are dropped, and a line longer than zZ is
            ' shortened to zZ-20 characters plus "...".
            Emma(DieZuLangeZeile - 1) = Emma(DieZuLangeZeile - 1).ToString().Substring(6)
            If Len(Emma(DieZuLangeZeile - 1).ToString) > zZ Then Emma(DieZuLangeZeile - 1) = _
                              Emma(DieZuLangeZeile - 1).ToString().Substring(0, zZ - 20) + "..."
            Prompt = Prompt + Emma(DieZuLangeZeile - 1).ToString + vbCrLf

            DruckFontI = 0
            DruckGrößeI = 20
            ' Tries Arial from size 20 downward, recomputing zZ and the allowed width each time.
            ' The loop stops at the first fit, or once the size reaches 7, so 8 is the smallest
            ' size tried. DruckGrößeI keeps the fitting size, or 7 if none fits.
            Do
                ZumEmenüZeichenproZeileUndSeiteBerechnen()
                UmbruchAb = LetzeZeile.LastIndexOf("*X")
                PosDesErstenX = Val(LetzeZeile.Substring(UmbruchAb + 2, 3))

                PosDesErstenX = (200 - PosDesErstenX) / 200
                PosDesErstenX = Int(zZ * PosDesErstenX)

                Letzter = Len(LetzeZeile.Substring(UmbruchAb + 6))
                If Letzter <= PosDesErstenX Then
                    Prompt = Prompt + vbCrLf + "Arial " + DruckGrößeI.ToString + " mit " +
                        zZ.ToString + " Zeichen pro Zeile würde passen." + vbCrLf +
                        "Drücke Enter, um das Dokument so zu drucken" + " oder Escape zum Abbruch!" & vbCrLf
                    hinweis = ""

                    Exit Do
                End If
                DruckGrößeI = DruckGrößeI - 1
                If DruckGrößeI = 7 Then Exit Do
            Loop

            Prompt = Prompt + hinweis
            mld.ShowDialog()

            ' Fehler is set whether or not a fitting size was found.
            Fehler = True

        Else
        End If

    End Sub

    ''' <summary>
    ''' Writes BrailleString to a file, runs the converter hidden and waits up to 60000 ms for it to
    ''' finish. It then reads the converter's ".brl" output back into BrailleString.
    ''' </summary>
    Public Sub KonvNachBraille()
        Dim retval As Long = 0
        BrailleString = BrailleString.Replace(vbLf, vbCrLf)

        ' The current directory must be Ppp, because both the program and its input file are named
        ' without a path in the Shell call.
        ChDir(Ppp)
        Dim DateiNummer As Integer = FreeFile()
        ' Datei erzeugen:
        FileOpen(DateiNummer, Ppp + "bkstxt", OpenMode.Output)
        Print(DateiNummer, BrailleString)
        FileClose(DateiNummer)


        ' Aufruf von bks sollte hier als App aufgerufen werden
        retval = Shell(Chr(34) + "bks.exe" + Chr(34) + " bkstxt", AppWinStyle.Hide, True, 60000)

        ' jetzt kommt die konvertierte Datei
        BrailleString = My.Computer.FileSystem.ReadAllText(Ppp + "bkstxt.brl")
        BrailleString = BrailleString.Replace("�", "&")
    End Sub

    ''' <summary>
    ''' Applies the 256 pairs from LiesUnicodeEin in index order, each one over the whole of
    ''' BlockInhalt. A replacement made by one pair can therefore be matched again by a later pair.
    ''' </summary>
    Public Sub KonvUnicodeNachAscii()
        Dim zx As Integer
        LiesUnicodeEin()
        For zx = 0 To 255
            BlockInhalt = BlockInhalt.Replace(ChrW(UniCodeI(zx)), UniZeichen(zx))
        Next
    End Sub

    ''' <summary>
    ''' Reverses the mapping of KonvUnicodeNachAscii. Its pairs also run in index order over the
    ''' whole text.
    ''' </summary>
    Public Sub KonVAsciiNachUnicode() ' LIESAUCHEINEUNICODEDATEI
        Dim zx As Integer
        LiesUnicodeEin()
        For zx = 0 To 255
            BlockInhalt = BlockInhalt.Replace(UniZeichen(zx), ChrW(UniCodeI(zx)))
        Next
    End Sub


    Public Sub LadeAutoText()
        ' A missing file is created with one entry and a trailing LF. Because of that LF, the
        ' split leaves an empty last element in ATB.
        If Not IO.File.Exists(AutoTextDatei) Then IO.File.WriteAllText(AutoTextDatei, "mfg mit freundlichen Grüßen" & vbLf)
        Dim lastAutoText As String = My.Computer.FileSystem.ReadAllText(AutoTextDatei)
        ATB = lastAutoText.ToString.Split(vbLf)
    End Sub

    ''' <summary>
    ''' Reads the contact database into parallel arrays indexed by row. It also collects each
    ''' birthday, memorial day and wedding day as a sortable entry for the current year. If anything
    ''' goes wrong, it replaces the file and restarts at Beg.
    ''' </summary>
    Sub LadeKontakte()


Beg:
        'Im  Array kAlleFelder(x) ist jede Kontakte-Zeile enthalten und
        'durch Ziff7 getrennt, 
        'im Array  KDSN(x) ist die Daensatz-Nummer enthalten
        'in weiteren Arrays sind die Werte je nach ihrem Feld enthalten
        'Besonderheit: Das Kopffeld (in Zeile 1) ist nur einmal zu finden.

        ArrayAllerFeiertage.Clear()
        ' Each array has 5001 slots. A further data row raises an exception that is handled by the
        ' Catch below.
        ReDim kAlleFelder(5000)
        ReDim KDSN(5000)
        ReDim KZuname(5000)
        ReDim kVorname(5000)
        ReDim kAnrede(5000)
        ReDim kMail(5000)
        ReDim kGeburtstag(5000)
        ReDim kGedenktag(5000)
        ReDim kHochzeitstag(5000)
        Dim MeldungenGeburtstage As String = ""
        Dim RubrikUndName As String = ""
        ZunameK = -1
        VornameK = -1
        AnredeK = -1
        TelBüroK = -1
        TelPrivatK = -1
        MobilK = -1
        FaxK = -1
        MailK = -1
        GebK = -1
        HochK = -1
        GedenkK = -1
        kTotal = 0
        Dim y As Integer
        y = 0
        kGrenze = 0
        Try
            Using That As New StreamReader(KontaktDB)
                ' Three header lines are read. Only the first one, split on Chr(7), defines the
                ' columns.
                kKopfEins = That.ReadLine
                FeldNamenFürSerienBrief = kKopfEins
                kKopfZwei = That.ReadLine
                kKopfDrei = That.ReadLine
                Dim kKopfSplitter As Array = kKopfEins.Split(Chr(7))
                KFMenge = kKopfSplitter.Length
                Dim z As Integer
                For z = 0 To kKopfSplitter.Length - 1
                    Select Case kKopfSplitter(z).ToString.ToLower
                        Case "zuname"
                            ' A column found at header position z is stored as data index z-1.
                            ' Data rows are indexed one place lower than the header.
                            ZunameK = z - 1 : kGrenze = kGrenze + 1
                        Case "vorname"
                            VornameK = z - 1 : kGrenze = kGrenze + 1
                        Case "anrede"
                            AnredeK = z - 1 : kGrenze = kGrenze + 1
                        Case "telefon-privat"
                            TelPrivatK = z - 1 : kGrenze = kGrenze + 1
                        Case "telefon-büro"
                            TelBüroK = z - 1 : kGrenze = kGrenze + 1
                        Case "fax"
                            FaxK = z - 1 : kGrenze = kGrenze + 1
                        Case "mobil"
                            MobilK = z - 1 : kGrenze = kGrenze + 1
                        Case "mail"
                            MailK = z - 1 : kGrenze = kGrenze + 1
                        Case "geburtstag"
                            GebK = z - 1 : kGrenze = kGrenze + 1
                        Case "hochzeitstag"
                            HochK = z - 1 : kGrenze = kGrenze + 1
                        Case "gedenktag"
                            GedenkK = z - 1 : kGrenze = kGrenze + 1
                    End Select
                Next

                ' kGrenze counts recognised header names, and all eleven are needed before any row
                ' is read.
                If kGrenze < 11 Then That.Close() : Prompt = KontakteNichtOkayC : mld.ShowDialog() : Exit Sub

                Do
                    kAlleFelder(y) = That.ReadLine
                    ' In VB an empty string equals Nothing, so both the end of the file and an
                    ' empty line end the reading.
                    If kAlleFelder(y) = Nothing Then Exit Do
                    Dim dsn As Integer = kAlleFelder(y).LastIndexOf(Chr(7))
                    ' The field after the last Chr(7) is the record number. KGrößteDsn only grows,
                    ' because it is not reset here.
                    Dim dsn1 As Integer = Val(Mid(kAlleFelder(y), dsn + 2))
                    If dsn1 > KGrößteDsn Then KGrößteDsn = dsn1
                    Dim dsn2 As Array = kAlleFelder(y).Split(Chr(7))
                    KDSN(y) = "DSN:" & dsn2(dsn2.Length - 1).ToString

                    ' Appending Chr(8) guarantees that IndexOf finds one. The result is the whole
                    ' field, or the part of it before an embedded Chr(8).
                    dsn2(ZunameK) &= Chr(8)
                    KZuname(y) = dsn2(ZunameK).ToString.Substring(0, dsn2(ZunameK).ToString.IndexOf(Chr(8)))

                    dsn2(VornameK) &= Chr(8)
                    kVorname(y) = dsn2(VornameK).ToString.Substring(0, dsn2(VornameK).ToString.IndexOf(Chr(8)))

                    RubrikUndName = " " & (kVorname(y).ToString + " " + KZuname(y).ToString).Trim()

                    dsn2(MailK) &= Chr(8)
                    kMail(y) = dsn2(MailK).ToString.Substring(0, dsn2(MailK).ToString.IndexOf(Chr(8)))


                    kGeburtstag(y) = ""
                    dsn2(GebK) &= Chr(8)
                    kGeburtstag(y) = dsn2(GebK).ToString.Substring(0, dsn2(GebK).ToString.IndexOf(Chr(8)))
                    If kGeburtstag(y).Length > 0 Then
                        Try
                            ' The field is read as "dd.mm": Mid from position 4 gives the month
                            ' and the first two characters give the day. These build a date in the
                            ' current year. A day that doesn't exist makes CDate fail, and the
                            ' entry goes to the error list instead.
                            Dim dat As Date = CDate(System.DateTime.Now.Year & "." & Mid(kGeburtstag(y), 4, 2) + "." + kGeburtstag(y).ToString.Substring(0, 2))
                            Dim datz As Integer = dat.ToOADate
                            ' The whole-number OLE date comes first in the entry. For dates in one
                            ' year these numbers have the same number of digits, so the string
                            ' sort below orders the entries by day.
                            ArrayAllerFeiertage.Add(datz.ToString + RubrikUndName + " Geburtstag am " + kGeburtstag(y).ToString)
                        Catch
                            MeldungenGeburtstage = MeldungenGeburtstage + RubrikUndName + " Geburtstag " + kGeburtstag(y).ToString + vbCrLf
                        End Try
                    End If

                    kGedenktag(y) = ""
                    dsn2(GedenkK) &= Chr(8)
                    kGedenktag(y) = dsn2(GedenkK).ToString.Substring(0, dsn2(GedenkK).ToString.IndexOf(Chr(8)))
                    If kGedenktag(y).Length > 0 Then
                        Try
                            Dim dat As Date = CDate(System.DateTime.Now.Year & "." & Mid(kGedenktag(y), 4, 2) + "." + kGedenktag(y).ToString.Substring(0, 2))
                            Dim datz As Integer = dat.ToOADate
                            ArrayAllerFeiertage.Add(datz.ToString + RubrikUndName + " Gedenktag am " + kGedenktag(y).ToString)
                        Catch
                            MeldungenGeburtstage = MeldungenGeburtstage + RubrikUndName + " Gedenktag " + kGedenktag(y).ToString + vbCrLf
                        End Try
                    End If


                    kHochzeitstag(y) = ""
                    dsn2(HochK) &= Chr(8)
                    kHochzeitstag(y) = dsn2(HochK).ToString.Substring(0, dsn2(HochK).ToString.IndexOf(Chr(8)))
                    If kHochzeitstag(y).Length > 0 Then
                        Try
                            Dim dat As Date = CDate(System.DateTime.Now.Year & "." & Mid(kHochzeitstag(y), 4, 2) + "." + kHochzeitstag(y).ToString.Substring(0, 2))
                            Dim datz As Integer = dat.ToOADate
                            ArrayAllerFeiertage.Add(datz.ToString + RubrikUndName + " Hochzeitstag am " + kHochzeitstag(y).ToString)
                        Catch
                            MeldungenGeburtstage = MeldungenGeburtstage + RubrikUndName + " Hochzeitstag " + kHochzeitstag(y).ToString + vbCrLf
                        End Try
                    End If
                    y = y + 1
                Loop
                That.Close()
            End Using
            ' kTotal is the index of the last row read, and -1 if there were none.
            kTotal = y - 1
            ArrayAllerFeiertage.Sort()

            If MeldungenGeburtstage <> "" Then Prompt = "Fehlerliste in der Kontakte-DB bei denFeiertagen," + vbCrLf + "die Du am besten bald korrigierst:" + vbCrLf + MeldungenGeburtstage : mld.ShowDialog()
        Catch
            ' Any exception while loading overwrites KontaktDB with the factory copy and starts
            ' again at Beg. The user's file is kept first in the security folder, which the message
            ' names, so no contact is lost.
            My.Computer.FileSystem.CopyFile(KontaktDB, pppSecurity + "kontakte beschädigt.daten", True)
            ' The factory copy in Ppp overwrites the user's database before the retry.
            My.Computer.FileSystem.CopyFile(Ppp + "kontakte.daten", KontaktDB, True)
            Prompt = "Die Kontakte Datenbank ist beschädigt und kann nicht eingelesen werden." + vbCrLf +
                     "Deshalb wurde die Kontakte DB auf den Werkszustand zurück gesetzt!" + vbCrLf +
                     "Bitte füge eine Kopie der Kontakte aus dem SecurityOrdner in Deinen " + vbCrLf +
                     "Datenbankordner wieder ein! Achte darauf, dass Du den Namen der kopierten Datenbank" + vbCrLf +
                     ("zu " + Chr(34) + "kontakte.daten" + Chr(34) + " korrigieren musst!")
            mld.ShowDialog()
            GoTo Beg
        End Try

    End Sub

    ''' <summary>
    ''' Expects exactly twelve tab-separated fields. With any other count it returns with IstOkay
    ''' still False and the previous account fields unchanged.
    ''' </summary>
    Public Sub LadeKonto(ByVal kName As String)
        IstOkay = False
        Konto = My.Computer.FileSystem.ReadAllText(kName)
        Dim BrieftMailDaten As Array = Konto.Split(vbTab)

        If BrieftMailDaten.Length <> 12 Then

            Exit Sub
        End If

        mKontoname = BrieftMailDaten(0).ToString
        mEigeneMailadresse = BrieftMailDaten(1).ToString
        mBenutzername = BrieftMailDaten(2).ToString
        mPasswort = BrieftMailDaten(3).ToString
        mVorZuname = BrieftMailDaten(4).ToString
        mSMTP = BrieftMailDaten(5).ToString
        mSMTPPort = BrieftMailDaten(6).ToString
        mServerAuth = BrieftMailDaten(7).ToString
        mSSL = BrieftMailDaten(8).ToString
        mPop = BrieftMailDaten(9).ToString
        mPopPort = BrieftMailDaten(10).ToString
        ' Any value other than "0" sets the keep-on-server flag, and Val takes the numeric start
        ' of that text as MailId. A non-numeric value therefore gives MailId 0 while the flag is
        ' still "1".
        If BrieftMailDaten(11).ToString <> "0" Then
            MailAufServerLassen = "1"
            MailId = CInt(Val(BrieftMailDaten(11).ToString))
        Else
            MailAufServerLassen = "0"
            MailId = 1
        End If

        IstOkay = True


    End Sub

End Module
