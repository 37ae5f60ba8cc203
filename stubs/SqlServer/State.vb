' Stand-in for SQL Server, written for this project's tests and runs (not part of the program).
' The shared state: one in-memory SQLite database, filled from seed.sql, used by all connections
' under one lock. Runs answer files statement by statement and turns each into an Outcome.
'
' Error convention: the SQLite function raise_error(number, message [, severity [, state]]) makes the
' stand-in send that SQL Server error (severity 16 unless given) and skip the rest of the answer file.
' A statement that starts with "SELECT raise_error(" is a check and gives no result set, e.g.
'   SELECT raise_error(911, 'Database ''' || @p1 || ''' does not exist.') WHERE NOT EXISTS (...);
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>One result of an answer: a result set, a row count (DML) or an error.</summary>
Friend Class Outcome
    Public Columns As List(Of ColumnInfo)       ' set for a result set
    Public Rows As List(Of Object())
    Public Count As Long = -1                   ' DML row count (-1: none)
    Public ErrorNumber As Integer               ' <> 0 for an error
    Public Severity As Integer = 16
    Public ErrorState As Integer = 1
    Public Message As String

    Shared Function Failure(number As Integer, severity As Integer, message As String, Optional state As Integer = 1) As Outcome
        Return New Outcome With {.ErrorNumber = number, .Severity = severity, .Message = message, .ErrorState = state}
    End Function
End Class

