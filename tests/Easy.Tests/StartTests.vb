Imports Easy

' J01/J02: the program starts from its run folder, Form1 loads its tree, in demo mode.
Public Class StartTests
    <Fact>
    Public Sub Form1StartetMitBaumImDemomodus()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim f = Global.Easy.My.MyProject.Forms.Form1
                   Assert.StartsWith("Startmenü  Easys ", f.Text)
                   Assert.Equal("Programme / FAQs", f.tv.Nodes(0).Text)
                   Assert.Contains("Demoversion", f.rtf.Text)
               End Sub)
    End Sub
End Class
