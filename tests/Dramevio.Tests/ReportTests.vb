Imports System.Reflection
Imports Dramevio

''' <summary>
''' The grid reports (frmChildX), Incoming SQL, the Job Calendar, Error Lookup and Table Detail,
''' opened from the main window's tree as a user does, against the SQL Server stand-in's seed.
''' </summary>
Public Class ReportTests

    ' Report leaf under Server Level -> a column and a value the seed gives in it.
    Private Shared ReadOnly ServerReports As String(,) = {
        {"Login Information", "Login Name", "webapp"},
        {"Cached Execution Plans", "Query Text", "CREATE PROCEDURE dbo.usp_AddOrder"},
        {"Top 10 Reads", "Query Text", "SELECT j.name, h.run_status FROM msdb.dbo.sysjobs"},
        {"Top 10 Writes", "Query Text", "CREATE PROCEDURE dbo.usp_AddOrder"},
        {"Top 10 CPU Time", "Query Text", "CREATE PROCEDURE dbo.usp_GetCustomerOrders"},
        {"Active Queries", "Query Text", "BACKUP DATABASE [SalesDB]"},
        {"Query Batches (Raw)", "Query Text", "SELECT e.LastName, d.Name FROM dbo.Employees"},
        {"Basic Connection Info", "Query Text", "BEGIN TRAN UPDATE dbo.Orders"},
        {"Analysis Report", "Setting", "nested triggers"},
        {"SQL Server Properties", "name", "max server memory (MB)"},
        {"SQL Server Version Info", "Character_Value", "9.00.5000.00"},
        {"SQL Server Attribute Settings", "attribute_name", "DBMS_NAME"},
        {"Scheduled Jobs", "Job Name", "ETL Load - Sales"},
        {"Cache Statistics", "Counter", "Page life expectancy"},
        {"Database IO Statistics", "File", "SalesDB_Data"},
        {"Objects in Cache", "Object Name", "usp_GetCustomerOrders"},
        {"Transaction Log Sizes", "Database Name", "SalesDB"},
        {"Database Ages", "Database", "ArchiveDB"},
        {"Database Status", "Database", "ArchiveDB"},
        {"Backup History", "Device", "F:\Backup\SalesDB_diff.bak"}}

    ' Report leaf under SalesDB's User Defined -> a column and a value.
    Private Shared ReadOnly DatabaseReports As String(,) = {
        {"All Data Objects", "Object", "audit.OrderAudit"},
        {"Table Maintenance", "Tables", "dbo.OrderItems"},
        {"Permissions by Object", "Object", "dbo.Customers"},
        {"Object Counts", "Object Type", "Check Constraint"},
        {"Table Constraints", "Constraint", "CK_Orders_Status"}}

    ''' <summary>
    ''' These reports have a Query Text column, and double-clicking a row shows that text. The SQL
    ''' Server 2000 test reuses the same list.
    ''' </summary>
    Private Shared ReadOnly QueryTextReports() As String = {"Cached Execution Plans", "Top 10 Reads", "Top 10 Writes",
        "Top 10 CPU Time", "Active Queries", "Query Batches (Raw)", "Basic Connection Info"}

    <Fact>
    Public Sub Grid_reports_show_the_seeds_rows_and_double_click_shows_the_query_text()
        Ui.WatchDialogs()
        Dim main As frmMain = Connected()
        For i As Integer = 0 To ServerReports.GetLength(0) - 1
            Dim leaf As String = ServerReports(i, 0)
            ' The leaf is opened through the tree, as a user would open it.
            Dim frm As frmChildX = OpenReport(main, "Server Level", leaf)
            Dim grid As DataGridView = frm.DataGridView1
            ' The match is a prefix match, so a long query text is found by its first words.
            Dim row As Integer = FindRow(grid, ServerReports(i, 1), ServerReports(i, 2))
            Assert.True(row >= 0, leaf & ": no row with " & ServerReports(i, 2) & " in " & ServerReports(i, 1) & " | " & String.Join("|", Ui.Messages))
            frm.tbRefresh.PerformClick() ' Reload
            ' Reload fills the grid again, so the row is looked up again instead of reusing the
            ' old index.
            row = FindRow(grid, ServerReports(i, 1), ServerReports(i, 2))
            Assert.True(row >= 0, leaf & ": gone after Reload")
            If Array.IndexOf(QueryTextReports, leaf) >= 0 Then
                ' The script window must show the same text as the row's Query Text cell.
                Assert.Equal(CStr(grid.Item("Query Text", row).Value), DoubleClickRow(grid, row))
            End If
            Select Case leaf
                Case "Login Information"
                    ' For webapp, column 1 shows the text "<Empty>", but for sa it does not.
                    Assert.Equal("<Empty>", CStr(grid.Item(1, row).Value))
                    Assert.NotEqual("<Empty>", CStr(grid.Item(1, FindRow(grid, "Login Name", "sa")).Value))
                Case "Database Status"
                    ' The seed's ArchiveDB must be reported as read-only.
                    Assert.Equal("READ_ONLY", CStr(grid.Item("Updateability", row).Value))
            End Select
            frm.Close()
            Ui.Pump(50)
        Next
        For i As Integer = 0 To DatabaseReports.GetLength(0) - 1
            Dim leaf As String = DatabaseReports(i, 0)
            ' Database reports sit under Databases, then the database, then User Defined.
            Dim frm As frmChildX = OpenReport(main, "Databases", "SalesDB", "User Defined", leaf)
            Dim grid As DataGridView = frm.DataGridView1
            Dim row As Integer = FindRow(grid, DatabaseReports(i, 1), DatabaseReports(i, 2))
            Assert.True(row >= 0, leaf & ": no row with " & DatabaseReports(i, 2) & " | " & String.Join("|", Ui.Messages))
            frm.tbRefresh.PerformClick()
            row = FindRow(grid, DatabaseReports(i, 1), DatabaseReports(i, 2))
            Assert.True(row >= 0, leaf & ": gone after Reload")
            Select Case leaf
                Case "All Data Objects"
                    ' The distinct Type values are sorted, so the comparison does not depend on
                    ' row order.
                    Dim types As String() = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Type").Value)).Distinct().OrderBy(Function(t) t).ToArray()
                    ' Thirteen object types are expected. They are sorted the same way as the
                    ' grid's values, and their mixed capitals are compared as they stand.
                    Assert.Equal(New String() {"Check Constraint", "default", "Foreign Key", "Inlined Table-Function", "Primary Key", "rule",
                        "scalar function", "Stored Procedure", "Table Function", "trigger", "Unique Constraint", "user table", "view"}.OrderBy(Function(t) t).ToArray(), types)
                    Assert.Equal("user table", CStr(grid.Item("Type", row).Value))
                Case "Permissions by Object"
                    ' Columns 0 and 1 are read by index. The row wanted is webapp's row for
                    ' dbo.Customers, and First fails the test if there is none.
                    Dim webapp As Integer = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "dbo.Customers" AndAlso CStr(r.Cells(1).Value) = "webapp").Index
                    Assert.Equal("Grant", CStr(grid.Item("Select", webapp).Value))
                    Assert.Equal("Deny", CStr(grid.Item("Delete", webapp).Value))
                    Assert.Equal("", CStr(grid.Item("Execute", webapp).Value)) ' never set
                Case "Object Counts"
                    ' The count for user tables in SalesDB must be 5.
                    Assert.Equal("5", CStr(grid.Item("Count", FindRow(grid, "Object Type", "user table")).Value))
            End Select
            frm.Close()
            Ui.Pump(50)
        Next
        ' None of the 25 reports may leave a message behind.
        Assert.Empty(Ui.Messages)
        CloseAll(main)
    End Sub

    <Fact>
    Public Sub A_report_creates_its_html_page_and_mails_its_results()
        Ui.WatchDialogs()
        Outside.UseMail()
        Dim main As frmMain = Connected()
        ' This report's window is later saved as a page and mailed.
        Dim frm As frmChildX = OpenReport(main, "Server Level", "Scheduled Jobs")
        Common.nt = True ' another server's Windows login: this window keeps its SQL login
        frm.tbRefresh.PerformClick()
        ' The flag is reset straight away, so later code runs with the default.
        Common.nt = False
        ' Reload must still work and list the job.
        Assert.True(Ui.Messages.Count = 0 AndAlso FindRow(frm.DataGridView1, "Job Name", "ETL Load - Sales") >= 0, String.Join("|", Ui.Messages))
        Dim opened As Integer = Outside.Opened().Length
        frm.tbSaveAs.PerformClick()
        Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > opened, 10000), "the browser was not started")
        ' The log line's last tab-separated field is the saved page.
        Dim page As String = Outside.Opened().Last().Split(ControlChars.Tab).Last()
        Assert.True(File.Exists(page), Outside.Opened().Last())
        ' The page must list the seed's DBCC CHECKDB job as well.
        Assert.Contains("DBCC CHECKDB", File.ReadAllText(page))

        Dim mails As Integer = Outside.Mails().Length
        Ui.Answers.Enqueue("oncall@example.com;dba@example.com") ' a ';'-separated list
        frm.tbEmail.PerformClick()
        Assert.True(Ui.PumpUntil(Function() Outside.Mails().Length > mails, 10000), String.Join("|", Ui.Messages))
        ' The newest mail, by file name, is the one this click sent.
        Dim mail As String = Outside.Mails().Last()
        ' The pattern is multiline, so ^ and $ match at each header line. The \r? allows CRLF line
        ' endings. Both addresses must end up on one To line, separated by a comma.
        Assert.Matches("(?m)^To: oncall@example.com, dba@example.com\r?$", mail)
        ' The body must carry a schedule from the grid.
        Assert.Contains("Nightly 02:00", mail)
        Assert.True(Ui.PumpUntil(Function() Ui.Said("Email Sent"), 3000), String.Join("|", Ui.Messages))
        ' Exactly one mail is sent for one click.
        Assert.Equal(mails + 1, Outside.Mails().Length)

        Dramevio.My.MySettings.Default.smtp = "" ' no SMTP server: nothing is sent, and "Email Sent" is not said
        Ui.Messages.Clear()
        Ui.Answers.Enqueue("oncall@example.com")
        frm.tbEmail.PerformClick()
        ' With no mail to wait for, a fixed pause gives the click time to fail.
        Ui.Pump(1000)
        Assert.False(Ui.Said("Email Sent"), String.Join("|", Ui.Messages))
        CloseAll(main)
    End Sub

    <Fact>
    Public Sub Objects_added_asks_for_its_hours_and_its_report_opens_in_the_browser()
        Ui.WatchDialogs()
        Dim main As frmMain = Connected()
        Dim node As TreeNode = StandIn.Node(main, "Server Level", "Objects Added in the Last N'Hours")
        ' No answer is queued this time.
        main.OpenLeaf(node) ' Cancel
        Ui.Pump(300)
        ' The prompt is titled with the leaf's name and asks for a number of hours.
        Assert.True(Ui.Said("Objects Added in the Last N'Hours: Number of hours:"), String.Join("|", Ui.Messages))
        ' A cancelled prompt must open no window and must leave no entry in the child list under
        ' the server\leaf key.
        Assert.Empty(main.MdiChildren)
        Assert.True(Common.SearchChildArray(Common.sSRX & "\" & node.Text) < 0)

        Ui.Answers.Enqueue("6") ' the audit table and its trigger were made 5 hours ago
        Dim frm As frmChildX = OpenReport(main, "Server Level", node.Text)
        ' With 6 hours, both objects made 5 hours ago are inside the window. Sorting makes the
        ' comparison independent of row order.
        Assert.Equal({"OrderAudit", "trg_Orders_Audit"}, frm.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Object").Value)).OrderBy(Function(o) o).ToArray())
        Dim opened As Integer = Outside.Opened().Length
        frm.tbSaveAs.PerformClick()
        Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > opened, 10000), "the browser was not started | " & String.Join("|", Ui.Messages))
        ' The page's file name is the leaf's text, apostrophe included, with .htm added.
        Assert.EndsWith("Objects Added in the Last N'Hours.htm", Outside.Opened().Last())
        CloseAll(main)

        ' With 4 hours, the objects made 5 hours ago fall outside the window, so the report finds
        ' nothing.
        Ui.Answers.Enqueue("4")
        main.OpenLeaf(node)
        Assert.True(Ui.PumpUntil(Function() Ui.Said("No Results Found"), 5000), String.Join("|", Ui.Messages))
        CloseAll(main)
    End Sub

    <Fact>
    Public Sub A_report_without_rows_says_so_and_closes()
        Ui.WatchDialogs()
        Dim main As frmMain = Connected()
        ' The window's Tag has the form server\database\leaf.
        Dim tag As String = Common.sSRX & "\model\Table Constraints"
        ' The seed's model database has no table constraints.
        main.OpenLeaf(StandIn.Node(main, "Databases", "model", "User Defined", "Table Constraints"))
        Assert.True(Ui.PumpUntil(Function() Ui.Said("No Results Found"), 5000), String.Join("|", Ui.Messages))
        ' The empty window must close by itself. The loop waits for no child window to carry this
        ' Tag.
        Assert.True(Ui.PumpUntil(Function() Not main.MdiChildren.Any(Function(f) CStr(f.Tag) = tag), 5000), "the empty report stayed open")
        ' The closed report must also be gone from the child list.
        Assert.True(Common.SearchChildArray(tag) < 0)
        CloseAll(main)
    End Sub

    <Fact>
    Public Sub Index_fragmentation_runs_on_reload_in_the_background_and_closing_cancels_it()
        Ui.WatchDialogs()
        Dim main As frmMain = Connected()
        Dim frm As frmChildX = OpenReport(main, "Databases", "SalesDB", "User Defined", "Index Fragmentation Report")
        ' Opening the report runs nothing; only Reload starts it.
        Assert.Equal(0, frm.DataGridView1.RowCount)
        frm.tbRefresh.PerformClick()
        ' The run happens in the background, so the test waits up to 15 s for rows. A failure
        ' shows the status text.
        Assert.True(Ui.PumpUntil(Function() frm.DataGridView1.RowCount > 0, 15000), frm.ToolStripStatusLabel1.Text & " | " & String.Join("|", Ui.Messages))
        Dim grid As DataGridView = frm.DataGridView1
        ' Column 0 is hidden. This is why DoubleClickRow picks the first visible cell.
        Assert.False(grid.Columns(0).Visible)
        ' IX_Orders_CustomerID is marked Yes and PK_Products is marked No.
        Assert.Equal("Yes", CStr(grid.Item("Needs Defrag", FindRow(grid, "Index", "IX_Orders_CustomerID")).Value))
        Assert.Equal("No", CStr(grid.Item("Needs Defrag", FindRow(grid, "Index", "PK_Products")).Value))
        ' A finished run reports how long it took in the status bar.
        Assert.StartsWith("Time Taken", frm.ToolStripStatusLabel1.Text)

        ' A second run is started and the window is closed while the run is still going.
        frm.tbRefresh.PerformClick()
        frm.Close()
        Ui.Pump(2000)
        ' Closing mid-run must still dispose the form. No window and no error message may remain.
        Assert.True(frm.IsDisposed)
        Assert.Empty(main.MdiChildren)
        Assert.Empty(Ui.Messages)
        CloseAll(main)
    End Sub

    <Fact>
    Public Sub Incoming_SQL_mails_a_keyword_alert_pauses_and_shows_a_batch()
        Ui.WatchDialogs()
        Outside.UseMail()
        ' "select" is sought in any case, "backup database" (exact match) only in that case.
        File.WriteAllText(Path.Combine(Common.sAppPAth, "words.txt"), "select~False" & vbCrLf & "backup database~True" & vbCrLf)
        ' The setting is turned off again at the end of the test.
        Dramevio.My.MySettings.Default.CHKiSQL = True
        Dim main As frmMain = Connected()
        Dim frm As frmChildX = OpenReport(main, "Live Monitoring", "Incoming SQL")
        Dim grid As DataGridView = frm.DataGridView1
        Assert.True(Ui.PumpUntil(Function() grid.RowCount > 0, 8000), "no batches after the first tick | " & String.Join("|", Ui.Messages)) ' loads every 3 s
        ' The batch with SPID 56 carries a BACKUP DATABASE statement.
        Dim row As Integer = FindRow(grid, "SPID", "56")
        Assert.True(row >= 0, String.Join("|", Ui.Messages))
        ' In this layout, column 5 holds the batch text.
        Assert.StartsWith("BACKUP DATABASE [SalesDB]", CStr(grid.Item(5, row).Value))
        ' Columns 3 and 4 must hold DateTime values, not text.
        Assert.IsType(Of DateTime)(grid.Item(3, row).Value)
        Assert.IsType(Of DateTime)(grid.Item(4, row).Value)
        ' The timer keeps the grid reloading.
        Assert.True(frm.Timer1.Enabled)

        Dim mails As Integer = Outside.Mails().Length
        frm.tbEnable.PerformClick() ' start keyword scanning
        Assert.True(Ui.PumpUntil(Function() Outside.Mails().Length >= mails + 2, 12000), String.Join("|", Ui.Messages))
        Ui.Pump(7000) ' two more scans mail no batch again
        ' Only mails that arrived after scanning started count as alerts.
        Dim alerts() As String = Outside.Mails().Skip(mails).ToArray()
        Assert.All(alerts, Sub(a) Assert.Contains("Keyword Found", a))
        ' Exactly two alerts arrive, for SPID 54 and then SPID 53. SPID 56's "BACKUP DATABASE"
        ' differs in case from the exact-match word "backup database", so it raises none. Two more
        ' scans add no repeat.
        Assert.Equal({"54", "53"}, alerts.Select(Function(a) Text.RegularExpressions.Regex.Match(a, "SPID: (\d+)").Groups(1).Value).ToArray())

        ' Pause stops the timer and marks the title. A second click turns the timer back on.
        frm.tbPause.PerformClick()
        Assert.False(frm.Timer1.Enabled)
        Assert.EndsWith("PAUSED!", frm.Text)
        ' Double-clicking still works while paused, and shows the text from column 5.
        Assert.Equal(CStr(grid.Item(5, row).Value), DoubleClickRow(grid, row))
        frm.tbPause.PerformClick()
        Assert.True(frm.Timer1.Enabled)
        Assert.Empty(Ui.Messages)
        CloseAll(main)
        ' The setting is reset so that later tests start with it off.
        Dramevio.My.MySettings.Default.CHKiSQL = False
    End Sub

    <Fact>
    Public Sub On_SQL_Server_2000_the_reports_run_its_scripts_and_Incoming_SQL_reads_column_2()
        Ui.WatchDialogs()
        Outside.UseMail()
        File.WriteAllText(Path.Combine(Common.sAppPAth, "words.txt"), "dbo.Employees~False" & vbCrLf)
        Dramevio.My.MySettings.Default.CHKiSQL = True
        ' This server must report major version 8, which the assertion on mScriptObj below checks.
        Dim server As String = StandIn.Start(8)
        ' The server is registered first so that ConnectTo can reach it from the shared main
        ' window.
        StandIn.Register(server)
        Dim main As frmMain = Connected()
        main.ConnectTo(server)
        Assert.Equal(8, mScriptObj.MajorVersionSQL)
        ' The reports that have a "05-" script for SQL Server 2005 run the plain one here.
        For Each leaf As String In QueryTextReports.Concat({"Scheduled Jobs"})
            Dim report As frmChildX = OpenReport(main, "Server Level", leaf)
            Assert.True(report.DataGridView1.RowCount > 0, leaf & " | " & String.Join("|", Ui.Messages))
            ' Every report here except Scheduled Jobs must fill its Query Text column.
            If leaf <> "Scheduled Jobs" Then Assert.False(String.IsNullOrEmpty(CStr(report.DataGridView1.Item("Query Text", 0).Value)), leaf)
            report.Close()
            Ui.Pump(50)
        Next
        For Each leaf As String In {"Table Maintenance", "Permissions by Object"}
            ' HRDB's User Defined reports must return rows on this version too.
            Dim report As frmChildX = OpenReport(main, "Databases", "HRDB", "User Defined", leaf)
            Assert.True(report.DataGridView1.RowCount > 0, leaf & " | " & String.Join("|", Ui.Messages))
            report.Close()
            Ui.Pump(50)
        Next
        Dim frm As frmChildX = OpenReport(main, "Live Monitoring", "Incoming SQL")
        Dim grid As DataGridView = frm.DataGridView1
        Assert.True(Ui.PumpUntil(Function() grid.RowCount > 0, 8000), "no batches after the first tick | " & String.Join("|", Ui.Messages)) ' loads every 3 s
        ' The seeded batch with SPID 54 selects from dbo.Employees.
        Dim row As Integer = FindRow(grid, "SPID", "54")
        Assert.True(row >= 0, String.Join("|", Ui.Messages))
        ' On this version the batch text is in column 2, not column 5.
        Assert.StartsWith("SELECT e.LastName", CStr(grid.Item(2, row).Value))
        Assert.IsType(Of DateTime)(grid.Item(3, row).Value)
        Dim mails As Integer = Outside.Mails().Length
        frm.tbEnable.PerformClick()
        Assert.True(Ui.PumpUntil(Function() Outside.Mails().Length > mails, 12000), String.Join("|", Ui.Messages))
        ' The keyword dbo.Employees matches without exact case, so SPID 54 raises an alert.
        Assert.Contains("SPID: 54", Outside.Mails().Last())
        ' The script window shows the text from column 2.
        Assert.Equal(CStr(grid.Item(2, row).Value), DoubleClickRow(grid, row))
        Assert.Empty(Ui.Messages)
        CloseAll(main)
        Dramevio.My.MySettings.Default.CHKiSQL = False
    End Sub

    <Fact>
    Public Sub Job_calendar_shows_the_seeds_overlapping_runs_and_its_other_reports()
        Ui.WatchDialogs()
        Outside.UseMail()
        Dim main As frmMain = Connected()
        main.OpenLeaf(StandIn.Node(main, "Server Level", "Job Calendar"))
        Dim cal As frmJobCalX = Nothing
        ' The lambda assigns the calendar window each time it checks, so cal holds the window once
        ' it is visible.
        Assert.True(Ui.PumpUntil(Function()
                                     cal = main.MdiChildren.OfType(Of frmJobCalX)().FirstOrDefault()
                                     Return cal IsNot Nothing AndAlso cal.Visible
                                 End Function, 5000), String.Join("|", Ui.Messages))
        Dim twoDaysAgo As Date = Date.Today.AddDays(-2)
        ' The overlap report is then run for the date two days back.
        cal.JobCal.SetDate(twoDaysAgo)
        Ui.Pump(100)
        Radio(cal, "Overlapping Jobs").PerformClick()
        Ui.Pump(200)
        ' Two days ago job 5 was rerun at 01:10, while job 1 (01:00) ran; it ran on past 02:00,
        ' when job 2 started.
        Dim grid As DataGridView = cal.dgJobs
        ' Rows are matched on exact start times: job 1 at 01:00, job 5's rerun at 01:10 (70
        ' minutes) and job 2 at 02:00.
        Dim backup As DataGridViewRow = JobRow(grid, "Backup - Full (all databases)", twoDaysAgo.AddHours(1))
        Dim etl As DataGridViewRow = JobRow(grid, "ETL Load - Sales", twoDaysAgo.AddMinutes(70))
        Dim dbcc As DataGridViewRow = JobRow(grid, "DBCC CHECKDB", twoDaysAgo.AddHours(2))
        ' An overlap is listed on the job that started first. The backup lists the ETL run, the
        ' ETL run lists DBCC, and DBCC lists none.
        Assert.Contains("#" & CStr(etl.Cells("ID").Value), CStr(backup.Cells("Overlapped Job Number").Value))
        Assert.Contains("#" & CStr(dbcc.Cells("ID").Value), CStr(etl.Cells("Overlapped Job Number").Value))
        Assert.Equal("", CStr(dbcc.Cells("Overlapped Job Number").Value))
        Dim starts As Date() = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CDate(r.Cells("StartTime").Value)).ToArray()
        ' The rows must already be sorted by start time.
        Assert.Equal(starts.OrderBy(Function(d) d).ToArray(), starts)

        ' Issue 9 item 3: a new date reruns the overlapping report for that date.
        Dim yesterday As Date = Date.Today.AddDays(-1)
        cal.JobCal.SetDate(yesterday)
        Ui.Pump(200)
        Assert.True(grid.RowCount > 0)
        ' Every row shown must start on the new date.
        Assert.All(grid.Rows.Cast(Of DataGridViewRow)(), Sub(r) Assert.Equal(yesterday, CDate(r.Cells("StartTime").Value).Date))
        Ui.InCulture("en-GB", Sub() ' day first
                                  cal.JobCal.SetDate(twoDaysAgo)
                                  Ui.Pump(200)
                              End Sub)
        ' The grid was filled again in en-GB, so the ETL row is looked up again. Reading the date
        ' day first must give the same overlap.
        etl = JobRow(grid, "ETL Load - Sales", twoDaysAgo.AddMinutes(70))
        Assert.Contains("#" & CStr(etl.Cells("ID").Value), CStr(JobRow(grid, "Backup - Full (all databases)", twoDaysAgo.AddHours(1)).Cells("Overlapped Job Number").Value))

        Radio(cal, "Job Information by Time of Day").PerformClick()
        Ui.Pump(200)
        ' Each other report must show a row the seed supplies.
        Assert.True(FindRow(grid, "Step Name", "Backup user databases") >= 0)
        Radio(cal, "Monthly Averages").PerformClick()
        Ui.Pump(200)
        Assert.True(FindRow(grid, "Job", "Transaction Log Backup") >= 0)
        Radio(cal, "Historical Job Outcome").PerformClick()
        Ui.Pump(200)
        ' The first row of the outcome history is dated today.
        Assert.Equal(Date.Today, CDate(grid.Item("Run Date", 0).Value))
        cal.JobCal.SetDate(Date.Today)
        Ui.Pump(100)
        ' The remaining jobs are listed for today, in a day-first culture.
        Ui.InCulture("en-GB", Sub()
                                  Radio(cal, "Remaining Scheduled Jobs").PerformClick()
                                  Ui.Pump(200)
                              End Sub)
        Assert.True(FindRow(grid, "Schedule", "Afternoon refresh 15:30") >= 0)

        Dim opened As Integer = Outside.Opened().Length
        cal.tbSaveAs.PerformClick()
        Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > opened, 10000), "the browser was not started")
        ' The saved page holds the same rows as the grid.
        Assert.Contains("Afternoon refresh 15:30", File.ReadAllText(Outside.Opened().Last().Split(ControlChars.Tab).Last()))
        Dim mails As Integer = Outside.Mails().Length
        Ui.Answers.Enqueue("oncall@example.com")
        cal.tbEmail.PerformClick()
        Assert.True(Ui.PumpUntil(Function() Outside.Mails().Length > mails, 10000), String.Join("|", Ui.Messages))
        ' The mailed body carries the remaining-jobs report.
        Assert.Contains("Afternoon refresh 15:30", Outside.Mails().Last())
        Assert.True(Ui.PumpUntil(Function() Ui.Said("Email Sent"), 3000))
        Assert.True(Ui.Messages.Count = 2, String.Join("|", Ui.Messages)) ' the input box and "Email Sent"
        CloseAll(main)
    End Sub

    <Fact>
    Public Sub Error_lookup_finds_the_message_and_googles_it()
        Ui.WatchDialogs()
        Dim main As frmMain = Connected()
        main.OpenLeaf(StandIn.Node(main, "Server Level", "Error Lookup"))
        Dim frm As frmSQLErr = Nothing
        Assert.True(Ui.PumpUntil(Function()
                                     frm = main.MdiChildren.OfType(Of frmSQLErr)().FirstOrDefault()
                                     Return frm IsNot Nothing
                                 End Function, 5000))
        frm.txtErrNumber.Text = "99999"
        frm.btnSearchError.PerformClick()
        ' An unknown number gives a fixed message instead of an error.
        Assert.Equal("No Error Information Found for this number", frm.txtResults.Text)
        frm.txtErrNumber.Text = "208"
        frm.btnSearchError.PerformClick()
        ' The message text is shown as stored, placeholder included.
        Assert.Equal("Invalid object name '%.*ls'.", frm.txtResults.Text)
        Dim opened As Integer = Outside.Opened().Length
        frm.btnGoggleIT.PerformClick()
        Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > opened, 10000), "the browser was not started")
        ' The URL must carry the lowercased message, with spaces as %20 and apostrophes as %27.
        ' The tab after it is the log's separator, so the URL must end there.
        Assert.Contains("http://www.google.com/search?ggld:en&q=sql+error+208+invalid%20object%20name%20%27%.*ls%27." & vbTab, Outside.Opened().Last())
        Assert.Empty(Ui.Messages)
        CloseAll(main)
    End Sub

    <Fact>
    Public Sub Table_detail_opens_the_tables_indexes_and_keys_of_a_database()
        Ui.WatchDialogs()
        Dim main As frmMain = Connected()
        Dim opened As Integer = Outside.Opened().Length
        main.OpenLeaf(StandIn.Node(main, "Databases", "HRDB", "Table Detail"))
        ' Table Detail opens a window of its own, so the test waits on the browser log.
        Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > opened, 10000), String.Join("|", Ui.Messages))
        Dim page As String = File.ReadAllText(Outside.Opened().Last().Split(ControlChars.Tab).Last())
        ' The page must name the database and list each table, index and unique key between tags.
        Assert.Contains("Table Details for:HRDB", page)
        Assert.Contains(">Employees<", page)
        Assert.Contains(">Departments<", page)
        Assert.Contains(">IX_Employees_LastName<", page)
        Assert.Contains(">UQ_Departments_Name<", page)
        ' Employees.DeptID refers to Departments.DeptID; Employees.ManagerID to Employees.EmployeeID.
        Assert.Contains(">DeptID</font></td><td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>Employees</font></td><td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>DeptID<", page)
        Assert.Contains(">EmployeeID</font></td><td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>Employees</font></td><td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>ManagerID<", page)
        Assert.Empty(Ui.Messages)
        CloseAll(main)

        ' A database whose tables hold nothing yet has no percent of the database (NULL).
        main = StandIn.Connect(StandIn.Start(9, "UPDATE table_space SET rows = 0, data_kb = 0, index_kb = 0 WHERE object_id = 3001;"))
        opened = Outside.Opened().Length
        main.OpenLeaf(StandIn.Node(main, "Databases", "ArchiveDB", "Table Detail"))
        Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > opened, 10000), String.Join("|", Ui.Messages))
        ' The table must still be listed when its percent of the database is NULL.
        Assert.Contains(">OrdersArchive<", File.ReadAllText(Outside.Opened().Last().Split(ControlChars.Tab).Last()))
        Assert.Empty(Ui.Messages)
        CloseAll(main)
    End Sub

    ' ----- helpers -----

    ''' <summary>Opens a leaf and waits for its report window to be shown.</summary>
    Private Shared Function OpenReport(ByVal main As frmMain, ByVal ParamArray path() As String) As frmChildX
        ' The leaf is found from the full path of node texts.
        main.OpenLeaf(StandIn.Node(main, path))
        Dim leaf As String = path(path.Length - 1)
        Dim frm As frmChildX = Nothing
        Assert.True(Ui.PumpUntil(Function()
                                     ' Report windows are matched on a Tag that ends with "\leaf",
                                     ' so the same report name under another parent also matches.
                                     frm = main.MdiChildren.OfType(Of frmChildX)().FirstOrDefault(Function(f) CStr(f.Tag).EndsWith("\" & leaf))
                                     Return frm IsNot Nothing AndAlso frm.Visible
                                 End Function, 10000), leaf & " did not open | " & String.Join("|", Ui.Messages))
        ' A short pause follows once the window is visible, before the grid is used.
        Ui.Pump(50)
        Return frm
    End Function

    ''' <summary>The first row whose cell in the column shows the value (or starts with it), else -1.</summary>
    Private Shared Function FindRow(ByVal grid As DataGridView, ByVal column As String, ByVal value As String) As Integer
        ' Empty cells are skipped. The StartsWith comparison is case-sensitive and
        ' culture-sensitive.
        For Each r As DataGridViewRow In grid.Rows
            Dim v As Object = r.Cells(column).Value
            If v IsNot Nothing AndAlso CStr(v).StartsWith(value) Then Return r.Index
        Next
        Return -1
    End Function

    Private Shared Function JobRow(ByVal grid As DataGridView, ByVal job As String, ByVal start As Date) As DataGridViewRow
        ' Job name and start time must both match exactly. First fails the test when no row
        ' matches.
        Return grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Job").Value) = job AndAlso CDate(r.Cells("StartTime").Value) = start)
    End Function

    Private Shared Function Radio(ByVal cal As frmJobCalX, ByVal text As String) As RadioButton
        ' A radio button is picked by the start of its text, so labels with extra words still
        ' match.
        Return cal.gbxControls.Controls.OfType(Of RadioButton)().First(Function(r) r.Text.StartsWith(text))
    End Function

    ''' <summary>Double-clicks a row of the grid; returns the text of the script window it shows (Ui closes it).</summary>
    Private Shared Function DoubleClickRow(ByVal grid As DataGridView, ByVal row As Integer) As String
        ' The current cell is set to the first visible cell, because a hidden cell such as Index
        ' Fragmentation's column 0 cannot be made current.
        grid.CurrentCell = grid.Rows(row).Cells.Cast(Of DataGridViewCell)().First(Function(c) c.Visible)
        Dim before As Integer = Ui.Scripts.Count
        ' OnDoubleClick is protected on Control, so it is called through reflection, as if the row
        ' had been double-clicked.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, New Object() {EventArgs.Empty})
        ' If no script window was recorded, the result is Nothing, so the comparing assertion
        ' fails.
        Return If(Ui.Scripts.Count > before, Ui.Scripts.Last(), Nothing)
    End Function

    ''' <summary>The main window connected to the shared stand-in, without windows left by an earlier test.</summary>
    Private Shared Function Connected() As frmMain
        Dim main As frmMain = StandIn.Connect()
        ' Windows an earlier test left open are closed, so each test finds only its own windows.
        CloseAll(main)
        ' A port of an earlier run may still be registered: registering again asks to overwrite.
        Ui.Messages.RemoveAll(Function(m) m.StartsWith("SQL Server Duplicate Found"))
        Return main
    End Function

    Private Shared Sub CloseAll(ByVal main As frmMain)
        ' MdiChildren returns a new array, so closing forms inside the loop does not disturb it.
        For Each f As Form In main.MdiChildren
            f.Close()
        Next
        Ui.Pump(100)
    End Sub
End Class
