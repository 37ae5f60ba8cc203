' Stand-in for a web browser, written for this project's runs and tests (not part of the program).
' Common.ProcessOpen starts IExplore.exe or firefox.exe with a URL; those are launchers (written by
' Browser.vbproj) that run this program. For a file:/// URL it finds the file whatever its case
' (ProcessOpen lower-cases the path), appends a line to opened.log and copies the page beside it.
' Log folder: $DRAMEVIO_BROWSER_DIR, else "opened" beside this exe. Exit code 0, or 1 when the
' file is not found. Any other URL (the http one of Error Lookup) is only logged.
Imports System.IO
Imports System.Linq

Module Browser

    Function Main(args As String()) As Integer
        Dim url = String.Join(" ", args)
        Dim logDir = Environment.GetEnvironmentVariable("DRAMEVIO_BROWSER_DIR")
        If String.IsNullOrEmpty(logDir) Then
            logDir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "opened")
        End If
        Directory.CreateDirectory(logDir)

        Dim result As String, code = 0
        If url.StartsWith("file:", StringComparison.OrdinalIgnoreCase) Then
            Dim found = FindIgnoringCase(ToLocalPath(url))
            If found Is Nothing Then
                result = "not found" : code = 1
            Else
                result = found
                Dim copy = Path.Combine(Path.GetFullPath(logDir), Path.GetFileName(found))
                If copy <> found Then File.Copy(found, copy, True)
            End If
        Else
            result = "not a file URL, not fetched"
        End If
        AppendLog(Path.Combine(logDir, "opened.log"),
                  DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & vbTab & url & vbTab & result)
        Return code
    End Function

    ' "file:///a/b%20c%27\d.html" or "file:////a/b..." -> "/a/b c'/d.html"
    Function ToLocalPath(url As String) As String
        Dim p = Uri.UnescapeDataString(url.Substring(5)).Replace("\"c, "/"c)
        Return "/" & p.TrimStart("/"c)
    End Function

    ' Walks the path from the root, taking at each step the entries whose name matches, exact case
    ' first, then ignoring case. Mono passes Process.Start's argument through shell-style parsing
    ' that drops unquoted backslashes ("net48\tempbin\x.html" arrives as "net48tempbinx.html"),
    ' so a step that matches nothing also tries folders whose name begins that step.
    Function FindIgnoringCase(localPath As String) As String
        Return Walk("/", localPath)
    End Function

    Function Walk(current As String, rest As String) As String
        rest = rest.TrimStart("/"c)
        If rest = "" Then Return If(File.Exists(current), current, Nothing)
        If Not Directory.Exists(current) Then Return Nothing
        Dim cut = rest.IndexOf("/"c)
        Dim part = If(cut < 0, rest, rest.Substring(0, cut))
        Dim tail = If(cut < 0, "", rest.Substring(cut))
        If part = "." Then Return Walk(current, tail)
        If part = ".." Then Return Walk(If(Path.GetDirectoryName(current), "/"), tail)
        Dim entries = Directory.GetFileSystemEntries(current)
        Array.Sort(entries, StringComparer.Ordinal)
        Dim names = entries.Select(Function(e) Path.GetFileName(e)).ToArray()
        Dim order = Enumerable.Range(0, entries.Length).
            Where(Function(i) String.Equals(names(i), part, StringComparison.OrdinalIgnoreCase)).
            OrderBy(Function(i) If(names(i) = part, 0, 1))
        For Each i In order
            Dim found = Walk(entries(i), tail)
            If found IsNot Nothing Then Return found
        Next
        For i = 0 To entries.Length - 1
            If names(i).Length < part.Length AndAlso Directory.Exists(entries(i)) AndAlso
               part.StartsWith(names(i), StringComparison.OrdinalIgnoreCase) Then
                Dim found = Walk(entries(i), part.Substring(names(i).Length) & tail)
                If found IsNot Nothing Then Return found
            End If
        Next
        Return Nothing
    End Function

    ' Several pages may be opened at once: the line is written under a lock on the file (a
    ' byte-range lock that other processes see), waiting briefly while another instance holds it.
    Sub AppendLog(logFile As String, line As String)
        Dim bytes = Text.Encoding.UTF8.GetBytes(line & Environment.NewLine)
        Using fs As New FileStream(logFile, FileMode.OpenOrCreate, FileAccess.Write, FileShare.ReadWrite)
            For attempt = 1 To 100
                Try
                    fs.Lock(0, Integer.MaxValue)
                    Exit For
                Catch ex As IOException
                    Threading.Thread.Sleep(20)
                End Try
            Next
            fs.Seek(0, SeekOrigin.End)
            fs.Write(bytes, 0, bytes.Length)
            fs.Flush()
        End Using
    End Sub

End Module
