Imports System.Text
Imports System.IO
Imports System.Data.SqlClient
Imports System.Math

Module mHTML

    ''' <summary>
    ''' Writes one report file named sTitle for database db, streaming each table's three sections
    ''' straight to disk while a frmStatus window shows progress. The size query picks the tables,
    ''' and each table then runs its own index and key queries, all with the same db and 30
    ''' arguments.
    ''' </summary>
    Friend Sub RunTableDetail(ByVal sTitle As String, ByVal db As String)
        ' Declared outside the Try so the Catch block can close the file and the status form when
        ' any step fails.
        Dim fs As FileStream = Nothing
        Dim srfp As StreamWriter = Nothing
        Dim fStat As frmStatus = Nothing
        Try
            Dim sHTML As StringBuilder
            Dim dsIndexWhereT2C As DataSet
            Dim dsTableSize As DataSet
            Dim dsPrimaryKey As DataSet
            Dim tableName As String
            Dim prgbar As ProgressBar
            Dim r As DataRow
            Dim filename As String
            Dim ro As DataRow
            Dim pk As DataRow

            dsTableSize = New DataSet("ts")
            dsTableSize.Locale = System.Globalization.CultureInfo.InvariantCulture

            sHTML = New StringBuilder
            sHTML.Length = 0

            '/* DELETE OLD FILE --------------------------------------------*/
            If File.Exists(sAppPAth & My.Settings.tempfolderpath & "\" & sTitle) Then
                ' The old file is removed first because the stream below opens in Append mode;
                ' without the delete, a new run would add its report after the previous one.
                Kill(sAppPAth & My.Settings.tempfolderpath & "\" & sTitle)
            End If
            '/* CREATE HTML FILE -------------------------------------------*/
            fs = New FileStream(sAppPAth & My.Settings.tempfolderpath & "\" & sTitle, FileMode.Append)
            srfp = New StreamWriter(fs)
            '/* BUFFER OUP OF T HREAD----------------------------------------*/
            sHTML.Append("<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN > ")
            sHTML.Append("<html>")
            sHTML.Append("<head>")
            sHTML.Append("<meta http-equiv=Content-Type content=text/html; charset=utf-8> ")
            sHTML.Append("<title>Table Report</title></head>")
            sHTML.Append("<body>")
            sHTML.Append("<hr>")
            sHTML.Append("<blockquote><p><font color=#AE5700 size=4 face=Verdana, Arial, Helvetica, sans-serif>" & "Table Details for:" & db & "</font></p></blockquote>")
            ' The page head and title heading are written before the loop, so a run that fails
            ' part way still leaves a readable start of the report.
            srfp.Write(sHTML)
            sHTML.Length = 0
            '/* START AN INDENTED SECTION FOR TABLE LISTS----------------*/
            srfp.Write("<blockquote>")
            If Not sHTML Is Nothing Then sHTML = Nothing

            '/* LOAD TABLESIZE INFO -------------------------------------*/
            dsIndexWhereT2C = Nothing
            dsPrimaryKey = Nothing

            ' Holds one row per table with the Rows, space and percent columns that the loop reads
            ' later.
            dsTableSize = QueryString("ts", ReadSQLScript("tbl_size_percent.sql", "db"), db, 30)
            Dim sb As New StringBuilder
            sb.Length = 0

            Dim strTitle As String = String.Empty
            Dim strRows As String = String.Empty
            Dim strDataSpace As String = String.Empty
            Dim strIndexSpace As String = String.Empty
            Dim strTotalSpace As String = String.Empty
            Dim strPercent As String = String.Empty
            Dim strInxName As String = String.Empty
            Dim strInxType As String = String.Empty
            Dim strInxRows As String = String.Empty
            Dim strFillFactor As String = String.Empty
            Dim strPageCount As String = String.Empty
            Dim strPrimaryKeyColumn As String = String.Empty
            Dim strForeignKeyTable As String = String.Empty
            Dim strForeignKeyColumn As String = String.Empty

            Dim tempTableList As New ArrayList(1)
            tempTableList.Add("Table")
            Dim dtTables As DataTable
            ' The loop reads the size columns from these rows, not from dsTableSize, so the rows
            ' returned by SelectDistinct have to carry those columns as well as Table.
            dtTables = SelectDistinct(dsTableSize.Tables(0), tempTableList)
            dtTables.Locale = System.Globalization.CultureInfo.InvariantCulture

            Dim numTables As Integer = dtTables.Rows.Count
            Dim t As Integer = 0

            ' The form is shown and given a DoEvents pass before any per-table query runs, so it
            ' appears before the first slow query.
            fStat = New frmStatus(numTables)

            fStat.Show()
            Application.DoEvents()
            fStat.ProgressBar1.Maximum = numTables
            fStat.ProgressBar1.Step = 1

            ' Each table adds a size table, an index table and a key table to the file, in that
            ' order, and the file is written after each section.
            For Each ro In dtTables.Rows
                t += 1
                sb.Length = 0
                prgbar = fStat.ProgressBar1
                ' The bar rises by one per table, so it reaches the numTables Maximum on the last
                ' table.
                prgbar.Value += 1

                ' Values are trimmed and inserted into the HTML as they come back from the query.
                strTitle = LTrim(RTrim(ro("Table")))
                fStat.Label2.Text = strTitle
                strRows = LTrim(RTrim(ro("Rows")))
                strDataSpace = LTrim(RTrim(ro("Data Space Used")))
                strIndexSpace = LTrim(RTrim(ro("Index Space Used")))
                strTotalSpace = LTrim(RTrim(ro("Total Size")))
                ' NULL (empty here) when no table of the database holds any data yet.
                strPercent = LTrim(RTrim(ro("Percent of Database").ToString))

                '/* TABLE INFO-------------------------------------------------*/
                sb.Append("<table width=90% border=1 cellpadding=0 cellspacing=0 bordercolor=#000000>")
                sb.Append("<tr>")
                sb.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Table</font></strong></td>")
                sb.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Rows</font></strong></td>")
                sb.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Data</font></strong></td>")
                sb.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Index</font></strong></td>")
                sb.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Total</font></strong></td>")
                sb.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Percent of Database</font></strong></td>")
                sb.Append("</tr>")
                sb.Append("<tr>")
                sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strTitle & "</font></td>")
                sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strRows & "</font></td>")
                sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strDataSpace & "(mb)</font></td>")
                sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strIndexSpace & "(mb)</font></td>")
                sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strTotalSpace & " (mb)</font></td>")
                sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strPercent & "%</font></td>")
                sb.Append("</tr>")
                sb.Append("<br />")
                srfp.Write(sb.ToString())
                sb.Length = 0

                'LOAD INDEXES---------------------------------------------------------------------------
                tableName = Replace(Replace(strTitle, "[", ""), "]", "")
                dsIndexWhereT2C = New DataSet("idxDS")
                dsIndexWhereT2C.Locale = System.Globalization.CultureInfo.InvariantCulture
                ' Every "?" in the script text is replaced with the bare table name before the
                ' query runs.
                dsIndexWhereT2C = QueryString("idxDS", Replace(ReadSQLScript("tbl_index_info.sql", "db"), "?", tableName), db, 30)
                sb.Append("<table width=90% border=1 cellpadding=0 cellspacing=0 bordercolor=#FFFFFF>")
                sb.Append("<tr>")
                sb.Append("<td width=40% vAlign=top align=left bgcolor=#E1E3E6><strong><font size=2 face=Arial, Helvetica, sans-serif>Index</font></strong></td>")
                sb.Append("<td width=20% vAlign=top align=left bgcolor=#E1E3E6><strong><font size=2 face=Arial, Helvetica, sans-serif>Type</font></strong></td>")
                sb.Append("<td width=5% vAlign=top align=left bgcolor=#E1E3E6><strong><font size=2 face=Arial, Helvetica, sans-serif>Indexed Rows</font></strong></td>")
                sb.Append("<td width=5% vAlign=top align=left bgcolor=#E1E3E6><strong><font size=2 face=Arial, Helvetica, sans-serif>Fill Factor</font></strong></td>")
                sb.Append("<td width=5% vAlign=top align=left bgcolor=#E1E3E6><strong><font size=2 face=Arial, Helvetica, sans-serif># of Pages</font></strong></td>")
                sb.Append("</tr>")
                ' The "None" row appears only when the query returns no rows. If rows come back
                ' but none match this table, the section keeps only its header row.
                If dsIndexWhereT2C.Tables("idxDS").Rows.Count > 0 Then
                    For Each r In dsIndexWhereT2C.Tables(0).Rows
                        tableName = LTrim(RTrim(r("Table")))
                        fStat.Label1.Text = "Scanning Indexes..."
                        ' Case-insensitive match against the bare name, so only index rows for the
                        ' current table are written, whatever else the script returns.
                        If String.Compare(tableName, Replace(Replace(strTitle, "[", ""), "]", ""), True) = 0 Then
                            strInxName = LTrim(RTrim(r("Index Name")))
                            strInxType = LTrim(RTrim(r("Index Type")))
                            strInxRows = LTrim(RTrim(r("Indexed Rows")))
                            strFillFactor = LTrim(RTrim(r("Fill Factor")))
                            strPageCount = LTrim(RTrim(r("Number of Pages")))
                            sb.Append("<tr>")
                            sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strInxName & "</font></td>")
                            sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strInxType & "</font></td>")
                            sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strInxRows & "</font></td>")
                            sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strFillFactor & "</font></td>")
                            sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strPageCount & "</font></td>")
                            sb.Append("</tr>")
                            srfp.Write(sb.ToString())
                            sb.Length = 0
                        End If
                        ' Stops only the index rows; the key section for this table still runs,
                        ' and the table loop ends at the check further down.
                        If blnCancel Then Exit For
                    Next
                Else
                    sb.Append("<tr>")
                    sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & "None" & "</font></td>")
                    sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & "" & "</font></td>")
                    sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & "" & "</font></td>")
                    sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & "" & "</font></td>")
                    sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & "" & "</font></td>")
                    sb.Append("</tr>")
                    srfp.Write(sb.ToString())
                    sb.Length = 0
                End If

                Application.DoEvents()

                ' The same bare name is the placeholder value for the key script.
                filename = Replace(Replace(strTitle, "[", ""), "]", "")

                ' PRIMARY and FOREIGN KEY ------------------------------------------------------------
                sb.Append("<table width=90% border=1 cellpadding=0 cellspacing=0 bordercolor=#FFFFFF>")
                sb.Append("<tr>")
                sb.Append("<td width=40% vAlign=top align=left bgcolor=#E1E3E6><strong><font size=2 face=Arial, Helvetica, sans-serif>Primary Key Column</font></strong></td>")
                sb.Append("<td width=20% vAlign=top align=left bgcolor=#E1E3E6><strong><font size=2 face=Arial, Helvetica, sans-serif>Foreign Key Table</font></strong></td>")
                sb.Append("<td width=20% vAlign=top align=left bgcolor=#E1E3E6><strong><font size=2 face=Arial, Helvetica, sans-serif>Foreign Key Column</font></strong></td>")
                sb.Append("</tr>")

                If dsPrimaryKey Is Nothing Then
                    dsPrimaryKey = New DataSet("fk")
                    dsPrimaryKey.Locale = System.Globalization.CultureInfo.InvariantCulture
                End If
                ' The new DataSet made just above is replaced by the query result, which becomes
                ' the one that is disposed at the end of this iteration.
                dsPrimaryKey = QueryString("fk", Replace(ReadSQLScript("TableDetail_PK.sql", "db"), "?", filename), db, 30)
                If dsPrimaryKey.Tables("fk").Rows.Count > 0 Then
                    For Each pk In dsPrimaryKey.Tables(0).Rows
                        fStat.Label1.Text = "Primary and Foreign Keys..."
                        strPrimaryKeyColumn = LTrim(RTrim(pk("Primary Key Column")))
                        strForeignKeyTable = LTrim(RTrim(pk("Foreign Key Table")))
                        strForeignKeyColumn = LTrim(RTrim(pk("Foreign Key Column")))
                        Application.DoEvents()
                        sb.Append("<tr>")
                        sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strPrimaryKeyColumn & "</font></td>")
                        sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strForeignKeyTable & "</font></td>")
                        sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & strForeignKeyColumn & "</font></td>")
                        sb.Append("</tr>")
                        srfp.Write(sb.ToString())
                        sb.Length = 0
                        If blnCancel Then Exit For
                    Next
                Else
                    sb.Append("<tr>")
                    sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & "None" & "</font></td>")
                    sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & "" & "</font></td>")
                    sb.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & "" & "</font></td>")
                    sb.Append("</tr>")
                    srfp.Write(sb.ToString())
                    sb.Length = 0
                End If

                ' Key results are released after each table, so only one table's key rows are held
                ' at a time.
                If Not dsPrimaryKey Is Nothing Then
                    dsPrimaryKey.Dispose()
                    dsPrimaryKey = Nothing
                End If

                fStat.ProgressBar1.Step = 1
                Application.DoEvents()

                fStat.Label1.Text = "Loading Table " & strTitle & "..."
                ' A cancel ends the loop after the current table is finished. The closing tags are
                ' still written and the partial report is still opened.
                If blnCancel Then Exit For
                sb.Length = 0
            Next

            sb.Append("</body>")
            sb.Append("</html>")
            srfp.Write(sb.ToString())
            sb.Length = 0

            If Not dsTableSize Is Nothing Then
                dsTableSize.Dispose()
                dsTableSize = Nothing
            End If

            If Not dsIndexWhereT2C Is Nothing Then
                dsIndexWhereT2C.Dispose()
                dsIndexWhereT2C = Nothing
            End If

            If Not dsPrimaryKey Is Nothing Then
                dsPrimaryKey.Dispose()
                dsPrimaryKey = Nothing
            End If

            ' The writer is closed before its FileStream so buffered text is flushed to the file
            ' first.
            srfp.Close()
            fs.Close()
            fStat.Close()

            ' The URL is built only after the file is confirmed to exist, with forward slashes in
            ' the path.
            If File.Exists(sAppPAth & My.Settings.tempfolderpath & "/" & sTitle) Then
                Dim fileUrl As String = "file:///" & sAppPAth & My.Settings.tempfolderpath & "/" & sTitle
                ProcessOpen(fileUrl)
            End If

        Catch ex As Exception
            ' Errors are reported with this method's name; no closing tags are written, so the
            ' file ends where the failure happened.
            If Not Err.Number = 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            ' A failed query or read still releases the file and closes the status form.
            If Not srfp Is Nothing Then srfp.Close()
            If Not fs Is Nothing Then fs.Close()
            If Not fStat Is Nothing Then fStat.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Starts the connection statistics report. FileMode.Create truncates any earlier report, so
    ''' this has to run before BuildHtmlTable appends to the same path.
    ''' </summary>
    Friend Sub CreateBaseFile()
        Try
            Dim fs As FileStream
            Dim rfp As StreamWriter
            Dim sHTML As New StringBuilder

            sHTML.Length = 0
            ' This path must match the one AppendData and BuildHtmlTable use, since those calls
            ' add to this file.
            fs = New FileStream(sAppPAth & My.Settings.cnnstatspath, FileMode.Create)
            rfp = New StreamWriter(fs)

            sHTML.Append("<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN > ")
            sHTML.Append("<html>")
            sHTML.Append("<head>")
            sHTML.Append("<title>Connection Statistics</title>")
            sHTML.Append("<meta http-equiv=Content-Type content=text/html> ")
            sHTML.Append("</head>")
            sHTML.Append("<body>")
            sHTML.Append("<p><font face=Arial, Helvetica, sans-serif><strong><font size=3>User Connection Statistics</font></strong><br>")
            ' The timestamp uses the current culture's long date and time formats.
            sHTML.Append("<font size=2>Report generated on: " & Now.ToLongDateString & Space(1) & Now.ToLongTimeString & "<br>")
            sHTML.Append("</font></font></p>")

            ' Body and html stay open here; the table and the closing tags are appended by
            ' BuildHtmlTable.
            rfp.Write(sHTML.ToString())

            If Not rfp Is Nothing Then rfp.Close()
            If Not fs Is Nothing Then fs.Close()
            If Not sHTML Is Nothing Then
                sHTML.Length = 0
                sHTML = Nothing
            End If

        Catch ex As Exception
            If Not Err.Number = 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a grouped table of UCds rows to the statistics file, in chunks of about ten rows,
    ''' then opens the file. Column 1 is used as the database group, column 0 as the host group, and
    ''' columns 2 to 11 as the ten data cells.
    ''' </summary>
    Friend Sub BuildHtmlTable(ByVal UCds As DataSet)
        Dim sHTML As New StringBuilder

        sHTML.Length = 0

        ' The row count sets the status form total and the "of N" figure in the progress label.
        Dim totPageCount As Integer = UCds.Tables(0).Rows.Count
        Dim statusF As New frmStatus(totPageCount)
        statusF.Show()
        Application.DoEvents()
        statusF.ProgressBar1.Step = 1
        ' pbVal is module-level, so it is reset here before it counts rows for this run.
        pbVal = 0
        Try
            'START TABLE AND THEN INSERT COLUMN HEADERS----------------------------------------------------------------------------------------------------------
            sHTML.Append("<table width=100% border=1 cellspacing=0 bordercolor=#CCCCCC>")
            sHTML.Append("<tr>")
            sHTML.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Database</font></strong></td>")
            sHTML.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Host</font></strong></td>")
            sHTML.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Program</font></strong></td>")
            sHTML.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Login</font></strong></td>")
            sHTML.Append("<td width=35% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>I/O</font></strong></td>")
            sHTML.Append("<td width=35% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>CPU</font></strong></td>")
            sHTML.Append("<td width=25% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Memory(mb)</font></strong></td>")
            sHTML.Append("<td width=35% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Locks</font></strong></td>")
            sHTML.Append("<td width=45% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Minutes</font></strong></td>")
            sHTML.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>SQL Statement</font></strong></td>")
            sHTML.Append("</tr>")
            ' The header row goes to the file on its own before any data row is built.
            AppendData(sHTML.ToString())
            sHTML.Length = 0

            Dim r As DataRow
            Dim counter As Integer
            Dim lastdb As String = String.Empty
            Dim lastHostName As String = String.Empty
            ' Flush threshold: counter starts at 0, so the first flush happens on the row where
            ' counter is 10 (the eleventh row), then the threshold moves to 20, 30 and so on.
            Dim totrowspercycle As Integer = 10

            If Not UCds Is Nothing Then
                sHTML.Append("<tr>")
                For Each r In UCds.Tables(0).Rows
                    ' The flag is cleared so the next report does not stop at once. Leaving here
                    ' skips the closing tags, the disposal of UCds and the browser launch; the
                    ' status form is closed.
                    If blnCancel Then
                        blnCancel = False
                        statusF.Close()
                        MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        statusF.ProgressBar1.Value = pbVal
                        pbVal = pbVal + 1
                        statusF.ProgressBar1.PerformStep()
                        Application.DoEvents()
                        statusF.Label2.Text = "Processing Data Row: " & pbVal & " of " & totPageCount
                    End If
                    ' A database header row is added whenever column 1 differs, ignoring case,
                    ' from the previous row. Rows sorted by database then host get one header per
                    ' group; unsorted rows repeat headers.
                    If String.Compare(lastdb, r(1).ToString, True, Globalization.CultureInfo.InvariantCulture) <> 0 Then
                        sHTML.Append("<tr>")
                        sHTML.Append("</tr>")
                        sHTML.Append("<tr>")
                        sHTML.Append("<td bgcolor='#FFFFFF' vAlign=top align=left colspan=10><b><font color='#000000' font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(1).ToString) & "</font></b></td>")
                        lastdb = r(1).ToString
                        sHTML.Append("</tr>")
                    End If

                    ' Same rule for the host in column 0. It is checked after the database, so a
                    ' new database row also shows its host header even if the host name is
                    ' unchanged.
                    If String.Compare(lastHostName, r(0).ToString, True, Globalization.CultureInfo.InvariantCulture) <> 0 Then
                        sHTML.Append("<tr>")
                        sHTML.Append("</tr>")
                        sHTML.Append("<tr>")
                        sHTML.Append("<td bgcolor='#d3f2c9' vAlign=top align=left colspan=10><b><font size=2 font color='#000000' face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(0).ToString) & "</font></b></td>")
                        lastHostName = r(0).ToString
                        sHTML.Append("</tr>")
                    End If

                    ' A row whose column 2 is DBNull adds no data cells and appears only through
                    ' any group headers it triggered.
                    If Not IsDBNull(r(2)) Then
                        sHTML.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(2).ToString) & "</font></td>")
                        sHTML.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(3).ToString) & "</font></td>")
                        sHTML.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(4).ToString) & "</font></td>")
                        sHTML.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(5).ToString) & "</font></td>")
                        sHTML.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(6).ToString) & "</font></td>")
                        sHTML.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(7).ToString) & "</font></td>")
                        sHTML.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(8).ToString) & "</font></td>")
                        sHTML.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(9).ToString) & "</font></td>")
                        sHTML.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(10).ToString) & "</font></td>")
                        sHTML.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(r(11).ToString) & "</font></td>")
                        sHTML.Append("</tr>")
                    End If

                    ' Writing every ten rows keeps the StringBuilder small, and because AppendData
                    ' reopens the file each time, the rows already written stay on disk if a later
                    ' row fails.
                    If counter = totrowspercycle Then
                        AppendData(sHTML.ToString())
                        sHTML.Length = 0
                        totrowspercycle += 10
                    End If
                    counter += 1
                Next

                ' Writes whatever rows remain since the last flush; with fewer than eleven rows
                ' this is the only data write.
                AppendData(sHTML.ToString())
                sHTML.Length = 0

                ' An empty ten-cell row is added after the data rows and before the closing tags.
                sHTML.Append("<tr>")
                sHTML.Append("<td></td>")
                sHTML.Append("<td></td>")
                sHTML.Append("<td></td>")
                sHTML.Append("<td></td>")
                sHTML.Append("<td></td>")
                sHTML.Append("<td></td>")
                sHTML.Append("<td></td>")
                sHTML.Append("<td></td>")
                sHTML.Append("<td></td>")
                sHTML.Append("<td></td>")
                sHTML.Append("</tr>")

                ' The closing body and html tags from AddClosingHTML are appended right after this
                ' row.
                AppendData(sHTML.ToString())

                'END TABLE AND PROCESS DOCUMENT--------------------------------------------------------------------------------------------------------------------
                AppendData(AddClosingHTML())

                If Not UCds Is Nothing Then UCds.Dispose()
                sHTML.Length = 0
                statusF.Label2.Text = "Build Page..."
            End If

            ' The file is opened even when UCds is Nothing; it then holds only the head and the
            ' header row.
            Dim doc As String = "file:///" & sAppPAth & My.Settings.cnnstatspath
            ProcessOpen(doc)

            statusF.Close()

            If Not statusF Is Nothing Then statusF.Dispose()

        Catch ex As Exception
            If Not Err.Number = 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the statistics file in Append mode, writes one chunk and closes it again, so the file
    ''' is not held open between calls. On failure the error is reported, this chunk is lost, and
    ''' the caller carries on.
    ''' </summary>
    Private Sub AppendData(ByVal str As String)
        Dim fs As FileStream = Nothing
        Dim srfp As StreamWriter = Nothing
        Try

            fs = New FileStream(sAppPAth & My.Settings.cnnstatspath, FileMode.Append)
            srfp = New StreamWriter(fs)

            'APPEND BODY OF THREAD -------------------------------------
            srfp.Write(str)
            If Not srfp Is Nothing Then srfp.Close()
            If Not fs Is Nothing Then fs.Close()

        Catch ex As Exception
            If Not Err.Number = 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            If Not srfp Is Nothing Then srfp.Close()
            If Not fs Is Nothing Then fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads a delimited text file one line per record, loads each record into a clsBLDT instance,
    ''' writes the wait-time report through it and opens the resulting HTML file.
    ''' </summary>
    Friend Sub GenWT_Report(ByVal filepath As String)
        Try

            Dim b As New clsBLDT
            Dim filePath_ As String = String.Empty

            Dim waitType As String = String.Empty
            Dim waitTime As String = String.Empty
            Dim DBName As String = String.Empty
            Dim program As String = String.Empty
            Dim sqlTEXT As String = String.Empty
            Dim percenttotal As String = String.Empty
            Dim stmtSubstring As String = String.Empty
            Dim sql As String = String.Empty

            'Fill table
            Dim sr As StreamReader = Nothing
            Dim col As String()
            Dim str As String

            Try
                ' The reader is declared outside the inner Try so the inner Catch can close it.
                sr = New StreamReader(filepath)
                str = String.Empty

                Do
                    str = sr.ReadLine
                    If str Is Nothing Then Exit Do
                    ' Each line is split on a fixed five-character separator built from character
                    ' codes, with no limit on the number of parts.
                    col = Split(str, Chr(40) & Chr(42) & Chr(62) & Chr(55) & Chr(41), -1)
                    waitType = col(0)
                    waitTime = col(1)
                    DBName = col(2)
                    program = col(3)
                    sqlTEXT = col(4)
                    percenttotal = col(5)
                    stmtSubstring = col(6)
                    ' Each line needs at least eight fields. A shorter line raises an index error
                    ' that ends reading, and the rows loaded before it are kept.
                    sql = col(7)
                    Array.Clear(col, 0, 0)
                    'Adds data to table 

                    With b
                        ' Fields go to LoadTable in file order: wait type, wait time, database,
                        ' program, SQL text, percent of total, statement substring, SQL.
                        .LoadTable(waitType, waitTime, DBName, program, sqlTEXT, percenttotal, stmtSubstring, sql)
                    End With
                Loop Until str Is Nothing
                If Not sr Is Nothing Then
                    sr.Close()
                    sr = Nothing
                End If
            Catch ex As Exception
                ' Errors while reading are reported and swallowed, so the report below is still
                ' generated from whatever rows were loaded. The file is closed all the same.
                If Not Err.Number = 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
                If Not sr Is Nothing Then sr.Close()
            End Try

            ' NewHTMLfileName is read only after WriteOutXML has run, and that value is what
            ' ProcessOpen receives.
            b.WriteOutXML("WaitTimeReport")

            filePath_ = b.NewHTMLfileName

            'Display the Report data
            Dim doc As String = "file:///" & filePath_
            ProcessOpen(doc)

            ' The loaded rows are cleared and the object is disposed after the report has been
            ' handed to ProcessOpen.
            If Not b Is Nothing Then
                b.ClearTable()
                b.Dispose()
                b = Nothing
            End If

        Catch ex As Exception
            If Not Err.Number = 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Splits a count of seconds into days, hours, minutes and seconds and joins them with labels
    ''' chosen by UpFormat: 0 and any value other than 1 or 2 give short letters, 1 gives a
    ''' clock-style form, and 2 gives words. On error it returns an empty string.
    ''' </summary>
    Friend Function Duration(ByVal TotalSeconds As Long, ByVal UpFormat As Integer) As String
        If UpFormat = 0 Then
            UpFormat = 0
        End If

        Try
            ' For a Long, Nothing is 0, so an input of zero is formatted as one second, for
            ' example "0h 0m 1s" with format 0.
            If TotalSeconds = Nothing OrElse TotalSeconds = Nothing Then
                TotalSeconds = 1
            End If

            'All variables to zero
            Dim Seconds As Double = 0
            Dim Minutes As Double = 0
            Dim Hours As Double = 0
            Dim Days As Double = 0

            Dim DayFormat As String = String.Empty
            Dim HourFormat As String = String.Empty
            Dim MinuteFormat As String = String.Empty
            Dim SecondFormat As String = String.Empty
            Dim CompString As Double

            'Take away days
            Seconds = Int(TotalSeconds Mod 60)
            Minutes = Int((TotalSeconds \ 60) Mod 60)
            Hours = Int((TotalSeconds \ 3600) Mod 24)
            Days = Int(TotalSeconds \ 3600 \ 24)

            'Choose which time format to use
            Select Case UpFormat
                Case 0
                    DayFormat = "d "
                    HourFormat = "h "
                    MinuteFormat = "m "
                    SecondFormat = "s"
                Case 1

                    If Days = 1 Then
                        DayFormat = " day, "
                    Else
                        DayFormat = " days, "
                    End If
                    HourFormat = ":"
                    MinuteFormat = ":"
                    SecondFormat = ""
                Case 2
                    If Days = 1 Then
                        DayFormat = " day "
                    Else
                        DayFormat = " days, "
                    End If
                    If Hours = 1 Then
                        HourFormat = "hr "
                    Else
                        HourFormat = "hrs "
                    End If
                    If Minutes = 1 Then
                        MinuteFormat = "min "
                    Else
                        MinuteFormat = "mins "
                    End If
                    If Seconds = 1 Then
                        SecondFormat = "sec "
                    Else
                        SecondFormat = "secs"
                    End If
                Case Else
                    DayFormat = "d "
                    HourFormat = "h "
                    MinuteFormat = "m "
                    SecondFormat = "s"
            End Select
            CompString = Days
            'No days if less than 1
            If CompString = 0 Then
                Duration = FormatNumber(Hours, 0, TriState.True, TriState.False, TriState.True) & HourFormat & FormatNumber(Minutes, 0, TriState.True, TriState.False, TriState.True) & MinuteFormat & FormatNumber(Seconds, 0, TriState.True, TriState.False, TriState.True) & SecondFormat
            Else
                Duration = Days & DayFormat & FormatNumber(Hours, 0, TriState.True, TriState.False, TriState.True) & HourFormat & FormatNumber(Minutes, 0, TriState.True, TriState.False, TriState.True) & MinuteFormat & FormatNumber(Seconds, 0, TriState.True, TriState.False, TriState.True) & SecondFormat
            End If
            'Return the result
            Return Duration

        Catch ex As Exception
            If Not Err.Number = 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString & ":Duration")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Maps a positive number to a load label in parentheses using fixed bands. Zero or negative
    ''' input returns the text "0" rather than a label, and any other error returns an empty string.
    ''' </summary>
    Friend Function RUC_Scale(ByVal dblVal As Double) As String
        Try
            ' The early exit means only positive values reach the culture round trip and the band
            ' tests below.
            If dblVal = 0 OrElse dblVal <= 0 Then
                RUC_Scale = "0"
                Exit Function
            End If

            ' Val reads "." as the decimal point under any culture.
            dblVal = Val(Replace(CStr(dblVal), ",", "."))
            Dim ComplexityDesc As String = String.Empty
            ' Examples: 1000 gives "(Moderate)", 2541 gives "(High)" and 3000 gives "(Heavy)". The
            ' bands meet, so every value has a label: 847.995 gives "(Low)" and 2541.005 gives
            ' "(Heavy)".
            Select Case dblVal
                Case 0
                    ComplexityDesc = "(Low)"
                Case Is < 848
                    ComplexityDesc = "(Low)"
                Case Is < 1255
                    ComplexityDesc = "(Moderate)"
                Case Is <= 2541
                    ComplexityDesc = "(High)"
                Case Is > 2541
                    ComplexityDesc = "(Heavy)"
                Case Else

            End Select

            RUC_Scale = ComplexityDesc
        Catch DivZ As DivideByZeroException
            RUC_Scale = "0"
        Catch ex As Exception
            If Not Err.Number = 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString & ":Ruc_Scale")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the closing body and html tags that BuildHtmlTable appends last, or an empty string
    ''' if building them fails.
    ''' </summary>
    Private Function AddClosingHTML() As String
        Try
            Dim sHTML As New StringBuilder
            sHTML.Append("</body>")
            sHTML.Append("</html>")
            AddClosingHTML = sHTML.ToString
            sHTML.Length = 0
            sHTML = Nothing
        Catch ex As Exception
            If Not Err.Number = 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            Return String.Empty
        End Try
    End Function

End Module
