' Routes errors to a per-number response, then logs them. ErrHandler fills in defaults and drops
' ignored cases. Each error number then builds a text, may show a message box, and may set the
' shared Common.ErrCode. The text goes to WriteToErrorLog, which appends a timestamped entry to
' ErrorLog.txt under Common.sAppPAth and skips empty text, so cases that leave it empty are
' neither shown nor logged.
Option Strict Off
Option Explicit On
Imports System.Globalization

Module mxErrorHandler
    
    Friend Sub ErrHandler(ByVal errornum As Integer, ByVal errString As String, ByVal fromWhere As String)

        Dim sErrString As String

        ' 6106 returns before any defaults apply, so it is not shown, logged or recorded.
        If errornum = 6106 Then Exit Sub
        ' Zero is remapped so it reaches Case Else. For example, ErrHandler(0, Nothing, Nothing)
        ' shows and logs "ErrNum:9999999", "Description:Error String is Null" and "Routine:From
        ' UnKnown Location".
        If errornum = 0 Then errornum = 9999999
        ' VB's = treats Nothing and the empty string as equal, so an empty description also gets
        ' the placeholder.
        If errString = Nothing Then errString = "Error String is Null"
        ' True makes the comparison ignore case; this exact message is dropped with no box and no
        ' log.
        If String.Compare("This operation has already had OperationCompleted called on it and further calls are illegal.", errString, True) = 0 Then Exit Sub
        If fromWhere = Nothing Then fromWhere = "From UnKnown Location"

        ' Any case that never assigns this leaves it empty, and WriteToErrorLog then writes
        ' nothing.
        sErrString = String.Empty

        Select Case errornum
            ' This code is silently ignored.
            Case -2147221504

            Case 11
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:" & errString & vbCrLf & "Routine:" & fromWhere & vbCrLf
                MsgBox(sErrString, MsgBoxStyle.Critical, "Error in: Attempt to connect to a SQL Server")
            Case -2
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:" & errString & vbCrLf & "Query Timeout" & vbCrLf & "Routine:" & fromWhere & vbCrLf
                MsgBox(sErrString, MsgBoxStyle.OkOnly)
            Case 446
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:" & errString & vbCrLf & "Collation conflict" & vbCrLf & "Routine:" & fromWhere & vbCrLf
            Case 7743
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:" & errString & vbCrLf & "Routine:" & fromWhere & vbCrLf
                MsgBox(sErrString, MsgBoxStyle.Exclamation, "Error in:" & fromWhere)
            ' Shows a fixed message instead of the description and records 457, not the incoming
            ' number, in Common.ErrCode.
            Case -2147200239
                MsgBox("Unable to scan your network for SQL Servers. You will need to manually add any SQL Servers you wish to use.", MsgBoxStyle.Critical, "Network Scan Error")
                sErrString = "ErrNum:" & errornum & vbCrLf & "Description:" & errString & vbCrLf & "Routine:" & fromWhere & vbCrLf
                Common.ErrCode = 457
            Case 91
                sErrString = "ErrNum:" & errornum & vbCrLf & errString & vbCrLf & "Routine:" & fromWhere & vbCrLf
            Case 5
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:" & errString & vbCrLf & "Routine:" & fromWhere & vbCrLf
                MsgBox(sErrString, MsgBoxStyle.Critical, "Error in:" & fromWhere)
            Case 3743
                sErrString = errornum & vbCrLf & "Error Description:" & errString & vbCrLf & "Lost Connection to SQL Server" & vbCrLf & "Routine:" & fromWhere & vbCrLf
                MsgBox(sErrString, MsgBoxStyle.Exclamation, "Connection Error!")
            Case 9
                sErrString = "ErrNum:" & errornum & vbCrLf & "Description:" & errString & vbCrLf & "Routine:" & fromWhere & vbCrLf
            Case 1961
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:Unable to Connect to SQL Server" & vbCrLf & "Routine:" & fromWhere & vbCrLf
                MsgBox(sErrString, MsgBoxStyle.Exclamation, "Error in:" & fromWhere)
            Case 17
                ' Codes 17, 18452 and 60210 only record the number in Common.ErrCode, with nothing
                ' shown or logged.
                Common.ErrCode = 17
            Case 18456
                Common.ErrCode = 18456
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:" & errString & vbCrLf & "Routine:" & fromWhere & vbCrLf
            Case 18452
                Common.ErrCode = 18452
            Case 60210
                Common.ErrCode = 60210
            ' Like 446, 91, 9, 18456 and 170001, these codes are logged without a message box.
            Case 233
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:" & errString & vbCrLf & "Routine:" & fromWhere & vbCrLf
            Case 170
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:" & errString & vbCrLf & "Routine:" & fromWhere & vbCrLf
            Case 911
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:" & errString & vbCrLf & "Routine:" & fromWhere & vbCrLf
            Case 515
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:Database has a null value for the dbowner." & vbCrLf & "Routine:" & fromWhere & vbCrLf
                MsgBox(sErrString & vbCrLf & "This may be caused by a restored Database. Window will now close.", MsgBoxStyle.Exclamation, "Message: Null Value Error")
            Case 2
                sErrString = "Error Number:" & errornum & vbCrLf & "Error Description:An error has occurred while establishing a connection to the server. [Possible SQL Server does not exist or is offline.]  When connecting to SQL Server 2005, this failure may be caused by the fact that under the default settings SQL Server does not allow remote connections." & vbCrLf & "Routine:" & fromWhere & vbCrLf
                MsgBox(sErrString, MsgBoxStyle.Information, "Message: Login Incorrect")
            Case 170001
                sErrString = "ErrNum:" & errornum & vbCrLf & "Description:" & errString & vbCrLf & "Routine:" & fromWhere
            ' Unlisted codes, including a remapped zero, are both shown and logged.
            Case Else
                sErrString = "ErrNum:" & errornum & vbCrLf & "Description:" & errString & vbCrLf & "Routine:" & fromWhere
                MsgBox(sErrString, MsgBoxStyle.Exclamation, "Error in:" & fromWhere)
        End Select

        WriteToErrorLog(sErrString)
    End Sub

    Friend Sub WriteToErrorLog(ByVal str As String)
        Try
            ' Len returns 0 for both Nothing and empty, so neither writes an entry.
            If Len(str) > 0 Then
                Dim currentCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
                ' Space(1) plus the literal space puts two spaces between the date and the time.
                Dim ErrHead As String = Common.OdessaHeader & " " & Now.ToLongDateString & " " & Space(1) & Now.ToLongTimeString & vbCrLf
                ' Each entry is the header, a blank line, the message, the culture name and a
                ' 20-dash separator.
                Dim s As String = ErrHead & vbCrLf & str & vbCrLf & "Culture: " & currentCulture.Name & vbCrLf & StrDup(20, "-") & vbCrLf
                ' True appends, so entries accumulate across calls.
                My.Computer.FileSystem.WriteAllText(Common.sAppPAth & "\ErrorLog.txt", s, True)
            End If
        Catch ex As Exception
            ' Shown, not passed to ErrHandler, whose logging would fail again without end.
            If Err.Number <> 0 Then MsgBox("ErrNum:" & Err.Number & vbCrLf & "Description:" & ex.Message, MsgBoxStyle.Exclamation, "Error in:" & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        End Try
    End Sub
End Module
