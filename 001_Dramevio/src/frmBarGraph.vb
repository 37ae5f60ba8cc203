' Shows one of three percentage bar charts for a database server, picked by the report number
' given to the constructor, and keeps it refreshed. Load runs the chosen script synchronously on
' the UI thread. After that, Timer1's first tick, focus, the Refresh button or auto refresh start
' the background worker; its DoWork reruns the same query off the UI thread, and its completion
' handler redraws when rows come back. Every path draws through DrawIt, which sizes the chart from
' the form and passes the shared table mObjHashTable to drawBarChart. Paint sets the title and the
' blnFormLoaded flag that gates focus and resize redraws, while Print and Copy capture the client
' area as a bitmap.
Imports System.ComponentModel

Public Class frmBarGraph
#Region "xDeclarations"
    ''' <summary>
    ''' Report number set by the constructor: 0, 1 or 2 select the script in LoadHashTable, the
    ''' title in Form1_Paint and the empty-data message in drawBarChart. Any other value leaves the
    ''' script empty and the title unset.
    ''' </summary>
    Private mQueryType As Int16 = 0
    ''' <summary>
    ''' Runs LoadHashTable off the UI thread; the DoWork and RunWorkerCompleted handlers below are
    ''' wired to it through WithEvents.
    ''' </summary>
    Private WithEvents mBkWorkerEx As New TeamAgile.Threading.BackgroundWorkerEx()
    ''' <summary>
    ''' Only Form1_Paint sets this True, and drawBarChart sets it back to False when it fails. So
    ''' focus and resize redraws wait for the first paint, and they stop after a chart error until
    ''' the next paint.
    ''' </summary>
    Private blnFormLoaded As Boolean = False
    ''' <summary>
    ''' Holds the rows being charted, with column 0 as the label and column 1 as the percentage.
    ''' LoadHashTable replaces the whole object, and CleanWindowTag sets it to Nothing on disposal.
    ''' </summary>
    Private mObjHashTable As New DataTable("xxc")
    ''' <summary>
    ''' Set by Load so that the first Timer1 tick starts one background query and then turns the
    ''' timer off.
    ''' </summary>
    Private blnFirstRun As Boolean = False
    ''' <summary>
    ''' Window title without the "Loading..." suffix, filled in by Form1_Paint and drawn under the
    ''' chart. Load runs before any paint, so the title set there shows only the suffix.
    ''' </summary>
    Private strTitle As String = String.Empty
    ''' <summary>
    ''' Connection settings filled through the public properties below and passed to every query;
    ''' Load queries with whatever they hold at that moment.
    ''' </summary>
    Private mServer As String = String.Empty
    Private mDB As String = String.Empty
    Private mLogin As String = String.Empty
    Private mPWD As String = String.Empty
    Private mUseWinNT As Boolean
    ''' <summary>
    ''' Timestamp printed beside the title. Load gives it the current time plus a fixed suffix, and
    ''' each successful query replaces it with the bare current time.
    ''' </summary>
    Private xDate As String = String.Empty
