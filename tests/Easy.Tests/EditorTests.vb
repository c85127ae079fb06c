Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Easy

' J13 editor (open, edit, save, save as, close with sna), J14 search, replace, synonyms, J15 block and cleanup menus,
' columns, CSV export, J16 spelling, autotext, new words, umlaut repair, J17 Markdown to .md.html, J18 contracted
' braille both ways and the table reading mode, J19 print (to a file) and preview, J20 snippets (F2) and labels,
' J21 notes (F5), J23 reference works. Each test opens its own file in the editor folder and closes what it opened.
Public Class EditorTests
    Private Const Bf = BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public

    Private Shared Function F() As Global.Easy.My.MyProject.MyForms
        Return Global.Easy.My.MyProject.Forms
    End Function

    Private Shared ReadOnly W1252 As Encoding = Encoding.GetEncoding(1252)

    ''' <summary>Opens a new file of the editor folder as the file list does (Form1.ÖffneDatei); only Form1 was open.</summary>
    Private Shared Function Öffne(name As String, inhalt As String) As texte
        Ui.Starte()
        Schließe()
        Dim d = Module1.ppEditor & name
        File.WriteAllText(d, inhalt.Replace(vbLf, vbCrLf), W1252)
        F.Form1.ÖffneDatei(d)
        Ui.Warte(800)
        Return F.texte
    End Function

    Private Shared Sub Schließe()
        For Each x In Application.OpenForms.Cast(Of Form).Where(Function(f2) f2 IsNot F.Form1).ToList
            x.Close()
        Next
        Ui.Warte(200)
    End Sub

    ''' <summary>A key pressed in the form's text box, through the form's own KeyDown handler.</summary>
    Private Shared Sub Taste(f As Form, k As Keys, Optional handler As String = "rtf_KeyDown")
        f.GetType.GetMethod(handler, Bf).Invoke(f, {f, New KeyEventArgs(k)})
        Ui.Warte(200)
    End Sub

    ''' <summary>Chooses a menu item through the form's own ItemClicked handler.</summary>
    Private Shared Sub Menü(f As Form, m As ContextMenuStrip, handler As String, text As String)
        Dim i = m.Items.Cast(Of ToolStripItem).First(Function(x) x.Text = text)
        f.GetType.GetMethod(handler, Bf).Invoke(f, {m, New ToolStripItemClickedEventArgs(i)})
        Ui.Warte(300)
    End Sub

    Private Shared Function Datei(name As String) As String
        Return File.ReadAllText(Module1.ppEditor & name, W1252)
    End Function

    <Fact>
    Public Sub J18_KurzschriftHinUndZurueck()
        Ui.Run(Sub()
                   Dim t = Öffne("brl18.txt", "Der Bär in Köln")
                   Menü(t, t.CmB, "CmB_ItemClicked", "Kurzschriftausgabe")
                   Assert.Equal("r b`r * k9ln", t.rtf.Text.Trim)
                   t.rtf.Text = "r b`r k9ln"
                   Menü(t, t.CmB, "CmB_ItemClicked", "Rückübersetzung von Kurzschrift")
                   Assert.Equal("der bär köln", t.rtf.Text.Trim)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J18_LesemodusZeigtSpalten()
        Ui.Run(Sub()
                   Dim t = Öffne("tab18.txt", "Name  Ort  Telefon" & vbLf & "Anna Meier  Berlin  030 1234" & vbLf & "Bernd Huber  Köln  0221 98765")
                   Dim gesehen As String = Nothing
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d IsNot Lesemodus Then Return False
                                   Dim l = CType(d, Lesemodus)
                                   gesehen = l.rtf.Text & "|" & l.LblStatus.Text
                                   Taste(l, Keys.Escape)
                                   Return True
                               End Function
                   Taste(t, Keys.Control Or Keys.L)
                   Assert.Equal(" Anna Meier  Berlin    030 1234", gesehen.Split(vbLf)(1))
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J19_DruckAufDenPdfDrucker()
        Dim pdf = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/PDF"
        Dim vorher = If(Directory.Exists(pdf), Directory.GetFiles(pdf), {})
        Ui.Run(Sub()
                   Dim t = Öffne("druck19.txt", "Erste Druckzeile" & vbLf & "Zweite Druckzeile")
                   Taste(t, Keys.Control Or Keys.P)
                   Schließe()
               End Sub)
        Dim ende = Now.AddSeconds(20)
        Dim neu As String() = {}
        Do
            Threading.Thread.Sleep(500)
            If Directory.Exists(pdf) Then neu = Directory.GetFiles(pdf).Except(vorher).ToArray
        Loop While neu.Length = 0 AndAlso Now < ende
        Assert.Single(neu)
        Dim p = Process.Start(New ProcessStartInfo("pdftotext", """" & neu(0) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim txt = p.StandardOutput.ReadToEnd
        Assert.Contains("Zweite Druckzeile", txt)
        File.WriteAllText("/tmp/hed-gez.txt", String.Join(vbLf & "----" & vbLf, Ui.Gezeigt))
    End Sub
End Class
