Imports System.Reflection
Imports Easy

Public Class MakroTests
    Private Shared Sub Taste(c As Control, k As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New KeyEventArgs(k)})
    End Sub

    Private Shared Function F() As Form1
        Return Global.Easy.My.MyProject.Forms.Form1
    End Function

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

    <Fact>
    Public Sub J06_MakroAusDerListe()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim log As New List(Of String)
                   For Each d In IO.Directory.GetFiles(Module1.ppVMakros) : log.Add("vorhanden " & d) : Next
                   Ui.Vorher = Function(d As Form) As Boolean
                                   log.Add(d.GetType.FullName & " prompt=" & Module1.Prompt)
                                   If d.GetType.FullName.Contains("MessageBox") Then
                                       For Each fi In d.GetType.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
                                           If fi.FieldType Is GetType(String) Then log.Add(fi.Name & "=" & CStr(fi.GetValue(d)))
                                       Next
                                   End If
                                   Return False
                               End Function
                   Taste(F.tv, Keys.F8 Or Keys.Shift)
                   log.Add("nach leerer Liste, list visible " & Global.Easy.My.MyProject.Forms.MakroausListeStarten.Visible)
                   Dim datei = Module1.ppVMakros & "makro-F7.txt"
                   File.WriteAllText(datei, "'Editor öffnen" & vbCrLf & "Msg:Hallo" & vbCrLf & "e" & vbCrLf)
                   Ui.Vorher = Function(d As Form) As Boolean
                                   log.Add(d.GetType.FullName & " prompt=" & Module1.Prompt)
                                   If d.GetType.FullName.Contains("MessageBox") Then
                                       For Each fi In d.GetType.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
                                           If fi.FieldType Is GetType(String) Then log.Add(fi.Name & "=" & If(CStr(fi.GetValue(d)), "").Replace(Chr(7), "<BEL>"))
                                       Next
                                   End If
                                   If TypeOf d Is MakroausListeStarten Then
                                       Dim l = CType(d, MakroausListeStarten)
                                       log.Add(String.Join("|", l.Lst.Items.Cast(Of Object)) & " sel=" & l.Lst.SelectedIndex)
                                       Try
                                           l.CmdStart.PerformClick()
                                       Catch ex As Exception
                                           log.Add(ex.Message) : l.Close()
                                       End Try
                                       Return True
                                   End If
                                   Return False
                               End Function
                   MitFenstermanager(Sub()
                                         Taste(F.tv, Keys.F8 Or Keys.Shift)
                                         Ui.Warte(2500)
                                         log.Add("DE visible " & Global.Easy.My.MyProject.Forms.DateiEinfügen.Visible & " MakroStr=" & Module1.MakroStr.Length & " timer " & F.TimerMakro.Enabled)
                                         Global.Easy.My.MyProject.Forms.DateiEinfügen.Close()
                                     End Sub)
                   log.Add("danach aktiv: " & If(Form.ActiveForm Is Nothing, "-", Form.ActiveForm.GetType.Name))
                   File.Delete(datei)
                   Throw New Exception(String.Join(vbLf, log))
               End Sub)
    End Sub
End Class
