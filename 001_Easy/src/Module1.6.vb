' Loads the program's settings from the tab-separated file Easys.ini in folder Ppp into the
' module's shared variables, reading each field strictly by its position. It then points the data,
' document, editor, mail, OCR and miscellaneous base paths at the user-chosen folders. An
' exception while parsing, such as a missing file, too few fields or a search-engine index outside
' 0 to 4, reaches the outer Catch. That Catch writes the built-in DefaultIni over the file and
' jumps back to read it again. Folder problems are handled one folder at a time by
' ZeigeUserOrdnerFehler, which reports the path held in UsrTmp.
Partial Module Module1

    ''' <summary>
    ''' The search-engine table and DefaultIni are rebuilt on every call, before the file is
    ''' touched, because the parsing below indexes SMaschine and the recovery path in the outer
    ''' Catch writes DefaultIni.
    ''' </summary>
    Sub LadeVoreinstellungen()
        ' The stored search-engine number 0 to 4 selects one of these hosts; any other number
        ' makes the later lookup throw, which resets the settings to defaults.
        SMaschine(0) = "fireball.de/"
        SMaschine(1) = "google.com/"
        SMaschine(2) = "metager.de/"
        SMaschine(3) = "n5t.de/"
        SMaschine(4) = "startpage.de/"

        ' DefaultIni holds 101 values, each followed by a tab, so Split yields 102 elements with
        ' an empty last one, enough for the deepest read at index 100. Its value at index 60 is
        ' "61", so a freshly reset file takes the full Else branch rather than the upgrade branch.
        DefaultIni = "1" & vbTab & "1" & vbTab & "0" & vbTab & "0" & vbTab
        DefaultIni += "1" & vbTab
        DefaultIni += "0" & vbTab & "11" & vbTab
        DefaultIni += "2" & vbTab & "2" & vbTab
        DefaultIni += "" & vbTab & "" & vbTab & "" & vbTab
        DefaultIni += "1" & vbTab & "1" & vbTab
        DefaultIni += "" & vbTab & "" & vbTab & "" & vbTab
        DefaultIni += "" & vbTab & "" & vbTab & "" & vbTab
        DefaultIni += "3" & vbTab & "1" & vbTab
        DefaultIni += "1" & vbTab
        DefaultIni += "0" & vbTab & "1" & vbTab & "0" & vbTab
        DefaultIni += "1" & vbTab
        DefaultIni += "1" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab
        DefaultIni += "1" & vbTab
        DefaultIni += "1" & vbTab & "1" & vbTab
        DefaultIni += "1" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab
        DefaultIni += "2" & vbTab & "90" & vbTab
        DefaultIni += "" & vbTab
        DefaultIni += "1" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
        DefaultIni += "1" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab
        DefaultIni += "1" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "0" & vbTab
        DefaultIni += "0" & vbTab & "1" & vbTab & "1" & vbTab & "0" & vbTab & "61" & vbTab
        DefaultIni += "1" & vbTab & "1" & vbTab & "1" & vbTab & "0" & vbTab & "" & vbTab
        DefaultIni += "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab
        DefaultIni += "" & vbTab & "" & vbTab & "1" & vbTab & "30" & vbTab & "29" & vbTab
        DefaultIni += "" & vbTab & "0" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab
        DefaultIni += "1" & vbTab & "1" & vbTab & "0" & vbTab & "1" & vbTab & "0" & vbTab
        DefaultIni += "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
        DefaultIni += "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
        DefaultIni += "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
' Retry target: the outer Catch jumps back here after overwriting Easys.ini with DefaultIni.
Wiederholen:
        Try
            Dim strDaten As String = "" ' ***** Hier Datenstrom eigenständig ohne Prüfung laden *****
            strDaten = My.Computer.FileSystem.ReadAllText(Ppp & "Easys.ini")
            ' v is shared and holds one element per tab-separated field. Every read below indexes
            ' it with cnt, so the order of the reads is the file format: inserting or removing a
            ' read shifts every later setting, and an index past the end throws and resets the
            ' file.
            v = strDaten.Split(vbTab)
            Dim cnt As Integer = 0
            AutoTextI = v(cnt)
            cnt += 1
            SatzAnfangI = v(cnt)
            cnt += 1
            SoundSchemaI = v(cnt)
            cnt += 1
            SuchmaschineStr = v(cnt) ' nicht Sinnvoll: 0, 1, 2, 3
            cnt += 1
            If SuchmaschineStr = "" Then SuchmaschineStr = "1"
            SuchMaschinenHP = "https://" & SMaschine(CInt(Val(SuchmaschineStr)))
            DBFokusI = v(cnt)
            cnt += 1
            DruckFontI = v(cnt)
            cnt += 1
            ' The as-loaded print font and size are kept in the variables ending in 0, next to the
            ' working values.
            DruckFonti0 = DruckFontI
            DruckGrößeI = v(cnt)
            cnt += 1
            DruckGrößeI0 = DruckGrößeI
            LinkerRandI = v(cnt)
            cnt += 1
            ObererRandI = v(cnt)
            cnt += 1
            FtpBenutzerVariable = v(cnt).ToString
            cnt += 1
            FtpPasswortVariable = v(cnt).ToString
            cnt += 1
            FtpDomänenVariable = v(cnt).ToString
            cnt += 1
            QuotingI = v(cnt)
            cnt += 1
            MailAnsichtI = v(cnt)
            cnt += 1
            UsrDBOrdnerVariable = v(cnt).ToString
            cnt += 1
            ' Each non-empty user folder gets a trailing backslash here; the folder blocks further
            ' down strip it again for local paths before creating the directory.
            If UsrDBOrdnerVariable <> "" And Not UsrDBOrdnerVariable.EndsWith("\") Then UsrDBOrdnerVariable += "\"
            UsrDKOrdnerVariable = v(cnt).ToString
            cnt += 1
            If UsrDKOrdnerVariable <> "" And Not UsrDKOrdnerVariable.EndsWith("\") Then UsrDKOrdnerVariable += "\"
            UsrMailOrdnerVariable = v(cnt).ToString
            cnt += 1
            If UsrMailOrdnerVariable <> "" And Not UsrMailOrdnerVariable.EndsWith("\") Then UsrMailOrdnerVariable += "\"
            UsrEditorOrdnerVariable = v(cnt).ToString
            cnt += 1
            If UsrEditorOrdnerVariable <> "" And Not UsrEditorOrdnerVariable.EndsWith("\") Then UsrEditorOrdnerVariable += "\"
            UsrOCROrdnerVariable = v(cnt).ToString
            cnt += 1
            If UsrOCROrdnerVariable <> "" And Not UsrOCROrdnerVariable.EndsWith("\") Then UsrOCROrdnerVariable += "\"
            UsrVerOrdnerVariable = v(cnt).ToString
            cnt += 1
            If UsrVerOrdnerVariable <> "" And Not UsrVerOrdnerVariable.EndsWith("\") Then UsrVerOrdnerVariable += "\"
            DrehAktion = v(cnt)
            cnt += 1
            scannerZugriffI = v(cnt)
            cnt += 1
            ImapAnlagenZeigenI = v(cnt)
            cnt += 1
            SicherheitSndI = v(cnt)
            cnt += 1
            LZAmZeilenEndeI = v(cnt)
            cnt += 1
            LöschenImPapierkorbI = v(cnt)
            cnt += 1
            AutoKTWSoundI = v(cnt)
            cnt += 1
            ErstesElementI = v(cnt)
            cnt += 1
            FehlertonI = v(cnt)
            cnt += 1
            FelderweiterungI = v(cnt)
            cnt += 1
            HilfstextfüraktuellesfeldI = v(cnt)
            cnt += 1
            KontrolltonI = v(cnt)
            cnt += 1
            MehrTermineI = v(cnt)
            cnt += 1
            startbildschirmI = v(cnt)
            cnt += 1
            StartMelodieI = v(cnt)
            cnt += 1
            TerminSoundI = v(cnt)
            cnt += 1
            TextBegrenzungI = v(cnt)
            cnt += 1
            WarnTonI = v(cnt)
            cnt += 1
            WartetonI = v(cnt)
            cnt += 1
            SuffixI = v(cnt)
            cnt += 1
            BreiteImText = v(cnt)
            cnt += 1
            ' The field at index 41 replaces the mail folder read at index 16 and gets no trailing
            ' backslash here; the mail folder block further down works with this value.
            UsrMailOrdnerVariable = v(cnt)
            cnt += 1
            RskAktiv = v(cnt)
            cnt += 1
            DBSucheFeldbezogenI = v(cnt)
            cnt += 1
            DBSucheFeldErweiterungI = v(cnt)
            cnt += 1
            DBSucheGroßKleinI = v(cnt)
            cnt += 1
            NimmInstallBrowserI = v(cnt)
            cnt += 1
            ' The value just read is replaced by 1, so the stored field is consumed to keep cnt
            ' aligned but has no effect.
            NimmInstallBrowserI = 1
            StartInfoI = v(cnt)
            cnt += 1
            BASoundI = v(cnt)
            cnt += 1
            BESoundI = v(cnt)
            cnt += 1
            GeburtstagI = v(cnt)
            cnt += 1
            DateiMarkierungI = v(cnt)
            cnt += 1
            MailRegelnI = v(cnt)
            cnt += 1
            RandTonI = v(cnt)
            cnt += 1
            BootMarkI = v(cnt)
            cnt += 1
            LBAnfordernI = v(cnt)
            cnt += 1
            LBSendenI = v(cnt)
            cnt += 1
            HalbStundeI = v(cnt)
            cnt += 1
            StundeI = v(cnt)
            cnt += 1
            FestplatteZuKleinI = v(cnt)
            cnt += 1
            Aufrüsten = v(cnt)
            cnt += 1
            ' Upgrade path taken when this field holds "0": the text loses its last two
            ' characters, gets "61" plus 40 "0" fields appended, and is written back. The
            ' remaining settings are not read in this call, so their variables keep whatever they
            ' held before, and the next load finds "61" and takes the Else branch.
            If Aufrüsten = "0" Then ' Der Ausgangszustand ist Aufrüsten = "";
                Aufrüsten = "61"
                strDaten = strDaten.Substring(0, strDaten.Length - 2)
                strDaten &= Aufrüsten.ToString & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
                strDaten &= "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
                strDaten &= "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
                strDaten &= "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
                strDaten &= "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
                strDaten &= "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
                strDaten &= "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
                strDaten &= "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab
                My.Computer.FileSystem.WriteAllText(Ppp & "Easys.ini", strDaten, False)
            Else
                ' Reached when index 60 holds anything but "0", including the default "61"; reads
                ' continue at index 61 and end at index 100.
                AnsageHalbI = v(cnt)
                cnt += 1
                AnsageVollI = v(cnt)
                cnt += 1
                ' This method only sets ZeitAnsageIstAktiv to True and never clears it. With
                ' DefaultIni both announcement fields are "1".
                If AnsageHalbI + AnsageVollI > 0 Then ZeitAnsageIstAktiv = True
                SeitenAnsageI = v(cnt)
                cnt += 1
                SprechblasenI = v(cnt)
                cnt += 1          ' Alle Prüflisten haben eine Bezugszahl mit Hinweis darauf.
                OKAKomma = v(cnt).ToString
                cnt += 1
                ' Each of the seven OKA/Oka paths is blanked when shorter than three characters,
                ' so "", "0" or a bare "D:" become empty; a longer value gets one trailing
                ' backslash, e.g. "D:\x" becomes "D:\x\".
                If OKAKomma.Length < 3 Then OKAKomma = ""
                If OKAKomma <> "" And Not OKAKomma.EndsWith("\") Then OKAKomma += "\"
                OKASemikolon = v(cnt).ToString
                cnt += 1
                If OKASemikolon.Length < 3 Then OKASemikolon = ""
                If OKASemikolon <> "" And Not OKASemikolon.EndsWith("\") Then OKASemikolon += "\"
                OKAPunkt = v(cnt).ToString
                cnt += 1
                If OKAPunkt.Length < 3 Then OKAPunkt = ""
                If OKAPunkt <> "" And Not OKAPunkt.EndsWith("\") Then OKAPunkt += "\"
                OkaUnterStrich = v(cnt).ToString
                cnt += 1
                If OkaUnterStrich.Length < 3 Then OkaUnterStrich = ""
                If OkaUnterStrich <> "" And Not OkaUnterStrich.EndsWith("\") Then OkaUnterStrich += "\"
                OkaBindestrich = v(cnt).ToString
                cnt += 1
                If OkaBindestrich.Length < 3 Then OkaBindestrich = ""
                If OkaBindestrich <> "" And Not OkaBindestrich.EndsWith("\") Then OkaBindestrich += "\"
                OkaKlammerZu = v(cnt).ToString
                cnt += 1
                If OkaKlammerZu.Length < 3 Then OkaKlammerZu = ""
                If OkaKlammerZu <> "" And Not OkaKlammerZu.EndsWith("\") Then OkaKlammerZu += "\"
                OkaKlammerAuf = v(cnt).ToString
                cnt += 1
                If OkaKlammerAuf.Length < 3 Then OkaKlammerAuf = ""
                If OkaKlammerAuf <> "" And Not OkaKlammerAuf.EndsWith("\") Then OkaKlammerAuf += "\"
                AWSignatur = v(cnt)
                cnt += 1
                If AWSignatur = "0" Then AWSignatur = ""
                ' **** Anlassbezogen eine neue Liste: enthält nur Has. Nun kommen neue Einträge
                RskHotkeySound = v(cnt)
                cnt += 1
                BrlZeileI = v(cnt)
                cnt += 1
                BrlSeiteI = v(cnt)
                cnt += 1
                BrlSchnittStelle = v(cnt)
                cnt += 1
                ' As with the OKA paths, a connection text under three characters is treated as
                ' empty; with DefaultIni this field is empty.
                If BrlSchnittStelle.Length < 3 Then BrlSchnittStelle = ""
                BzbI = v(cnt)                 ' ZeilanZahl - Bildschirm-Zeichenzahl.Standard80 oder einer der angegebenen Werte.
                cnt += 1
                ' With DefaultIni this field, at index 77, holds "0", so a reset file yields 80.
                If BzbI < 31 Or BzbI > 88 Then BzbI = 80 ' Standard80 Or einer der angegebenen Werte.
                NamenstagI = v(cnt)
                cnt += 1
                GuterStilI = v(cnt)
                cnt += 1
                SpruchI = v(cnt)
                cnt += 1
                SilbTrennI = v(cnt)   'SilbTrennI => LaufvariableAktuell
                cnt += 1
                SilbTrennI0 = SilbTrennI 'SilbTrennI0 = vom Anwender eingestellter Wert, nicht alterierbar
                UpdatecheckI = v(cnt)
                cnt += 1
                RspOhneGroßschreibungI = v(cnt)
                cnt += 1
                NotizI = v(cnt)
                cnt += 1
                KalenderOnlineI = v(cnt)
                cnt += 1
                NotizenOnlineI = v(cnt)
                cnt += 1
                KontakteOnlineI = v(cnt)
                cnt += 1
                GefüllteMailOrdnerI = v(cnt)
                cnt += 1
                NotifyI = v(cnt)
                cnt += 1
                NotizenOhneRSPI = v(cnt)
                cnt += 1
                ' Indices 91 to 100 are read into Frei one after another, and only the last value
                ' remains. Because they are read, a file with fewer than 101 elements still throws
                ' and is reset.
                Frei = v(cnt)
                cnt += 1
                Frei = v(cnt)
                cnt += 1
                Frei = v(cnt)
                cnt += 1
                Frei = v(cnt)
                cnt += 1
                Frei = v(cnt)
                cnt += 1
                Frei = v(cnt)
                cnt += 1
                Frei = v(cnt)
                cnt += 1
                Frei = v(cnt)
                cnt += 1
                Frei = v(cnt)
                cnt += 1
                Frei = v(cnt)
                cnt += 1
            End If
            ' The USB timer is switched off first so that it runs only when SicherheitSndI is
            ' above zero. With DefaultIni the field at index 23 is "1", so the timer is on.
            Form1.TimerUSB.Enabled = False
            If SicherheitSndI > 0 Then Form1.TimerUSB.Enabled = True
            ' These three flags are only raised here, never lowered, so a search option switched
            ' off in the file does not clear a flag that is already True.
            If DBSucheFeldbezogenI = 1 Then FeldbezogenJa = True
            If DBSucheFeldErweiterungI = 1 Then FeldErweiterungJa = True
            If DBSucheGroßKleinI = 1 Then GroßKleinJa = True
            ' A mail folder of "0", or one whose path contains dropbox in any letter case, is
            ' discarded. The mail block below is then skipped and PpM keeps its current value.
            If UsrMailOrdnerVariable = "0" Or UsrMailOrdnerVariable.ToLower.Contains("dropbox") Then UsrMailOrdnerVariable = ""
            With My.Computer.FileSystem
                Try
                    ' Each folder follows the same pattern in its own Try. UsrTmp is set first so
                    ' an error message names this folder. A path starting with C2 is used only if
                    ' AlsNetzwerkModulVerfügbar is set after AufNetzWerkPrüfen; otherwise
                    ' NetzwerkGehtnichtMeldung runs and the Pp path is unchanged.
                    If UsrDBOrdnerVariable <> "" Then
                        UsrTmp = UsrDBOrdnerVariable
                        If UsrTmp.StartsWith(C2) Then
                            AufNetzWerkPrüfen()
                            If AlsNetzwerkModulVerfügbar Then
                                If Not UsrDBOrdnerVariable.EndsWith("\") Then UsrDBOrdnerVariable += "\"
                                PpDaten = UsrDBOrdnerVariable
                            Else
                                NetzwerkGehtnichtMeldung()
                            End If
                        Else
                            ' For a local folder the trailing backslash is removed for the
                            ' directory calls, then added back once. Example: "D:\Daten\" becomes
                            ' "D:\Daten", the directory is created if absent, and PpDaten becomes
                            ' "D:\Daten\".
                            If UsrDBOrdnerVariable.ToString.EndsWith("\") Then
                                UsrDBOrdnerVariable = (UsrDBOrdnerVariable.Remove(UsrDBOrdnerVariable.Length - 1))
                            End If
                            If Not .DirectoryExists(UsrDBOrdnerVariable) Then .CreateDirectory(UsrDBOrdnerVariable)
                            PpDaten = UsrDBOrdnerVariable & "\"
                        End If
                    End If
                Catch
                    ZeigeUserOrdnerFehler()
                End Try
                Try
                    If UsrDKOrdnerVariable <> "" Then
                        UsrTmp = UsrDKOrdnerVariable
                        If UsrTmp.StartsWith(C2) Then
                            AufNetzWerkPrüfen()
                            If AlsNetzwerkModulVerfügbar Then
                                If Not UsrDKOrdnerVariable.EndsWith("\") Then UsrDKOrdnerVariable += "\"
                                PpDokumente = UsrDKOrdnerVariable
                            Else
                                NetzwerkGehtnichtMeldung()
                            End If
                        Else
                            If UsrDKOrdnerVariable.ToString.EndsWith("\") Then
                                UsrDKOrdnerVariable = (UsrDKOrdnerVariable.Remove(UsrDKOrdnerVariable.Length - 1))
                            End If
                            If Not .DirectoryExists(UsrDKOrdnerVariable) Then .CreateDirectory(UsrDKOrdnerVariable)
                            PpDokumente = UsrDKOrdnerVariable & "\"
                        End If
                    End If
                Catch
                    ZeigeUserOrdnerFehler()
                End Try
                Try
                    If UsrEditorOrdnerVariable <> "" Then
                        UsrTmp = UsrEditorOrdnerVariable
                        If UsrTmp.StartsWith(C2) Then
                            AufNetzWerkPrüfen()
                            If AlsNetzwerkModulVerfügbar Then
                                If Not UsrEditorOrdnerVariable.EndsWith("\") Then UsrEditorOrdnerVariable += "\"
                                ppEditor = UsrEditorOrdnerVariable
                            Else
                                NetzwerkGehtnichtMeldung()
                            End If
                        Else
                            If UsrEditorOrdnerVariable.ToString.EndsWith("\") Then
                                UsrEditorOrdnerVariable = (UsrEditorOrdnerVariable.Remove(UsrEditorOrdnerVariable.Length - 1))
                            End If
                            If Not .DirectoryExists(UsrEditorOrdnerVariable) Then .CreateDirectory(UsrEditorOrdnerVariable)
                            ppEditor = UsrEditorOrdnerVariable & "\"
                        End If
                    End If
                Catch
                    ZeigeUserOrdnerFehler()
                End Try
                Try
                    If UsrMailOrdnerVariable <> "" Then
                        UsrTmp = UsrMailOrdnerVariable
                        If UsrTmp.StartsWith(C2) Then
                            AufNetzWerkPrüfen()
                            If AlsNetzwerkModulVerfügbar Then
                                If Not UsrMailOrdnerVariable.EndsWith("\") Then UsrMailOrdnerVariable += "\"
                                PpM = UsrMailOrdnerVariable
                                ' The mail block is the only one that also calls
                                ' erstellezugehörigeMailOrdner, on both the network and the local
                                ' route, after PpM has been set.
                                erstellezugehörigeMailOrdner()
                            Else
                                NetzwerkGehtnichtMeldung()
                            End If
                        Else
                            If UsrMailOrdnerVariable.ToString.EndsWith("\") Then
                                UsrMailOrdnerVariable = (UsrMailOrdnerVariable.Remove(UsrMailOrdnerVariable.Length - 1))
                            End If
                            If Not .DirectoryExists(UsrMailOrdnerVariable) Then .CreateDirectory(UsrMailOrdnerVariable)
                            PpM = UsrMailOrdnerVariable & "\"
                            erstellezugehörigeMailOrdner()
                        End If
                    End If
                Catch
                    ZeigeUserOrdnerFehler()
                End Try
                Try
                    If UsrOCROrdnerVariable <> "" Then
                        UsrTmp = UsrOCROrdnerVariable
                        If UsrTmp.StartsWith(C2) Then
                            AufNetzWerkPrüfen()
                            If AlsNetzwerkModulVerfügbar Then
                                If Not UsrOCROrdnerVariable.EndsWith("\") Then UsrOCROrdnerVariable += "\"
                                PpOCR = UsrOCROrdnerVariable
                            Else
                                NetzwerkGehtnichtMeldung()
                            End If
                        Else
                            If UsrOCROrdnerVariable.ToString.EndsWith("\") Then
                                UsrOCROrdnerVariable = (UsrOCROrdnerVariable.Remove(UsrOCROrdnerVariable.Length - 1))
                            End If
                            If Not .DirectoryExists(UsrOCROrdnerVariable) Then .CreateDirectory(UsrOCROrdnerVariable)
                            PpOCR = UsrOCROrdnerVariable & "\"
                        End If
                    End If
                Catch
                    ZeigeUserOrdnerFehler()
                End Try
                Try
                    If UsrVerOrdnerVariable <> "" Then
                        UsrTmp = UsrVerOrdnerVariable
                        If UsrTmp.StartsWith(C2) Then
                            AufNetzWerkPrüfen()
                            If AlsNetzwerkModulVerfügbar Then
                                If Not UsrVerOrdnerVariable.EndsWith("\") Then UsrVerOrdnerVariable += "\"
                                PpVerschiedenes = UsrVerOrdnerVariable
                            Else
                                NetzwerkGehtnichtMeldung()
                            End If
                        Else
                            If UsrVerOrdnerVariable.ToString.EndsWith("\") Then
                                UsrVerOrdnerVariable = (UsrVerOrdnerVariable.Remove(UsrVerOrdnerVariable.Length - 1))
                            End If
                            If Not .DirectoryExists(UsrVerOrdnerVariable) Then .CreateDirectory(UsrVerOrdnerVariable)
                            PpVerschiedenes = UsrVerOrdnerVariable & "\"
                        End If
                    End If
                Catch
                    ' UsrTmp still holds the folder that failed. Each folder block has its own
                    ' Try, so only the failing folder's Pp path keeps its current value.
                    ZeigeUserOrdnerFehler()
                End Try
            End With
        Catch ' **** *** *** *** *** Dient der Anpassung an alte Einstellungsdaten
            ' Reached on any exception in the parsing outside the folder blocks, such as a missing
            ' file, too few fields, or a search index outside 0 to 4.
            MessageBox.Show("Aufgrund der neuen Programmversion mit erweiterten Einstellungs-" & vbLf &
            "möglichkeiten wurden Deine Voreinstellungen zurückgesetzt!", iNf)
            ' The file is overwritten (append is False) with DefaultIni, and the GoTo rereads it
            ' from the start. DefaultIni carries all 101 values with "61" at index 60, so the
            ' second pass goes through the Else branch.
            My.Computer.FileSystem.WriteAllText(Ppp & "Easys.ini", DefaultIni, False)
            GoTo Wiederholen
        End Try
    End Sub

    ''' <summary>
    ''' Builds the shared Prompt text from UsrTmp, which the failing folder block set to its path,
    ''' and shows the mld dialog modally. The Pp path for that folder keeps its prior value, so the
    ''' program's own folder stays in use.
    ''' </summary>
    Private Sub ZeigeUserOrdnerFehler()
        Prompt = "Auf Deinen Userordner " & UsrTmp & "kann nicht zugegriffen werden bzw." & vbCrLf &
            "Es gilt daher der Easys Standardordner!"
        mld.ShowDialog()
    End Sub

End Module