<SqliteFunction(Name:="raise_error", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class RaiseErrorFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If State.PendingError Is Nothing AndAlso args.Length >= 2 Then
            Dim n = Function(i As Integer, d As Integer) If(args.Length > i AndAlso args(i) IsNot Nothing AndAlso Not TypeOf args(i) Is DBNull, CInt(System.Convert.ToInt64(args(i))), d)
            State.PendingError = Outcome.Failure(n(0, 50000), n(2, 16), System.Convert.ToString(args(1), CultureInfo.InvariantCulture), n(3, 1))
        End If
        Return Nothing
    End Function
End Class

Friend Module State
    Public ReadOnly Lock As New Object
    Public PendingError As Outcome               ' set by raise_error while the lock is held
    Private db As SqliteConnection
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly CheckRx As New Regex("^(\s|--[^\n]*\n|/\*.*?\*/)*SELECT\s+raise_error\s*\(", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    Private ReadOnly ParamRx As New Regex("'(?:[^']|'')*'|""[^""]*""|--[^\n]*|/\*.*?\*/|[@:$]([A-Za-z_]\w*)", RegexOptions.Singleline)
    Private ReadOnly TypeSuffixRx As New Regex("^(.*):(int|bigint|float|bit|nvarchar|datetime|decimal(?:\((\d+),(\d+)\))?)$", RegexOptions.IgnoreCase)
    Private ReadOnly DateFormats As String() = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd", "yyyy-MM-dd HH:mm", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "MM/dd/yyyy", "MM/dd/yyyy HH:mm:ss"}

    Public ServerName As String = "SQLSTANDIN"

    Sub Load(seedFile As String)
        SqliteFunction.RegisterFunction(GetType(RaiseErrorFunction))
        ' The data lives only in an in-memory SQLite database rebuilt from the seed at each start,
        ' so no change outlives the process, and queries follow SQLite rules rather than T-SQL.
        db = New SqliteConnection("Data Source=:memory:")
        db.Open()
        Using cmd = db.CreateCommand()
            cmd.CommandText = File.ReadAllText(seedFile)
            cmd.ExecuteNonQuery()
        End Using
        ServerName = CStr(Scalar("SELECT name FROM server", Nothing))
    End Sub

    ''' <summary>First row (DBNull as Nothing), or Nothing when there is none.</summary>
    Function FirstRow(sql As String, params As IDictionary(Of String, Object)) As Object()
        ' All connections share one lock, so statements run one at a time, where SQL Server runs
        ' sessions concurrently.
        SyncLock Lock
            Using cmd = Prepare(sql, params), r = cmd.ExecuteReader()
                If Not r.Read() Then Return Nothing
                Dim v(r.FieldCount - 1) As Object
                For i = 0 To r.FieldCount - 1
                    v(i) = If(r.IsDBNull(i), Nothing, r.GetValue(i))
                Next
                Return v
            End Using
        End SyncLock
    End Function

    Function Scalar(sql As String, params As IDictionary(Of String, Object)) As Object
        Dim r = FirstRow(sql, params)
        Return If(r Is Nothing, Nothing, r(0))
    End Function

    ''' <summary>Version in force: major, minor, build (from server_versions.product_version).</summary>
    Function Version() As Integer()
        Dim pv = CStr(Scalar("SELECT v.product_version FROM server s JOIN server_versions v ON v.major = s.major_version", Nothing))
        Dim p = If(pv, "9.00.5000").Split("."c)
        Return {Integer.Parse(p(0)), Integer.Parse(p(1)), Integer.Parse(p(2))}
    End Function

    Private Function Prepare(sql As String, params As IDictionary(Of String, Object)) As SqliteCommand
        Dim cmd = db.CreateCommand()
        cmd.CommandText = sql
        Dim bound As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each m As Match In ParamRx.Matches(sql)
            Dim name = m.Groups(1).Value
            If name = "" OrElse Not bound.Add(name) Then Continue For
            Dim v As Object = Nothing
            If params IsNot Nothing AndAlso params.TryGetValue(name, v) Then v = ForSqlite(v)
            cmd.Parameters.Add(New SqliteParameter(m.Value.Substring(0, 1) & name, If(v, DBNull.Value)))
        Next
        Return cmd
    End Function

    Private Function ForSqlite(v As Object) As Object
        ' Dates are bound as text to whole seconds, so fractions of a second are lost, while SQL
        ' Server datetime keeps them to about 3 ms.
        If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", Inv)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        ' Decimals become doubles, so exact decimal values can be rounded, unlike SQL Server's
        ' decimal type.
        If TypeOf v Is Decimal Then Return CDbl(v)
        Return v
    End Function

    ''' <summary>Runs the statements of an answer file; stops after the first error.</summary>
    Function RunAnswer(answer As String, params As IDictionary(Of String, Object), fileName As String) As List(Of Outcome)
        Dim result As New List(Of Outcome)
        SyncLock Lock
            For Each stmt In SplitStatements(answer)
                PendingError = Nothing
                Dim o As Outcome
                Try
                    Using cmd = Prepare(stmt, params), r = cmd.ExecuteReader()
                        o = ReadOutcome(r)
                    End Using
                Catch ex As SqliteException
                    ' Any SQLite failure is reported as error 50000 with SQLite's message, not as
                    ' the SQL Server error the statement would raise.
                    o = Outcome.Failure(50000, 16, "SQL Server stand-in: answer " & fileName & " failed: " & ex.Message.Replace(Environment.NewLine, " "))
                End Try
                If PendingError IsNot Nothing Then o = PendingError
                PendingError = Nothing
                If o.ErrorNumber = 0 AndAlso o.Columns IsNot Nothing AndAlso CheckRx.IsMatch(stmt) Then Continue For
                result.Add(o)
                If o.ErrorNumber <> 0 Then Exit For
            Next
        End SyncLock
        Return result
    End Function

    Private Function ReadOutcome(r As SqliteDataReader) As Outcome
        If r.FieldCount = 0 Then
            r.Close()
            Return New Outcome With {.Count = r.RecordsAffected}
        End If
        Dim o As New Outcome With {.Columns = New List(Of ColumnInfo), .Rows = New List(Of Object())}
        While r.Read()
            Dim row(r.FieldCount - 1) As Object
            For i = 0 To r.FieldCount - 1
                row(i) = If(r.IsDBNull(i), Nothing, r.GetValue(i))
                If TypeOf row(i) Is Single Then row(i) = Double.Parse(CSng(row(i)).ToString("R", Inv), Inv)
            Next
            o.Rows.Add(row)
        End While
        For i = 0 To r.FieldCount - 1
            Dim c As New ColumnInfo With {.Name = r.GetName(i)}
            Dim m = TypeSuffixRx.Match(c.Name)
            If m.Success Then
                c.Name = m.Groups(1).Value
                c.Kind = CType([Enum].Parse(GetType(SqlKind), Regex.Replace(m.Groups(2).Value, "\(.*", ""), True), SqlKind)
                If m.Groups(3).Success Then c.Precision = Byte.Parse(m.Groups(3).Value) : c.Scale = Byte.Parse(m.Groups(4).Value)
            Else
                ' Without a :type suffix the column type is guessed from the values. An empty or
                ' all-null column becomes nvarchar, whereas SQL Server reports the declared type.
                c.Kind = DefaultKind(o.Rows, i)
            End If
            For Each row In o.Rows
                Try
                    row(i) = ToKind(row(i), c.Kind)
                Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                    Return Outcome.Failure(245, 16, String.Format("Conversion failed when converting the value '{0}' to data type {1} (column '{2}').", row(i), c.Kind.ToString().ToLowerInvariant(), c.Name))
                End Try
                If c.Kind = SqlKind.NVarChar AndAlso row(i) IsNot Nothing AndAlso CStr(row(i)).Length > 4000 Then c.IsMax = True
            Next
            o.Columns.Add(c)
        Next
        Return o
    End Function

    ''' <summary>Type from the first non-null value: integer -> int (bigint if any value needs it), real -> float, else nvarchar.</summary>
    Private Function DefaultKind(rows As List(Of Object()), i As Integer) As SqlKind
        Dim first = rows.Select(Function(r) r(i)).FirstOrDefault(Function(v) v IsNot Nothing)
        If TypeOf first Is Long OrElse TypeOf first Is Integer Then
            Return If(rows.Any(Function(r) TypeOf r(i) Is Long AndAlso (CLng(r(i)) > Integer.MaxValue OrElse CLng(r(i)) < Integer.MinValue)), SqlKind.BigInt, SqlKind.Int)
        End If
        If TypeOf first Is Double OrElse TypeOf first Is Decimal Then Return SqlKind.Float
        If TypeOf first Is Date Then Return SqlKind.DateTime
        If TypeOf first Is Boolean Then Return SqlKind.Bit
        Return SqlKind.NVarChar
    End Function

    Private Function ToKind(v As Object, kind As SqlKind) As Object
        If v Is Nothing Then Return Nothing
        If TypeOf v Is Byte() Then v = "0x" & BitConverter.ToString(CType(v, Byte())).Replace("-", "")
        Select Case kind
            Case SqlKind.Int : Return System.Convert.ToInt32(v, Inv)
            Case SqlKind.BigInt : Return System.Convert.ToInt64(v, Inv)
            Case SqlKind.Float : Return System.Convert.ToDouble(v, Inv)
            Case SqlKind.Decimal : Return System.Convert.ToDecimal(v, Inv)
            Case SqlKind.Bit
                If TypeOf v Is String Then Return CStr(v) <> "0" AndAlso Not CStr(v).Equals("false", StringComparison.OrdinalIgnoreCase)
                Return System.Convert.ToDouble(v, Inv) <> 0
            Case SqlKind.DateTime
                If TypeOf v Is Date Then Return v
                ' Only the listed date formats are read. Any other text fails as error 245, though
                ' SQL Server accepts more formats.
                Return Date.ParseExact(CStr(v).Trim(), DateFormats, Inv, DateTimeStyles.None)
            Case Else
                If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", Inv)
                Return System.Convert.ToString(v, Inv)
        End Select
    End Function

    ''' <summary>Splits SQL on semicolons outside quotes and comments; drops comment-only pieces.</summary>
    Function SplitStatements(sql As String) As List(Of String)
        Dim parts As New List(Of String), start = 0, i = 0
        While i < sql.Length
            Dim ch = sql(i)
            If ch = "'"c OrElse ch = """"c Then
                Dim j = sql.IndexOf(ch, i + 1)
                i = If(j < 0, sql.Length, j + 1)
                Continue While
            ElseIf ch = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                Dim j = sql.IndexOf(ControlChars.Lf, i)
                i = If(j < 0, sql.Length, j + 1)
                Continue While
            ElseIf ch = "/"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "*"c Then
                Dim j = sql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(j < 0, sql.Length, j + 2)
                Continue While
            ElseIf ch = ";"c Then
                parts.Add(sql.Substring(start, i - start))
                start = i + 1
            End If
            i += 1
        End While
        parts.Add(sql.Substring(start))
        Dim blank As New Regex("^(\s|--[^\n]*(\n|$)|/\*.*?\*/)*$", RegexOptions.Singleline)
        Return parts.Where(Function(p) Not blank.IsMatch(p)).Select(Function(p) p.Trim()).ToList()
    End Function
End Module
