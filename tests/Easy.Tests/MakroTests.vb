Imports System.Reflection
Imports Easy

' J06 macros: run from the list (Shift+F8, MakroausListeStarten, then TimerMakro sends the keys), the commands
' TimerMakro reads itself, the cloud commands (V) behind the cloud login; J07 sound recording (Ctrl+F11/Ctrl+F12).
' A replayed key goes to the active window. On a desktop the window manager gives the focus back to Form1 when
' the list closes; bare Xvfb has none, so the replay test runs openbox and leaves no window active afterwards.
Public Class MakroTests
    ''' <summary>
    ''' Returns the default Form1 instance that My.Forms keeps, so every call within a test reaches
    ''' the same window that Ui.Starte brought up.
    ''' </summary>
    Private Shared Function F() As Form1
        Return Global.Easy.My.MyProject.Forms.Form1
    End Function

    ''' <summary>The text of the MessageBox d (Mono's MessageBoxForm keeps it in msgbox_text).</summary>
    Private Shared Function Meldung(d As Form) As String
        Dim t = d.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(t Is Nothing, Nothing, CStr(t.GetValue(d)))
    End Function

    ''' <summary>
    ''' The action always runs with a window manager and with Form1 active. openbox gets one second
    ''' to start before the activation, because a key sent earlier would go to whatever window it
    ''' chose.
    ''' </summary>
    Private Shared Sub MitFenstermanager(a As Action)
        Dim wm = Process.Start(New ProcessStartInfo("openbox") With {.UseShellExecute = False})
        Try
            Ui.Warte(1000)
            F.Activate() : Ui.Warte(300)
            a()
        Finally
            wm.Kill() : wm.WaitForExit()
            Process.Start("xprop", "-root -f _NET_ACTIVE_WINDOW 32x -set _NET_ACTIVE_WINDOW 0").WaitForExit()
            Ui.Warte(300)
        End Try
    End Sub

    ''' <summary>
    ''' The hook runs while the list dialog is open. It records the selected entry and the status
    ''' label, then presses Enter. The replayed macro should open DateiEinfügen, and the loop waits
    ''' up to 5 seconds for that, since the keys go out through the timer.
    ''' </summary>
    <Fact>
    Public Sub J06_UmschaltF8StartetMakroAusDerListe()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim datei = Module1.ppVMakros & "makro-F7.txt"
                   ' A comment line followed by "e". The key name F7 comes from the file name and
                   ' must show at the end of the list entry, after the Chr(7) separator.
                   File.WriteAllText(datei, "'Editor öffnen" & vbCrLf & "e" & vbCrLf)
                   Dim liste As String = Nothing, status As String = Nothing
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d IsNot MakroausListeStarten Then Return False
                                   Dim l = CType(d, MakroausListeStarten).Lst
                                   liste = CStr(l.SelectedItem)
                                   status = CType(d, MakroausListeStarten).LblStatus.Text
                                   Taste(l, Keys.Enter)
                                   Return True
                               End Function
                   Try
                       MitFenstermanager(Sub()
                                             Taste(F.tv, Keys.F8 Or Keys.Shift)
                                             Dim ende = Now.AddSeconds(5)
                                             While Not Global.Easy.My.MyProject.Forms.DateiEinfügen.Visible AndAlso Now < ende
                                                 Ui.Warte(100)
                                             End While
                                         End Sub)
                       Assert.EndsWith(Chr(7) & "F7", liste)
                       Assert.Equal("1 Makro vorhanden", status)
                       Assert.True(Global.Easy.My.MyProject.Forms.DateiEinfügen.Visible)
                       Assert.Equal(Module1.ppEditor, Module1.DirektOrdner)
                       ' The timer is off again once the last macro line has gone out.
                       Assert.False(F.TimerMakro.Enabled)
                   Finally
                       Global.Easy.My.MyProject.Forms.DateiEinfügen.Close()
                       File.Delete(datei)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' The free name is found by counting up from n1000.mp3, so a recording already in the Sounds
    ''' folder is never overwritten or deleted by the cleanup.
    ''' </summary>
    <Fact>
    Public Sub J07_StrgF11UndStrgF12LegenMp3InSounds()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim i = 1000
                   While File.Exists(Module1.PpSounds & "n" & i & ".mp3") : i += 1 : End While
                   Dim mp3 = Module1.PpSounds & "n" & i & ".mp3"
                   Try
                       Taste(F.tv, Keys.F11 Or Keys.Control)
                       ' About three seconds between start and stop. The range 2.5 to 6 leaves
                       ' room for start-up delay and for the encoder's rounding.
                       Ui.Warte(3000)
                       Taste(F.tv, Keys.F12 Or Keys.Control)
                       Assert.True(File.Exists(mp3))
                       ' the recording lasts from Ctrl+F11 to Ctrl+F12, silent as the null sound device is
                       Dim pr = Process.Start(New ProcessStartInfo("ffprobe", "-v error -show_entries format=duration -of csv=p=0 """ & mp3.Replace("\", "/") & """") With {.RedirectStandardOutput = True, .UseShellExecute = False})
                       ' ffprobe prints the duration as a bare number such as "3.02" plus a
                       ' newline. Val reads the leading number and ignores the rest.
                       Assert.InRange(Val(pr.StandardOutput.ReadToEnd), 2.5, 6)
                       Assert.False(File.Exists(mp3.Replace(".mp3", ".wav")))
                       Assert.Empty(Ui.Gezeigt.Where(Function(p) p.StartsWith("Die Aufnahme") Or p.StartsWith("Das externe")))
                   Finally
                       File.Delete(mp3)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' Uses a macro folder of its own, named with six hex characters of a new Guid, so real macros
    ''' can't make the first call find something. The folder is removed and the path restored in the
    ''' Finally.
    ''' </summary>
    <Fact>
    Public Sub MakrolisteMeldetFehlendeMakrosUndWaehltJedesMalDasErste()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim alt = Module1.ppVMakros
                   Module1.ppVMakros = Module1.PpA & "makrotest" & Guid.NewGuid.ToString("N").Substring(0, 6) & "\"
                   Directory.CreateDirectory(Module1.ppVMakros)
                   Dim gewählt As New List(Of Integer)
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d IsNot MakroausListeStarten Then Return False
                                   ' The hook cancels each list at once and keeps only its
                                   ' selected index.
                                   gewählt.Add(CType(d, MakroausListeStarten).Lst.SelectedIndex)
                                   d.DialogResult = DialogResult.Cancel
                                   Return True
                               End Function
                   Try
                       Taste(F.tv, Keys.F8 Or Keys.Shift)
                       Assert.Contains("Keine Makros vorhanden!", Ui.Gezeigt)
                       File.WriteAllText(Module1.ppVMakros & "makro-F7.txt", "e")
                       Taste(F.tv, Keys.F8 Or Keys.Shift)
                       Taste(F.tv, Keys.F8 Or Keys.Shift)
                       ' Only the last two openings are compared. Both show index 0, so the first
                       ' macro is selected again even after a list was cancelled.
                       Assert.Equal({0, 0}, gewählt.Skip(gewählt.Count - 2))
                   Finally
                       Directory.Delete(Module1.ppVMakros, True)
                       Module1.ppVMakros = alt
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' The tick handler is called directly, without the timer running. Each call handles the next
    ''' Chr(7)-separated part of MakroStr.
    ''' </summary>
    <Fact>
    Public Sub TimerMakroZeigtMeldungUeberspringtKommentarUndBrichtAb()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim text As String = Nothing
                   Ui.Vorher = Function(d As Form) As Boolean
                                   ' Keeps the previous text for forms that carry no message, so a
                                   ' later dialog can't wipe the captured "Hallo".
                                   text = If(Meldung(d), text)
                                   Return False
                               End Function
                   Module1.MakroStr = "'Kommentar" & Chr(7) & "Msg:Hallo" & Chr(7) & "{ABBRUCH}" & Chr(7) & "e" & Chr(7)
                   F.TimerMakro.Enabled = True
                   ' The comment line is skipped on the same tick, so the first visible effect is
                   ' the message box.
                   F.TimerMakro_Tick(Nothing, EventArgs.Empty)
                   Assert.Equal("Hallo", text)
                   ' The line after the message goes out on the next tick.
                   F.TimerMakro_Tick(Nothing, EventArgs.Empty)
                   ' {ABBRUCH} empties the whole remaining string, so the "e" after it is never
                   ' sent, and it stops the timer.
                   Assert.Equal("", Module1.MakroStr)
                   Assert.False(F.TimerMakro.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub CloudbefehlOhneCloudanmeldungZeigtNurDenHinweis()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' An empty pW is the not-logged-in state this test depends on.
                   Assert.Equal("", Module1.pW)
                   Dim cbd = Module1.Ppp & "cbd.txt"
                   ' Removing cbd.txt first lets the later check show that V itself wrote nothing.
                   File.Delete(cbd)
                   Taste(F.tv, Keys.V)
                   Assert.Contains("  Du bist nicht angemeldet!", Ui.Gezeigt)
                   Assert.False(File.Exists(cbd))
                   Assert.False(F.TimerMakro.Enabled)
               End Sub)
    End Sub
End Class
