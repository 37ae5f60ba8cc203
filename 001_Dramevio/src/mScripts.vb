Imports System.Data.SqlClient

''' <summary>
''' Builds SQL text for server, database and job reports by loading named script files through
''' ReadSQLScript and putting caller values in place of single-character markers such as ?, ~ and $
''' with Replace. Most members only return the prepared query string and leave running it to the
''' caller. When a required argument is missing they return a one-column select whose value names
''' the problem. Four functions run queries themselves: the two GetSQLVersion overloads and
''' CheckPermissionLevel go through QueryString, and GetSQLText opens its own SqlDataAdapter.
''' GetSQLText reads mScriptObj.MajorVersionSQL and the nt flag, so both must be set before it is
''' called.
''' </summary>
Module mScripts

    ''' <summary>
    ''' Runs SQLVersionCheck.sql with the server, database, credentials and timeout passed in, so it
    ''' needs no connection set up beforehand. The text it reads goes through CInt: "9" gives 9, no
    ''' value gives 0, and any exception, including text CInt cannot convert, is reported to
    ''' ErrHandler with code 309 and gives -1.
    ''' </summary>
    Friend Function GetSQLVersion(ByVal db As String, ByVal Timeout As Integer, ByVal srv As String, ByVal uid As String, ByVal pwd As String, ByVal usewin As Boolean) As Integer
        ' this version is used when checking before establishing a server connection
        Try
            Dim ds As New DataSet
            Dim sBuild As String = String.Empty
            ds.Locale = New System.Globalization.CultureInfo("", False)
            ' A Nothing result from QueryString skips the read and leaves sBuild empty, so the
            ' function returns 0 rather than -1.
            ds = QueryString("checkSQLversion", ReadSQLScript("SQLVersionCheck.sql", "srv"), db, Timeout, srv, uid, pwd, usewin)
            If ds Is Nothing Then
            Else
                ' Each row overwrites sBuild, so when several rows come back only the last row's
                ' first column counts.
                For Each dr As DataRow In ds.Tables("checkSQLversion").Rows
                    sBuild = dr(0).ToString
                Next
                If ds Is Nothing Then
                Else
                    ds.Dispose()
                    ds = Nothing
                End If
            End If
            If sBuild.Length > 0 Then
                Return CInt(sBuild)
            Else
                Return 0
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(309, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
                Return -1
            End If
        End Try

    End Function

    ''' <summary>
    ''' Same version check as the overload above, but it calls QueryString with only the database
    ''' "master" and a 15 second timeout, passing no server or credentials.
    ''' </summary>
    Friend Function GetSQLVersion() As Integer
        Try
            Dim ds As New DataSet
            Dim sBuild As String = String.Empty
            ds.Locale = New System.Globalization.CultureInfo("", False)
            ds = QueryString("checkSQLversion", ReadSQLScript("SQLVersionCheck.sql", "srv"), "master", 15)

            ' When QueryString returns Nothing, no Return is reached and the function ends with
            ' the Integer default of 0, which matches the empty-result case.
            If ds Is Nothing Then
            Else
                For Each dr As DataRow In ds.Tables("checkSQLversion").Rows
                    sBuild = dr(0).ToString
                Next
                If ds Is Nothing Then
                Else
                    ds.Dispose()
                    ds = Nothing
                End If
                If sBuild.Length > 0 Then
                    Return CInt(sBuild)
                Else
                    Return 0
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(309, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
                Return -1
            End If
        End Try
    End Function


    ''' <summary>
    ''' Gets the statement text for a session id. A major version of 9 selects getSQLText.sql and
    ''' any other version selects inputBuffer.sql. A spid of zero or less returns an empty string
    ''' without querying, and every exception is passed to ErrHandler and also returns an empty
    ''' string.
    ''' </summary>
    Public Function GetSQLText(ByVal spid As Integer) As String
        Dim sText As String = String.Empty
        Try
            If spid > 0 Then
                Dim ds As New DataSet, sSQL As String = String.Empty
                Dim tText As New DataTable("SQLTEXT") : tText.Locale = Globalization.CultureInfo.InvariantCulture
                Dim ad As New SqlClient.SqlDataAdapter
                ' Pre SQL 2005 uses DBCC INPUTBUFFER
                ' SQL 2005 uses this 'over-the-top' syntax
                If mScriptObj.MajorVersionSQL = 9 Then   ' use SQL 2005 column sText
                    ' Each ? becomes the spid's digits, for example 57 replaces every ? with 57.
                    ' Because the parameter is an Integer, only digits and a sign can enter the
                    ' script.
                    sSQL = Replace(ReadSQLScript("getSQLText.sql", "srv"), "?", CStr(spid), 1, -1, CompareMethod.Binary)
                    tText.Columns.Add("sText", GetType(String))

                Else   ' Use EventInfo column in Pre-SQL 2005
                    sSQL = Replace(ReadSQLScript("inputBuffer.sql", "srv"), "?", CStr(spid), 1, -1, CompareMethod.Binary)
                    tText.Columns.Add("EventType", GetType(String))
                    tText.Columns.Add("Parameters", GetType(Integer))
                    tText.Columns.Add("EventInfo", GetType(String))
                End If
                ' The module-level nt flag chooses between the Windows-authentication and
                ' SQL-authentication connection builders for the adapter.
                If nt Then
                    ad = New SqlClient.SqlDataAdapter(sSQL, SQLConnWinAuth(30))
                Else
                    ad = New SqlClient.SqlDataAdapter(sSQL, SQLConnSQLAuth(30))
                End If

                ds.Locale = Globalization.CultureInfo.InvariantCulture
                ds.Clear() : ad.Fill(ds, "SQLTEXT")
                ' Only the EventInfo column of the first row is read. If the fill returns no rows,
                ' Rows(0) throws and the catch returns an empty string.
                sText = ds.Tables("SQLTEXT").Rows(0).Item("EventInfo").ToString
                ' returns a blank first pass, so check
                If sText Is Nothing OrElse sText.Length = 0 Then sText = "No Text Found"
                ds = Nothing : ad = Nothing
                ' CR and LF are removed separately so that both CRLF and bare LF line ends go. No
                ' space is put in their place: "SELECT 1" CRLF "FROM t" becomes "SELECT 1FROM t".
                sText = Replace(sText, vbCr, "")
                sText = Replace(sText, vbLf, "")
            End If
            Return sText
        Catch ex As SqlClient.SqlException
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Return String.Empty
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Runs IsLoginAdmin.sql against master and returns True only when the value read is "1". Any
    ''' other value, no rows, or an exception gives False, and the exception is also reported
    ''' through ErrHandler.
    ''' </summary>
    Friend Function CheckPermissionLevel() As Boolean
        ' called from the frmServerProperties form pages
        Try
            ' Assume External call always passes the right parameters
            Dim sSql As String = ReadSQLScript("IsLoginAdmin.sql", "srv"), res As Boolean = False
            Dim ds As New DataSet
            ds.Locale = New System.Globalization.CultureInfo("", False)
            ds = QueryString("isAdmin", sSql, "master", 30)
            ' only 1 row and 1 value (1, or 0)
            For Each dr As DataRow In ds.Tables(0).Rows
                ' The comparison ignores case. Each row overwrites res, so the last row decides
                ' the result.
                If String.Compare("1", dr(0).ToString, True) = 0 Then res = True Else res = False
            Next
            If ds IsNot Nothing Then ds.Dispose() : ds = Nothing
            Return res
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                Return False
            End If
        End Try
    End Function

    ' /////////////    Code Retrieval scripts     ///////////////
    '. manually change the Char("?") char at RUNTIME =  NO vb type checking here !!
    'Note: returns a QUERY Script (usually just 1 line of SQL to process from OUTSIDE)
    '     -   Never return the QUERY RESULTS from inside this class

    Friend Function KillSPID(ByVal spid As Integer) As String
        ' always check for the "?" placeholder so the problem child will be obvious upon error
        If spid <= 0 Then Return "Select 'Input param is null'"
        ' Spids of zero or less were already turned away above with the placeholder select, so
        ' only positive numbers reach the script text.
        Dim ssql As String = String.Empty, sValue As String = CStr(spid)
        ssql = ReadSQLScript("KillSPID.sql", "srv")
        ' Every ? in KillSPID.sql takes the spid, for example 57. Count -1 means all occurrences
        ' are replaced, not just the first.
        ssql = Replace(ssql, CChar("?"), sValue, 1, -1, CompareMethod.Binary)
        Return ssql
    End Function

    ''' <summary>
    ''' Puts a negative hour count in place of every ~ in GetDateRange.sql, so intHours 24 becomes
    ''' "-24". A count of zero or less returns the placeholder select instead.
    ''' </summary>
    Friend Function GetDateRange(ByVal intHours As Integer) As String
        If intHours <= 0 Then Return "Select 'Input param is null'"
        Dim sDay As String = "-" & CStr(intHours), ssql As String = String.Empty
        ssql = ReadSQLScript("GetDateRange.sql", "srv")
        ssql = Replace(ssql, CChar("~"), sDay, 1, -1, CompareMethod.Binary)
        Return ssql
    End Function

    ''' <summary>
    ''' Returns getAllObjects.sql as loaded. Nothing is substituted, so the script must run as is in
    ''' the caller's current database.
    ''' </summary>
    Friend Function getAllObjects() As String
        ' get a list of objects in a SQL Server database
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("getAllObjects.sql", "db")
        Return sSql
    End Function

    ''' <summary>
    ''' Returns TransactionLogSizes.sql unchanged for the caller to run.
    ''' </summary>
    Friend Function TransactionLogSizes() As String
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("TransactionLogSizes.sql", "srv")
        Return sSql
    End Function
    ''' <summary>
    ''' Returns CachedObjects.sql unchanged. No argument narrows the result.
    ''' </summary>
    Friend Function CachedObjects() As String
        ' Plan Cache objects
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("CachedObjects.sql", "srv")
        Return sSql
    End Function

    ''' <summary>
    ''' Returns DBAges.sql unchanged for the caller to run.
    ''' </summary>
    Friend Function DBAGE() As String
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("DBAges.sql", "srv")
        Return sSql
    End Function

    ''' <summary>
    ''' Returns dbstatus.sql unchanged.
    ''' </summary>
    Friend Function dbstatus() As String
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("dbstatus.sql", "srv")
        Return sSql
    End Function

    ''' <summary>
    ''' Returns ObjectCounts.sql unchanged for the caller to run.
    ''' </summary>
    Friend Function ObjectCounts() As String
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("ObjectCounts.sql", "db")
        Return sSql
    End Function

    ''' <summary>
    ''' obj = Nothing is True both for Nothing and for an empty string, because Visual Basic string
    ''' comparison treats them as equal. Either one returns the placeholder select. The same test
    ''' guards every string parameter below.
    ''' </summary>
    Friend Function GetObjType(ByVal obj As String) As String
        '  this returns list of all Objects by Type, in the selected database
        If obj = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("GetObjectXtype.sql", "db")
        ' obj is inserted verbatim at each ?, so any quoting the script needs must already be in
        ' the script text around the marker.
        sSql = Replace(sSql, CChar("?"), obj, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    '&&NOTE : SqlServer 2000 uses tbl_command, 2005 uses job_step_details
    '      -  Note: res sorted by Date desc
    '   This ia available from the Server - ReportsViewer object  (COMMENT)
    '-------------------------------------------------------------------------
    '
    Friend Function JobDetails(ByVal dt As String) As String
        ' The date text in dt is not parsed or reformatted. It replaces each ? exactly as passed,
        ' so its format must suit the script.
        If dt = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("Job_duration_by_step.sql", "j")
        sSql = Replace(sSql, CChar("?"), dt, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    ''' <summary>
    ''' Same substitution as JobsScheduledByDay below; only the script file differs.
    ''' </summary>
    Friend Function XJobsScheduledByDay(ByVal dt As String) As String
        If dt = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("A_Today_Jobs.sql", "j")
        sSql = Replace(sSql, CChar("?"), dt, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    ''' <summary>
    ''' Every ? in Todays_Jobs.sql becomes the dt text unchanged.
    ''' </summary>
    Friend Function JobsScheduledByDay(ByVal dt As String) As String
        If dt = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("Todays_Jobs.sql", "j")
        sSql = Replace(sSql, CChar("?"), dt, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    ''' <summary>
    ''' Every ? in jobOverlap.sql becomes the dt text. An empty or Nothing dt returns the
    ''' placeholder select.
    ''' </summary>
    Friend Function OverlappingJobs(ByVal dt As String) As String
        If dt = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("jobOverlap.sql", "j")
        sSql = Replace(sSql, CChar("?"), dt, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    ''' <summary>
    ''' Only FirstDay is tested. A Date compared with Nothing means the default date, so a LastDay
    ''' left at its default is still formatted and used.
    ''' </summary>
    Friend Function JobMonthlyAvg(ByVal FirstDay As Date, ByVal LastDay As Date) As String
        If FirstDay = Nothing Then Return "Select 'Input param is null'"
        ' In a custom format "/" is the culture's date separator. MM/dd/yyyy puts the month first,
        ' so the first of March becomes 03/01 followed by the year.
        Dim dtFromDate As String = Format(FirstDay, "MM/dd/yyyy")
        Dim dtToDate As String = Format(LastDay, "MM/dd/yyyy")
        'called from window form; pass start and end of month
        dtFromDate = Replace(dtFromDate, "\", "/")
        dtToDate = Replace(dtToDate, "\", "/")
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("Job_Monthly_Avg.sql", "j")
        ' ? takes the start date and $ the end date. Each marker replaces all of its occurrences
        ' in Job_Monthly_Avg.sql.
        sSql = Replace(sSql, CChar("?"), dtFromDate, 1, -1, CompareMethod.Binary)
        sSql = Replace(sSql, CChar("$"), dtToDate, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    ' /////////////////////////////////////////////////////
    'NOTE : currently only works on SQL Server tables
    ' *****    Includes Primary/Foreign/Check constraints
    '  //////////////////////////////////////////////////
    Friend Function TableConstraints() As String
        ' Returns TableConstraints.sql unchanged. No table name is substituted, so the script
        ' covers the whole current database.
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("TableConstraints.sql", "db")
        Return sSql
    End Function

    ''' <summary>Get Caption for the View</summary>
    ''' <param name="pname">THE Table NAME  </param>
    ''' <returns>Caption for a Row </returns>
    ''' <remarks>NOTE: sysproperties is updated through EM Enterprise Manager (msdb.dbo.sysproperties</remarks>
    ''' 
    Friend Function ViewExtProp(ByVal pname As String, ByVal ObjOwner As String) As String
        ' returns a ROWSET of Caption that describes the supplied TABLENAME
        If pname = Nothing Then Return "Select 'Input param is null'"
        ' Only pname is checked for Nothing or empty. ObjOwner goes straight into the ~ markers.
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("vw_description.sql", "db")
        ' ? takes the view name and ~ its owner, which lets the script tell apart objects of the
        ' same name under different owners.
        sSql = Replace(sSql, CChar("?"), pname, 1, -1, CompareMethod.Binary)
        sSql = Replace(sSql, CChar("~"), ObjOwner, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    ''' <summary>Get Caption for the Table (may be used as column headers) </summary>
    ''' <param name="pname">THE TABLE NAME  </param>
    ''' <returns>Caption for a Row </returns>
    ''' <remarks>NOTE: sysproperties is updated through EM Enterprise Manager (msdb.dbo.sysproperties</remarks>
    ''' 
    Friend Function TableExtProp(ByVal pname As String, ByVal ObjOwner As String) As String
        ' returns a ROWSET of Caption that describes the supplied TABLENAME
        If pname = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("tbl_description.sql", "db")
        ' Same two-marker pattern as ViewExtProp, applied to tbl_description.sql: ? gets the table
        ' name and ~ the owner.
        sSql = Replace(sSql, CChar("?"), pname, 1, -1, CompareMethod.Binary)
        sSql = Replace(sSql, CChar("~"), ObjOwner, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function TableSchema1(ByVal pname As String, ByVal ObjOwner As String) As String
        ' Returns TableSchema.sql with ? set to the table name and ~ to the owner. An empty name
        ' gives the placeholder select.
        If pname = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("TableSchema.sql", "db")
        sSql = Replace(sSql, CChar("?"), pname, 1, -1, CompareMethod.Binary)
        sSql = Replace(sSql, CChar("~"), ObjOwner, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    ''' <summary>
    ''' Only the view name is substituted here. The script itself has to resolve the owner.
    ''' </summary>
    Friend Function ViewRPT(ByVal pname As String) As String
        ' expects the VIEW NAME, takes in account it's OWNER OBJECT
        If pname = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("ViewRPT.sql", "db")
        sSql = Replace(sSql, CChar("?"), pname, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function FunctionParamsRPT(ByVal fname As String) As String
        'requires a valid xFunction name
        If fname = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        ' Each ? in UDF_Params.sql becomes fname unchanged.
        sSql = ReadSQLScript("UDF_Params.sql", "db")
        sSql = Replace(sSql, CChar("?"), fname, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function ProcParamsRPT(ByVal pname As String) As String
        '  get the Procedure Param list of supplied object
        If pname = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        ' Each ? in ProcParamsRPT.sql becomes the procedure name passed in.
        sSql = ReadSQLScript("ProcParamsRPT.sql", "db")
        sSql = Replace(sSql, CChar("?"), pname, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function ProcTextRPT(ByVal pname As String) As String
        ' Returns ProcTextRPT.sql with every ? set to pname, or the placeholder select when pname
        ' is empty.
        If pname = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("ProcTextRPT.sql", "db")
        sSql = Replace(sSql, CChar("?"), pname, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function TableIndexes(ByVal tbl As String) As String
        ' all Index definitions for the selected TABLENAME
        If tbl = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        ' Each ? in TableIndexes.sql becomes the table name.
        sSql = ReadSQLScript("TableIndexes.sql", "db")
        sSql = Replace(sSql, CChar("?"), tbl, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function BackupHist(ByVal daysBack As String) As String
        ' daysBack is a String, so the value is not checked for being a number. "7" replaces each
        ' ? exactly as given.
        If daysBack = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("ListBackups.sql", "srv")
        sSql = Replace(sSql, CChar("?"), daysBack, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function TableCreateDate(ByVal tbl As String) As String
        ' takes in the TABLENAME; the QUERY retrieves an OBJECT ID
        If tbl = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        ' Each ? in TableCreateDate.sql becomes the table name. The lookup of the object itself
        ' happens inside the script.
        sSql = ReadSQLScript("TableCreateDate.sql", "db")
        sSql = Replace(sSql, CChar("?"), tbl, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function TableSize(ByVal tbl As String) As String
        ' Returns TableSize.sql with each ? set to tbl, or the placeholder select when tbl is
        ' empty.
        If tbl = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("TableSize.sql", "db")
        sSql = Replace(sSql, CChar("?"), tbl, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function Triggers(ByVal tbl As String) As String
        ' return a list of TRIGGERS for each TABLE
        If tbl = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        ' Each ? in Triggers.sql becomes the table name.
        sSql = ReadSQLScript("Triggers.sql", "db")
        sSql = Replace(sSql, CChar("?"), tbl, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function FindForeignKeyTable(ByVal tbl As String) As String
        ' return a list of Foreign Key Tables
        If tbl = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        ' Each ? in FindForeignKeyTable.sql becomes the table name passed in.
        sSql = ReadSQLScript("FindForeignKeyTable.sql", "db")
        sSql = Replace(sSql, CChar("?"), tbl, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function
    Friend Function ObjectDependsOn(ByVal tbl As String) As String
        ' show Foreign Key Dependencies
        '(place a report in the Tables Group = "Index/RI/Triggers" report folder)
        If tbl = Nothing Then Return "Select 'Input param is null'"
        ' Returns ObjectDependsOn.sql with every ? set to tbl.
        Dim sSql As String = String.Empty
        sSql = ReadSQLScript("ObjectDependsOn.sql", "db")
        sSql = Replace(sSql, CChar("?"), tbl, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function TableDefaults(ByVal tbl As String) As String
        If tbl = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        ' Each ? in TableDefaults.sql becomes the table name. An empty name gives the placeholder
        ' select.
        sSql = ReadSQLScript("TableDefaults.sql", "db")
        sSql = Replace(sSql, CChar("?"), tbl, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

    Friend Function TableRules(ByVal tbl As String) As String
        If tbl = Nothing Then Return "Select 'Input param is null'"
        Dim sSql As String = String.Empty
        ' Last of the single-marker loaders: each ? in TableRules.sql becomes tbl, and the caller
        ' runs the returned text.
        sSql = ReadSQLScript("TableRules.sql", "db")
        sSql = Replace(sSql, CChar("?"), tbl, 1, -1, CompareMethod.Binary)
        Return sSql
    End Function

End Module
