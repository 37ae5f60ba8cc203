' Displays job reports from the msdb database of one server in a grid, chosen by a calendar date
' and by one of five radio buttons built in code. The constructor sets the thread culture to en-US
' and keeps the form hidden. Load adds the radio buttons and a description label to gbxControls,
' lays everything out through PositionGBXcontrol, then shows the form. Clicking a radio button, or
' changing the date while one is checked, formats the selected day into mDate, runs the matching
' query and binds its "jobdetail" table to dgJobs, while tempCaption records the report title. The
' Email and Save As toolbar buttons pass dgJobs and tempCaption to shared helpers, and disposal
' removes the form's tag from the shared children list.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Threading
Imports System.Globalization
Public Class frmJobCalX
    ''' <summary>
    ''' Server name given to the constructor; it becomes dgJobs' text and is passed, in brackets, to
    ''' the Save As helper.
    ''' </summary>
    Private sServer As String = String.Empty
    ''' <summary>
    ''' Selected day as MM/dd/yyyy text, rebuilt from JobCal before each query; it stays empty until
    ''' a radio button is clicked or the date changes.
    ''' </summary>
    Private mDate As String = String.Empty
    ''' <summary>
    ''' Shared pixel width of each report radio button; the buttons stack in one column, 22 pixels
    ''' apart.
    ''' </summary>
    Private rdWidth As Integer = 300
    ''' <summary>
    ''' Holds the last DataSet loaded through QueryString; the overlap report binds its own source
    ''' and leaves this field unchanged.
    ''' </summary>
    Private dsJobDetail As DataSet
    ''' <summary>
    ''' Title of the report now in the grid, handed to the email and save helpers; where a date is
    ''' part of it, its slashes are swapped for dashes.
    ''' </summary>
    Private tempCaption As String = String.Empty
    ''' <summary>
    ''' Report selectors built in code. Load adds all five to gbxControls, so they share one
    ''' container: checking one unchecks the others, and at most one report block runs on a date
    ''' change.
    ''' </summary>
    Private WithEvents rdDurationByStep As New RadioButton
    Private WithEvents rdMonthlyAvg As New RadioButton
    Private WithEvents rdHistoricalOutcome As New RadioButton
    Private WithEvents rdScheduledJobForDay As New RadioButton
    Private WithEvents rdShowOverlappingJobs As New RadioButton
    Private WithEvents lblButtonDesc As New Label
    ''' <summary>
    ''' Month of the selected date in the "Y" year-month format, used in the monthly averages
    ''' caption.
    ''' </summary>
    Private mMonth As String = String.Empty
    ''' <summary>
    ''' mTag becomes both the Tag that tracks this child window and the window caption; s is the
    ''' server name.
    ''' </summary>
    Public Sub New(ByVal mTag As String, ByVal s As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim numInfo As New NumberFormatInfo
        ' When the current culture writes decimals with a comma, the thread culture is switched to
        ' en-US so numbers and dates are formatted the US way.
        If NumberFormatInfo.CurrentInfo.NumberDecimalSeparator.Equals(",") Then
            Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US", True)
            numInfo.NumberDecimalSeparator = "."
        End If
        ' With en-US in force, the slash in the MM/dd/yyyy patterns used by Format and ParseExact
        ' later in this form is a literal slash, so formatting and parsing agree.
        If Not Thread.CurrentThread.CurrentCulture.Equals("en-US") Then
            Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US", True)
            Dim mTest As New DateTimeFormatInfo
            If DateTimeFormatInfo.CurrentInfo.DateSeparator.Equals("-") Then
                mTest.DateSeparator = "/"
                mTest.ShortDatePattern = "mm/dd/yyyy"
            End If
        End If
        ' The form stays hidden until the Finally block in Load shows it, so it does not appear
        ' before its layout is done.
        Visible = False
        sServer = s
        Me.Tag = mTag
        Me.Text = Me.Tag.ToString
    End Sub
    Private Sub frmJobCalX_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        Try
            ' Removes this window's tag from the shared children list and reselects the parent
            ' node; when one or no child windows are counted, the whole list is cleared.
            Common.ManageChildTag(Me.Tag.ToString, ChildAction.RemoveFromChildrenArray)
            Common.SelectParentNode()
            If CountChildWindows(frmMain) <= 1 Then
                Common.arrChildren.Clear()
            End If
        Catch ex As Exception
            ' Err is filled in by the caught exception; a nonzero number converts to True, so
            ' numbered errors go to the shared handler together with this method's name.
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    Private Sub frmJobCalX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Layout runs here, before the radio buttons are in the group box, and again below,
            ' after mMonth is set, so the captions include the month.
            PositionGBXcontrol()
            rdDurationByStep.FlatStyle = FlatStyle.Flat
            rdMonthlyAvg.FlatStyle = FlatStyle.Flat
            rdHistoricalOutcome.FlatStyle = FlatStyle.Flat
            rdScheduledJobForDay.FlatStyle = FlatStyle.Flat
            rdShowOverlappingJobs.FlatStyle = FlatStyle.Flat
            tempCaption = "Job Information"
            ' The calendar cannot go past the last day of the current month: DaysInMonth gives 30
            ' for a 30-day month, so MaxDate becomes day 30 at midnight.
            Dim maxDays As Integer = Date.DaysInMonth(Now.Year, Now.Month)
            JobCal.MaxDate = New Date(Now.Year, Now.Month, maxDays, 0, 0, 0, 0)
            Application.DoEvents()
            gbxControls.Controls.Add(rdDurationByStep)
            gbxControls.Controls.Add(rdMonthlyAvg)
            gbxControls.Controls.Add(rdHistoricalOutcome)
            gbxControls.Controls.Add(rdScheduledJobForDay)
            gbxControls.Controls.Add(rdShowOverlappingJobs)
            gbxControls.Controls.Add(lblButtonDesc)
            lblButtonDesc.Visible = False
            lblButtonDesc.BorderStyle = BorderStyle.None
            lblButtonDesc.BackColor = Color.Transparent
            dgJobs.Text = sServer
            mMonth = Format(JobCal.SelectionStart, "Y")
            ' Remaining scheduled jobs only apply to today, so that button is enabled only while
            ' the calendar selection is today's date.
            If JobCal.SelectionStart.Date = Date.Today Then
                rdScheduledJobForDay.Enabled = True
            Else
                rdScheduledJobForDay.Enabled = False
            End If
            PositionGBXcontrol()
            ' The server's major version is stored before any report runs; the scheduled-jobs
            ' report later chooses its script by this value.
            mScriptObj.MajorVersionSQL = mScripts.GetSQLVersion
            ToolTip1.ToolTipTitle = "Filter Help"
            ToolTip1.ToolTipIcon = Common.ToolTipIcon
            ToolTip1.UseAnimation = True
            ToolTip1.UseFading = True
            ToolTip1.BackColor = Common.ToolTipBackColor
            ToolTip1.ForeColor = Common.ToolTipForeColor
        Catch ex As Exception
            If Err.Number Then
                ' Common error code 170 ends Load without calling the handler; Exit Sub still runs
                ' the Finally block, so the form is shown and restored in every case.
                If Common.ErrCode = 170 Then
                    Err.Clear()
                    Exit Sub           'if woops exit here
                Else
                    mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
                End If
            End If
            Err.Clear()
        Finally
            Me.Visible = True
            Me.WindowState = FormWindowState.Normal
        End Try
    End Sub
    Private Sub frmJobCalX_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Every resize recomputes all positions, so the group box and the grid follow the
            ' form's width and height.
            PositionGBXcontrol()
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Places the group box right of the toolbar, making it as tall as the calendar plus 23 pixels.
    ''' The calendar goes at the box's top left, and the radio buttons and label stack in a column
    ''' 12 pixels right of it. The grid fills the rest of the form below. The method also refreshes
    ''' the button captions from the current selection, so mMonth must be set first for the month to
    ''' appear.
    ''' </summary>
    Private Sub PositionGBXcontrol()
        Try
            With gbxControls
                ' For example, a toolbar at left 0 that is 30 pixels wide puts the box at left 31
                ' and makes it the form's width minus 50.
                .Left = ToolStrip1.Left + ToolStrip1.Width + 1
                .Top = 0
                .Width = Me.Width - ToolStrip1.Width - 20
                .Height = JobCal.Height + 23
            End With
            With JobCal
                .Left = 6
                .Top = 14
            End With
            With rdDurationByStep
                .Left = JobCal.Left + JobCal.Width + 12
                .Top = JobCal.Top + 6
                .Width = rdWidth
                .Height = 22
                .Text = "Job Information by Time of Day"
            End With
            With rdMonthlyAvg
                .Left = rdDurationByStep.Left
                ' Each button sits 22 pixels below the one before it, and the label starts 22
                ' pixels below the last button.
                .Top = rdDurationByStep.Top + 22
                .Width = rdWidth
                .Height = 22
                .Text = "Monthly Averages for: (" & mMonth & ")"
            End With
            With rdHistoricalOutcome
                .Left = rdDurationByStep.Left
                .Top = rdMonthlyAvg.Top + 22
                .Width = rdWidth
                .Height = 22
                .Text = "Historical Job Outcome by Day"
            End With
            With rdScheduledJobForDay
                .Left = rdDurationByStep.Left
                .Top = rdHistoricalOutcome.Top + 22
                .Width = rdWidth
                .Height = 22
                .Text = "Remaining Scheduled Jobs for Today " & Format(JobCal.SelectionStart.ToShortDateString, "MM/dd/yyyy")
            End With
            With rdShowOverlappingJobs
                .Left = rdDurationByStep.Left
                .Top = rdScheduledJobForDay.Top + 22
                .Width = rdWidth
                .Height = 20
                .Text = "Overlapping Jobs"
            End With
            With lblButtonDesc
                .Left = rdDurationByStep.Left
                .Top = rdShowOverlappingJobs.Top + 22
                .Height = 55
                ' The label spans the space left in the box beside the calendar, minus a 20-pixel
                ' margin.
                .Width = gbxControls.Width - JobCal.Width - 20
                .TextAlign = ContentAlignment.TopLeft
                .BackColor = Color.Transparent
                .ForeColor = Color.Blue
            End With
            ' These assignments come after the With blocks and replace their captions, so the
            ' shown text carries the selected date in MM/dd/yyyy form.
            rdMonthlyAvg.Text = "Monthly Averages for: (" & mMonth & ")"
            rdDurationByStep.Text = "Job Information by Time of Day for: " & Format(JobCal.SelectionStart, "MM/dd/yyyy")
            rdScheduledJobForDay.Text = "Remaining Scheduled Jobs for Today " & Format(JobCal.SelectionStart, "MM/dd/yyyy")
            With dgJobs
                .Left = gbxControls.Left + 1
                .Top = gbxControls.Top + gbxControls.Height + 6
                .Width = gbxControls.Width - 2
                ' The grid starts 6 pixels under the group box; its height is the form's height
                ' minus the group box's height and another 40 pixels.
                .Height = Me.Height - gbxControls.Height - 40
            End With
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Err.Clear()
        End Try
    End Sub
    Private Sub tbEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEmail.Click
        ' Email runs only when the grid holds rows, and the current tempCaption is passed along
        ' with the grid.
        If dgJobs.RowCount > 0 Then mEmail.SendTheDamnEmailNew(dgJobs, tempCaption)
    End Sub
    Private Sub tbSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSaveAs.Click
        ' The caption and server name are wrapped in brackets, and the server's backslashes become
        ' tildes, so a server named A\B is passed as [A~B].
        If dgJobs.RowCount > 0 Then Common.SaveMeNew(dgJobs, "[" & tempCaption & "]", Replace("[" & sServer & "]", "\", "~"))
    End Sub
    ''' <summary>
    ''' Removes this window's tag from the shared list. Only when no child windows remain is the
    ''' tree reset to its root and the list cleared, a stricter limit than the one used on disposal.
    ''' </summary>
    Private Sub CleanWindowTag()
        Try
            Common.ManageChildTag(Me.Tag.ToString, ChildAction.RemoveFromChildrenArray)
            If CountChildWindows(frmMain) <= 0 Then
                Common.SetActiveNodeToRoot()
                Common.arrChildren.Clear()
            End If
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Reruns whichever report is checked for the newly picked day, after updating the captions and
    ''' mDate. If no button is checked, only the captions change and tempCaption stays empty, so
    ''' Email and Save As get a blank title.
    ''' </summary>
    Private Sub JobCal_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles JobCal.DateChanged
        If JobCal.SelectionStart = Date.Today Then
            rdScheduledJobForDay.Enabled = True
        Else
            rdScheduledJobForDay.Enabled = False
        End If
        Try
            mMonth = Format(JobCal.SelectionStart, "Y")
            rdMonthlyAvg.Text = "Monthly Averages for: (" & mMonth & ")"
            rdDurationByStep.Text = "Job Information by Time of Day for: " & JobCal.SelectionStart.ToShortDateString
            Cursor.Current = Cursors.WaitCursor
            mDate = Format(JobCal.SelectionStart, "MM/dd/yyyy")
            tempCaption = String.Empty
            ' fd is the first day of the selected month: on day 17, SelectedDay is 16, and
            ' stepping back 16 days lands on day 1. lastDay uses DaysInMonth, so a 31-day month
            ' ends on day 31.
            Dim SelectedDay As Integer = JobCal.SelectionStart.Day - 1
            Dim fd As Date = DateAdd(DateInterval.Day, -SelectedDay, JobCal.SelectionStart.Date)
            Dim maxDays As Integer = Date.DaysInMonth(JobCal.SelectionStart.Year, JobCal.SelectionStart.Month)
            Dim lastDay As Date = DateSerial(JobCal.SelectionStart.Year, JobCal.SelectionStart.Month, maxDays)
            If rdDurationByStep.Checked Then
                lblButtonDesc.Visible = True
                lblButtonDesc.Text = "Reports on Time the job ran, job name, length of time the job took to run and the outcome based on the day selected from the calendar."
                If mDate IsNot Nothing OrElse mDate.Length > 0 Then
                    ' Slashes in the caption become dashes, so a date part such as 03/07 appears
                    ' as 03-07 in the title given to the save and email helpers.
                    tempCaption = Replace(rdDurationByStep.Text, "/", "-")
                    dsJobDetail = QueryString("jobdetail", mScripts.JobDetails(mDate), "msdb", 30)
                    dgJobs.DataSource = dsJobDetail
                    ' DataMember names the table that QueryString was told to build, "jobdetail",
                    ' so the grid shows that table from the DataSet.
                    dgJobs.DataMember = "jobdetail"
                End If
            End If
            If rdScheduledJobForDay.Checked Then
                lblButtonDesc.Visible = True
                lblButtonDesc.Text = "Displays the remaining scheduled jobs for the day. This report is only valid when the date selected in the calendar control is today."
                If mDate.Length > 0 OrElse mDate IsNot Nothing Then
                    tempCaption = Replace(rdScheduledJobForDay.Text, "/", "-")
                    ' A major version of 9 selects the XJobsScheduledByDay script; any other value
                    ' uses JobsScheduledByDay.
                    dsJobDetail = QueryString("jobdetail", If(mScriptObj.MajorVersionSQL = 9, mScripts.XJobsScheduledByDay(mDate), mScripts.JobsScheduledByDay(mDate)), "msdb", 30)
                    dgJobs.DataSource = dsJobDetail
                    dgJobs.DataMember = "jobdetail"
                End If
            End If
            If rdShowOverlappingJobs.Checked Then
                lblButtonDesc.Visible = True
                lblButtonDesc.Text = "Overlapping Jobs list jobs that’s end time is greater than or equal to another jobs start time. The 'Overlapped Job Number' column list job numbers that were lapped."
                If mDate.Length > 0 OrElse mDate IsNot Nothing Then
                    tempCaption = Replace(rdShowOverlappingJobs.Text, "/", "-")
                    ' The overlap report comes from mJobOverlap rather than QueryString, and
                    ' dsJobDetail is not updated. Any backslashes in mDate are turned into slashes
                    ' first.
                    dgJobs.DataSource = mJobOverlap.LoadRawDS(Replace(mDate, "\", "/"))
                    dgJobs.DataMember = "jobdetail"
                End If
            End If
            If rdMonthlyAvg.Checked Then
                lblButtonDesc.Visible = True
                lblButtonDesc.Text = "Displays statistics for the selected month. Job name, number of times the job ran, average time in minutes the job took, and total time in minutes the job took for the month selected."
                Cursor.Current = Cursors.WaitCursor
                JobCal.Enabled = True
                If rdMonthlyAvg.Checked Then
                    rdMonthlyAvg.Text = "Monthly Averages for: (" & mMonth & ")"
                    tempCaption = Replace(rdMonthlyAvg.Text, "/", "-")
                    If mDate.Length > 0 OrElse mDate IsNot Nothing Then
                        ' The monthly report takes the range fd to lastDay instead of mDate, so
                        ' any day picked within one month gives the same result.
                        dsJobDetail = QueryString("jobdetail", mScripts.JobMonthlyAvg(fd, lastDay), "msdb", 30)
                        dgJobs.DataSource = dsJobDetail
                        dgJobs.DataMember = "jobdetail"
                    End If
                End If
                Cursor.Current = Cursors.Default
            End If
            If rdHistoricalOutcome.Checked Then
                lblButtonDesc.Visible = True
                lblButtonDesc.Text = "Lists historical results for Failed, Successful, Retry, Canceled and In Progress jobs by day."
                Cursor.Current = Cursors.WaitCursor
                JobCal.Enabled = True
                If rdHistoricalOutcome.Checked Then
                    lblButtonDesc.Visible = True
                    lblButtonDesc.Text = "Lists historical results for Failed, Successful, Retry, Canceled and In Progress jobs by day."
                    tempCaption = Replace(rdHistoricalOutcome.Text, "/", "-")
                    If mDate.Length > 0 OrElse mDate IsNot Nothing Then
                        ' This query reads Pass_Fail_by_Day.sql and passes no date, so the
                        ' selected day is not part of it.
                        dsJobDetail = QueryString("jobdetail", ReadSQLScript("Pass_Fail_by_Day.sql", "j"), "msdb", 30)
                        dgJobs.DataSource = dsJobDetail
                        dgJobs.DataMember = "jobdetail"
                    End If
                End If
                Cursor.Current = Cursors.Default
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Err.Clear()
        End Try
    End Sub
    Private Sub rdHistoricalOutcome_Click(sender As Object, e As System.EventArgs) Handles rdHistoricalOutcome.Click
        Try
            ' A click on a button that is already checked still reaches this handler, so clicking
            ' it again reruns the query.
            Cursor.Current = Cursors.WaitCursor
            JobCal.Enabled = True
            If rdHistoricalOutcome.Checked Then
                lblButtonDesc.Visible = True
                lblButtonDesc.Text = "Lists historical results for Failed, Successful, Retry, Canceled and In Progress jobs by day."
                tempCaption = Replace(rdHistoricalOutcome.Text, "/", "-")
                ' mDate starts as an empty string, not Nothing, so this test passes even before
                ' any date has been formatted, and the script, which takes no date, runs anyway.
                If mDate.Length > 0 OrElse mDate IsNot Nothing Then
                    dsJobDetail = QueryString("jobdetail", ReadSQLScript("Pass_Fail_by_Day.sql", "j"), "msdb", 30)
                    dgJobs.DataSource = dsJobDetail
                    dgJobs.DataMember = "jobdetail"
                End If
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the month's first and last day from the current selection and runs the monthly
    ''' averages over that range. The caption keeps the month that mMonth held after the last load
    ''' or date change.
    ''' </summary>
    Private Sub rdMonthlyAvg_Click(sender As Object, e As System.EventArgs) Handles rdMonthlyAvg.Click
        Try
            lblButtonDesc.Visible = True
            lblButtonDesc.Text = "Displays statistics for the selected month. Job name, number of times the job ran, average time in minutes the job took, and total time in minutes the job took for the month selected."
            Cursor.Current = Cursors.WaitCursor
            JobCal.Enabled = True
            Dim SelectedDay As Integer = JobCal.SelectionStart.Day - 1
            Dim fd As Date = DateAdd(DateInterval.Day, -SelectedDay, JobCal.SelectionStart.Date)  '<first of the month
            Dim maxDays As Integer = Date.DaysInMonth(JobCal.SelectionStart.Year, JobCal.SelectionStart.Month)
            Dim lastDay As Date = DateSerial(JobCal.SelectionStart.Year, JobCal.SelectionStart.Month, maxDays)
            If rdMonthlyAvg.Checked Then
                rdMonthlyAvg.Text = "Monthly Averages for: (" & mMonth & ")"
                tempCaption = Replace(rdMonthlyAvg.Text, "/", "-")
                If mDate.Length > 0 OrElse mDate IsNot Nothing Then
                    dsJobDetail = QueryString("jobdetail", mScripts.JobMonthlyAvg(fd, lastDay), "msdb", 30)
                    dgJobs.DataSource = dsJobDetail
                    dgJobs.DataMember = "jobdetail"
                End If
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' mDate is refreshed from the calendar before the query, so this report uses the day now
    ''' selected even if no date change came first.
    ''' </summary>
    Private Sub rdDurationByStep_Click(sender As Object, e As System.EventArgs) Handles rdDurationByStep.Click
        Try
            lblButtonDesc.Visible = True
            lblButtonDesc.Text = "Reports on Time the job ran, job name, length of time the job took to run and the outcome based on the day selected from the calendar."
            Cursor.Current = Cursors.WaitCursor
            JobCal.Enabled = True
            mDate = Format(JobCal.SelectionStart, "MM/dd/yyyy")
            tempCaption = Replace(rdDurationByStep.Text, "/", "-")
            If rdDurationByStep.Checked Then
                If mDate.Length > 0 OrElse mDate IsNot Nothing Then
                    dsJobDetail = QueryString("jobdetail", mScripts.JobDetails(mDate), "msdb", 30)
                    dgJobs.DataSource = dsJobDetail
                    dgJobs.DataMember = "jobdetail"
                End If
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Err.Clear()
        End Try
    End Sub
    Private Sub rdScheduledJobForDay_Click(sender As Object, e As System.EventArgs) Handles rdScheduledJobForDay.Click
        Try
            lblButtonDesc.Visible = True
            lblButtonDesc.Text = "Displays the remaining scheduled jobs for the day. This report is only valid when the date selected in the calendar control is today."
            Cursor.Current = Cursors.WaitCursor
            JobCal.Enabled = True
            mDate = Format(JobCal.SelectionStart, "MM/dd/yyyy")
            tempCaption = Replace(rdScheduledJobForDay.Text, "/", "-")
            Dim str As String = String.Empty
            ' The script text is chosen by server version before the Checked test, using the
            ' freshly formatted mDate.
            If mScriptObj.MajorVersionSQL = 9 Then
                str = mScripts.XJobsScheduledByDay(Replace(mDate, "\", "/"))
            Else
                str = mScripts.JobsScheduledByDay(Replace(mDate, "\", "/"))
            End If

            ' And evaluates both sides, so mDate is always parsed, even when the button is not
            ' checked.
            If rdScheduledJobForDay.Checked And JobCal.SelectionStart.Date = Date.ParseExact(mDate, "MM/dd/yyyy", Nothing) Then
                If mDate.Length > 0 OrElse mDate IsNot Nothing Then
                    ' The caption is rewritten with the culture's short date form instead of the
                    ' fixed MM/dd/yyyy form used elsewhere.
                    rdScheduledJobForDay.Text = "Remaining Scheduled Jobs for Today " & JobCal.SelectionStart.ToShortDateString
                    dsJobDetail = QueryString("jobdetail", str, "msdb", 30)
                    dgJobs.DataSource = dsJobDetail
                    dgJobs.DataMember = "jobdetail"
                End If
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Runs the overlap report for the selected day. Its caption holds no date, so it is used as
    ''' is, without replacing slashes.
    ''' </summary>
    Private Sub rdShowOverlappingJobs_Click(sender As Object, e As System.EventArgs) Handles rdShowOverlappingJobs.Click
        Try
            lblButtonDesc.Visible = True
            lblButtonDesc.Text = "Overlapping Jobs list jobs that’s end time is greater than or equal to another jobs start time. The 'Overlapped Job Number' column list job numbers that were lapped."
            Cursor.Current = Cursors.WaitCursor
            JobCal.Enabled = True
            mDate = Format(JobCal.SelectionStart, "MM/dd/yyyy")
            ' tempCaption is set before the Checked test, so the Email and Save As buttons use
            ' this title even if the query below does not run.
            tempCaption = rdShowOverlappingJobs.Text
            If rdShowOverlappingJobs.Checked Then
                If mDate.Length > 0 OrElse mDate IsNot Nothing Then
                    dgJobs.DataSource = mJobOverlap.LoadRawDS(Replace(mDate, "\", "/"))
                    dgJobs.DataMember = "jobdetail"
                End If
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Err.Clear()
        End Try
    End Sub
End Class
