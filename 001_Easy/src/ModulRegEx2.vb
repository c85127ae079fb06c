' Counts regular expression matches in text and reports repeated adjacent words. Results go into
' the shared AnzahlTreffer and Prompt variables instead of being returned.
Imports System.Text.RegularExpressions

Module ModulRegEx2
    Sub WieOftEinWort(PrüfString As String, Searchstring As String)
        Dim regex As New Regex("\b(?<word>\w+)\s+(\k<word>)\b",
            RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        ' Searchstring is used as a regex pattern, so characters such as . or * act as
        ' metacharacters, and the match count is stored as text.
        Dim matches As MatchCollection = Regex.Matches(PrüfString, Searchstring)
        AnzahlTreffer = matches.Count.ToString
    End Sub
    Public Sub Wortwiederholungen(SearchString As String)
        Dim regex As New Regex("\b(?<word>\w+)\s+(\k<word>)\b",
            RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        Dim regex2 As New Regex("\b(?<word>\w+)\s+(\k<word>)\b",
            RegexOptions.Compiled)

        Prompt = ""
        ' Case-insensitive matching finds a word followed by whitespace and the same word. Matches
        ' do not overlap, so "a a a" yields one hit at index 0.
        Dim matches As MatchCollection = regex.Matches(SearchString)
        Prompt = "Im Text sind insgesamt " & matches.Count.ToString & " Wortwiederholungen!" & vbCrLf
        For Each match As Match In matches
            Dim groups As GroupCollection = match.Groups
            Prompt = Prompt & "Das Wort: " & groups("word").Value.ToString & " bei Position: " & groups(0).Index & vbCrLf
        Next
    End Sub
    Public Sub ZähleWorteImString(prüfstring As String)
        ' Line feeds become spaces and double spaces are collapsed until none remain, so "eins
        ' zwei" plus a line feed plus "drei" ends with 2 spaces counted.
        prüfstring = prüfstring.Replace(vbLf, " ")
        Do
            prüfstring = prüfstring.Replace("  ", " ")
        Loop Until prüfstring.Contains("  ") = False
        Dim zähler2 As String = ""
        Dim regex2 As New Regex("\b(?<word>\w+)\s+(\k<word>)\b",
            RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        Dim matches2 As MatchCollection = Regex.Matches(prüfstring, " ")
        AnzahlTreffer = matches2.Count.ToString

    End Sub
End Module
