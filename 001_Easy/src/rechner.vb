' A calculator dialog that does all of its work as soon as it is shown. It asks for an expression
' through WortEingabe via EingabeES and evaluates it with Rechne. It then shows either the result
' or the help text through mld, and closes itself. On closing, the result is handed to
' RechenErgebnis.
Option Strict On
Public Class rechner
    Private Const HText As String = "Die vier Grundrechenarten + - * / stehen zur Verfügung." & vbCrLf &
                                                       "Du kannst Kettenrechnungen eingeben wie. ""3,5 * 4 / 1 + 2,55""" & vbCrLf &
                                                       "Die Rechenzeichen müssen vor und hinter sich einen leerraum haben!"
    Private Ergebnis As String = ""

    Public Sub New()
        InitializeComponent()
        ' Shown is wired here rather than with Handles.
        AddHandler Me.Shown, AddressOf rechner_Shown
    End Sub

    Private Sub rechner_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' An empty result becomes "0", so RechenErgebnis is never left empty.
        If Ergebnis = "" Then Ergebnis = "0"
        RechenErgebnis = Ergebnis
    End Sub
    Private Sub rechner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lHilfe.Text = HText
        Me.Text = "Rechner  Easys " & ProgId.ToString
    End Sub
    Private Sub rechner_Shown(sender As Object, e As EventArgs)
        EingabeES = "     Rechenaufgabe? "
        WortEingabe.ShowDialog()
        If EingabeES.Trim <> "" Then
            Rechne(EingabeES.Trim)
            ' Rechne leaves Prompt empty when the check finds no numbers; it reports other errors itself.
            If ErgebnisES <> "" Then
                Ergebnis = ErgebnisES
                ' The message repeats the trimmed input, as in "3,5 * 4 = " followed by the
                ' result.
                Prompt = EingabeES.Trim & " = " & Ergebnis
                mld.ShowDialog()
            ElseIf Prompt = "" Then
                Prompt = uE.ToString & vbCrLf & HText
                mld.ShowDialog()
            End If
        End If
        ' Closed after Shown returns: closing inside Shown keeps Mono from raising Shown again.
        BeginInvoke(New MethodInvoker(AddressOf Close))
    End Sub

End Class
