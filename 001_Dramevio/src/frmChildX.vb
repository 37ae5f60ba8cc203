Option Explicit On
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports Dramevio.TeamAgile.Threading
''' <summary>
''' Child window that runs one named query against a SQL Server database and shows the rows in
''' DataGridView1. The query name passed to the constructor (sQName) selects every special behaviour
''' below: the Load branch taken, the grid captions, cell colouring, double-click targets and the
''' right-click script menu. Most reports load synchronously through LoadStatic. "Incoming SQL"
''' reloads on every Timer1 tick. "Index Fragmentation Report" runs on mBkWorkerEx only when the
''' user presses Refresh.
''' </summary>
Public Class frmChildX

#Region "constructors and destructors"
    ''' <summary>
    ''' Stores the query name and SQL text, the window tags and the connection details that every
    ''' later load needs. An empty or Nothing sqn or sqCode is reported through ErrHandler but does
    ''' not stop construction. The matching field then stays String.Empty, and later calls to
    ''' mQueryString reject it before connecting.
    ''' </summary>
    Sub New(ByVal mTag As String, ByVal sqn As String, ByVal sqCode As String, _
        ByVal mSRV As String, ByVal mDB As String, ByVal mNT As Boolean, _
        ByVal mUID As String, ByVal mPWD As String)


        ' This call is required by the Windows Form Designer.
        Try
            Me.Hide()
            If sqn Is Nothing OrElse sqn.Length = 0 Then
                ErrHandler(88441, "Null Value Passed", _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Else
                sQName = sqn
            End If
            If sqCode Is Nothing OrElse sqCode.Length = 0 Then
                ErrHandler(88441, "Null Value Passed", _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Else
                sQStr = sqCode
            End If

            ' Add any initialization after the InitializeComponent() call.
            InitializeComponent()
            Location = New Point(0, 0)
            ' Cancellation support lets the CancelAsync calls in this form set
            ' CancellationPending, which DoWork and RunIndxFragRpt poll.
            mBkWorkerEx.WorkerReportsProgress = True
            mBkWorkerEx.WorkerSupportsCancellation = True
            Visible = False
            ' String.Compare with True ignores case, so "all data objects" also turns on the
            ' right-click script menu. DataGridView1_MouseUp shows that menu only while
            ' blnScriptDblClick is set.
            If String.Compare("All Data Objects", sQName, True) = 0 Then
                blnScriptDblClick = True
                ToolStripStatusLabel1.Text = _
                    "Right click on selected objects to generate SQL script"
            Else
                blnScriptDblClick = False
                ToolStripStatusLabel1.Text = String.Empty
            End If

            ' This runs after the block above, so for "Table Maintenance" this hint replaces the
            ' String.Empty set there.
            If String.Compare("Table Maintenance", sQName, True) = 0 Then
                ToolStripStatusLabel1.Text = _
                    "Right click on selected tables to bring up menu options"
            End If

            DataGridView1.Visible = True
            ' The caption is server, database and query name joined by backslashes. For example,
            ' mSRV "SRV1", mDB "Sales" and sQName "Scheduled Jobs" give "SRV1\Sales\Scheduled
            ' Jobs".
            Text = mSRV & "\" & mDB & "\" & sQName
            Tag = mTag
            ' dTag keeps a copy of the tag for CleanWindowTag, which removes it from the
            ' child-window list when the form is disposed.
            dTag = mTag
            ' SetQueryDef reads sQName, so it must run after sQName is assigned above.
            SetQueryDef()
            tempCaption = sQName
            ' The Local* connection fields are read later by mQueryString,
            ' DataGridView1_DoubleClick and the toolbar handlers; nothing earlier in the
            ' constructor needs them.
            LocalNT = mNT
            LocalSrv = mSRV
            LocalUID = mUID
            LocalPWD = mPWD
            LocalDB = mDB
        Catch ex As Exception
            ' A failure is reported only when Err.Number is nonzero; the form still exists with
            ' whatever fields were set before the exception.
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, ex.Message, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try
    End Sub
#End Region

#Region "backgroundworker events"
    ''' <summary>
    ''' Background worker used only for the Index Fragmentation Report. tbRefresh_Click starts it,
    ''' ToolStripStatusLabel1_Click requests cancellation, and frmChildX_Disposed disposes it.
    ''' </summary>
    Private WithEvents mBkWorkerEx As New BackgroundWorkerEx

    ''' <summary>
    ''' Runs on the worker thread. The DataSet from RunIndxFragRpt becomes e.Result for
    ''' RunWorkerCompleted, and a cancellation request noticed afterwards marks the run as
    ''' cancelled.
    ''' </summary>
    Private Sub mBkWorkerEx_DoWork(ByVal sender As System.Object, _
            ByVal e As System.ComponentModel.DoWorkEventArgs) _
                Handles mBkWorkerEx.DoWork
        Try
            e.Result = RunIndxFragRpt()
            ' e.Result already holds the DataSet that RunIndxFragRpt returned, so replacing the
            ' dsFrag field here leaves the result intact for RunWorkerCompleted, which copies it.
            dsFrag = New DataSet
            ' Cancellation is checked only after the query returns. A cancel request made while
            ' the query runs is noticed here, and the completed handler then shows "Operation
            ' Cancelled" instead of binding rows.
            If mBkWorkerEx.CancellationPending Then
                e.Cancel = True
            End If
        Catch exThreadAbortException As ThreadAbortException
            ' ResetAbort cancels the pending thread abort, so DoWork returns normally instead of
            ' the abort propagating on the worker thread.
            Threading.Thread.ResetAbort()
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, _
                    ex.ToString, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                ' On any other failure the worker is cancelled at once, if it is still busy and no
                ' cancellation has yet been requested.
                If mBkWorkerEx.IsBusy Then
                    If mBkWorkerEx.CancellationPending = False Then
                        mBkWorkerEx.CancelImmediately()
                    End If
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork ends. Cancelled and Error are tested before Result
    ''' because reading e.Result throws when the run was cancelled or failed.
    ''' </summary>
    Private Sub mBkWorkerEx_RunWorkerCompleted( _
            ByVal sender As Object, _
            ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
                Handles mBkWorkerEx.RunWorkerCompleted
        Try
            If e.Cancelled Then
                ToolStripStatusLabel1.Text = "Operation Cancelled"
            ElseIf e.Error IsNot Nothing Then
                ToolStripStatusLabel1.Text = e.Error.Message
                ErrHandler(7014545, _
                                    e.Error.Message, _
                                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Else
                ' A Nothing result comes from RunIndxFragRpt when its query failed, and falls
                ' through to the "Load Error #9" message box.
                If (CType(e.Result, DataSet)) IsNot Nothing Then
                    With CType(e.Result, DataSet)
                        ' Copy gives the grid its own DataSet, separate from the one handed back
                        ' by the worker.
                        dsFrag = .Copy
                    End With
                    With DataGridView1
                        .DataSource = dsFrag
                        ' The grid is bound to the first table by name. Column 0 is hidden only
                        ' when rows exist, since a grid with no rows skips that step.
                        .DataMember = dsFrag.Tables(0).TableName
                        If .RowCount > 0 Then _
                            .Columns.Item(0).Visible = False
                        .Text = sQName
                    End With
                    ' mFinishTime pairs with mStartTime, which tbRefresh_Click sets just before
                    ' RunWorkerAsync; ElapsedTime is shown once both are set.
                    mFinishTime = Now()
                    ToolStripStatusLabel1.ForeColor = Color.Black
                    ToolStripStatusLabel1.Text = _
                        "Time Taken: " & ElapsedTime().ToString

                    panel2.Text = "Rows:" & DataGridView1.RowCount.ToString
                Else
                    MsgBox("Load Error #9", MsgBoxStyle.Exclamation _
                        Or MsgBoxStyle.OkOnly, mInfoMessageTitle)
                End If
            End If
            ' The field is released after binding, while the grid keeps the copy through
            ' DataSource. tbRefresh_Click creates a new dsFrag when it finds this one Nothing.
            If dsFrag IsNot Nothing Then dsFrag = Nothing
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, _
                    ex.Message, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                If mBkWorkerEx.IsBusy Then mBkWorkerEx.CancelImmediately()
            End If
        End Try
    End Sub
#End Region

#Region "private methods and functions"

    ''' <summary>
    ''' Set by DataGridView1_MouseMove while the pointer is over a column header, so
    ''' DataGridView1_DoubleClick can ignore header double-clicks.
    ''' </summary>
    Private IsColumnHeader As Boolean = False
    ''' <summary>
    ''' Holds "spid-batchdate" keys for batches SearchDataSet has already passed to
    ''' mEmail.ThresholdEmail, so the same batch is not alerted again on the next Timer1 tick. The
    ''' list is cleared once it passes 50 entries or when alerting stops.
    ''' </summary>
    Private arrDT As New ArrayList
    ''' <summary>
    ''' Query name given to the constructor. It is compared case-insensitively throughout to pick
    ''' behaviour, used as the DataSet table name and DataMember, and shown in captions.
    ''' </summary>
    Private sQName As String = String.Empty
    ''' <summary>
    ''' SQL text that mQueryString and RunIndxFragRpt run for this window.
    ''' </summary>
    Private sQStr As String = String.Empty
    ''' <summary>
    ''' Description appended to the grid caption by LoadStatic. SetQueryDef sets it, and it stays
    ''' empty for query names it does not list.
    ''' </summary>
    Private mQueryDef As String = String.Empty
    ''' <summary>
    ''' Copy of the query name, used as the title when the grid is e-mailed or saved.
    ''' </summary>
    Private tempCaption As String = String.Empty
    Private LocalDB As String = String.Empty
    Private LocalUID As String = String.Empty
    Private LocalPWD As String = String.Empty
    Private LocalSrv As String = String.Empty
    ''' <summary>
    ''' True selects the Windows-authentication connection string in mQueryString; False selects the
    ''' SQL-login string built from LocalUID and LocalPWD.
    ''' </summary>
    Private LocalNT As Boolean = False
    ''' <summary>
    ''' True only for "All Data Objects"; it gates the right-click script menu.
    ''' </summary>
    Private blnScriptDblClick As Boolean = False
    ''' <summary>
    ''' DataSet for the fragmentation report. tbRefresh_Click, the worker thread and
    ''' RunWorkerCompleted all touch it, and it is disposed with the form.
    ''' </summary>
    Private dsFrag As DataSet
    ''' <summary>
    ''' Connect Timeout in seconds, written into both connection strings. frmChildX_Load sets "0"
    ''' for the fragmentation report, which SqlClient treats as waiting without limit.
    ''' </summary>
    Private mTimeOutVal As String = "15"
    Private dTag As String = String.Empty


    ''' <summary>
    ''' Runs on the worker thread from DoWork and returns the dsFrag field. The field is refilled
    ''' only when no cancellation is pending and sQName is the fragmentation report; otherwise the
    ''' DataSet tbRefresh_Click prepared is returned as it stands. Both catch paths cancel a busy
    ''' worker and return Nothing.
    ''' </summary>
    Private Function RunIndxFragRpt() As DataSet
        Try
            If Not mBkWorkerEx.CancellationPending Then
                If String.Compare(sQName, "Index Fragmentation Report", True) = 0 Then
                    dsFrag = QueryString("Index Fragmentation Report", _
                        sQStr, LocalDB, 0)
                End If
            End If
            Return dsFrag
        Catch exApp As ApplicationException
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, _
                    exApp.ToString, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                If mBkWorkerEx.IsBusy Then mBkWorkerEx.CancelImmediately()
            End If
            Return Nothing
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, _
                    ex.ToString, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                If mBkWorkerEx.IsBusy Then mBkWorkerEx.CancelImmediately()
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs GetObjectXtype.sql with every "?" replaced by obj. It returns 1 when the first column
    ''' of the first row is "p" in any case, and 0 otherwise, including when QueryString returns
    ''' Nothing.
    ''' </summary>
    Private Function SetProcPermValue(ByVal obj As String) As Short
        Dim strSQL As String
        Dim Data As DataSet

        Try


            strSQL = Replace(ReadSQLScript("GetObjectXtype.sql", "db"), "?", obj)
            Data = New DataSet("xx")

            Data = QueryString("xxx", strSQL, LocalDB, 15)

            If Data Is Nothing Then
                Return 0
            Else
                ' Both branches return, so only the first row is examined. An empty table leaves
                ' the loop and, like a caught exception, the function returns its default value of
                ' 0.
                For Each dr As DataRow In Data.Tables(0).Rows
                    If String.Compare(dr(0).ToString, "p", True) = 0 Then
                        Return 1
                    Else
                        Return 0
                    End If
                Next
            End If

        Catch ex As DataException
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, _
                    ex.ToString, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, _
                            ex.ToString, _
                            Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Runs sQStr through mQueryString, binds the result to DataGridView1 and returns the row
    ''' count. It is called by frmChildX_Load, by each Timer1 tick for "Incoming SQL" and by
    ''' tbRefresh_Click for the other reports; frmChildX_Load closes the window when it returns 0.
    ''' Caught exceptions are reported, and the function then returns 0.
    ''' </summary>
    Private Function LoadStatic() As Integer
        'query string gets the data
        'check for errors
        'if none, then copy/loop through rows
        'and add them to the datagrid viewer
        '-----------------------------------
        Try
            Dim dt As DataTable
            Dim dsx As DataSet
            Dim newCol As DataColumn
            Dim drNew As DataRow
            Dim mStr As String
            Dim RSet As DataSet
            Dim I As Integer = 0
            ' A Nothing RSet means mQueryString rejected an argument or the query failed. That
            ' path returns 0 without touching the grid.
            RSet = mQueryString(sQName, sQStr, LocalDB)
            If Not RSet Is Nothing Then
                I = RSet.Tables(0).Rows.Count()
                ' An empty "incoming sql" result is silent because Timer1 reloads that query on
                ' every tick. Any other empty report shows "No Results Found" and returns 0.
                If (I = 0) And (String.Compare(sQName, _
                    "incoming sql", True) = 0) Then
                    If Not RSet Is Nothing Then
                        RSet.Dispose()
                        RSet = Nothing
                    End If
                    Return I
                ElseIf (I = 0) And Not _
                    (String.Compare(sQName, _
                    "incoming sql", True) = 0) Then
                    MsgBox("No Results Found", MsgBoxStyle.Information, mInfoMessageTitle)
                    If Not RSet Is Nothing Then
                        RSet.Dispose()
                        RSet = Nothing
                    End If
                    Return I
                End If
                ' ToolStrip1 layout stays suspended while the grid is rebound; both branches below
                ' call ResumeLayout.
                ToolStrip1.SuspendLayout()
                mStr = RSet.Tables(0).TableName
                ' Permissions are rebuilt into a string-typed copy so that flag values can be
                ' shown as words. Columns keep their order, so dr.Item(col) lines up with
                ' drNew(col).
                If String.Compare("Permissions by Object", sQName, True) = 0 Then
                    dt = New DataTable(mStr)
                    'add columns as string
                    For Each dc As DataColumn In RSet.Tables(0).Columns
                        ' Underscores are dropped from each column name, for example "col_name"
                        ' becomes "colname"; the column is typed as String and mapped as an
                        ' element.
                        newCol = New DataColumn(Replace(dc.ColumnName, "_", ""), _
                                                        Type.GetType("System.String"), _
                                                        "", System.Data.MappingType.Attribute)
                        newCol.DataType = Type.GetType("System.String")
                        newCol.ColumnMapping = System.Data.MappingType.Element
                        dt.Columns.Add(newCol)
                    Next
                    'now add rows
                    For Each dr As DataRow In RSet.Tables(0).Rows
                        'add row here once built
                        drNew = dt.NewRow()
                        Dim obj As String

                        For col As Integer = 0 To dt.Columns.Count - 1
                            'add row values here
                            obj = dr.Item(col).ToString

                            ' Every cell, in every column, maps "0" to "Deny" and "1" to "Grant"
                            ' and copies anything else as text. dataGridView1_CellFormatting later
                            ' colours those words from column index 2 onward.
                            If obj = "0" Then
                                drNew(col) = "Deny"
                            ElseIf obj = "1" Then
                                drNew(col) = "Grant"
                            Else
                                drNew(col) = dr(col).ToString
                            End If


                        Next
                        dt.Rows.Add(drNew)
                    Next
                    ' DoEvents lets pending UI messages run after the row loop and before the grid
                    ' is rebound.
                    System.Windows.Forms.Application.DoEvents()
                    dsx = New DataSet(dt.TableName)
                    dsx.Tables.Add(dt)
                    ' The grid shows the rebuilt DataSet here, not RSet.
                    DataGridView1.DataSource = dsx
                    DataGridView1.DataMember = dt.TableName
                    DataGridView1.Text = sQName & mQueryDef
                    panel2.Text = "Rows:" & DataGridView1.RowCount.ToString

                    ToolStrip1.ResumeLayout()
                Else
                    ' DataMember is sQName because mQueryString filled the DataSet table under
                    ' that name.
                    DataGridView1.DataSource = RSet
                    DataGridView1.DataMember = sQName
                    ' Common.dgs was rebuilt by CreateDGS inside mQueryString for this same
                    ' result.
                    Common.dgs.RowHeadersVisible = True
                    DataGridView1.Text = sQName & mQueryDef
                    panel2.Text = "Rows:" & DataGridView1.RowCount.ToString
                    ToolStrip1.ResumeLayout()
                End If
                ' Closes the window when the shared ErrCode holds 170, the value mQueryString
                ' assigns for most SQL failures.
                If ErrCode = 170 Then Close()
                Return I
            Else
                Return 0
            End If
        Catch ex As AccessViolationException
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, _
                    ex.Message & vbNewLine & ex.InnerException.ToString, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)

        Catch ex As Exception
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, ex.ToString, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Maps sQName to a one-line description stored in mQueryDef with a leading backslash, which
    ''' LoadStatic appends to the grid caption. For example, "Scheduled Jobs" gives "\Jobs that are
    ''' scheduled on this SQL Server" and the caption "Scheduled Jobs\Jobs that are scheduled on
    ''' this SQL Server". Names not listed leave mQueryDef empty.
    ''' </summary>
    Private Sub SetQueryDef()
        Dim mVal As String
        Try

            ' Static locals are initialised on the first call and keep their value across later
            ' calls on the same form.
            Static strAnalysisQueryDef As String = _
                "Checks configuration settings against Microsoft's suggested settings."

            Static strCfgObjName As String = _
                "Results of the master.dbo.sp_configure system stored procedure"

            Static strVerObjName As String = _
                "Results of the master.dbo.xp_msver of the extended stored procedure"

            Static strServerInfoObjName As String = _
                "Results of the master.dbo.sp_server_info of the stored procedure"

            Static strJobQueryDef As String = _
                "Jobs that are scheduled on this SQL Server"

            Static strCacheQueryDef As String = _
                "Statistical information about the objects currently in the buffer cache"

            Static strObjsCacheQueryDef As String = _
                "Objects found in the buffer cache"

            Static strTotalsIOQueryDef As String = _
                "% of Total I\O represents the percent of I\O compared to all databases."

            Static strObjectsAddedQueryDef As String = _
                "Any data objects added to this SQL Server in the last N' hours."


            mVal = sQName

            ' Each Case compares the whole query name, so a name that differs from every label
            ' falls to Case Else.
            Select Case mVal
                Case Is = "Analysis Report"
                    mQueryDef = "\" & strAnalysisQueryDef
                Case Is = "SQL Server Properties"
                    mQueryDef = "\" & strCfgObjName
                Case Is = "SQL Server Version Info"
                    mQueryDef = "\" & strVerObjName
                Case Is = "SQL Server Attribute Settings"
                    mQueryDef = "\" & strServerInfoObjName
                Case Is = "Scheduled Jobs"
                    mQueryDef = "\" & strJobQueryDef
                Case Is = "Cache Statistics"
                    mQueryDef = "\" & strCacheQueryDef
                Case Is = "Objects Added in the Last N'Hours"
                    mQueryDef = "\" & strObjectsAddedQueryDef
                Case Is = "Database IO Statistics"
                    mQueryDef = "\" & strTotalsIOQueryDef
                Case Is = "Objects in Cache"
                    mQueryDef = "\" & strObjsCacheQueryDef
                Case Else
                    mQueryDef = String.Empty
            End Select
        Catch exApp As System.Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, exApp.Message, _
                                   Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds a SQL-login connection string for SqlConnection. The password is wrapped in double
    ''' quotes and any embedded double quote is doubled, so ab"c becomes Password="ab""c"; the other
    ''' values are inserted as given. Persist Security Info=False keeps the password out of the
    ''' ConnectionString once the connection is opened.
    ''' </summary>
    Private Function mSQLConnSQLAuth(ByVal srv As String, _
        ByVal _DB As String, ByVal _UID As String, _
        ByVal _PWD As String) As String
        Try
            Dim strConn As String = String.Empty
            strConn = "Password=""" & Replace(_PWD, """", """""") & """;"
            strConn &= "Persist Security Info=False;"
            strConn &= "User ID=" & _UID & ";"
            strConn &= "Initial Catalog=" & _DB & ";"
            strConn &= "Data Source=" & srv & ";"
            strConn &= "Workstation ID=SQL Monitoring By FensaRel;"
            strConn &= "Application Name=SQL Monitoring By FensaRel;"
            ' mTimeOutVal is appended last with no trailing semicolon, so "15" gives "Connect
            ' Timeout=15".
            strConn &= "Connect Timeout=" & mTimeOutVal
            Return strConn
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, _
                                     ex.Message, _
                                     Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Windows-authentication variant: Trusted_Connection=yes takes the place of user and password,
    ''' and server, catalog and timeout are built the same way.
    ''' </summary>
    Private Function mSQLConnWinAuth(ByVal srv As String, _
        ByVal _DB As String) As String
        Try
            Dim strConn As String = String.Empty
            strConn = "Data Source=" & srv & ";"
            strConn &= "Initial Catalog=" & _DB & ";"
            strConn &= "Trusted_Connection=yes;"
            strConn &= "Workstation ID=SQL Monitoring By FensaRel;"
            strConn &= "Application Name=SQL Monitoring By FensaRel;"
            strConn &= "Connect Timeout=" & mTimeOutVal
            Return strConn
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, _
                                     ex.Message, _
                                     Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Runs Qstr as a text command and returns a DataSet whose table is named sQueryName, or
    ''' Nothing on any failure. Empty or Nothing arguments are reported with code 12256 and return
    ''' Nothing before any connection is made. ErrCode is reset to 0 on each run and set by the
    ''' SqlException handler, where LoadStatic and frmChildX_Load read it.
    ''' </summary>
    Private Function mQueryString(ByVal sQueryName As String, _
        ByVal Qstr As String, _
        ByVal db As String) As DataSet

        Dim ds As New DataSet
        Try
            If sQueryName Is Nothing OrElse Len(sQueryName) <= 0 Then
                ErrHandler(12256, "sQueryName=NULL", _
                    (Reflection.MethodBase.GetCurrentMethod.Name.ToString & ":QueryString:1Null"))
                Return Nothing
            End If
            If Qstr Is Nothing OrElse Len(Qstr) <= 0 Then
                ErrHandler(12256, "Qstr=NULL", _
                    (Reflection.MethodBase.GetCurrentMethod.Name.ToString & ":QueryString:2Null"))
                Return Nothing
            End If
            If db Is Nothing OrElse Len(db) <= 0 Then
                ErrHandler(12256, "db=NULL", _
                    (Reflection.MethodBase.GetCurrentMethod.Name.ToString & ":QueryString:3Null"))
                Return Nothing
            End If

            ErrCode = 0

            ' A db of "x" in any case sets sDBx to master; any other value is copied to sDBx. The
            ' connection below is built from LocalSrv and LocalDB.
            If String.Compare(LCase(db), LCase("x"), True, _
                    System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                sDBx = "master"
            Else
                sDBx = db
            End If

            Dim conn As New SqlClient.SqlConnection
            ' An empty culture name gives the invariant culture, so the DataSet's comparisons do
            ' not follow the user's regional settings.
            ds.Locale = New Globalization.CultureInfo("", True)
            If LocalNT Then
                conn.ConnectionString = mSQLConnWinAuth(LocalSrv, LocalDB)
            Else
                conn.ConnectionString = mSQLConnSQLAuth(LocalSrv, LocalDB, LocalUID, LocalPWD)
            End If

            Dim adpt As New SqlClient.SqlDataAdapter
            Dim cmd As New SqlClient.SqlCommand(Qstr)
            ' CommandTimeout 0 lets the query run with no time limit; only Connect Timeout limits
            ' the connection step.
            cmd.CommandTimeout = 0
            cmd.CommandType = CommandType.Text
            adpt.SelectCommand = cmd
            adpt.SelectCommand.Connection = conn
            ds.Clear()
            ' Fill opens the closed connection, loads the rows into a table named sQueryName and
            ' closes it again. That table name is what LoadStatic binds as DataMember.
            adpt.Fill(ds, sQueryName)
            ' CreateDGS rebuilds the shared Common.dgs table style from this result's columns.
            CreateDGS(ds, sQueryName)
            If adpt IsNot Nothing Then adpt.Dispose()
            If cmd IsNot Nothing Then cmd.Dispose()
            If conn IsNot Nothing Then
                conn.Close()
                conn.Dispose()
            End If
            Return ds
        Catch ex As AccessViolationException
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, ex.Message & vbNewLine & _
                        ex.InnerException.ToString, _
                        Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Return Nothing
        Catch exSqlException As SqlClient.SqlException
            ' 198 is the fallback ErrCode. The cases below overwrite it with 170 or 8152, while
            ' 446 and 15009 keep 198.
            ErrCode = 198
            Select Case exSqlException.Number
                ' Error numbers 170 and 911 show the server message in a "Script Error" box and
                ' set ErrCode 170. frmChildX_Load then skips reporting its own exception a second
                ' time.
                Case Is = 170
                    MsgBox(exSqlException.Message, MsgBoxStyle.Critical, "Script Error")
                    ErrCode = 170
                    ErrHandler(exSqlException.Number, exSqlException.Message, _
                        Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    Return Nothing
                Case Is = 911
                    MsgBox(exSqlException.Message, MsgBoxStyle.Critical, "Script Error")
                    ErrCode = 170
                    ErrHandler(exSqlException.Number, exSqlException.Message, _
                        Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    Return Nothing
                Case Is = 446
                    ' err446 is a flag outside this method; once it is set, later 446 errors
                    ' return Nothing with no further report.
                    If err446 = False Then
                        ErrHandler(exSqlException.Number, _
                            "This is a known Bug that FensaRel is aware of. We are currently working on it." & _
                            vbNewLine & _
                            "Object dependencies will not be shown due to this bug." & _
                            vbNewLine & vbNewLine & exSqlException.Message, _
                            Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                        err446 = True
                    End If
                    Return Nothing
                ' 8152 leaves ErrCode at 8152 rather than 170, so the ErrCode = 170 checks in
                ' LoadStatic and frmChildX_Load do not apply to it.
                Case Is = 8152
                    MsgBox(exSqlException.Message, MsgBoxStyle.Critical, "Script Error")
                    ErrCode = 8152
                    ErrHandler(exSqlException.Number, exSqlException.Message, _
                        Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    Return Nothing
                Case Is = 15009
                    ErrHandler(exSqlException.Number, _
                        "Object is not owned by dbo. Unable to process request.", _
                        Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    Return Nothing
                ' The server's text is replaced with a fixed login message, and ErrCode is set to
                ' 170.
                Case Is = 18456
                    ErrCode = 170
                    ErrHandler(exSqlException.Number, _
                        "Login Wrong. Could be incorrect password or login is not valid. " & _
                        "The password may have been changed since the last time you used " & _
                        "SQL SPY.", _
                        Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    Return Nothing
                Case Else
                    ErrCode = 170
                    ErrHandler(exSqlException.Number, _
                        exSqlException.Message, _
                        Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    Return Nothing
            End Select
        Catch ex As Exception
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, ex.Message, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a new shared DataGridTableStyle for the first table of ds, with one 150-pixel text
    ''' column per DataColumn headed by the column name. MappingName ties the style to that table
    ''' name. A DataSet with no tables exits first and leaves the previous Common.dgs in place.
    ''' </summary>
    Private Shared Sub CreateDGS(ByVal ds As DataSet, ByVal name As String)
        Try
            Dim col As DataColumn
            If ds.Tables.Count <= 0 Then Exit Sub
            Common.dgs = New DataGridTableStyle()
            Common.dgs.MappingName = name
            Common.dgs.HeaderForeColor = Color.Black
            For Each col In ds.Tables(0).Columns
                Dim tbcs As New DataGridTextBoxColumn()
                tbcs.MappingName = col.ColumnName
                tbcs.HeaderText = col.ColumnName
                tbcs.Width = 150
                Common.dgs.GridColumnStyles.Add(tbcs)
            Next
            Common.dgs.HeaderBackColor = Color.Gainsboro
            Common.dgs.SelectionBackColor = Color.SteelBlue
            Common.dgs.HeaderFont = fb
            Common.dgs.GridLineColor = Color.LightSteelBlue
            Common.dgs.RowHeaderWidth = 0
        Catch ex As Exception
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, ex.Message, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads words.txt line by line, each line being "keyword~flag". When flag equals "False" in
    ''' any case the keyword is counted with CountOccurrences; otherwise it is searched for with
    ''' IndexOf. Returns 1 at the first keyword found in word, and 0 when none matches or the file
    ''' is empty.
    ''' </summary>
    Private Function ScanKeywords(ByRef word As String) As Integer
        Try
            Dim iFoundId As Integer
            Dim sr As New System.IO.StreamReader(Common.sAppPAth & "\words.txt")
            Dim strArr As String() = Nothing
            Dim blnFlowDir As Boolean = False
            Dim I As Integer = 0
            Do While sr.Peek() > -1
                ' A line without "~" makes strArr(1) fail. The exception is reported, Timer1
                ' stops, and the function returns its default of 0.
                strArr = Split(sr.ReadLine(), "~")
                If String.Compare(strArr(1), "False", True) = 0 Then
                    blnFlowDir = False
                Else
                    blnFlowDir = True
                End If

                If blnFlowDir Then
                    ' String.IndexOf(String) is case-sensitive, so a keyword "DROP" matches "DROP
                    ' TABLE" but not "drop table".
                    iFoundId = word.IndexOf(strArr(0))
                    If iFoundId > -1 Then
                        I = 1
                        Exit Do
                    Else
                        I = 0
                    End If
                Else
                    If CountOccurrences(word, strArr(0), True) > 0 Then
                        I = 1
                        Exit Do
                    Else
                        I = 0
                    End If
                End If
            Loop
            sr.Close()
            sr = Nothing
            If Not strArr Is Nothing AndAlso strArr.Length > 0 Then _
                Array.Clear(strArr, 0, 0)
            Return I
        Catch exfnEx As System.IO.FileNotFoundException
            If Err.Number <> 0 Then
                Timer1.Enabled = False
                ErrHandler(Err.Number, exfnEx.Message, _
                           Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Timer1.Enabled = False
                ErrHandler(Err.Number, ex.Message, _
                           Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Scans the rows currently bound to DataGridView1 for keywords and sends one alert per new
    ''' batch through mEmail.ThresholdEmail. Column positions depend on mScriptObj.MajorVersionSQL.
    ''' On 9, the SQL text is column 5, the SPID column 0, and the batch date the later of columns 3
    ''' and 4. On any other version the text is column 2, the SPID column 0 and the date column 3.
    ''' </summary>
    Private Sub SearchDataSet()
        Dim mTime As String
        Dim mBatch As Integer
        Dim strSQL As String
        Dim capture As Boolean
        Dim strSpid, strBatchDate, strBatch As String
        Dim dValue As Integer

        Try

            If DataGridView1.DataSource Is Nothing Then Exit Sub
            mTime = Date.Now.ToLongDateString & " " & _
                Date.Now.ToShortTimeString
            mBatch = 0
            strBatchDate = String.Empty
            strSpid = String.Empty
            strBatch = String.Empty
            ' Each row's batch is keyed as SPID & "-" & batch date, so SPID 53 gives "53-"
            ' followed by the date text, and that key is looked up in arrDT.
            For mBatch = 0 To Me.DataGridView1.RowCount - 1
                If mScriptObj.MajorVersionSQL = 9 Then
                    strSQL = DataGridView1.Item(5, mBatch).Value.ToString
                    strSpid = Me.DataGridView1.Item(0, mBatch).Value.ToString
                    If CDate(Me.DataGridView1.Item(3, mBatch).Value) > _
                        CDate(Me.DataGridView1.Item(4, mBatch).Value) Then
                        strBatchDate = Me.DataGridView1.Item(3, mBatch).Value.ToString
                    Else
                        strBatchDate = Me.DataGridView1.Item(4, mBatch).Value.ToString
                    End If
                Else
                    strSQL = DataGridView1.Item(2, mBatch).Value.ToString
                    strSpid = Me.DataGridView1.Item(0, mBatch).Value.ToString
                    strBatchDate = Me.DataGridView1.Item(3, mBatch).Value.ToString
                End If
                If ScanKeywords(strSQL) = 1 Then
                    capture = True
                Else
                    capture = False
                End If
                If capture Then
                    dValue = arrDT.IndexOf(strSpid & "-" & _
                        strBatchDate)
                    ' An empty arrDT already gives dValue -1, so the test amounts to "this key has
                    ' not been alerted yet".
                    If arrDT.Count = 0 OrElse dValue < 0 Then

                        ' If the alert call returns False, scanning is switched off. tbEnable
                        ' shows the stopped state with Tag "s", the shared blnCheck4Keywords is
                        ' cleared and arrDT is emptied, so Timer1_Tick stops calling this method.
                        If Not mEmail.ThresholdEmail( _
                            "SQL SPY Alert: Keyword Found", _
                            mTime & vbNewLine & _
                            "SPID: " & strSpid & vbNewLine & _
                            " Keyword was found" & vbNewLine & _
                            " Batch Date: " & strBatchDate & _
                            vbNewLine & LocalSrv & vbNewLine & "SQL: " & strSQL) Then
                            Dim myImage As Image = Image.FromFile _
                                (Common.sAppPAth & "/images/TxTermLookup_201.ico")
                            Me.tbEnable.Image = myImage
                            Me.tbEnable.ToolTipText = "Keyword Scanning Stopped"
                            Me.tbEnable.Tag = "s"
                            Common.blnCheck4Keywords = False
                            arrDT.Clear()
                            Exit Sub
                        End If
                        arrDT.Add(strSpid & "-" & strBatchDate)
                        ' Once a 51st key is added the whole list is emptied, so a batch still on
                        ' screen can be alerted again on a later tick.
                        If arrDT.Count > 50 Then arrDT.Clear()
                    End If
                End If
            Next
        Catch ex As DataException
            If Err.Number <> 0 Then
                Timer1.Enabled = False
                ErrHandler(Err.Number, ex.Message, _
                               Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Timer1.Enabled = False
                ErrHandler(Err.Number, ex.Message, _
                           Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub CleanWindowTag()
        Try
            'remove tag from array
            'when window closes
            'so child windows mgr
            'is an accurate count
            ManageChildTag(dTag, ChildAction.RemoveFromChildrenArray)
            ' SelectParentNode runs after the tag has been removed from the children array.
            SelectParentNode()
            ' When frmMain reports one child window or fewer, the whole arrChildren list is
            ' emptied, not just this tag.
            If CountChildWindows(frmMain) <= 1 Then arrChildren.Clear()
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.ToString, _
                     Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sizes DataGridView1 to the form, minus the left tool strip panel and the status strip, with
    ''' larger margins when XP themes are on. A 800×600 form with a 24-pixel left panel and 22-pixel
    ''' status strip gives 761×532 with themes and 763×545 without. Any exception during layout is
    ''' ignored.
    ''' </summary>
    Private Sub resizeme()
        Try
            If safeNativeMethods.isXPThemesEnabled() Then
                With Me.DataGridView1
                    .Width = Me.Width - Me.ToolStripContainer1.LeftToolStripPanel.Width - 15
                    .Height = Me.Height - Me.StatusStrip1.Height - 46
                End With
            Else
                With Me.DataGridView1
                    .Width = Me.Width - Me.ToolStripContainer1.LeftToolStripPanel.Width - 13
                    .Height = Me.Height - Me.StatusStrip1.Height - 33
                End With
            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Returns the selected rows as strings. cFlag 0 gives "Object~Type" with both cells trimmed,
    ''' so " dbo.Orders " and "user table" give "dbo.Orders~user table". cFlag 1 gives the trimmed
    ''' "Tables" cell, and any other flag an empty list. A missing column raises an error, which is
    ''' reported and yields Nothing.
    ''' </summary>
    Private Shared Function GetSelectedRows(ByVal dg As DataGridView, _
    ByVal cFlag As Int16) As ArrayList
        Try
            Dim arrTemp As New ArrayList
            Dim objName As String = String.Empty
            Dim otype As String = String.Empty

            Select Case cFlag
                Case Is = 0
                    For Each row As DataGridViewRow In dg.SelectedRows
                        objName = Trim(CType(row.Cells("Object").Value, String))
                        otype = Trim(CType(row.Cells("Type").Value, String))
                        arrTemp.Add(objName & "~" & otype)
                    Next
                Case Is = 1
                    For Each row As DataGridViewRow In dg.SelectedRows
                        objName = Trim(CType(row.Cells("Tables").Value, String))
                        arrTemp.Add(objName)
                    Next
            End Select

            Return arrTemp
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, Err.Description, _
                           Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns the "owner.name~type" entries from GetSelectedRows into one combined script shown in
    ''' frmScript, updating a frmStatus progress window between objects. An entry whose type matches
    ''' no Case adds nothing, and when the combined text is empty no script window opens.
    ''' </summary>
    Private Sub GenSQLCode(ByVal arr As ArrayList)
        Try
            Dim sqlCode As String = String.Empty
            Dim x As String = String.Empty
            Dim sObjectName As String = String.Empty
            Dim sObjectType As String = String.Empty
            Dim indx As Integer = 0
            Dim defaultHost As String = String.Empty
            Dim strDefault As String = String.Empty
            Dim sqlScriptAll As String = String.Empty
            Dim sOwner As String = String.Empty
            Dim idxrs As Integer = 0
            Dim cancel As String = String.Empty


            ' The progress maximum comes from a fresh count of selected rows, which equals
            ' arr.Count when the call comes from mnuShowCode_Click.
            Dim pbForm As New frmStatus(GetSelectedRows(DataGridView1, 0).Count)
            pbForm.Show()
            System.Windows.Forms.Application.DoEvents()
            pbForm.ProgressBar1.Step = 1
            pbVal = 0
            For Each x In arr
                sqlCode = String.Empty
                indx = 0
                ' Splits at the first "~". For "dbo.Orders~user table", indx is 11, giving
                ' sObjectName "dbo.Orders" and sObjectType "user table".
                indx = InStr(x, "~")
                sObjectName = Mid(x, 1, indx - 1)
                sObjectType = Mid(x, indx + 1, _
                    (x.Length))
                pbForm.Label2.Text = cancel
                pbForm.Label1.Text = "Gathering SQL Code"
                System.Windows.Forms.Application.DoEvents()
                pbForm.ProgressBar1.Value = pbVal
                pbVal += 1
                pbForm.ProgressBar1.PerformStep()
                If sObjectType IsNot Nothing OrElse _
                    sObjectType.Length > 0 Then
                    pbForm.Label2.Text = sObjectName
                    System.Windows.Forms.Application.DoEvents()
                    idxrs = 0
                    ' Splits off the owner at the first ".". For "dbo.Orders", idxrs is 4, giving
                    ' sOwner "dbo" and sObjectName "Orders" (Mid from 5 for 10 − 4 = 6
                    ' characters).
                    idxrs = InStr(sObjectName, ".")
                    sOwner = Mid(sObjectName, 1, idxrs - 1)
                    sObjectName = Mid(sObjectName, _
                        idxrs + 1, _
                        Len(sObjectName) - idxrs)
                    ' Both sides are lower-cased, so the type labels match however the grid
                    ' capitalises them.
                    Select Case LCase(sObjectType)
                        Case Is = LCase("user table")
                            sqlCode = mScriptObj.AlterTableScript(LocalDB, _
                                                                     sObjectName, _
                                                                     sOwner)
                        Case Is = LCase("view")
                            sqlCode = mScriptObj.AlterViewScript(LocalDB, _
                                                                     sObjectName, _
                                                                     sOwner)
                        Case Is = LCase("Stored Procedure")
                            sqlCode = mScriptObj.AlterProcsScript(LocalDB, _
                                                                     sObjectName, _
                                                                     sOwner)
                        ' For defaults, a helper script with "?" replaced by the object name runs
                        ' first, and the last row returned supplies the host and the default text.
                        Case Is = LCase("default")
                            For Each dr As DataRow In _
                                QueryString("de", _
                                    Replace(ReadSQLScript _
                                    ("GetColumnDefaultHosts.sql", "db"), _
                                            "?", sObjectName), LocalDB, 30).Tables(0).Rows
                                defaultHost = dr(1).ToString
                                strDefault = dr(2).ToString
                            Next
                            sqlCode = mScriptObj.AlterDefaultsScript(LocalDB, _
                                                                  defaultHost, _
                                                                  strDefault, _
                                                                  sOwner)
                        Case Is = LCase("rule")
                            sqlCode = mScriptObj.AlterRuleScript(LocalDB, _
                                                                     sObjectName, _
                                                                     sOwner)
                        ' Trigger text comes directly from column 0 of the GetTriggerCode.sql
                        ' result rather than from mScriptObj; with several rows the last one wins.
                        Case Is = LCase("trigger")
                            For Each dr As DataRow In _
                                QueryString("tr", Replace(ReadSQLScript _
                                ("GetTriggerCode.sql", "db"), _
                                "?", sObjectName), LocalDB, 30).Tables(0).Rows
                                sqlCode = dr(0).ToString
                            Next
                        Case Is = LCase("Inlined Table-Function")
                            sqlCode = mScriptObj.AlterUDFScript(LocalDB, _
                                                                     sObjectName, _
                                                                     sOwner)
                        Case Is = LCase("Table Function")
                            sqlCode = mScriptObj.AlterUDFScript(LocalDB, _
                                                                     sObjectName, _
                                                                     sOwner)
                        Case Is = LCase("scalar function")
                            sqlCode = mScriptObj.AlterUDFScript(LocalDB, _
                                                                     sObjectName, _
                                                                     sOwner)
                        ' The host table found by GetHostTable.sql is passed with the key name to
                        ' AlterKeysScript; foreign keys below use the same lookup.
                        Case Is = LCase("Primary Key")
                            Dim ahost As String = String.Empty
                            For Each dr As DataRow In _
                              QueryString("tr", Replace(ReadSQLScript _
                                  ("GetHostTable.sql", "db"), _
                                          "?", sObjectName), LocalDB, 30).Tables(0).Rows
                                ahost = dr(0).ToString
                            Next
                            sqlCode = mScriptObj.AlterKeysScript(LocalDB, _
                                                                       ahost, _
                                                                     sObjectName, _
                                                                     sOwner)
                        Case Is = LCase("Foreign Key")
                            Dim ahost As String = String.Empty
                            For Each dr As DataRow In _
                              QueryString("tr", Replace(ReadSQLScript _
                                  ("GetHostTable.sql", "db"), _
                                          "?", sObjectName), LocalDB, 30).Tables(0).Rows
                                ahost = dr(0).ToString
                            Next
                            sqlCode = mScriptObj.AlterKeysScript(LocalDB, _
                                                                    ahost, _
                                                                  sObjectName, _
                                                                  sOwner)
                        ' For unique constraints, AlterIndexScript receives the host from
                        ' GetIndexHosts.sql together with the owner.
                        Case Is = LCase("Unique Constraint")
                            Dim ahost As String = String.Empty
                            For Each dr As DataRow In _
                              QueryString("idx", Replace(ReadSQLScript _
                                  ("GetIndexHosts.sql", "db"), _
                                          "?", sObjectName), LocalDB, 30).Tables(0).Rows
                                ahost = dr(0).ToString
                            Next
                            sqlCode = mScriptObj.AlterIndexScript(LocalDB, _
                                                                      ahost, _
                                                                     sOwner)
                        ' Check constraints take their host from GetHostTable.sql and are passed
                        ' to AlterChecksScript with the constraint name.
                        Case Is = LCase("Check Constraint")
                            Dim ahost As String = String.Empty
                            For Each dr As DataRow In _
                              QueryString("idx", Replace(ReadSQLScript _
                                  ("GetHostTable.sql", "db"), _
                                          "?", sObjectName), LocalDB, 30).Tables(0).Rows
                                ahost = dr(0).ToString
                            Next
                            sqlCode = mScriptObj.AlterChecksScript(LocalDB, _
                                                                       ahost, _
                                                                     sObjectName, _
                                                                     sOwner)
                        Case Else

                    End Select
                End If
                ' Scripts are concatenated in the order of arr, with no separator added here.
                sqlScriptAll &= sqlCode
                System.Windows.Forms.Application.DoEvents()
                pbForm.TopMost = True
                If blnCancel Then
                    If mBkWorkerEx.IsBusy Then
                        If mBkWorkerEx.CancellationPending = False Then
                            mBkWorkerEx.CancelAsync()
                            If mBkWorkerEx.CancellationPending = False Then
                                blnCancel = False
                                pbForm.Close()
                                MessageBox.Show("Process Cancelled!", _
                                            "Status Message", _
                                             MessageBoxButtons.OK)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
            Next
            pbForm.Close()
            Windows.Forms.Cursor.Current = Cursors.Default
            ' frmScript is shown modally and disposed once it closes.
            If sqlScriptAll.Length > 0 Then
                Dim fs As New frmScript(sqlScriptAll)
                Windows.Forms.Cursor.Current = Cursors.Default
                fs.ShowDialog()
                fs.Dispose()
                fs = Nothing
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, Err.Description, _
                           Reflection.MethodBase.GetCurrentMethod.Name.ToString)

        End Try
    End Sub

#End Region

#Region "event handlers"
    ''' <summary>
    ''' Keeps the grid fitted to the form on every resize.
    ''' </summary>
    Private Sub frmChildX_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        resizeme()
    End Sub

    ''' <summary>
    ''' On disposal, the form's tag leaves the child-window list, the worker is disposed and the
    ''' fragmentation DataSet is released.
    ''' </summary>
    Private Sub frmChildX_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            CleanWindowTag()
            If mBkWorkerEx IsNot Nothing Then mBkWorkerEx.Dispose()
            If dsFrag IsNot Nothing Then
                dsFrag.Dispose()
                dsFrag = Nothing
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.ToString, _
                           Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the start-up path by sQName. "Incoming SQL" starts Timer1 polling and sets up
    ''' keyword scanning from the CHKiSQL setting. "Index Fragmentation Report" only shows a prompt
    ''' and waits for Refresh. Every other name loads at once through LoadStatic and, if that
    ''' returns 0, arms tmrClose to close the window.
    ''' </summary>
    Private Sub frmChildX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Try
                Me.DataGridView1.Text = "Loading Please Wait..."
                If String.Compare(sQName, "Incoming SQL", True) = 0 Then
                    Me.DataGridView1.Text = "Loading Please Wait..."
                    Timer1.Enabled = True
                    Me.tbPause.Enabled = True

                    ' Keyword scanning is available only when CHKiSQL is set; tbEnable's Tag still
                    ' decides whether Timer1_Tick scans.
                    If My.Settings.CHKiSQL Then
                        blnCheck4Keywords = True
                        Me.tbEnable.Enabled = True
                    Else
                        blnCheck4Keywords = False
                        Me.tbEnable.Enabled = False
                    End If

                    resizeme()
                Else
                    Me.tbPause.Enabled = False
                    Me.tbEnable.Enabled = False

                    If String.Compare("Index Fragmentation Report", sQName, True) = 0 Then
                        dsFrag = New DataSet
                        ' The report's connections use Connect Timeout "0"; nothing else in this
                        ' form changes the value again for this report.
                        mTimeOutVal = "0"
                        resizeme()
                        ToolStripStatusLabel1.ForeColor = Color.Green
                        ToolStripStatusLabel1.Text = "Click the Reload Button to Generate an Index Fragmentation Report"
                        Exit Sub
                    Else
                        ' A load with no rows closes the form later from tmrClose_Tick, not from
                        ' inside Load.
                        If LoadStatic() = 0 Then
                            mTimeOutVal = "15"
                            blnCloseFlag = True
                            tmrClose.Enabled = True
                        Else
                            resizeme()
                        End If
                    End If
                End If
                ToolTip1.ToolTipTitle = "Filter Help"
                ToolTip1.ToolTipIcon = Common.ToolTipIcon
                ToolTip1.UseAnimation = True
                ToolTip1.UseFading = True
                ToolTip1.BackColor = ToolTipBackColor

                ToolTip1.ForeColor = ToolTipForeColor

                ' For the query-text reports, the "Query Text" column sizes to its displayed cells
                ' and wraps, and rows grow to fit. If that column is absent, the Columns lookup
                ' yields Nothing and the resulting exception goes to the Catch below.
                If String.Compare("Cached Execution Plans", sQName, True) = 0 Then
                    Me.DataGridView1.AllowUserToResizeRows = True
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    Me.DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

                    Me.Refresh()
                End If

                If String.Compare("Top 10 Reads", sQName, True) = 0 Then
                    Me.DataGridView1.AllowUserToResizeRows = True
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    Me.DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

                    Me.Refresh()
                End If
                If String.Compare("Top 10 Writes", sQName, True) = 0 Then
                    Me.DataGridView1.AllowUserToResizeRows = True
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    Me.DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

                    Me.Refresh()
                End If
                If String.Compare("Top 10 CPU Time", sQName, True) = 0 Then
                    Me.DataGridView1.AllowUserToResizeRows = True
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    Me.DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

                    Me.Refresh()
                End If
                If String.Compare("Active Queries", sQName, True) = 0 Then
                    Me.DataGridView1.AllowUserToResizeRows = True
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    Me.DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

                    Me.Refresh()
                End If
                If String.Compare("Query Batches (Raw)", sQName, True) = 0 Then
                    Me.DataGridView1.AllowUserToResizeRows = True
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    Me.DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

                    Me.Refresh()
                End If
                If String.Compare("Basic Connection Info", sQName, True) = 0 Then
                    Me.DataGridView1.AllowUserToResizeRows = True
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    Me.DataGridView1.Columns("Query Text").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    Me.DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

                    Me.Refresh()
                End If
            Catch ex As Exception
                If Err.Number <> 0 Then
                    ' ErrCode 170 means mQueryString has already reported the failure, so this
                    ' second report is skipped.
                    If ErrCode = 170 Then
                        Exit Try
                    Else
                        ErrHandler(Err.Number, ex.Message, _
                           Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    End If

                End If
            End Try
        Finally
            ' resizeme, Refresh and the WindowState reset run on every path out of Load, including
            ' the early Exit Sub and caught errors.
            resizeme()
            Refresh()
            Me.WindowState = FormWindowState.Normal
        End Try

    End Sub

    ''' <summary>
    ''' Polling tick for "Incoming SQL". It scans the rows already on screen when scanning is on
    ''' (blnCheck4Keywords and tbEnable Tag "r"), then reloads them with LoadStatic, so each scan
    ''' sees the previous tick's result.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Timer1 is stopped only when a worker cancellation is pending, and this tick still
            ' runs to the end.
            If mBkWorkerEx.CancellationPending Then Timer1.Enabled = False

            Me.DataGridView1.Text = "Incoming SQL Statements (Running!)"

            If blnCheck4Keywords AndAlso _
                String.Compare(tbEnable.Tag.ToString, "r", True) = 0 Then
                SearchDataSet()
            End If
            LoadStatic()
        Catch ex As Exception
            If Err.Number <> 0 Then
                If mBkWorkerEx.IsBusy Then
                    If mBkWorkerEx.CancellationPending = False Then
                        mBkWorkerEx.CancelAsync()
                    End If

                End If
                ErrHandler(Err.Number, ex.ToString, _
                           Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fires after frmChildX_Load found no rows; Close ends the form and blnCloseFlag is reset
    ''' afterwards.
    ''' </summary>
    Private Sub tmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        Close()
        blnCloseFlag = False
    End Sub
    ''' <summary>
    ''' Draws the 1-based row number in the row header, 10 pixels right and 3 pixels down from the
    ''' row's top-left corner, so RowIndex 0 is drawn as "1".
    ''' </summary>
    Private Sub dataGridView1_RowPostPaint( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) _
            Handles DataGridView1.RowPostPaint
        Dim strRowNumber As String = (e.RowIndex + 1).ToString( _
            System.Globalization.CultureInfo.CurrentUICulture)

        Using brush As New SolidBrush(DataGridView1.RowHeadersDefaultCellStyle.ForeColor)
            e.Graphics.DrawString(strRowNumber, DataGridView1.Font, brush, _
                e.RowBounds.Location.X + 10, e.RowBounds.Location.Y + 3)
        End Using
    End Sub

    ''' <summary>
    ''' Styles cells by value per report: "Yes" is bold in a "Needs Defrag" column; for "Permissions
    ''' by Object", "Deny" is red bold and "Grant" green bold from column index 2 on; for "Login
    ''' Information", "&lt;Empty&gt;" in column 1 is red bold. A new Font is created for each
    ''' matching cell.
    ''' </summary>
    Private Sub dataGridView1_CellFormatting( _
        ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
            Handles DataGridView1.CellFormatting
        Try
            If DataGridView1.Columns(e.ColumnIndex).Name = _
                "Needs Defrag" Then
                If e.Value IsNot Nothing AndAlso _
                   e.Value.ToString = "Yes" Then
                    e.CellStyle.Font = _
                        New Font(FontFamily.GenericSansSerif, 8.0F, FontStyle.Bold)
                End If
            End If


            If String.Compare("Permissions by Object", sQName, True) = 0 Then
                ' Columns 0 and 1 are left unstyled, even though LoadStatic also mapped "0" and
                ' "1" values there.
                If DataGridView1.Columns(e.ColumnIndex).Index >= 2 Then
                    If Not e.Value Is Nothing AndAlso _
                        e.Value.ToString = "Deny" Then
                        e.CellStyle.ForeColor = Color.Red
                        e.CellStyle.Font = New Font(FontFamily.GenericSansSerif, _
                            8.0F, FontStyle.Bold)
                    End If
                    If Not e.Value Is Nothing AndAlso _
                        e.Value.ToString = "Grant" Then
                        e.CellStyle.ForeColor = Color.Green
                        e.CellStyle.Font = New Font(FontFamily.GenericSansSerif, _
                            8.0F, FontStyle.Bold)
                    End If
                End If
            End If

            If String.Compare("Login Information", sQName, True) = 0 Then
                If DataGridView1.Columns(e.ColumnIndex).Index = 1 Then
                    If Not e.Value Is Nothing AndAlso _
                        e.Value.ToString = "<Empty>" Then
                        e.CellStyle.ForeColor = Color.Red
                        e.CellStyle.Font = New Font(FontFamily.GenericSansSerif, _
                            8.0F, FontStyle.Bold)
                    End If
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, Err.Description, _
                  Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the current row's SQL text in frmScript. The server version picks the "Incoming SQL"
    ''' text column: 8 or lower uses column 2 and 9 uses column 5, the same columns SearchDataSet
    ''' reads. A version of 0 or above 9 returns before either branch, the "Query Text" reports
    ''' included.
    ''' </summary>
    Private Sub DataGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DoubleClick
        Try
            ' IsColumnHeader comes from the latest MouseMove, so a double-click on a header is
            ' ignored.
            If IsColumnHeader = True Then Exit Sub
            If DataGridView1.RowCount = 0 Then Exit Sub
            Dim sc As Int32 = 0
            Dim verNum As Integer = mScripts.GetSQLVersion("master", _
                                    15, LocalSrv, LocalUID, LocalPWD, LocalNT)
            If verNum = 0 Then
                Exit Sub
            ElseIf verNum <= 8 Then
                sc = 2
            ElseIf verNum = 9 Then
                sc = 5
            Else
                Exit Sub
            End If

            If String.Compare(sQName, "Incoming SQL", True) = 0 Then
                Dim fs As New frmScript( _
                    DataGridView1.Item(sc, DataGridView1.CurrentRow.Index).Value.ToString)
                fs.ShowDialog()
                fs.Dispose()
            End If

            If String.Compare("Cached Execution Plans", sQName, True) = 0 OrElse _
                String.Compare("Top 10 Reads", sQName, True) = 0 OrElse _
                String.Compare("Query Batches (Raw)", sQName, True) = 0 OrElse _
                String.Compare("Top 10 Writes", sQName, True) = 0 OrElse _
                String.Compare("Top 10 CPU Time", sQName, True) = 0 OrElse _
                String.Compare("Basic Connection Info", sQName, True) = 0 OrElse _
                String.Compare("Active Queries", sQName, True) = 0 Then
                ' These reports name their text column "Query Text", so it is read by name instead
                ' of by position.
                Dim fs As New frmScript( _
                    DataGridView1.Item("Query Text", DataGridView1.CurrentRow.Index).Value.ToString)
                fs.ShowDialog()
                fs.Dispose()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, Err.Description, _
                  Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub DataGridView1_MouseMove(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseMove
        'this is here to make sure only datarows
        'get the double clicks, not column headers
        Try
            Dim hti As DataGridView.HitTestInfo
            hti = Me.DataGridView1.HitTest(e.X, e.Y)
            If hti.Type = DataGridViewHitTestType.ColumnHeader Then
                IsColumnHeader = True
            Else
                IsColumnHeader = False
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, Err.Description, _
                  Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Shows ctxSQLCode at the click point when the right button is released, only in the "All Data
    ''' Objects" view where blnScriptDblClick is set.
    ''' </summary>
    Private Sub DataGridView1_MouseUp(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseUp
        Try
            If blnScriptDblClick Then
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    ctxSQLCode.Show(DataGridView1, New Point(e.X, e.Y))
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, Err.Description, _
                  Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Scripts the selected rows, read as "Object~Type" entries, through GenSQLCode.
    ''' </summary>
    Private Sub mnuShowCode_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles mnuShowCode.Click
        Try
            System.Windows.Forms.Application.DoEvents()
            GenSQLCode(GetSelectedRows(DataGridView1, 0))
        Catch ex As Exception
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, Err.Description, _
                  Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the status label requests cancellation of a running fragmentation report. The label
    ''' changes at once, but DoWork checks the request only after the query returns.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.Click
        Try
            If mBkWorkerEx.IsBusy Then
                If mBkWorkerEx.IsBusy AndAlso _
                            mBkWorkerEx.CancellationPending = False Then
                    mBkWorkerEx.CancelAsync()
                End If
                ToolStripStatusLabel1.Text = "Last Operation Cancelled"
                System.Windows.Forms.Application.DoEvents()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, Err.Description, _
                    Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Toggles Timer1 polling; the button image and tooltip show what the next click will do.
    ''' Pausing appends " PAUSED!" to the caption, and resuming rebuilds it as LocalSrv\sQName,
    ''' without the database segment the constructor added.
    ''' </summary>
    Private Sub tbPause_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles tbPause.Click
        Try
            If Timer1.Enabled Then
                Timer1.Enabled = False
                Dim myImage As Image = Image.FromFile _
                    (Common.sAppPAth & "/images/servicerunning.ico")
                Me.tbPause.Image = myImage
                Me.tbPause.ToolTipText = "Start"
                Me.Text = Me.Text & " PAUSED!"
            ElseIf Not Timer1.Enabled Then
                Timer1.Enabled = True
                Timer1.Start()
                Dim myImage As Image = Image.FromFile _
                    (Common.sAppPAth & "/images/servicepaused.ico")
                Me.tbPause.Image = myImage
                Me.tbPause.ToolTipText = "Pause"
                Me.Text = LocalSrv & "\" & sQName
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, Err.Description, _
                  Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sends the grid contents through mEmail with tempCaption as the title, and only when rows
    ''' exist.
    ''' </summary>
    Private Sub tbEmail_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles tbEmail.Click
        Try
            If Me.DataGridView1.RowCount > 0 Then _
                mEmail.SendTheDamnEmailNew(Me.DataGridView1, tempCaption)
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, Err.Description, _
                  Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub tbSaveAs_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles tbSaveAs.Click
        Try
            If Me.DataGridView1.RowCount > 0 Then
                ' The name passed is the bracketed database plus the caption, such as
                ' "[Sales]Scheduled Jobs". Backslashes in the bracketed server become "~", so
                ' "SRV1\INST" becomes "[SRV1~INST]".
                SaveMeNew(Me.DataGridView1, "[" & LocalDB & "]" & _
                    tempCaption, Replace("[" & LocalSrv & "]", "\", "~"))

            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, Err.Description, _
                  Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the report. While mBkWorkerEx is busy or a cancellation is pending, it only shows a
    ''' message. The fragmentation report clears dsFrag, records mStartTime and starts the worker;
    ''' every other report reloads synchronously through LoadStatic.
    ''' </summary>
    Private Sub tbRefresh_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles tbRefresh.Click
        Try
            If mBkWorkerEx.IsBusy Then
                MsgBox("Report Generation in Progress. To stop this simply exit this window.", MsgBoxStyle.Exclamation, mInfoMessageTitle)
                Exit Sub
            End If
            If mBkWorkerEx.CancellationPending Then
                MsgBox("Report Cancellation Pending. Closing this window can cause an error. Please wait until the report has benn generated before exiting.", MsgBoxStyle.Exclamation, mInfoMessageTitle)
                Exit Sub
            End If
            If String.Compare("Index Fragmentation Report", sQName, True) = 0 Then
                If dsFrag Is Nothing Then dsFrag = New DataSet
                dsFrag.Clear()
                ToolStripStatusLabel1.ForeColor = Color.Blue
                ToolStripStatusLabel1.Text = "Running Report. Please be Patient... (Close this window to Cancel)"
                mStartTime = Now()
                mBkWorkerEx.RunWorkerAsync()
            Else
                LoadStatic()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, Err.Description, _
                  Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Toggles keyword scanning by switching tbEnable's Tag between "r" (scanning) and "s"
    ''' (stopped). Timer1_Tick scans only while it is "r", and SearchDataSet sets "s" itself when an
    ''' alert call fails.
    ''' </summary>
    Private Sub tbEnable_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles tbEnable.Click
        Try
            If String.Compare(Me.tbEnable.Tag.ToString, "r", True) = 0 Then
                Dim myImage As Image = My.Resources.imgChecked.ToBitmap
                Me.tbEnable.Image = myImage
                Me.tbEnable.ToolTipText = "Keyword Scanning Stopped"
                Me.tbEnable.Tag = "s"
            Else
                Dim myImage As Image = My.Resources.imgUnChecked.ToBitmap
                Me.tbEnable.Image = myImage
                Me.tbEnable.ToolTipText = "Scanning Keywords..."
                Me.tbEnable.Tag = "r"
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, ex.Message, _
                     Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

#End Region


End Class
