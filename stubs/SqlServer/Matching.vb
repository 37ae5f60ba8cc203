' Stand-in for SQL Server, written for this project's tests and runs (not part of the program).
' Recognises statements. Every Scripts/<folder>/<file>.sql and every "-- match: <pattern>" line of
' answers/extra/*.sql becomes a matcher: whitespace collapsed, case ignored, and the placeholders
' ? ~ $ turned into captures @p1, @p2, ... (in order of appearance; a placeholder that repeats
' must repeat its first value, as the program's Replace does). The matcher with the most literal
' text wins. Its answer file is answers/<folder>/<file> (answers/extra/<file> for extras).
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Friend Class Matcher
    Public Key As String            ' answer file, relative to the answers folder
    Public Rx As Regex
    Public Literal As Integer       ' literal characters: higher is more specific
End Class

Friend Module Matching
    Private ReadOnly Matchers As New List(Of Matcher)
    Private ReadOnly MatchLineRx As New Regex("^\s*--\s*match:\s*(.+)$", RegexOptions.IgnoreCase)

    Function Normalize(sql As String) As String
        Return Regex.Replace(sql.Replace(ChrW(&HFEFF), ""), "\s+", " ").Trim().TrimEnd(";"c).TrimEnd()
    End Function

    Sub Load(scriptsDir As String, answersDir As String)
        If Directory.Exists(scriptsDir) Then
            For Each f In Directory.GetFiles(scriptsDir, "*.sql", SearchOption.AllDirectories)
                Dim key = f.Substring(scriptsDir.Length).TrimStart("/"c, "\"c).Replace("\", "/")
                Add(key, File.ReadAllText(f))
            Next
        Else
            Console.Error.WriteLine("warning: no Scripts folder at " & scriptsDir)
        End If
        Dim extra = Path.Combine(answersDir, "extra")
        If Directory.Exists(extra) Then
            For Each f In Directory.GetFiles(extra, "*.sql")
                For Each line In File.ReadAllLines(f)                  ' the leading comment lines only
                    If line.Trim() = "" Then Continue For
                    If Not line.TrimStart().StartsWith("--") Then Exit For
                    Dim m = MatchLineRx.Match(line)
                    If m.Success Then Add("extra/" & Path.GetFileName(f), m.Groups(1).Value)
                Next
            Next
        End If
    End Sub

    Private Sub Add(key As String, pattern As String)
        Dim norm = Normalize(pattern), rx As New StringBuilder("^"), literal As New StringBuilder
        Dim firstGroup As New Dictionary(Of Char, Integer), n = 0
        For Each ch In norm
            If ch = "?"c OrElse ch = "~"c OrElse ch = "$"c Then
                rx.Append(Regex.Escape(literal.ToString())) : literal.Clear()
                n += 1
                If firstGroup.ContainsKey(ch) Then
                    rx.AppendFormat("(?<p{0}>\k<p{1}>)", n, firstGroup(ch))
                Else
                    firstGroup(ch) = n
                    rx.AppendFormat("(?<p{0}>.*?)", n)
                End If
            Else
                literal.Append(ch)
            End If
        Next
        rx.Append(Regex.Escape(literal.ToString())).Append("$")
        Matchers.Add(New Matcher With {.Key = key, .Literal = norm.Length - n,
                     .Rx = New Regex(rx.ToString(), RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant Or RegexOptions.Singleline)})
    End Sub

    ReadOnly Property Count As Integer
        Get
            Return Matchers.Count
        End Get
    End Property

    ''' <summary>Best matcher for a normalised statement (Nothing if none); captures go to @p1, @p2, ...</summary>
    Function Find(norm As String, captures As IDictionary(Of String, Object)) As Matcher
        Dim best As Matcher = Nothing, bestMatch As Match = Nothing
        For Each m In Matchers
            If best IsNot Nothing AndAlso m.Literal <= best.Literal Then Continue For
            Dim r = m.Rx.Match(norm)
            If r.Success Then best = m : bestMatch = r
        Next
        If best IsNot Nothing Then
            For Each name In best.Rx.GetGroupNames().Where(Function(g) g.StartsWith("p"))
                captures(name) = bestMatch.Groups(name).Value
            Next
        End If
        Return best
    End Function
End Module
