Imports System.Drawing
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Dramevio

''' <summary>
''' The live-monitoring windows (JOBS.md 5, 7-10) opened from the tree against the stand-in, whose
''' seed (stubs/SqlServer/seed.sql) holds sessions 5 and 51-56, drives C-F and the gauges' row.
''' </summary>
Public Class LiveTests
    ''' <summary>
    ''' The flags reach private and shared members, so Member and Invoke can read form fields and
    ''' call the forms' event handlers, which are not public.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    ' ---------- User Connections ----------

    <Fact>
    Public Sub User_connections_shows_the_sessions_and_the_filter_sort_alert_and_pause_work()
        Ui.WatchDialogs()
        Dim main As frmMain = StandIn.Connect()
        Dim uc As UserConn = Open(Of UserConn)(main, "Live Monitoring", "User Connections")
        Try
            ' The wait allows up to 10000 ms for all seven sessions. On a timeout, the message
            ' gives the row count and any dialogs shown.
            Assert.True(Ui.PumpUntil(Function() uc.ucGrid.RowCount = 7, 10000), "rows: " & uc.ucGrid.RowCount & " " & String.Join("|", Ui.Messages))
            Assert.Equal({"SPID", "Blocker", "Command", "Login", "DB", "App", "Host", "IO", "CPU", "Pages", "Memory", "Locks", "Minutes"},
                         uc.ucGrid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Name).ToArray())
            ' Before any header click, the rows come in ascending SPID order.
            Assert.Equal({5, 51, 52, 53, 54, 55, 56}, Spids(uc))
            ' Index 2 is SPID 52, because the order is 5, 51, 52.
            Dim r52 As DataGridViewRow = uc.ucGrid.Rows(2)
            Assert.Equal(51, CInt(r52.Cells("Blocker").Value))
            Assert.Equal("UPDATE\95.0", CStr(r52.Cells("Command").Value))
            Assert.Equal("SQLSTANDIN\svc_sql", CStr(r52.Cells("Login").Value))
            ' Minutes grows with the age of the shared server, so a range leaves room for the time
            ' the run has taken.
            Assert.InRange(CInt(r52.Cells("Minutes").Value), 40, 50) ' 40 when the shared stand-in started
            ' The SQL text of a session on SQL Server 2005 (getSQLText.sql).
            Assert.Equal("UPDATE dbo.Orders SET Total = Total * 1.1 WHERE CustomerID = 12", mScripts.GetSQLText(52))

            ' Status-bar filter Login = webapp, with the audio alert on: the next tick shows the two
            ' webapp sessions and plays alert.wav.
            CType(Member(uc, "cboColumns"), ComboBox).SelectedItem = "Login"
            ' Column, operator and text are all set before the next scan tick applies the filter.
            CType(Member(uc, "cboExpressions"), ComboBox).SelectedItem = "="
            CType(Member(uc, "txtFilter"), TextBox).Text = "webapp"
            CType(Member(uc, "chkIntruder"), CheckBox).Checked = True
            Assert.True(Ui.PumpUntil(Function() uc.ucGrid.RowCount = 2, 6000), "filtered rows: " & uc.ucGrid.RowCount)
            Assert.Equal({51, 53}, Spids(uc))
            ' The test takes iFilterCounter falling below 10 as the sign that the alert has run.
            Assert.True(Ui.PumpUntil(Function() CInt(Member(uc, "iFilterCounter")) < 10, 6000), "no alert")
            Dim snd As Media.SoundPlayer = CType(Member(uc, "snd"), Media.SoundPlayer)
            Assert.EndsWith("alert.wav", snd.SoundLocation)
            ' SoundLocation uses backslashes, so they are turned into forward slashes before
            ' File.Exists looks for the file.
            Assert.True(File.Exists(snd.SoundLocation.Replace("\", "/")))

            ' Header click sorts (first click descending), kept over the next tick.
            Call Invoke(uc, "ucGrid_ColumnHeaderMouseClick", uc.ucGrid, New DataGridViewCellMouseEventArgs(0, -1, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
            ' Waiting 2600 ms lets at least one scan tick pass, so the sort is checked after a
            ' refresh.
            Ui.Pump(2600)
            Assert.Equal({53, 51}, Spids(uc))

            ' Pause and start: the button, the Pause key and a click on a row header.
            uc.tbPause.PerformClick()
            ' The same button toggles the state: the first click stops tmrScan and marks the
            ' title, and the second starts it again.
            Assert.False(uc.tmrScan.Enabled)
            Assert.EndsWith(" PAUSED!", uc.Text)
            uc.tbPause.PerformClick()
            Assert.True(uc.tmrScan.Enabled)
            ' ProcessDialogKey returning True means the window handled Pause itself.
            Assert.True(CBool(Invoke(uc, "ProcessDialogKey", Keys.Pause)))
            Assert.False(uc.tmrScan.Enabled)
            Invoke(uc, "ProcessDialogKey", Keys.Pause)
            Assert.True(uc.tmrScan.Enabled)
            ' Column index -1 gives the row header of row 0, and the press lands 3 px inside it.
            Dim header As Rectangle = uc.ucGrid.GetCellDisplayRectangle(-1, 0, False)
            Invoke(uc, "ucGrid_MouseDown", uc.ucGrid, New MouseEventArgs(MouseButtons.Left, 1, header.X + 3, header.Y + 3, 0))
            Assert.False(uc.tmrScan.Enabled)
            ' The tooltip reading Start is the paused state.
            Assert.Equal("Start", uc.tbPause.ToolTipText)
            ' A count of zero means no dialog at all appeared while filtering, sorting and
            ' pausing.
            Assert.True(Ui.Messages.Count = 0, String.Join("|", Ui.Messages))
        Finally
            ' Closing in Finally ends the window and its scan timer even when an assertion fails.
            uc.Close()
        End Try
    End Sub

    ''' <summary>Issue 9 item 4: Email Results carries the grid, as filtered, as an HTML table.</summary>
    <Fact>
    Public Sub User_connections_email_results_and_create_report_carry_the_grid()
        Ui.WatchDialogs()
        ' After UseMail, Outside.Mails lists the messages received, which the checks below count
        ' and read.
        Outside.UseMail()
        Dim main As frmMain = StandIn.Connect()
        Dim uc As UserConn = Open(Of UserConn)(main, "Live Monitoring", "User Connections")
        Try
            Assert.True(Ui.PumpUntil(Function() uc.ucGrid.RowCount = 7, 10000), "rows: " & uc.ucGrid.RowCount & " " & String.Join("|", Ui.Messages))
            ' Only column and text are set here. The operator keeps the window's default, which
            ' still leaves the two webapp rows.
            CType(Member(uc, "cboColumns"), ComboBox).SelectedItem = "Login"
            CType(Member(uc, "txtFilter"), TextBox).Text = "webapp"
            Assert.True(Ui.PumpUntil(Function() uc.ucGrid.RowCount = 2, 6000), "filtered rows: " & uc.ucGrid.RowCount)

            ' The count taken before the click makes index before the first new mail.
            Dim before As Integer = Outside.Mails().Length
            ' The recipient is queued in Ui.Answers before the click, for the prompt the Email
            ' button raises.
            Ui.Answers.Enqueue("oncall@example.com")
            uc.tbEmail.PerformClick()
            Assert.True(Ui.PumpUntil(Function() Outside.Mails().Length > before, 10000), "no mail: " & String.Join("|", Ui.Messages))
            Dim mail As String = Outside.Mails()(before)
            Assert.Contains("Subject: Results for:", mail)
            Dim body As String = MailBody(mail)
            Assert.Contains("<table", body)
            Assert.Contains(">SPID<", body)
            Assert.Contains(">Minutes<", body)
            Assert.Contains(">SalesWeb<", body)
            Assert.Contains(">WEB01<", body)
            Assert.Contains(">WEB02<", body)
            ' DBA-PC belongs to a row the filter hides, so its absence shows the mail carries the
            ' grid as filtered.
            Assert.DoesNotContain("DBA-PC", body)
            Assert.True(Ui.Said("Email Sent"), String.Join("|", Ui.Messages))

            ' Create Report: the whole grid as a page, opened in the browser.
            Dim opened As Integer = Outside.Opened().Length
            uc.tbSaveAs.PerformClick()
            Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > opened, 15000), "the report was not opened")
            ' Each Outside.Opened entry is tab-separated, and its third field is the path of the
            ' opened file.
            Dim page As String = File.ReadAllText(Outside.Opened()(opened).Split(ControlChars.Tab)(2))
            Assert.Contains(">SalesWeb<", page)
            ' The LAZY WRITER row lies outside the webapp filter, so its presence shows the report
            ' is built from every session rather than the filtered view.
            Assert.Contains(">LAZY WRITER\0.0<", page)

            ' Wait-time logging (its button's click; Load leaves the button disabled) under fr-FR, whose
            ' short date has slashes and decimal comma: session 53, blocked 41 s, is logged, and
            ' switching it off hands the log to the report, opened in the browser.
            Ui.InCulture("fr-FR", Sub()
                                      ' The messages are cleared so the count check below sees
                                      ' only what logging shows.
                                      Ui.Messages.Clear()
                                      uc.tbThreshold.Checked = True
                                      ' Checked is set first, then the handler is called through
                                      ' reflection with the button as sender, as a click would.
                                      Invoke(uc, "tbThreshold_Click", uc.tbThreshold, EventArgs.Empty)
                                      ' The log lives under XMLHold in sAppPAth, with the file
                                      ' name the window keeps in WT_FileName.
                                      Dim log As String = Path.Combine(Common.sAppPAth, "XMLHold", CStr(Member(uc, "WT_FileName")))
                                      Assert.True(Ui.PumpUntil(Function() File.Exists(log), 6000), "no log " & log & " " & String.Join("|", Ui.Messages))
                                      ' The fields have to appear in this order between the
                                      ' separators, so the check fixes the field order too.
                                      Assert.Contains("(*>7)52(*>7)SELECT * FROM dbo.vCustomerOrders WHERE CustomerID = 12(*>7)53(*>7)", File.ReadAllText(log))
                                      Assert.True(Ui.Messages.Count = 0, String.Join("|", Ui.Messages))
                                      opened = Outside.Opened().Length
                                      ' Switching logging off by the same two steps is what hands
                                      ' the log to the report.
                                      uc.tbThreshold.Checked = False
                                      Invoke(uc, "tbThreshold_Click", uc.tbThreshold, EventArgs.Empty)
                                      Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > opened, 15000), "the wait-time report was not opened")
                                  End Sub)
        Finally
            uc.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Widths and display order are saved to the registry on close and the widths come back in a
    ''' new window. The order is saved as the grid shows it; putting it back is left unasserted:
    ''' Mono's DisplayIndex setter re-sorts ties by column index, so a column moved left lands one
    ''' place further right than .NET puts it (reported to the lead).
    ''' </summary>
    <Fact>
    Public Sub User_connections_keeps_column_widths_and_order_for_the_next_window()
        Ui.WatchDialogs()
        Dim main As frmMain = StandIn.Connect()
        Dim uc As UserConn = Open(Of UserConn)(main, "Live Monitoring", "User Connections")
        Assert.True(Ui.PumpUntil(Function() uc.ucGrid.RowCount = 7, 10000), "rows: " & uc.ucGrid.RowCount & " " & String.Join("|", Ui.Messages))
        ' A short pump before changing columns lets the first fill finish drawing.
        Ui.Pump(300)
        uc.ucGrid.Columns("Login").Width = 177
        uc.ucGrid.Columns("Host").DisplayIndex = 1
        ' DisplayIndex is read back after setting it, and the saved string is compared with what
        ' the grid shows.
        Dim hostAt As Integer = uc.ucGrid.Columns("Host").DisplayIndex
        uc.Close()
        Ui.Pump(200)
        ' GetValue returns the default empty string when the key or value is absent, which would
        ' fail the Contains checks.
        Dim saved As String = CStr(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\ucColOrder", "ucColOrder", ""))
        Assert.Contains("Name=Login~Width=177!", saved)
        ' Host keeps its width of 100 and carries the display index read above.
        Assert.Contains("Name=Host~Width=100!Index=" & hostAt & ",", saved)
        ' The string must split into 13 pieces at its commas; the grid has 13 columns.
        Assert.Equal(13, saved.Split(","c).Length)

        Dim again As UserConn = Open(Of UserConn)(main, "Live Monitoring", "User Connections")
        Try
            ' The new window passes once both the rows and the restored width are in place.
            Assert.True(Ui.PumpUntil(Function() again.ucGrid.RowCount = 7 AndAlso again.ucGrid.Columns("Login").Width = 177, 10000),
                        "width: " & again.ucGrid.Columns("Login").Width)
            Assert.Equal(100, again.ucGrid.Columns("Host").Width)
            Assert.True(Ui.Messages.Count = 0, String.Join("|", Ui.Messages))
        Finally
            again.Close()
        End Try
    End Sub

    ''' <summary>SQL Server 2000 (DBCC INPUTBUFFER) on a stand-in of its own, since Terminate ends a session.</summary>
    <Fact>
    Public Sub User_connections_double_click_reports_a_session_and_terminate_ends_it()
        Ui.WatchDialogs()
        Dim server As String = StandIn.Start(8)
        Dim main As frmMain = StandIn.Connect(server)
        ' MajorVersionSQL on mScriptObj follows the server just connected, here 8.
        Assert.Equal(8, mScriptObj.MajorVersionSQL)
        Dim uc As UserConn = Open(Of UserConn)(main, "Live Monitoring", "User Connections")
        Try
            Assert.True(Ui.PumpUntil(Function() uc.ucGrid.RowCount = 7, 10000), "rows: " & uc.ucGrid.RowCount & " " & String.Join("|", Ui.Messages))
            ' In the order 5, 51, 52, 53, 54, index 4 is SPID 54.
            Dim row As DataGridViewRow = uc.ucGrid.Rows(4)
            Assert.Equal(54, CInt(row.Cells(0).Value))

            ' Double-click on session 54: the Resource Usage Cost page, opened in the browser, for a
            ' user whose decimal separator is a comma (de-DE).
            uc.ucGrid.CurrentCell = row.Cells(0)
            Dim opened As Integer = Outside.Opened().Length
            Ui.InCulture("de-DE", Sub()
                                      ' OnDoubleClick is protected on Control, so it is called
                                      ' through reflection to raise DoubleClick on the grid.
                                      GetType(Control).GetMethod("OnDoubleClick", Flags).Invoke(uc.ucGrid, New Object() {EventArgs.Empty})
                                      Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > opened, 15000), "the report was not opened: " & String.Join("|", Ui.Messages))
                                  End Sub)
            ' Tags are replaced by spaces, so the checks read plain text. A label and its value
            ' stay joined only where they share one text run.
            Dim text As String = Regex.Replace(File.ReadAllText(Outside.Opened()(opened).Split(ControlChars.Tab)(2)), "<[^>]*>", " ")
            Assert.Contains("Resource Usage Cost", text)
            Assert.Contains("SPID:54", text)
            Assert.Contains("Login:monitor", text)
            Assert.Contains("Database:HRDB", text)
            ' The dot in 1.64 under de-DE shows the figure is not formatted with the current
            ' culture's comma. The trailing space, left where a tag was, ends the number.
            Assert.Contains("Memory Usage in mb: 1.64 ", text)
            Assert.Contains("SELECT e.LastName, d.Name FROM dbo.Employees e JOIN dbo.Departments d ON d.DeptID = e.DeptID ORDER BY e.LastName", text)

            ' Right-click menu Terminate on the selected row (the menu's own handler, as the menu runs it).
            uc.ucGrid.ClearSelection()
            row.Selected = True
            ' GetSelectedRows is shared, so it is called with no instance. It fills
            ' Common.arrSelectedRows from the grid's selection.
            Invoke(Nothing, GetType(UserConn), "GetSelectedRows", uc.ucGrid)
            ' The list holds the selected SPID as a boxed Integer.
            Assert.Equal({CObj(54)}, Common.arrSelectedRows.ToArray())
            ' The main window connected to another server meanwhile; a right-click in this grid
            ' (here on its column header, where no menu opens) points Terminate back at this one.
            StandIn.Connect(StandIn.Start(9))
            ' A right press at y 5, past the row headers, falls on the column header row, where no
            ' menu opens.
            GetType(Control).GetMethod("OnMouseUp", Flags).Invoke(uc.ucGrid, New Object() {New MouseEventArgs(MouseButtons.Right, 1, uc.ucGrid.RowHeadersWidth + 10, 5, 0)})
            ' Pausing first makes the restart by Terminate observable on tmrScan.
            uc.tbPause.PerformClick()
            TerminateSPID.TheTimer = uc.tmrScan
            ' TerminateSPID keeps the timer and button to restart as shared fields, so they are
            ' set before the menu item runs.
            TerminateSPID.TheButton = uc.tbPause
            TerminateSPID.mnuKill.PerformClick()
            Assert.True(uc.tmrScan.Enabled, "Terminate restarts the scan")
            Assert.True(Ui.PumpUntil(Function() uc.ucGrid.RowCount = 6, 6000), "rows: " & uc.ucGrid.RowCount & " " & String.Join("|", Ui.Messages))
            ' Session 54 is gone and the other six remain in order.
            Assert.Equal({5, 51, 52, 53, 55, 56}, Spids(uc))
            Assert.True(Ui.Messages.Count = 0, String.Join("|", Ui.Messages))
        Finally
            uc.Close()
        End Try
    End Sub

    ' ---------- Overall Workload ----------

    <Fact>
    Public Sub Overall_workload_plots_the_seed_value_mails_past_the_threshold_pauses_and_copies()
        Ui.WatchDialogs()
        Outside.UseMail()
        Dramevio.My.MySettings.Default.chkWL = True
        ' With the alert on and a threshold of 30, the seed value of 37 is past it, so the
        ' threshold button gets enabled and mailing follows.
        Dramevio.My.MySettings.Default.thWorkload = 30
        Dim main As frmMain = StandIn.Connect()
        Dim graph As frmGraphPic = Open(Of frmGraphPic)(main, "Live Monitoring", "Overall Workload")
        Try
            ' The refresh-rate list is on the screen, not covered by the status bar.
            Dim list As Rectangle = graph.RectangleToScreen(graph.FlatComboBox1.Bounds)
            Using seen As New Bitmap(list.Width, list.Height)
                Using g As Graphics = Graphics.FromImage(seen)
                    g.CopyFromScreen(list.Location, Point.Empty, list.Size)
                End Using
                ' The pixel a third across and half down must be the window background colour.
                ' Otherwise something lies over the list.
                Assert.Equal(SystemColors.Window.ToArgb(), seen.GetPixel(list.Width \ 3, list.Height \ 2).ToArgb())
            End Using
            graph.FlatComboBox1.Text = "2"
            ' The list is in seconds: "2" becomes 2000 ms.
            Assert.Equal(2000, graph.tmrGraph.Interval)
            ' The wait needs GraphPoint at 37 and at least three values, so a line has been drawn.
            Assert.True(Ui.PumpUntil(Function() CSng(Member(graph, "GraphPoint")) = 37 AndAlso CType(Member(graph, "values"), ArrayList).Count >= 3, 10000),
                        "graph point " & CStr(Member(graph, "GraphPoint")))
            graph.picGraph.Refresh()
            ' The line (lime) reaches the graph's right edge.
            Dim shot As Bitmap = CType(Invoke(graph, "GetFormImage"), Bitmap)
            Dim lime As Boolean = False
            ' The last 12 pixel columns are searched for any lime pixel, meaning green above 200
            ' with red and blue below 80.
            For x As Integer = Math.Max(0, shot.Width - 12) To shot.Width - 1
                For y As Integer = 0 To shot.Height - 1
                    Dim c As Color = shot.GetPixel(x, y)
                    If c.G > 200 AndAlso c.R < 80 AndAlso c.B < 80 Then lime = True
                Next
            Next
            Assert.True(lime, "no line at the graph's right edge")
            Assert.True(graph.tbThreshold.Enabled)
            Dim before As Integer = Outside.Mails().Length
            graph.tbThreshold.PerformClick()
            Assert.True(Ui.PumpUntil(Function() Outside.Mails().Length > before, 8000), "no threshold mail")
            Dim mail As String = Outside.Mails()(before)
            Assert.Contains("Overall Workload Theshold Reached", mail)
            Assert.Contains("Overall Workload Value was: 37", MailBody(mail))

            ' Style menu: vertical fill raises the rate to 10 s; standard line goes back.
            graph.muVertFill.PerformClick()
            ' The vertical fill style sets the timer to 10000 ms.
            Assert.Equal(10000, graph.tmrGraph.Interval)
            graph.muStandardLine.PerformClick()
            ' GraphStyle 0 is the standard line.
            Assert.Equal(CShort(0), CShort(Member(graph, "GraphStyle")))
            graph.mnHideTimeLine.PerformClick()

            graph.tbPause.PerformClick()
            Assert.False(graph.tmrGraph.Enabled)
            Assert.Equal("Start", graph.tbPause.ToolTipText)
            graph.tbPause.PerformClick()
            Assert.True(graph.tmrGraph.Enabled)

            graph.picGraph.Refresh()
            ' The expected image size is the graph picture's client area, not the whole form.
            AssertCopies(graph, graph.tbCopy, graph.picGraph.ClientSize)
        Finally
            ' chkWL is reset in Finally, so later tests start with the workload alert off.
            Dramevio.My.MySettings.Default.chkWL = False
            graph.Close()
        End Try
    End Sub

    ' ---------- Gauges ----------

    <Fact>
    Public Sub Gauges_show_cpu_memory_and_io_of_the_seed_and_copy_the_image()
        Ui.WatchDialogs()
        Dim main As frmMain = StandIn.Connect()
        Dim gauge As frmGauge = Open(Of frmGauge)(main, "Live Monitoring", "Gauges")
        Try
            ' Without any change, the gauges refresh every 2000 ms.
            Assert.Equal(2000, gauge.Timer1.Interval)
            ' Once CPU reads 23, memory and IO are checked on the same refresh.
            Assert.True(Ui.PumpUntil(Function() gauge.speedCPU.Speed = 23, 8000), "CPU " & gauge.speedCPU.Speed)
            Assert.Equal(61.0, gauge.speedMem.Speed)
            Assert.Equal(12.0, gauge.speedIO.Speed)
            gauge.Refresh()
            AssertCopies(gauge, gauge.tbCopy, gauge.ClientSize)

            ' The main window connected to another server: the gauges stay on their own.
            StandIn.Connect(StandIn.Start(9, "UPDATE performance SET cpu_pct = 88;"))
            ' 4500 ms spans two 2000 ms ticks. The CPU staying at 23 shows the gauges keep their
            ' own server.
            Ui.Pump(4500)
            Assert.Equal(23.0, gauge.speedCPU.Speed)
        Finally
            gauge.Close()
        End Try
    End Sub

    ' ---------- Drive Space Monitor ----------

    <Fact>
    Public Sub Drive_space_mails_each_drive_under_the_threshold_once_per_value_and_reports()
        Ui.WatchDialogs()
        Outside.UseMail()
        Dramevio.My.MySettings.Default.chkDS = True
        ' With a 2000 MB threshold, E at 1890 and the added G at 1500 are both below it.
        Dramevio.My.MySettings.Default.thDriveSpace = 2000
        ' A stand-in of its own, where drive G is under the threshold too and E has less free space
        ' once session 55 has ended.
        Dim server As String = StandIn.Start(9, "INSERT INTO drives VALUES ('G', 1500, 20480); ALTER TABLE drives RENAME TO drive_list; " &
            "CREATE VIEW drives AS SELECT drive, CASE WHEN drive = 'E' AND NOT EXISTS (SELECT 1 FROM sessions WHERE spid = 55) THEN 1700 ELSE free_mb END AS free_mb, total_mb FROM drive_list;")
        Dim main As frmMain = StandIn.Connect(server)
        Dim before As Integer = Outside.Mails().Length
        Dim ds As frmDriveSpace = Open(Of frmDriveSpace)(main, "Live Monitoring", "Drive Space Monitor")
        Try
            ' Five rows are C to G, the seed's four drives and the inserted G.
            Assert.True(Ui.PumpUntil(Function() ds.DSMDG.RowCount = 5, 10000), "rows: " & ds.DSMDG.RowCount)
            Assert.Equal({"C", "D", "E", "F", "G"}, ds.DSMDG.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray())
            ' Row 2 is E, and column 2 holds its free space.
            Assert.Equal(1890, CInt(ds.DSMDG.Rows(2).Cells(2).Value))
            Assert.True(ds.chkTH.Enabled)
            ds.chkTH.Checked = True
            ' Checking chkTH mails one message for each drive under the threshold, two here.
            Assert.True(Ui.PumpUntil(Function() Outside.Mails().Length >= before + 2, 8000), "no threshold mail")
            ' E's new value comes with the next refresh (the minute's countdown cut short) and is
            ' mailed once; the checks of every second mail nothing more.
            Common.QueryString("kill", mScripts.KillSPID(55), "master", 15)
            ' iCounter is private, so it is set through reflection.
            ds.GetType().GetField("iCounter", Flags).SetValue(ds, 1)
            Assert.True(Ui.PumpUntil(Function() Outside.Mails().Length >= before + 3, 8000), "no mail for the new value")
            ' Three more seconds of checks must add no mail beyond the three counted.
            Ui.Pump(3000)
            Dim mails() As String = Outside.Mails().Skip(before).ToArray()
            Assert.All(mails, Sub(m) Assert.Contains("Drive Space is below threshold", m))
            ' The expected sequence is E 1890 and G 1500 on the first pass, then E 1700 once its
            ' value changes. Unchanged values are not mailed again.
            Assert.Equal({"E 1890", "G 1500", "E 1700"}, mails.Select(Function(m) Regex.Match(m, "Drive: (\w)").Groups(1).Value & " " & Regex.Match(m, "Free Space: (\d+)").Groups(1).Value).ToArray())
            ' Minimized, the monitor stays so while the checks of every second run.
            ds.WindowState = FormWindowState.Minimized
            Ui.Pump(2500)
            Assert.Equal(FormWindowState.Minimized, ds.WindowState)
            ds.WindowState = FormWindowState.Normal

            before = Outside.Mails().Length
            Ui.Answers.Enqueue("oncall@example.com")
            ds.tbEmail.PerformClick()
            Assert.True(Ui.PumpUntil(Function() Outside.Mails().Length > before, 10000), "no results mail: " & String.Join("|", Ui.Messages))
            Assert.Contains(">MB Free<", MailBody(Outside.Mails()(before)))
            ' 152300 is a free-space figure from the grid that must appear as its own table cell
            ' in the results mail.
            Assert.Contains(">152300<", MailBody(Outside.Mails()(before)))

            Dim opened As Integer = Outside.Opened().Length
            ds.tbSaveAs.PerformClick()
            Assert.True(Ui.PumpUntil(Function() Outside.Opened().Length > opened, 15000), "the report was not opened")
            ' The report carries E's current 1700, not the 1890 first shown.
            Assert.Contains(">1700<", File.ReadAllText(Outside.Opened()(opened).Split(ControlChars.Tab)(2)))

            ds.tbPause.PerformClick()
            Assert.False(ds.Timer1.Enabled)
            ds.tbPause.PerformClick()
            Assert.True(ds.Timer1.Enabled)
        Finally
            Dramevio.My.MySettings.Default.chkDS = False
            ds.Close()
        End Try
    End Sub

    ' ---------- Bar graphs ----------

    <Fact>
    Public Sub Bar_graphs_show_database_activity_table_sizes_and_database_sizes()
        Ui.WatchDialogs()
        Dim main As frmMain = StandIn.Connect()
        ' Each list gives name and value, highest value first and ties in name order, so the
        ' assertion fixes the order as well.
        Dim expected As New Dictionary(Of String, String()) From {
            {"Database Activity", {"SalesDB 77", "HRDB 20", "msdb 3", "master 0"}},
            {"Database Sizes", {"SalesDB 64", "ArchiveDB 26", "HRDB 8", "tempdb 2", "master 0", "model 0", "msdb 0"}},
            {"Table Sizes", {"dbo.OrderItems 65", "dbo.Orders 29", "dbo.Customers 5", "audit.OrderAudit 0", "dbo.Products 0"}}}
        For Each leaf As String In expected.Keys
            ' Table Sizes is opened under a database, the other two under Live Monitoring.
            Dim path() As String = If(leaf = "Table Sizes", {"Databases", "SalesDB", leaf}, {"Live Monitoring", leaf})
            Dim bar As frmBarGraph = Open(Of frmBarGraph)(main, path)
            Try
                ' The bars are read from the window's mObjHashTable. CInt rounds each value before
                ' comparison.
                Dim shown As Func(Of String()) = Function() CType(Member(bar, "mObjHashTable"), DataTable).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString() & " " & CInt(r(1)).ToString()).ToArray()
                Assert.True(Ui.PumpUntil(Function() shown().Length > 0, 10000), leaf & ": no bars")
                Assert.Equal(expected(leaf), shown())

                ' After the pointer has crossed the toolstrip, the strip (docked left) still
                ' follows a taller window.
                For Each handler As String In {"OnMouseEnter", "OnMouseMove", "OnMouseHover", "OnMouseLeave"}
                    ' The four mouse handlers run in the order a passing pointer raises them.
                    ' OnMouseMove needs MouseEventArgs; the others take EventArgs.Empty.
                    GetType(Control).GetMethod(handler, Flags).Invoke(bar.ToolStrip1, New Object() {If(handler = "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0), EventArgs.Empty)})
                Next
                bar.Height += 100
                ' After the window grows by 100, the strip must match the new client height.
                Assert.Equal(bar.ClientSize.Height, bar.ToolStrip1.Height)

                ' Refresh, auto refresh, print preview (closed as it opens) and copy image.
                CType(Member(bar, "mObjHashTable"), DataTable).Rows.Clear()
                bar.tbRefresh.PerformClick()
                Assert.True(Ui.PumpUntil(Function() shown().Length > 0, 10000), leaf & ": refresh")
                bar.mnuAuto.PerformClick()
                Assert.True(bar.Timer1.Enabled)
                ' Auto refresh runs every 5000 ms, and a second click turns it off.
                Assert.Equal(5000, bar.Timer1.Interval)
                bar.mnuAuto.PerformClick()
                Assert.False(bar.Timer1.Enabled)
                Dim previews As Integer = 0
                ' The timer ticks on the UI thread while the preview's modal loop runs. It closes
                ' the preview and lets PerformClick return.
                Dim closer As New Timer With {.Interval = 200}
                AddHandler closer.Tick, Sub()
                                            ' OpenForms is copied first because closing a form
                                            ' changes the collection being walked.
                                            For Each f As Form In New ArrayList(Application.OpenForms)
                                                ' In a single-line If, both statements after Then
                                                ' run only when the condition holds.
                                                If TypeOf f Is PrintPreviewDialog AndAlso f.Visible Then previews += 1 : f.Close()
                                            Next
                                        End Sub
                closer.Start()
                bar.tbPrint.PerformClick()
                closer.Stop()
                Assert.Equal(1, previews)
                bar.Refresh()
                AssertCopies(bar, bar.tbCopy, bar.ClientSize)
                Assert.True(Ui.Messages.Count = 0, String.Join("|", Ui.Messages))
            Finally
                bar.Close()
            End Try
        Next
    End Sub

    ' ---------- helpers ----------

    ''' <summary>Opens a leaf from the tree and returns its window.</summary>
    Private Shared Function Open(Of T As Form)(ByVal main As frmMain, ByVal ParamArray path() As String) As T
        ' The tag is sSRX followed by the path without its first element. For example, Live
        ' Monitoring then User Connections gives sSRX & "\User Connections".
        Dim tag As String = Common.sSRX & "\" & String.Join("\", path.Skip(1).ToArray())
        main.OpenLeaf(StandIn.Node(main, path))
        ' LastOrDefault takes the newest window with that tag, so a reopened window is returned
        ' rather than an earlier one. The tag comparison ignores case.
        Dim frm As T = main.MdiChildren.OfType(Of T)().LastOrDefault(Function(f) String.Compare(CStr(f.Tag), tag, True) = 0)
        Assert.True(frm IsNot Nothing, "no window " & tag & " among: " & String.Join("|", main.MdiChildren.Select(Function(f) CStr(f.Tag))) & " messages: " & String.Join("|", Ui.Messages))
        Ui.Pump(200)
        Return frm
    End Function

    Private Shared Function Spids(ByVal uc As UserConn) As Integer()
        ' Column 0 holds the SPID.
        Return uc.ucGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells(0).Value)).ToArray()
    End Function

    ''' <summary>Copy image: the success message, and a capture that holds the drawn window (not one flat colour).</summary>
    Private Shared Sub AssertCopies(ByVal frm As Form, ByVal copy As ToolStripButton, ByVal size As Size)
        ' The messages are cleared so the success message looked for comes from this copy.
        Ui.Messages.Clear()
        Dim bmp As Bitmap = CType(Invoke(frm, "GetFormImage"), Bitmap)
        Assert.True(bmp IsNot Nothing, frm.GetType().Name & ": no image: " & String.Join("|", Ui.Messages))
        ' The captured image must have the size the caller passes: the graph picture for the
        ' workload window, the client area elsewhere.
        Assert.Equal(size, bmp.Size)
        copy.PerformClick()
        Assert.True(Ui.PumpUntil(Function() Ui.Said("Image copied to clipboard"), 3000), String.Join("|", Ui.Messages))
        Dim colours As New HashSet(Of Integer)
        ' Sampling every seventh pixel each way is enough to tell a drawn image from a flat one.
        For x As Integer = 0 To bmp.Width - 1 Step 7
            For y As Integer = 0 To bmp.Height - 1 Step 7
                colours.Add(bmp.GetPixel(x, y).ToArgb())
            Next
        Next
        Assert.True(colours.Count > 1, frm.GetType().Name & ": the captured image is one flat colour")
        Ui.Messages.Clear()
    End Sub

    Private Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim p As PropertyInfo = o.GetType().GetProperty(name, Flags)
        ' A property of that name is tried first, then a field.
        If p IsNot Nothing Then Return p.GetValue(o, Nothing)
        Return o.GetType().GetField(name, Flags).GetValue(o)
    End Function

    Private Shared Function Invoke(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        ' The search starts at the object's own runtime type. The other overload takes the type
        ' separately for shared methods called with no instance.
        Return Invoke(o, o.GetType(), name, args)
    End Function

    Private Shared Function Invoke(ByVal o As Object, ByVal t As Type, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim m As MethodInfo = Nothing
        Do While m Is Nothing AndAlso t IsNot Nothing
            ' DeclaredOnly with the walk up BaseType finds private methods declared on base
            ' classes. The match is by name and argument count only.
            m = t.GetMethods(Flags Or BindingFlags.DeclaredOnly).FirstOrDefault(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
            t = t.BaseType
        Loop
        Return m.Invoke(o, args)
    End Function

    ''' <summary>The body of a received message (the SMTP stand-in keeps it as sent: us-ascii HTML, no transfer encoding).</summary>
    Private Shared Function MailBody(ByVal mail As String) As String
        ' The headers end at the first blank line, and adding 4 skips its two CRLF pairs.
        Return mail.Substring(mail.IndexOf(vbCrLf & vbCrLf) + 4)
    End Function
End Class
