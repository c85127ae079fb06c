Option Strict On
Public Class rechner
    Private Const HText As String = "Die vier Grundrechenarten + - * / stehen zur Verfügung." & vbCrLf &
                                                       "Du kannst Kettenrechnungen eingeben wie. ""3,5 * 4 / 1 + 2,55""" & vbCrLf &
                                                       "Die Rechenzeichen müssen vor und hinter sich einen leerraum haben!"
    Private Ergebnis As String = ""

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Shown, AddressOf rechner_Shown
    End Sub

    Private Sub rechner_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' An empty result is returned as "0", so the caller always gets a number string.
        If Ergebnis = "" Then Ergebnis = "0"
        RechenErgebnis = Ergebnis
    End Sub
    Private Sub rechner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lHilfe.Text = HText
        Me.Text = "Rechner  Easys " & ProgId.ToString
    End Sub

End Class
