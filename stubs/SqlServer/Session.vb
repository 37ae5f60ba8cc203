' Stand-in for SQL Server, written for this project's tests and runs (not part of the program).
' One client connection: PRELOGIN, LOGIN7, then SQL batches, RPCs (sp_executesql) and attentions.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Friend Class Session
    Private Shared nextSpid As Integer
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly spid As Integer
    Private packetSize As Integer = 4096
    Private login As String = "", loginDb As String = "", db As String = ""

    Private Shared ReadOnly UseOrSetRx As New Regex("^\s*(?:USE\s+(?:\[(?<db>[^\]]+)\]|""(?<db>[^""]+)""|(?<db>[^\s;]+))|SET\s+[^;\r\n]*)\s*;?", RegexOptions.IgnoreCase)
    Private Shared ReadOnly ProcCallRx As New Regex("^(?:EXEC(?:UTE)?\s+)?(?:\[?\w+\]?\.)*\[?(?<p>\w+)\]?(?:\s|$)", RegexOptions.IgnoreCase)

    Shared Sub InitSpids()
        nextSpid = CInt(If(State.Scalar("SELECT max(spid) FROM sessions", Nothing), 50L))
    End Sub

    Sub New(c As TcpClient)
        client = c
        stream = c.GetStream()
        spid = Interlocked.Increment(nextSpid)
    End Sub

    Sub Run()
        Try
            Dim m = ReadMessage(stream)
            If m IsNot Nothing AndAlso m.Type = PktPrelogin Then
                Dim v = State.Version()
                SendMessage(stream, PktReply, PreloginReply(v(0), v(1), v(2)), packetSize, spid)
                m = ReadMessage(stream)
            End If
            If m Is Nothing OrElse m.Type <> PktLogin7 OrElse Not DoLogin(m.Data) Then Return
            Do
                m = ReadMessage(stream)
                If m Is Nothing Then Exit Do
                Dim w As New TokenWriter
                ' When the reset-connection status bit is set, only the database returns to the
                ' login's. SQL Server also resets session state such as SET options and temporary
                ' tables.
                If (m.Status And 8) <> 0 Then db = loginDb : w.EnvChangeResetAck()
                Select Case m.Type
                    Case PktBatch
                        Dim start = If(m.Data.Length >= 4, BitConverter.ToInt32(m.Data, 0), 0)  ' ALL_HEADERS
                        RunText(Encoding.Unicode.GetString(m.Data, start, m.Data.Length - start), Nothing, w, False)
                    Case PktRpc : RunRpc(m.Data, w)
                    Case PktAttention : w.Done(TokDone, DoneAttn, 0)
                    Case Else
                        w.Error(40000, 16, "The SQL Server stand-in does not handle TDS packet type " & m.Type & ".")
                        w.Done(TokDone, DoneError, 0)
                End Select
                w.EndReply()
                SendMessage(stream, PktReply, w.ToArray(), packetSize, spid)
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine("spid " & spid & ": " & ex.ToString())
        Finally
            client.Close()
        End Try
    End Sub

    ' ---- login ----

    Private Function DoLogin(data As Byte()) As Boolean
        Dim r As New PayloadReader(data)
        Dim field = Function(offset As Integer) As String
                        r.Pos = offset
                        Dim pos = r.U16(), len = r.U16()
                        r.Pos = pos
                        Return r.Ucs2(len)
                    End Function
        r.Pos = 8
        Dim requestedSize = r.I32()
        login = field(40)
        Dim password = Unscramble(field(44))
        Dim database = field(68)
        Dim w As New TokenWriter
        Dim row = State.FirstRow("SELECT coalesce(password, ''), type, coalesce(default_db, 'master'), name FROM logins WHERE name = @n COLLATE NOCASE",
                            New Dictionary(Of String, Object) From {{"n", login}})
        ' Only SQL logins (type S) with a matching password get in. Integrated Windows
        ' authentication, which SQL Server also accepts, is not handled.
        If row Is Nothing OrElse CStr(row(1)) <> "S" OrElse If(TryCast(row(0), String), "") <> password Then
            Console.Error.WriteLine("spid " & spid & ": login failed for '" & login & "'")
            Return FailLogin(w, Nothing)
        End If
        login = CStr(row(3))
        If database = "" Then database = CStr(row(2))
        Dim canonical = DatabaseName(database)
        If canonical Is Nothing Then Return FailLogin(w, database)
        db = canonical : loginDb = canonical
        If requestedSize >= 512 AndAlso requestedSize <= 32767 Then packetSize = requestedSize
        Dim v = State.Version()
        w.EnvChange(1, db, "master")
        w.EnvChangeCollation()
        w.EnvChange(2, "us_english", "")
        w.LoginAck(v(0), v(1), v(2))
        w.EnvChange(4, packetSize.ToString(), "4096")
        w.Done(TokDone, 0, 0)
        SendMessage(stream, PktReply, w.ToArray(), 4096, spid)
        Return True
    End Function

    Private Function FailLogin(w As TokenWriter, badDb As String) As Boolean
        If badDb IsNot Nothing Then w.Error(4060, 11, "Cannot open database """ & badDb & """ requested by the login. The login failed.")
        w.Error(18456, 14, "Login failed for user '" & login & "'.")
        w.Done(TokDone, DoneError, 0)
        SendMessage(stream, PktReply, w.ToArray(), 4096, spid)
        Return False
    End Function

    Private Shared Function DatabaseName(name As String) As String
        Return TryCast(State.Scalar("SELECT name FROM databases WHERE name = @n COLLATE NOCASE", New Dictionary(Of String, Object) From {{"n", name}}), String)
    End Function

    ''' <summary>Undoes LOGIN7 password obfuscation: XOR &HA5, then swap the nibbles of each byte.</summary>
    Private Shared Function Unscramble(s As String) As String
        Dim b = Encoding.Unicode.GetBytes(s)
        For i = 0 To b.Length - 1
            Dim x = b(i) Xor &HA5
            b(i) = CByte(((x << 4) And &HF0) Or (x >> 4))
        Next
        Return Encoding.Unicode.GetString(b)
    End Function

    ' ---- requests ----

    Private Sub RunRpc(data As Byte(), w As TokenWriter)
        Dim r As New PayloadReader(data, BitConverter.ToInt32(data, 0))    ' after ALL_HEADERS
        While Not r.AtEnd
            Dim nameLen = r.U16()
            Dim proc As String
            If nameLen = &HFFFF Then
                Dim id = r.U16()
                ' Of the numbered system procedures only id 10 is recognised. Any other id is
                ' passed on as the text "proc id N" instead of running the procedure SQL Server
                ' maps it to.
                proc = If(id = 10, "sp_executesql", "proc id " & id)
            Else
                proc = r.Ucs2(nameLen)
            End If
            r.U16()                                                            ' option flags
            Dim values As New List(Of KeyValuePair(Of String, Object))
            Try
                While Not r.AtEnd AndAlso r.U8() < &H80
                    r.Pos -= 1
                    Dim name As String = Nothing
                    Dim v = r.Param(name)
                    values.Add(New KeyValuePair(Of String, Object)(name.TrimStart("@"c), v))
                End While
            Catch ex As NotSupportedException
                w.Error(8016, 16, ex.Message)
                w.Done(TokDoneProc, DoneError, 0)
                Return
            End Try
            Dim params As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Dim text As String
            If proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) AndAlso values.Count > 0 Then
                text = CStr(values(0).Value)
                ' The second value, the parameter declaration list, is skipped. Values keep the
                ' types they arrived with instead of being converted to the declared types as SQL
                ' Server does.
                For Each kv In values.Skip(2)
                    params(kv.Key) = kv.Value
                Next
            ElseIf proc.EndsWith("sp_reset_connection", StringComparison.OrdinalIgnoreCase) Then
                db = loginDb
                w.Done(TokDoneProc, DoneMore, 0)
                Continue While
            Else
                text = "EXEC " & proc
                For Each kv In values
                    params(kv.Key) = kv.Value
                Next
            End If
            RunText(text, params, w, True)
            ' The return status is always 0 when no error was written, and no output parameters
            ' are sent back, unlike a real procedure call.
            If Not w.HadError Then w.ReturnStatus(0)
            w.Done(TokDoneProc, DoneMore Or If(w.HadError, DoneError, 0), 0)
        End While
    End Sub

    ''' <summary>Answers a batch or an sp_executesql statement; USE and SET are handled in front.</summary>
    Private Sub RunText(sql As String, params As Dictionary(Of String, Object), w As TokenWriter, inProc As Boolean)
        Dim doneToken = If(inProc, TokDoneInProc, TokDone)
        Dim rest = sql
        Do
            Dim norm = Normalize(rest)
            If norm = "" Then Exit Do
            Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
                {"db", db}, {"login", login}, {"spid", CLng(spid)}}
            If params IsNot Nothing Then
                For Each kv In params : values(kv.Key) = kv.Value : Next
            End If
            ' The whole remaining text must match one pattern, so a batch is not split into
            ' separate statements as SQL Server would run it.
            Dim hit = Matching.Find(norm, values)
            If hit IsNot Nothing Then
                Answer(hit.Key, values, w, doneToken)
                Exit Do
            End If
            Dim m = UseOrSetRx.Match(rest)
            If Not m.Success Then
                Unknown(norm, w, doneToken)
                Exit Do
            End If
            If m.Groups("db").Success AndAlso Not Use(m.Groups("db").Value, w, doneToken) Then Exit Do
            ' A SET statement is only acknowledged with a DONE token and has no effect.
            If Not m.Groups("db").Success Then w.Done(doneToken, DoneMore, 0)
            rest = rest.Substring(m.Length)
        Loop
        If Not w.HasDone Then w.Done(doneToken, DoneMore, 0)
    End Sub

    Private Function Use(name As String, w As TokenWriter, doneToken As Byte) As Boolean
        Dim canonical = DatabaseName(name)
        If canonical Is Nothing Then
            w.Error(911, 16, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
            w.Done(doneToken, DoneMore Or DoneError, 0)
            Return False
        End If
        w.EnvChange(1, canonical, db)
        db = canonical
        w.Done(doneToken, DoneMore, 0)
        Return True
    End Function

    Private Sub Answer(key As String, values As Dictionary(Of String, Object), w As TokenWriter, doneToken As Byte)
        Dim file = Path.Combine(Program.AnswersDir, key)
        ' A SQL Server 2005 script (05-<name>) without an answer file of its own is answered as <name> is.
        If Not IO.File.Exists(file) Then file = Path.Combine(Program.AnswersDir, key.Replace("/05-", "/"))
        Dim outcomes As List(Of Outcome)
        If IO.File.Exists(file) Then
            outcomes = State.RunAnswer(IO.File.ReadAllText(file), values, "answers/" & key)
        Else
            Console.Error.WriteLine("spid " & spid & ": no answer file answers/" & key)
            outcomes = New List(Of Outcome) From {Outcome.Failure(208, 16, "Invalid object name 'answers/" & key & "': the SQL Server stand-in has no answer file for this statement.")}
        End If
        For Each o In outcomes
            If o.ErrorNumber <> 0 Then
                w.Error(o.ErrorNumber, o.Severity, o.Message, o.ErrorState)
                w.Done(doneToken, DoneMore Or DoneError, 0)
            ElseIf o.Columns IsNot Nothing Then
                w.ColMetadata(o.Columns)
                For Each row In o.Rows : w.Row(o.Columns, row) : Next
                w.Done(doneToken, DoneMore Or DoneCount, o.Rows.Count)
            Else
                w.Done(doneToken, DoneMore Or If(o.Count >= 0, DoneCount, 0), Math.Max(o.Count, 0))
            End If
        Next
    End Sub

    Private Sub Unknown(norm As String, w As TokenWriter, doneToken As Byte)
        Console.Error.WriteLine("spid " & spid & ": no script or answer matches: " & If(norm.Length > 300, norm.Substring(0, 300) & "...", norm))
        Dim m = ProcCallRx.Match(norm)
        If m.Success AndAlso (norm.StartsWith("EXEC", StringComparison.OrdinalIgnoreCase) OrElse
                              Regex.IsMatch(m.Groups("p").Value, "^(sp|xp)_", RegexOptions.IgnoreCase)) Then
            w.Error(2812, 16, "Could not find stored procedure '" & m.Groups("p").Value & "'.", 62)
        Else
            Dim word = norm.Split(" "c)(0)
            ' Any unmatched statement gets error 156 whatever its real syntax.
            w.Error(156, 15, "Incorrect syntax near the keyword '" & word & "'. The statement is not supported by the SQL Server stand-in (no script or answer file matches it).")
        End If
        w.Done(doneToken, DoneMore Or DoneError, 0)
    End Sub
End Class