#End Region
    Sub New(ByVal rpt As Int16, ByVal mTag As String)
        InitializeComponent()
        ' Both styles are set before the first paint. The tag stored below is the key
        ' CleanWindowTag later hands to Common to remove this window.
        Location = New Point(0, 0)
        mBkWorkerEx.WorkerReportsProgress = True
        mBkWorkerEx.WorkerSupportsCancellation = True
        mQueryType = rpt
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.UpdateStyles()
        Me.Tag = mTag
    End Sub

    'perform time consuming operations here.
    Private Sub mBkWorkerEx_DoWork(ByVal sender As Object, ByVal e As ComponentModel.DoWorkEventArgs) Handles mBkWorkerEx.DoWork
        ' Runs on the worker thread, and the table goes back through e.Result; DrawIt reads
        ' mObjHashTable, which LoadHashTable sets too. LoadHashTable's general error handler calls
        ' CancelAsync while the worker is busy, so a failed query ends here as cancelled rather
        ' than as an error.
        Try
            e.Result = LoadHashTable(mQueryType)

            If mBkWorkerEx.CancellationPending Then
                e.Cancel = True
            End If
        Catch ex As Threading.ThreadAbortException
            Threading.Thread.ResetAbort()
        Catch ex As Exception
            ' The error handler is called only when Err.Number is non-zero, with the number, the
            ' exception text and the current method's name; every handler in this form follows the
            ' same pattern.
            If Err.Number Then
                Timer1.Enabled = False
                mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                If mBkWorkerEx.IsBusy Then
                    mBkWorkerEx.CancelImmediately()
                End If
            End If
        End Try

    End Sub
    'Drop back to the form and do the GUI stuff here
    Private Sub mBkWorkerEx_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles mBkWorkerEx.RunWorkerCompleted
        ' Runs back on the UI thread after DoWork. A cancelled run only appends to the title, with
        ' no space: "x:Percentage of Activity by Database" becomes "...DatabaseOperation
        ' Cancelled", and no chart is drawn.
        Try
            If e.Cancelled Then
                Me.Text = Me.Text & "Operation Cancelled"
            ElseIf e.Error IsNot Nothing Then
                ' A fixed number stands in for Err.Number because the worker's exception arrives
                ' here only as e.Error.
                mxErrorHandler.ErrHandler(7014545, e.Error.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                mBkWorkerEx.CancelImmediately()
            Else
                Dim mRecCount As Integer
                ' A Nothing result, which LoadHashTable returns after any caught error, counts as
                ' zero rows. With zero rows nothing is redrawn here, so drawBarChart's empty-data
                ' message appears only through DrawIt's other callers.
                If e.Result Is Nothing Then
                    mRecCount = 0
                Else
                    mRecCount = CType(e.Result, DataTable).Rows.Count
                End If

                If mRecCount > 0 Then
                    DrawIt()
                Else

                End If
            End If

        Catch ex As Exception
            If Err.Number Then
                Timer1.Enabled = False
                mxErrorHandler.ErrHandler(Err.Number, e.Error.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                mBkWorkerEx.CancelImmediately()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs from the Disposed handler. It removes this window's tag from Common's child list,
    ''' releases the chart table and selects the parent node, and it empties Common.arrChildren once
    ''' at most one child window is counted under frmMain.
    ''' </summary>
    Private Sub CleanWindowTag()
        '************************************************************************
        'Subroutine: CleanWindowTag
        'Purpose: This subroutine/sub is used on the clean up events of childrens windows
        'with tabe controls that hold information about an object. when these are closed it 
        'mettricly reduces and removes them from the tab realative to its tag value
        Try
            'Notes: ManageChildTag(ByVal objSender As Object, ByVal intTask As Integer)
            'objSender: passs "Object name" (sender) as a string for tasks 2-4 or intIndex for Task 1.
            'intTask: pass an integer indicating the task to perform [See values below].
            '    Case 1: 'This is the only task that moves from Sub-Tab2
            '                        'to Sub-Tab1 when Sub -=Tab1 is closed. The object name must
            '                         'be replaced with constant intIndex = 1.
            'Case 2: Used to check if object tag is less than current parent tag
            'Case 3: Used to reduce the tag number by 1 across all objects in the application
            'Case 4: Used to evaluate if ProgressDialogue Box is escessary across child windows
            Common.ManageChildTag((Me.Tag).ToString, Common.ChildAction.RemoveFromChildrenArray)

            mObjHashTable.Clear()
            ' After this, DrawIt has no table to read, so nothing may draw once cleanup has run.
            mObjHashTable = Nothing
            Common.SelectParentNode()
            If Common.CountChildWindows(frmMain) <= 1 Then Common.arrChildren.Clear()
        Catch ex As ApplicationException
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub frmBarGraph_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' Cleanup runs before the worker is disposed; errors from either step are logged and
            ' not rethrown.
            CleanWindowTag()
            If mBkWorkerEx IsNot Nothing Then
                mBkWorkerEx.Dispose()
            End If
        Catch ex As Threading.ThreadAbortException
            Threading.Thread.ResetAbort()
        Catch ex As ApplicationException
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    Private Sub frmBarGraph_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        Try
            ' Each focus starts a background query if none is running. Finally then redraws the
            ' current table at once, so the old data shows until RunWorkerCompleted draws the new
            ' rows.
            RunAsyncQuery()

        Catch ex As Exception
            If Err.Number Then
                If mBkWorkerEx.IsBusy AndAlso Not mBkWorkerEx.CancellationPending Then mBkWorkerEx.CancelImmediately()
                Timer1.Enabled = False
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Finally
            If blnFormLoaded Then DrawIt()
        End Try
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' mObjHashTable is created with the form, so this call only clears it; the two string
            ' columns are added only when the field was Nothing.
            CreateDataTable()
            xDate = Now.ToString & " Jane Sample 2006"
            Me.Text = strTitle & "    Loading..."
            Common.LoadColorArray()
            Me.Cursor = Cursors.WaitCursor
            ' The first query blocks the UI thread here. Its table is kept through mObjHashTable,
            ' which LoadHashTable sets; the return value is ignored.
            LoadHashTable(mQueryType)
            blnFirstRun = True
            ' With blnFirstRun set, the first tick runs one background refresh and then stops the
            ' timer, at the designer's interval unless auto refresh has changed it.
            Timer1.Enabled = True
            Me.Cursor = Cursors.Default
            ToolTip1.ToolTipTitle = "Filter Help"
            ToolTip1.ToolTipIcon = Common.ToolTipIcon
            ToolTip1.UseAnimation = True
            ToolTip1.UseFading = True
            ToolTip1.BackColor = Common.ToolTipBackColor
            ToolTip1.ForeColor = Common.ToolTipForeColor

        Catch ex As Exception
            If Err.Number Then _
               mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try
    End Sub
    Private Sub frmBarGraph_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Try
            ' A right click opens ContextMenuStrip1 at the pointer, in form coordinates.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Me.ContextMenuStrip1.Show(Me, e.X, e.Y)
            End If
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Nothing is drawn here; DrawIt draws the chart through CreateGraphics. Each paint
        ' rebuilds the title from the report number and the connection fields, for example server
        ' "A" with database "B" and report 1 gives "A:Percentage of Table Size to B".
        Try
            If mQueryType = 0 Then
                Text = mServer & ":Percentage of Activity by Database"
                strTitle = mServer & ":Percentage of Activity by Database"
            End If
            If mQueryType = 1 Then
                Text = mServer & ":Percentage of Table Size to " & mDB
                strTitle = mServer & ":Percentage of Table Size to " & mDB
            End If
            If mQueryType = 2 Then
                Text = mServer & ":Percentage of Database Size to " & mServer
                strTitle = mServer & ":Percentage of Database Size to " & mServer
            End If

            blnFormLoaded = True

        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    Private Sub frmBarGraph_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Fires once at the end of a drag. The chart is redrawn only after the first paint, and a
        ' minimized form is skipped.
        Try
            If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                ToolStrip1.Dock = DockStyle.Left
                If blnFormLoaded Then DrawIt()
            End If
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Resize also fires during a drag and on maximize and restore, which ResizeEnd does not
        ' cover, so both handlers redraw.
        Try
            If Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then

                ToolStrip1.Dock = DockStyle.Left
                If blnFormLoaded Then DrawIt()
            End If
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    Private Sub CreateDataTable()
        ' Empties the existing table, or builds a new one named "xxc" with two string columns when
        ' the field is Nothing. LoadHashTable replaces the table with the query's copy, so these
        ' columns hold only until the first query returns.
        Try
            If mObjHashTable IsNot Nothing Then
                mObjHashTable.Clear()
            Else
                mObjHashTable = New DataTable("xxc")
                Dim objName As DataColumn = New _
                DataColumn("obj", System.Type.GetType("System.String"))
                Dim objCount As DataColumn = New _
                DataColumn("percentage", System.Type.GetType("System.String"))
                With mObjHashTable
                    .Columns.Add(objName)
                    .Columns.Add(objCount)
                End With
            End If

        Catch ex As DataException
            If Err.Number Then mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        Catch ex As Exception
            If Err.Number Then mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try
    End Sub
    Private Function LoadHashTable(ByVal q As Int16) As DataTable
        ' Called on the UI thread by Load and on the worker thread by DoWork. It reads the script
        ' for report q, runs it with this window's settings, keeps a copy of the first result
        ' table in mObjHashTable and returns that same table. A caught error returns Nothing, and
        ' an error before the copy leaves the previous table in place.
        Try
            Dim ds As New DataSet

            Dim strSQL As String = String.Empty
            ' A q outside 0 to 2 leaves strSQL empty, and the query still runs with it.
            Select Case q
                Case 0
                    strSQL = Common.ReadSQLScript("DataBaseBusyPercent.sql", "srv")
                Case 1 'databasereports.self docuement code.(1) table sizes
                    strSQL = Common.ReadSQLScript("simple_tbl_sizes.sql", "db")
                Case 2 'server reports-db sizes
                    strSQL = Common.ReadSQLScript("db_size_bargraph.sql", "srv")
            End Select

            ' Rnd returns a value from 0 up to but not including 1, so mRand runs from 1 to 10656.
            ' For example, Rnd 0.5 gives Int(5328 + 1) = 5329, and the name passed is "xxc5329".
            Dim mRand As Integer = CInt(Int((10656 * Rnd()) + 1))
            ' The last argument is passed as 0 for every report type. This window's server, login
            ' and database go as arguments: this runs on the worker thread, where the module's
            ' shared connection fields could be changed by another window between setting and use.
            ds = Common.QueryString("xxc" & mRand.ToString, strSQL, mDB, 0, mServer, mLogin, mPWD, mUseWinNT)
            xDate = Now.ToString
            ' The table becomes a copy of the query's first result, so its columns come from the
            ' script, not from CreateDataTable. drawBarChart reads column 0 as the label and
            ' column 1 as the value by position. The copy replaces the table in one step, so a
            ' redraw on the UI thread reads the old table or the new one, never one being cleared.
            mObjHashTable = ds.Tables(0).Copy
            ' The copy does not depend on ds, so disposing the DataSet leaves the kept table
            ' intact.
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If

            Return mObjHashTable
        Catch ex As DataException
            ' A DataException returns Nothing without cancelling. The worker then completes
            ' normally with zero rows, and nothing is redrawn.
            If Err.Number Then mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Return Nothing
        Catch ex As Threading.ThreadAbortException
            If Err.Number Then mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Return Nothing
        Catch ex As Exception
            If Err.Number Then
                ' Any other error stops auto refresh. When it is called from the worker, it also
                ' requests cancellation, which DoWork turns into a cancelled completion; from Load
                ' the worker is idle, so no cancel is sent.
                Timer1.Enabled = False
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                If mBkWorkerEx.IsBusy Then mBkWorkerEx.CancelAsync()
            End If
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The connection properties are plain accessors over the fields above. Load runs the first
    ''' query with whatever they hold, so they need to be set before the form loads.
    ''' </summary>
    Public Property SQLServerName() As String
        Get
            Return mServer
        End Get
        Set(ByVal value As String)
            mServer = value
        End Set
    End Property
    Public Property SQLDatabase() As String
        Get
            Return mDB
        End Get

        Set(ByVal value As String)
            mDB = value
        End Set
    End Property
    Public Property SQLPWD() As String
        Get
            Return mPWD
        End Get
        Set(ByVal value As String)
            mPWD = value
        End Set
    End Property
    Public Property SQLLogin() As String
        Get
            Return mLogin
        End Get
        Set(ByVal value As String)
            mLogin = value
        End Set
    End Property
    Public Property UseWindowsAuth() As Boolean
        Get
            ' Passed to Common.QueryString as its last argument, after the login and password.
            Return mUseWinNT
        End Get
        Set(ByVal value As Boolean)
            mUseWinNT = value
        End Set
    End Property
    Private Sub DrawIt()
        'Graph instance
        Dim mGraphWidth As Integer
        Dim mGraphHt As Integer
        Dim xAxis As Integer
        Dim yAxis As Integer
        Try
            ' With an 800 x 600 form: width 800 - 200 = 600, height 528 - 50 = 478, left edge 800
            ' / 20 = 40, and baseline CInt(533.33) = 533. CInt rounds halves to even, so 2.5
            ' becomes 2.
            mGraphWidth = CInt(Me.Width - (Me.Width / 4))
            mGraphHt = CInt((Me.Height * 0.88) - (Me.Height / 12))
            xAxis = CInt((Me.Width / 20))
            yAxis = CInt((Me.Height - (Me.Height / 9)))
            ' Pending window messages, including queued paints, are handled before drawing starts.
            Application.DoEvents()
            ' Width and height go into Int16 parameters, so a value above 32767 throws an
            ' OverflowException. The empty ArithmeticException catch drops it, and nothing is
            ' drawn. clearForm is always True from this caller.
            drawBarChart(mObjHashTable, mObjHashTable.Rows.Count, xAxis, yAxis, mGraphWidth, mGraphHt, True, xDate)
        Catch ex As ArithmeticException
        Catch ex As ApplicationException
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try


    End Sub
    Private Sub drawBarChart(ByVal objEnum As DataTable, ByVal intItemCount As Integer, ByVal Xaxis As Integer, ByVal Yaxis As Integer, ByVal MaxWidth As Int16, ByVal MaxHt As Int16, ByVal clearForm As Boolean, ByVal mDate As String)

        ' Draws one horizontal bar per row, stacked upward from the baseline Yaxis in table order.
        ' Each bar is as long as its column 1 value times a pixels-per-unit scale fitted to the
        ' largest value, and it is labelled "name value%".
        Dim mXAxis As Integer = Xaxis
        Dim mYAxis As Integer = Yaxis
        Dim mMaxWidth As Integer = MaxWidth
        Dim mMaxHt As Integer = MaxHt
        Dim barWidth As Integer = 1
        Dim barHt As Integer = 1

        Dim iMaxVal As Integer = 1
        Dim i As Integer = 1
        Dim txt As String = String.Empty
        Dim g2 As Graphics = Nothing
        Dim chartFont As Font = Nothing
        Try
            ' With no rows, a report-specific message is drawn at (50, 50) and the form is not
            ' cleared.
            If intItemCount <= 0 Then
                Using g As Graphics = Me.CreateGraphics, msgFont As New Font("VERDANA", 8, FontStyle.Regular, GraphicsUnit.Point)
                    If mQueryType = 0 Then g.DrawString("Currently there are no connections to monitor. Waiting...", msgFont, Brushes.Black, 50, 50)
                    If mQueryType = 1 Then g.DrawString("Two or more tables are needed to report on", msgFont, Brushes.Black, 50, 50)
                    If mQueryType = 2 Then g.DrawString("Two or more databases are needed to report on", msgFont, Brushes.Black, 50, 50)
                End Using
                Exit Sub
            End If

            Using g1 As Graphics = Me.CreateGraphics, loadFont As New Font("VERDANA", 8, FontStyle.Regular, GraphicsUnit.Point)
                ' This text is erased at once when clearForm clears the form below.
                g1.DrawString("Loading... Please Wait!", loadFont, Brushes.Black, 50, 50)
            End Using
            g2 = Me.CreateGraphics
            g2.CompositingQuality = Drawing2D.CompositingQuality.Default
            g2.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            If clearForm Then
                g2.Clear(Me.BackColor)
            End If


            ' Each bar gets an equal share of MaxHt: 478 over 5 rows is 95.6, rounded to 96. The 2
            ' px gap per bar is not part of that share, so 5 rows stand 490 px tall.
            barHt = CInt(mMaxHt / intItemCount)
            ' The floor of 1 keeps each rectangle non-empty, because LinearGradientBrush rejects a
            ' zero-size rectangle; gHt below has the same floor.
            If barHt <= 0 Then
                barHt = 1
            End If
            ' The title and time go 5 px below the baseline, under the lowest bar.
            ' One font serves the title and every bar's label.
            chartFont = New Font("VERDANA", 7, FontStyle.Regular, GraphicsUnit.Point)
            g2.DrawString(strTitle & " " & mDate, chartFont, Brushes.Gray, mXAxis, mYAxis + 5)
            If Not objEnum Is Nothing Then
                For Each row1 As DataRow In objEnum.Rows
                    ' iMaxVal starts at 1, so values of 1 or less never lower the scale. CInt
                    ' turns the string column into a rounded whole number, so "12.6" becomes 13.
                    If CInt(row1.Item(1)) > iMaxVal Then iMaxVal = CInt(row1.Item(1))
                Next
            End If

            ' Pixels per unit: 600 px over a largest value of 40 gives 15, so a row of 25 draws
            ' 375 px. When the largest value is at least twice the width, the ratio rounds to 0
            ' and is raised to 1, so bars can run past MaxWidth.
            barWidth = CInt(mMaxWidth / iMaxVal)
            If barWidth <= 0 Then barWidth = 1
            If objEnum IsNot Nothing Then
                i = 1
                Dim gHt As Integer = 0
                For Each row2 As DataRow In objEnum.Rows
                    ' The axis moves up by one bar before drawing, so the first row is the lowest
                    ' bar. With baseline 533 and 96 px bars, the first spans 437 to 533, and the
                    ' next starts at 339 after the 2 px gap.
                    mYAxis = mYAxis - barHt
                    gHt = barWidth * CInt(row2.Item(1))
                    If gHt <= 0 Then gHt = 1
                    g2.DrawRectangle(Pens.Black, New Rectangle(mXAxis, mYAxis, gHt, barHt))
                    ' Each fill runs diagonally from light gray to the colour at index i of
                    ' Common.cColorArray.
                    Using myGradientBrush As New Drawing2D.LinearGradientBrush(New Rectangle(mXAxis, mYAxis, gHt, barHt), Color.LightGray, Common.cColorArray(i), Drawing2D.LinearGradientMode.ForwardDiagonal)
                        g2.FillRectangle(myGradientBrush, New Rectangle(mXAxis, mYAxis, gHt, barHt))
                    End Using
                    ' A row ("Sales", "25") gives the label "Sales 25%", drawn 5 px inside the
                    ' bar's top-left corner.
                    txt = row2.Item(0).ToString & " " & (CStr(row2.Item(1))) & "%"
                    g2.DrawString(txt, chartFont, Brushes.Black, mXAxis + 5, mYAxis + 5)
                    i = i + 1
                    mYAxis = mYAxis - 2
                    ' i starts at 1 and wraps back to 1 on reaching the array's upper bound, so
                    ' index 0 and the last index are never used; with an upper bound of 10, the
                    ' colours cycle through 1 to 9.
                    If i >= Common.cColorArray.GetUpperBound(0) Then i = 1
                Next

            End If
            GC.Collect()
        Catch ex As ArgumentException
            MsgBox("An Error Occurred While Calculating Graph. " & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, Common.mInfoMessageTitle)
            ' Clearing the flag stops focus and resize redraws until the next Paint sets it again.
            blnFormLoaded = False
        Catch ex As DivideByZeroException
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                blnFormLoaded = False
            End If
        Catch ex As ArithmeticException
        Catch ex As Exception
            If Err.Number Then
                blnFormLoaded = False
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Finally
            ' The chart's Graphics and font are released on every exit, including a failed row.
            If g2 IsNot Nothing Then g2.Dispose()
            If chartFont IsNot Nothing Then chartFont.Dispose()
        End Try
    End Sub

    Private WithEvents m_PrintDocument As System.Drawing.Printing.PrintDocument
    Private m_PrintBitmap As System.Drawing.Bitmap
    ''' <summary>
    ''' Copies what is on screen in the client area into a new bitmap, using BitBlt with SRCCOPY
    ''' from the form's device context to the bitmap's. The caller owns the returned bitmap, and
    ''' Nothing comes back on error.
    ''' </summary>
    Private Function GetFormImage() As System.Drawing.Bitmap
        Dim g1 As System.Drawing.Graphics = Nothing
        Dim MyImage As System.Drawing.Bitmap
        Dim dc1, dc2 As IntPtr
        Dim g2 As System.Drawing.Graphics = Nothing
        Try
            g2 = CreateGraphics()
            'Size of Control.
            MyImage = New Bitmap(ClientSize.Width, ClientSize.Height, g2)
            g1 = Graphics.FromImage(MyImage)

            'Get Graphics context.
            dc1 = g1.GetHdc()
            dc2 = g2.GetHdc()

            'Draw the client area of the current form a control on it.
            safeNativeMethods.BitBlt(dc1, 0, 0, ClientSize.Width, ClientSize.Height, dc2, 0, 0, safeNativeMethods.TernaryRasterOperations.SRCCOPY)

            'Release bit blt objects.
            g2.ReleaseHdc(dc2)
            g1.ReleaseHdc(dc1)

            Return MyImage
        Catch ex As ApplicationException
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return Nothing
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return Nothing
        Finally
            ' Disposing a Graphics also releases a device context it still holds after a failure.
            If g1 IsNot Nothing Then g1.Dispose()
            If g2 IsNot Nothing Then g2.Dispose()
        End Try
    End Function
    Private Sub m_PrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles m_PrintDocument.PrintPage
        Dim x As Integer
        Dim y As Integer

        Try
            x = 0
            ' The bitmap is printed at the paper's left edge rather than the margin, centred
            ' vertically within the margins. For example, a margin top of 100 with height 900 and
            ' a 600 px image gives y = 100 + 300 \ 2 = 250; an image taller than the margins
            ' starts above the top margin.
            y = e.MarginBounds.Y + ((e.MarginBounds.Height - m_PrintBitmap.Height) \ 2)

            e.Graphics.DrawImage(m_PrintBitmap, x, y)
            ' Everything fits on one page, so no further PrintPage calls follow.
            e.HasMorePages = False

        Catch ex As ArithmeticException
        Catch ex As ApplicationException
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    '#############################################################################
    Private Sub RunAsyncQuery()

        Try
            ' A trigger that arrives while a query runs is ignored. RunWorkerAsync returns at
            ' once, so the wait cursor shows only during that call, not during the query.
            If Not mBkWorkerEx.IsBusy Then

                Me.Cursor = Cursors.WaitCursor
                mBkWorkerEx.RunWorkerAsync()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If Err.Number Then
                Timer1.Enabled = False
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                If mBkWorkerEx.IsBusy AndAlso Not mBkWorkerEx.CancellationPending Then mBkWorkerEx.CancelAsync()
            End If
        End Try
    End Sub
    Private Sub tbRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRefresh.Click
        Try
            ' A manual refresh goes through the same single-query guard as focus and the timer.
            RunAsyncQuery()
        Catch ex As Exception
            If Err.Number Then
                If mBkWorkerEx.IsBusy AndAlso Not mBkWorkerEx.CancellationPending Then mBkWorkerEx.CancelAsync()
                Timer1.Enabled = False
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    Private Sub tbPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPrint.Click
        Try
            ' The form is captured before the preview dialog opens, so the dialog is not in the
            ' image. Assigning a new PrintDocument to the WithEvents field connects its PrintPage
            ' event to the handler above.
            m_PrintBitmap = GetFormImage()
            m_PrintDocument = New System.Drawing.Printing.PrintDocument()

            With PrintPreviewDialog1
                .MinimumSize = New Size(CInt(Me.Width / 2), CInt(Me.Height / 2))
                .UseAntiAlias = True
                .Document = m_PrintDocument

                'Launch print preview.
                .ShowDialog()
            End With
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    Private Sub tbCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbCopy.Click
        Try
            ' GetFormImage runs first, and its bitmap goes on the clipboard; the confirmation
            ' shows only when Err.Number is 0 afterwards.
            Clipboard.SetDataObject(GetFormImage)
            If Err.Number = 0 Then MsgBox("Image copied to clipboard", MsgBoxStyle.Information, Common.mInfoMessageTitle)
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Ticks that arrive while a query runs are skipped. The first tick after Load starts a
            ' query and turns the timer off; once auto refresh is on, later ticks every 5 seconds
            ' keep starting queries.
            If Not mBkWorkerEx.IsBusy Then
                RunAsyncQuery()
                If blnFirstRun Then
                    blnFirstRun = False
                    Timer1.Enabled = False
                End If
            End If
        Catch ex As Exception
            If Err.Number Then
                If mBkWorkerEx.IsBusy AndAlso Not mBkWorkerEx.CancellationPending Then mBkWorkerEx.CancelAsync()
                Timer1.Enabled = False
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    Private Sub mnuAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAuto.Click
        Try
            ' The menu text is the only record of the auto-refresh state; matching ignores case,
            ' and any other text does nothing. Turning it on sets a 5000 ms interval before
            ' enabling the timer.
            If String.Compare(mnuAuto.Text, "Turn On Auto Refresh", True) = 0 Then
                mnuAuto.Text = "Turn Off Auto Refresh"
                Timer1.Interval = 5000
                Timer1.Enabled = True
            ElseIf String.Compare(mnuAuto.Text, "Turn Off Auto Refresh", True) = 0 Then
                mnuAuto.Text = "Turn On Auto Refresh"
                Timer1.Enabled = False
            End If
        Catch ex As Exception
            If Err.Number Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    '############## Disable Toolstrip from getting focus #################
    'turns off ability to disturb toolstrip when clicking on other controls
    Private Sub ToolStrip1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStrip1.MouseEnter
        ' Layout stays suspended while the pointer is over the toolstrip and is resumed on leave.
        ' Each enter is paired with one leave, so the suspend count returns to zero.
        Me.SuspendLayout()
    End Sub
    Private Sub ToolStrip1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStrip1.MouseLeave
        Me.ResumeLayout()
    End Sub
    Private Sub tbCopy_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCopy.MouseEnter
        ' Each button's enter and leave handlers use the same suspend-on-enter and resume-on-leave
        ' pairing as the toolstrip's.
        Me.SuspendLayout()
    End Sub
    Private Sub tbCopy_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCopy.MouseLeave
        Me.ResumeLayout()
    End Sub
    Private Sub tbPrint_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbPrint.MouseEnter
        Me.SuspendLayout()
    End Sub
    Private Sub tbPrint_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbPrint.MouseLeave
        Me.ResumeLayout()
    End Sub
    Private Sub tbRefresh_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRefresh.MouseEnter
        Me.SuspendLayout()
    End Sub
    Private Sub tbRefresh_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRefresh.MouseLeave
        Me.ResumeLayout()
    End Sub

End Class
