' Module-level helpers for checking a time string, toggling time announcements, looking up print
' layout values, drawing random numbers, converting text with an external program and clearing the
' clipboard. They pass results through shared variables such as ZeitJa, Prompt, zZ and zS, and the
' routines that switch state play a sound through Form1.Snd when RskHotkeySound is 1.
Imports System.Net.Mail
Imports System.Runtime.InteropServices.ComTypes
Imports System.Text
Imports Ionic.Zip


Partial Module Module1

    Public Const Hundert As Integer = 100

    Sub ZeitOkay(prüf As String)
        ZeitJa = False
        ' Only the HH:MM form is accepted, and its parts are compared as strings. So "23:59"
        ' passes, while "24:00" fails because "24" < "24" is false.
        If prüf.Length <> 5 Then Exit Sub
        If prüf.ToString.Substring(0, 2) < "24" And
            prüf.ToString.Substring(2, 1) = ":" And
            prüf.ToString.Substring(3, 2) < "60" Then
            ZeitJa = True
        End If
    End Sub
    Sub ZeitAnsageSwitch()
        If ZeitAnsageIstAktiv = True Then
            ' The current intervals are saved before they are zeroed, so switching on again
            ' restores them.
            AnsageHalbIOrigwert = AnsageHalbI
            AnsageHalbI = 0
            AnsageVollIOrigwert = AnsageVollI
            AnsageVollI = 0
            ZeitAnsageIstAktiv = False
            If RskHotkeySound = 1 Then Form1.Snd(RskAusDatei)
        Else
            ZeitAnsageIstAktiv = True
            AnsageHalbI = AnsageHalbIOrigwert
            AnsageVollI = AnsageVollIOrigwert
            If RskHotkeySound = 1 Then Form1.Snd(RskEinDatei)
        End If
    End Sub
    Sub ZumEmenüZeichenproZeileUndSeiteBerechnen()
        ' Sizes 8 to 20 are looked up in one of two tables, chosen by DruckFontI, and any other
        ' size leaves zZ and zS unchanged. For example, size 12 gives 100 and 53 when DruckFontI
        ' is 0, and 75 and 53 otherwise.
        If DruckFontI = 0 Then
            Select Case DruckGrößeI
                Case 8
                    zZ = 150 : zS = 64
                Case 9
                    zZ = 135 : zS = 64
                Case 10
                    zZ = 120 : zS = 64
                Case 11
                    zZ = 109 : zS = 59
                Case 12
                    zZ = 100 : zS = 53
                Case 13
                    zZ = 88 : zS = 49
                Case 14
                    zZ = 77 : zS = 49
                Case 15
                    zZ = 74 : zS = 46
                Case 16
                    zZ = 69 : zS = 43
                Case 17
                    zZ = 65 : zS = 41
                Case 18
                    zZ = 62 : zS = 39
                Case 19
                    zZ = 58 : zS = 37
                Case 20
                    zZ = 57 : zS = 35
            End Select
        Else
            Select Case DruckGrößeI
                Case 8
                    zZ = 101 : zS = 64
                Case 9
                    zZ = 95 : zS = 64
                Case 10
                    zZ = 89 : zS = 64
                Case 11
                    zZ = 80 : zS = 59
                Case 12
                    zZ = 75 : zS = 53
                Case 13
                    zZ = 68 : zS = 49
                Case 14
                    zZ = 58 : zS = 49
                Case 15
                    zZ = 54 : zS = 46
                Case 16
                    zZ = 50 : zS = 43
                Case 17
                    zZ = 47 : zS = 41
                Case 18
                    zZ = 45 : zS = 39
                Case 19
                    zZ = 42 : zS = 37
                Case 20
                    zZ = 41 : zS = 35
            End Select
        End If
    End Sub

    Public Function Zufallszahl(minimum As Integer, maximum As Integer) As Integer
        ' Static creates one generator on the first call and reuses it. The upper bound is
        ' exclusive, so Zufallszahl(1, 7) returns 1 to 6.
        Static Zufall As New Random(Environment.TickCount)
        Return Zufall.Next(minimum, maximum)
    End Function
    Sub ZurückNachVollschrift(Rein As String)
        Dim pid As Long = 0
        Rein = Rein.Replace(vbLf, vbCrLf)
        ' The working directory is set to Ppp so the relative program name and file argument
        ' resolve there. The program runs hidden and is waited on for up to 60 seconds before
        ' bkstxt.txt is read as UTF-7.
        ChDir(Ppp)
        Dim f As Integer = FreeFile()
        FileOpen(f, Ppp & "bkstxt", OpenMode.Output)
        Print(f, Rein)
        FileClose(f)
        pid = Shell("""bks2txt.exe"" bkstxt", AppWinStyle.Hide, True, 60000)
        Rein = My.Computer.FileSystem.ReadAllText(Ppp & "bkstxt.txt", System.Text.Encoding.UTF7)
        Rein = Rein.Replace("�", "&")
        Prompt = Rein
        Xk()
    End Sub
    Sub ZWLeeren()
        Clipboard.Clear()
        Dateiliste.Clear()
        If RskHotkeySound = 1 Then Form1.Snd(RskAusDatei)
    End Sub
End Module
