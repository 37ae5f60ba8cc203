Imports System.Text.RegularExpressions
Imports Dramevio

Public Class LoginReportTests

    <Fact>
    Public Sub The_login_report_shows_each_login_with_its_dates_roles_and_database_access()
        Ui.WatchDialogs()
        Dim main As frmMain = StandIn.Connect()
        ' The log's length is taken before the leaf is opened, so the report's line is the one at
        ' index before, even if earlier tests already opened pages.
        Dim before As Integer = Outside.Opened().Length
        main.OpenLeaf(StandIn.Node(main, "Server Level", "Login Report"))
        Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > before, 15000), "the report was not opened in the browser")
        ' A log line holds the time, URL and file, separated by tabs: opened(1) is the URL, with
        ' its space encoded as %20, and opened(2) is the saved page.
        Dim opened() As String = Outside.Opened()(before).Split(ControlChars.Tab)
        Assert.EndsWith("/login%20report", opened(1))
        ' The page as plain text, one block per login (the report ends each with 33 asterisks).
        Dim text As String = Regex.Replace(Regex.Replace(File.ReadAllText(opened(2)), "<[^>]*>", " ").Replace("&nbsp", " "), "\s+", " ")
        ' RemoveEmptyEntries drops the empty piece a leading or trailing row of asterisks would
        ' leave, so each element is one login.
        Dim blocks() As String = text.Split(New String() {StrDup(33, "*")}, StringSplitOptions.RemoveEmptyEntries)
        Assert.True(Ui.Messages.Count = 0, String.Join("|", Ui.Messages))
        ' The seed's logins (stubs/SqlServer/seed.sql) by name: days since created and modified, then
        ' type, language alias, default database, server roles and database mappings as reported.
        Dim expected(,) As Object = {
            {"BUILTIN\Administrators", 900, 900, "Login Type: WindowsGroup Language: English Default Database: master Server Role(s): 1. SYSADMIN Has Database Access To: 1. master"},
            {"monitor", 400, 400, "Login Type: SqlLogin Language: English Default Database: master Server Role(s): 1. PROCESSADMIN 2. DBCREATOR Has Database Access To: 1. HRDB as User: monitor 2. master as User: monitor 3. msdb as User: monitor 4. SalesDB as User: monitor"},
            {"sa", 900, 40, "Login Type: SqlLogin Language: English Default Database: master Server Role(s): 1. SYSADMIN Has Database Access To: 1. ArchiveDB as User: dbo 2. HRDB as User: dbo 3. master as User: dbo 4. msdb as User: dbo 5. SalesDB as User: dbo"},
            {"SQLSTANDIN\svc_sql", 900, 900, "Login Type: WindowsUser Language: English Default Database: master Server Role(s): 1. SYSADMIN Has Database Access To: 1. master"},
            {"webapp", 300, 20, "Login Type: SqlLogin Language: English Default Database: SalesDB Server Role(s): 1. NONE Has Database Access To: 1. SalesDB as User: webapp"}}
        ' Equal counts mean the report lists no login beyond the five seeded ones.
        Assert.Equal(expected.GetLength(0), blocks.Length)
        For i As Integer = 0 To expected.GetLength(0) - 1
            Dim block As String = blocks(i).Trim()
            ' The number is the login's position counted from 1. The date is formatted in the
            ' current culture. For example, sa at i = 2 must read "3. Login: sa Created: "
            ' followed by the short date 900 days before today.
            Assert.Contains(String.Format("{0}. Login: {1} Created: {2} ", i + 1, expected(i, 0), Now.AddDays(-CInt(expected(i, 1))).ToShortDateString()), block)
            ' For sa the modified date is 40 days back, unlike its created date, so the two dates
            ' are checked separately.
            Assert.Contains(" Modified: " & Now.AddDays(-CInt(expected(i, 2))).ToShortDateString() & " ", block)
            ' After Trim, the block must end with exactly this text, so the roles and database
            ' mappings must appear in this order with nothing after them.
            Assert.EndsWith(CStr(expected(i, 3)), block)
        Next
    End Sub

    <Fact>
    Public Sub With_the_server_stopped_the_login_report_says_unable_to_connect()
        Ui.WatchDialogs()
        ' The test starts a server of its own, so stopping it leaves the shared one running for
        ' the other tests.
        Dim server As String = StandIn.Start()
        Dim main As frmMain = StandIn.Connect(server)
        ' The root node naming this server shows the window is connected to it and not to the
        ' shared server.
        Assert.Equal(server, main.XTree.Nodes(0).Text)
        StandIn.Stop(server)
        main.OpenLeaf(StandIn.Node(main, "Server Level", "Login Report"))
        ' Only the message's ending is fixed; any text may come before ": Unable to Connect".
        Assert.True(Ui.PumpUntil(Function() Ui.Messages.Exists(Function(m) m.EndsWith(": Unable to Connect")), 5000), String.Join("|", Ui.Messages))
    End Sub

End Class
