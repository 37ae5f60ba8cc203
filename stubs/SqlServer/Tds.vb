' Stand-in for SQL Server, written for this project's tests and runs (not part of the program).
' TDS framing and the tokens the stand-in sends, as Mono's System.Data.SqlClient reads them (TDS 7.4).
Imports System.IO
Imports System.Text

Friend Class TdsMessage
    Public Type As Byte
    Public Status As Byte      ' status of the first packet: &H08 = reset connection (pooled reuse)
    Public Data As Byte()
End Class

Friend Enum SqlKind
    Int
    BigInt
    Float
    Bit
    NVarChar
    DateTime
    [Decimal]
End Enum

Friend Class ColumnInfo
    Public Name As String
    Public Kind As SqlKind
    Public IsMax As Boolean               ' nvarchar(max), for text longer than 4000 characters
    Public Precision As Byte = 18
    Public Scale As Byte = 2
End Class

Friend Module Tds
    Public Const PktBatch As Byte = 1, PktRpc As Byte = 3, PktReply As Byte = 4, PktAttention As Byte = 6
    Public Const PktLogin7 As Byte = 16, PktPrelogin As Byte = 18
    Public Const DoneMore As Integer = 1, DoneError As Integer = 2, DoneCount As Integer = &H10, DoneAttn As Integer = &H20
    Public Const TokDone As Byte = &HFD, TokDoneProc As Byte = &HFE, TokDoneInProc As Byte = &HFF
    ' SQL_Latin1_General_CP1_CI_AS
    Public ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    ''' <summary>Reads packets up to end-of-message; Nothing when the client has gone.</summary>
    Function ReadMessage(s As Stream) As TdsMessage
        Dim msg As New TdsMessage, body As New MemoryStream, first = True
        Do
            Dim h = ReadExact(s, 8)
            If h Is Nothing Then Return Nothing
            If first Then msg.Type = h(0) : msg.Status = h(1) : first = False
            Dim d = ReadExact(s, ((CInt(h(2)) << 8) Or h(3)) - 8)
            If d Is Nothing Then Return Nothing
            body.Write(d, 0, d.Length)
            If (h(1) And 1) <> 0 Then Exit Do
        Loop
        msg.Data = body.ToArray()
        Return msg
    End Function

    Private Function ReadExact(s As Stream, n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim k = s.Read(b, got, n - got)
            If k <= 0 Then Return Nothing
            got += k
        End While
        Return b
    End Function

    Sub SendMessage(s As Stream, type As Byte, data As Byte(), packetSize As Integer, spid As Integer)
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim h As Byte() = {type, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255),
                               CByte((spid >> 8) And 255), CByte(spid And 255), CByte(id And 255), 0}
            s.Write(h, 0, 8)
            s.Write(data, pos, n)
            pos += n : id += 1
            If last Then Exit Do
        Loop
        s.Flush()
    End Sub

    ''' <summary>PRELOGIN answer: server version, ENCRYPT_NOT_SUP, no instance, no MARS.</summary>
    Function PreloginReply(major As Integer, minor As Integer, build As Integer) As Byte()
        Dim opts As New List(Of KeyValuePair(Of Byte, Byte()))
        opts.Add(New KeyValuePair(Of Byte, Byte())(0, {CByte(major), CByte(minor), CByte(build >> 8), CByte(build And 255), 0, 0}))
        ' ENCRYPT is always answered with 2 (not supported). SQL Server can negotiate encryption,
        ' at least for the login packet.
        opts.Add(New KeyValuePair(Of Byte, Byte())(1, {2}))
        opts.Add(New KeyValuePair(Of Byte, Byte())(2, {0}))
        opts.Add(New KeyValuePair(Of Byte, Byte())(3, {}))
        opts.Add(New KeyValuePair(Of Byte, Byte())(4, {0}))
        Dim head As New MemoryStream, body As New MemoryStream, off = opts.Count * 5 + 1
        For Each o In opts
            head.WriteByte(o.Key)
            head.WriteByte(CByte((off + body.Length) >> 8)) : head.WriteByte(CByte((off + body.Length) And 255))
            head.WriteByte(0) : head.WriteByte(CByte(o.Value.Length))
            body.Write(o.Value, 0, o.Value.Length)
        Next
        head.WriteByte(&HFF)
        body.WriteTo(head)
        Return head.ToArray()
    End Function
End Module

''' <summary>Builds the token stream of one reply.</summary>
Friend Class TokenWriter
    Private ReadOnly ms As New MemoryStream
    Private ReadOnly w As New BinaryWriter(ms)
    Private lastDone As Long = -1
    Public HadError As Boolean

    Function ToArray() As Byte()
        Return ms.ToArray()
    End Function

    Private Sub BVarChar(s As String)
        w.Write(CByte(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub UsVarChar(s As String)
        w.Write(CUShort(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>ENVCHANGE with string values: 1 database, 2 language, 4 packet size.</summary>
    Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + 2 * (newValue.Length + oldValue.Length)))
        w.Write(type) : BVarChar(newValue) : BVarChar(oldValue)
    End Sub

    Sub EnvChangeCollation()
        w.Write(CByte(&HE3)) : w.Write(CUShort(8)) : w.Write(CByte(7))
        w.Write(CByte(5)) : w.Write(Tds.Collation) : w.Write(CByte(0))
    End Sub

    ''' <summary>ENVCHANGE 18: acknowledges the reset flag of a pooled connection.</summary>
    Sub EnvChangeResetAck()
        w.Write(CByte(&HE3)) : w.Write(CUShort(3)) : w.Write(CByte(18)) : w.Write(CByte(0)) : w.Write(CByte(0))
    End Sub

    Sub LoginAck(major As Integer, minor As Integer, build As Integer)
        Const prog = "Microsoft SQL Server"
        w.Write(CByte(&HAD)) : w.Write(CUShort(1 + 4 + 1 + 2 * prog.Length + 4))
        ' The TDS version in LOGINACK is always 7.4 (74 00 00 04), whatever the client sent in
        ' LOGIN7. SQL Server answers with the version it agrees with the client.
        w.Write(CByte(1)) : w.Write(New Byte() {&H74, 0, 0, 4})
        BVarChar(prog)
        w.Write(CByte(major)) : w.Write(CByte(minor)) : w.Write(CByte(build >> 8)) : w.Write(CByte(build And 255))
    End Sub

    ''' <summary>ERROR token (INFO would be &HAB); the caller follows it with a DONE carrying DoneError.</summary>
    Sub [Error](number As Integer, severity As Integer, message As String, Optional errState As Integer = 1)
        Dim server = State.ServerName, proc = ""
        If message.Length > 4000 Then message = message.Substring(0, 4000)
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + 2 * message.Length + 1 + 2 * server.Length + 1 + 2 * proc.Length + 4))
        w.Write(number) : w.Write(CByte(errState)) : w.Write(CByte(severity))
        ' The line number is always 1 and the procedure name is always empty. SQL Server reports
        ' the actual line and the name of the failing procedure.
        UsVarChar(message) : BVarChar(server) : BVarChar(proc) : w.Write(1)
        HadError = True
    End Sub

    Sub Done(token As Byte, status As Integer, count As Long)
        lastDone = ms.Position
        ' CurCmd is always written as 0. SQL Server puts the code of the statement that finished,
        ' such as SELECT or INSERT, in this field.
        w.Write(token) : w.Write(CUShort(status)) : w.Write(CUShort(0)) : w.Write(count)
    End Sub

    ''' <summary>Clears DONE_MORE on the last DONE written, making it the final one.</summary>
    Sub EndReply()
        If lastDone < 0 Then Return
        Dim b = ms.GetBuffer()
        b(CInt(lastDone) + 1) = CByte(b(CInt(lastDone) + 1) And Not DoneMore)
    End Sub

    ReadOnly Property HasDone As Boolean
        Get
            Return lastDone >= 0
        End Get
    End Property

    Sub ReturnStatus(value As Integer)
        w.Write(CByte(&H79)) : w.Write(value)
    End Sub

    Sub ColMetadata(cols As IList(Of ColumnInfo))
        w.Write(CByte(&H81)) : w.Write(CUShort(cols.Count))
        For Each c In cols
            ' Every column is announced with user type 0 and the nullable flag, whatever the real
            ' column is. SQL Server sends each column's actual nullability and other flags.
            w.Write(0) : w.Write(CUShort(1))               ' user type, flags: nullable
            Select Case c.Kind
                Case SqlKind.Int : w.Write(CByte(&H26)) : w.Write(CByte(4))
                Case SqlKind.BigInt : w.Write(CByte(&H26)) : w.Write(CByte(8))
                Case SqlKind.Float : w.Write(CByte(&H6D)) : w.Write(CByte(8))
                Case SqlKind.Bit : w.Write(CByte(&H68)) : w.Write(CByte(1))
                Case SqlKind.DateTime : w.Write(CByte(&H6F)) : w.Write(CByte(8))
                Case SqlKind.Decimal : w.Write(CByte(&H6A)) : w.Write(CByte(1 + DecimalBytes(c.Precision))) : w.Write(c.Precision) : w.Write(c.Scale)
                Case SqlKind.NVarChar
                    ' Every non-max nvarchar column is announced with a maximum length of 8000
                    ' bytes, not its declared length as SQL Server sends.
                    w.Write(CByte(&HE7)) : w.Write(If(c.IsMax, &HFFFFUS, CUShort(8000))) : w.Write(Tds.Collation)
            End Select
            BVarChar(c.Name)
        Next
    End Sub

    Private Shared Function DecimalBytes(precision As Integer) As Integer
        Return If(precision <= 9, 4, If(precision <= 19, 8, If(precision <= 28, 12, 16)))
    End Function

    ''' <summary>ROW token; values are already converted to the column's .NET type (or Nothing).</summary>
    Sub Row(cols As IList(Of ColumnInfo), values As Object())
        w.Write(CByte(&HD1))
        For i = 0 To cols.Count - 1
            Dim v = values(i), c = cols(i)
            Select Case c.Kind
                Case SqlKind.Int : If v Is Nothing Then w.Write(CByte(0)) Else w.Write(CByte(4)) : w.Write(CInt(v))
                Case SqlKind.BigInt : If v Is Nothing Then w.Write(CByte(0)) Else w.Write(CByte(8)) : w.Write(CLng(v))
                Case SqlKind.Float : If v Is Nothing Then w.Write(CByte(0)) Else w.Write(CByte(8)) : w.Write(CDbl(v))
                Case SqlKind.Bit : If v Is Nothing Then w.Write(CByte(0)) Else w.Write(CByte(1)) : w.Write(CByte(If(CBool(v), 1, 0)))
                Case SqlKind.DateTime
                    If v Is Nothing Then
                        w.Write(CByte(0))
                    Else
                        Dim d = CDate(v), days = CInt((d.Date - New Date(1900, 1, 1)).TotalDays)
                        Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                        If ticks >= 300L * 86400 Then days += 1 : ticks = 0
                        w.Write(CByte(8)) : w.Write(days) : w.Write(CUInt(ticks))
                    End If
                Case SqlKind.Decimal
                    If v Is Nothing Then
                        w.Write(CByte(0))
                    Else
                        Dim d = CDec(v), n = DecimalBytes(c.Precision)
                        Dim mag = New System.Numerics.BigInteger(Decimal.Round(Math.Abs(d) * CDec(Math.Pow(10, c.Scale)), MidpointRounding.AwayFromZero)).ToByteArray()
                        w.Write(CByte(n + 1)) : w.Write(CByte(If(d < 0, 0, 1)))
                        For k = 0 To n - 1
                            w.Write(If(k < mag.Length, mag(k), CByte(0)))
                        Next
                    End If
                Case SqlKind.NVarChar
                    Dim b = If(v Is Nothing, Nothing, Encoding.Unicode.GetBytes(CStr(v)))
                    If Not c.IsMax Then
                        If b Is Nothing Then w.Write(&HFFFFUS) Else w.Write(CUShort(b.Length)) : w.Write(b)
                    ElseIf b Is Nothing Then
                        w.Write(&HFFFFFFFFFFFFFFFFUL)
                    Else
                        w.Write(CULng(b.Length))
                        If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                        w.Write(0)
                    End If
            End Select
        Next
    End Sub
End Class

''' <summary>Reads the fields of a LOGIN7 or RPC payload.</summary>
Friend Class PayloadReader
    Private ReadOnly b As Byte()
    Public Pos As Integer

    Sub New(data As Byte(), Optional start As Integer = 0)
        b = data : Pos = start
    End Sub

    ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= b.Length
        End Get
    End Property

    Function U8() As Integer
        Pos += 1 : Return b(Pos - 1)
    End Function

    Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(b, Pos - 2)
    End Function

    Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(b, Pos - 4)
    End Function

    Function Bytes(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(b, Pos, r, 0, n) : Pos += n
        Return r
    End Function

    Function Ucs2(chars As Integer) As String
        Pos += 2 * chars : Return Encoding.Unicode.GetString(b, Pos - 2 * chars, 2 * chars)
    End Function

    ''' <summary>Reads one RPC parameter (name, status, TYPE_INFO, value) as a .NET value or Nothing.</summary>
    Function Param(ByRef name As String) As Object
        name = Ucs2(U8())
        U8()                                                    ' status flags
        Dim type = U8()
        Select Case type
            Case &H30 : Return U8()                              ' fixed-length types
            Case &H34 : Return CInt(BitConverter.ToInt16(Bytes(2), 0))
            Case &H38 : Return I32()
            Case &H7F : Return BitConverter.ToInt64(Bytes(8), 0)
            Case &H32 : Return U8() <> 0
            Case &H3B : Return CDbl(BitConverter.ToSingle(Bytes(4), 0))
            Case &H3E : Return BitConverter.ToDouble(Bytes(8), 0)
            Case &H3D, &H3A, &H3C, &H7A : Return Fixed(type, If(type = &H3D Or type = &H3C, 8, 4))
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24              ' INTN BITN FLTN DATETIMN MONEYN GUID
                U8()
                Dim len = U8()
                If len = 0 Then Return Nothing
                If type = &H24 Then Return New Guid(Bytes(16)).ToString()
                If type = &H68 Then Return U8() <> 0
                If type = &H26 Then
                    Select Case len
                        Case 1 : Return U8()
                        Case 2 : Return CInt(BitConverter.ToInt16(Bytes(2), 0))
                        Case 4 : Return I32()
                        Case Else : Return BitConverter.ToInt64(Bytes(8), 0)
                    End Select
                End If
                If type = &H6D Then Return If(len = 4, CDbl(BitConverter.ToSingle(Bytes(4), 0)), BitConverter.ToDouble(Bytes(8), 0))
                If type = &H6F Then Return Fixed(If(len = 8, &H3D, &H3A), len)
                Return Fixed(If(len = 8, &H3C, &H7A), len)
            Case &H6A, &H6C                                      ' DECIMALN NUMERICN
                U8() : U8()
                Dim scale = U8(), len = U8()
                If len = 0 Then Return Nothing
                Dim sign = U8(), mag = Bytes(len - 1)
                Dim big = New System.Numerics.BigInteger(mag.Concat(New Byte() {0}).ToArray())
                Dim d = CDec(big) / CDec(Math.Pow(10, scale))
                Return If(sign = 1, d, -d)
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD              ' (n)var(char), var(binary)
                Dim maxLen = U16()
                Dim isText = type <> &HA5 And type <> &HAD
                If isText Then Bytes(5)
                Dim data As Byte()
                If maxLen = &HFFFF Then
                    data = Plp()
                Else
                    Dim len = U16()
                    data = If(len = &HFFFF, Nothing, Bytes(len))
                End If
                If data Is Nothing OrElse Not isText Then Return data
                If type = &HE7 Or type = &HEF Then Return Encoding.Unicode.GetString(data)
                Return Encoding.GetEncoding(1252).GetString(data)
            Case &H63, &H23                                      ' NTEXT TEXT
                I32() : Bytes(5)
                Dim len = I32()
                If len = -1 Then Return Nothing
                Dim data = Bytes(len)
                Return If(type = &H63, Encoding.Unicode.GetString(data), Encoding.GetEncoding(1252).GetString(data))
            Case Else
                ' Types missing from this Select, such as xml, date, time, datetime2 and
                ' table-valued parameters, throw here. SQL Server accepts them.
                Throw New NotSupportedException(String.Format("parameter {0}: TDS type 0x{1:X2} is not supported by the SQL Server stand-in", name, type))
        End Select
    End Function

    Private Function Fixed(type As Integer, len As Integer) As Object
        Select Case type
            Case &H3D : Return New Date(1900, 1, 1).AddDays(I32()).AddMilliseconds(CUInt(I32()) / 0.3)
            Case &H3A : Return New Date(1900, 1, 1).AddDays(U16()).AddMinutes(U16())
            Case &H3C
                Dim hi = CLng(I32()), lo = CLng(CUInt(I32()))
                Return CDec((hi << 32) Or lo) / 10000D
            Case Else : Return CDec(I32()) / 10000D
        End Select
    End Function

    ''' <summary>Partially length-prefixed value (the (max) types); Nothing for NULL.</summary>
    Private Function Plp() As Byte()
        Dim total = BitConverter.ToUInt64(Bytes(8), 0)
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Exit Do
            ms.Write(b, Pos, n) : Pos += n
        Loop
        Return ms.ToArray()
    End Function
End Class
