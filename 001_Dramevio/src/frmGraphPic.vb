' Plots one workload number read from a SQL Server as a scrolling line graph, with threshold
' e-mail, clipboard copy and color menus. Load builds the connection string from the constructor's
' server and credentials, reads the query text and starts tmrGraph. On each tick, mBkWorkerEx runs
' RunQuery, which appends the current GraphPoint to values and a marker to MoveList. SetVals then
' queries the server on the UI thread for the next GraphPoint, and CheckThreshold may send an
' e-mail. When the worker ends with result 0, picGraph is invalidated and picGraph_Paint redraws
' the grid, samples and time line from those shared lists. A lost connection starts tmrClose,
' which counts down and closes the window.
#Region " Imports "
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Drawing.Printing
Imports Dramevio.TeamAgile.Threading
#End Region

Public Class frmGraphPic
    Inherits System.Windows.Forms.Form
#Region " Constructor"

    ''' <summary>
    ''' Checks the inputs, then keeps the server, login, password, authentication mode and title in
    ''' fields that frmGraphPic_Load turns into the connection string and caption. mTag becomes the
    ''' form's Tag, which the closing handlers use to remove this window from the shared child list.
    ''' An empty server is logged and reported, and Close is called. Other empty inputs are only
    ''' logged and reported. No check returns early, so the fields are assigned in every case.
    ''' </summary>
    Public Sub New(ByVal s As String, ByVal u As String, ByVal p As String, ByVal n As Boolean, ByVal title As String, ByVal mTag As String)
        MyBase.New()
        Try
            If String.IsNullOrEmpty(s) Then
                WriteToErrorLog("Overall Workload Error:Input param is null, srv= " & s)
                MsgBox("Server is null. Input param is null, please send the ErrorLog.txt located in the install folder of this app to; support@vendor.example", MsgBoxStyle.OkOnly)
                Me.Close()
            End If
            If Not n Then
                If u = Nothing Then
                    WriteToErrorLog("Overall Workload Error:Input param is null, UID= " & u)
                    MsgBox("Login is null. Input param is null, please send the ErrorLog.txt located in the install folder of this app to; support@vendor.example", MsgBoxStyle.OkOnly)
                End If
            End If
            If n Then
                If Not n Then
                    WriteToErrorLog("Overall Workload Error:Input param is null, UseWinAuth= " & n.ToString)
                    MsgBox("UseWinAuth is null. Input param is null, please send the ErrorLog.txt located in the install folder of this app to; support@vendor.example", MsgBoxStyle.OkOnly)
                End If
            End If
            If title = Nothing Then
                WriteToErrorLog("Overall Workload Error:Input param is null, title= " & title)
                MsgBox("title is null. Input param is null, please send the ErrorLog.txt located in the install folder of this app to; support@vendor.example", MsgBoxStyle.OkOnly)
            End If
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            Me.Location = New Point(0, 0)
            EnableDoubleBuffering()
            Me.Tag = mTag
            sServer = s
            sLoginName = u
            sPasswordString = p
            WinAuth = n
            sNodeTextString = title
        Catch ex As Exception
            ' Err.Number is set by the VB runtime for the caught exception, so a non-zero value
            ' here passes the failure and this method's name to ErrHandler, the pattern every
            ' handler in this form follows.
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

#End Region

#Region " Declarations "

    ''' <summary>
    ''' When True, picGraph_Paint skips the white time line and its timestamp; set from the
    ''' context-menu item.
    ''' </summary>
    Private blnHideTimeLine As Boolean = False
    ''' <summary>
    ''' Runs RunQuery off the UI thread once per graph tick; tmrGraph_Tick starts it only when it
    ''' isn't already busy, so a slow run skips a tick rather than queuing another.
    ''' </summary>
    Private WithEvents mBkWorkerEx As New BackgroundWorkerEx
    ''' <summary>
    ''' Drawing mode for samples: 0 gives straight segments, 1 gives short curves, and any other
    ''' value gives straight segments again; set by the context menu.
    ''' </summary>
    Dim GraphStyle As Short = 0
    ''' <summary>
    ''' Horizontal scroll offset of the vertical grid lines, advanced on every sample and wrapped
    ''' before reaching mGrid, so the grid appears to move with the data.
    ''' </summary>
    Dim mover As Integer
    ''' <summary>
    ''' Spacing in pixels between grid lines in both directions.
    ''' </summary>
    Dim mGrid As Integer = 24
    ''' <summary>
    ''' Pixels the grid shifts per sample; it equals the 2 px per sample used to place data points,
    ''' so the grid and the line move together.
    ''' </summary>
    Const intDivision = 2
    ''' <summary>
    ''' The worker adds to both lists while the UI thread paints and clears them, so each is
    ''' synchronized.
    ''' </summary>
    Private values As ArrayList = ArrayList.Synchronized(New ArrayList)
    ''' <summary>
    ''' Only its Count is used: one marker is added per sample, and it is reset to one marker each
    ''' time the time line wraps, so Count tells how far the time line has moved left.
    ''' </summary>
    Private MoveList As ArrayList = ArrayList.Synchronized(New ArrayList)
    ''' <summary>
    ''' Latest workload value. SetVals writes it on the UI thread from GetFinalValue; GraphThread
    ''' reads it on the worker to append a sample, and CheckThreshold compares it with
    ''' iThresholdValue.
    ''' </summary>
    Private GraphPoint As Single
    Private gColor As Color = Color.Lime
    Private glColor As Color = Color.Black
    ''' <summary>
    ''' Pen for the sample line; replaced when the line color is changed.
    ''' </summary>
    Private YPen As New Pen(gColor, 1)
    ''' <summary>
    ''' Pen for the grid; its color name is compared with the background's to decide whether the
    ''' grid is drawn.
    ''' </summary>
    Private GLPen As New Pen(glColor, 1)
    ''' <summary>
    ''' sServer through sNodeTextString hold the constructor's inputs until Load builds the
    ''' connection string and the window caption.
    ''' </summary>
    Private sServer As String = String.Empty
    Private sLoginName As String = String.Empty
    Private sPasswordString As String = String.Empty
    Private WinAuth As Boolean
    Private sNodeTextString As String = String.Empty
    ''' <summary>
    ''' Value drawn at the top edge of the graph; together with bottomVAlue it fixes the vertical
    ''' scale.
    ''' </summary>
    Dim MaxValue As Integer = 100
    ''' <summary>
    ''' Lower end of the scale. picGraph_Paint sets it to 2 before each drawing pass, so the initial
    ''' 1 is never used for drawing.
    ''' </summary>
    Dim bottomVAlue As Integer = 1
    ''' <summary>
    ''' Countdown for tmrClose. Starting at 6, the first tick shows 5, matching the "Closing graph
    ''' in 5" text set when the countdown starts; the window closes when it reaches 0.
    ''' </summary>
    Dim GphKillSwitch As Integer = 6
    ''' <summary>
    ''' Start of the current time-line segment. SetVals shows the time elapsed since it, and it is
    ''' reset on Load and whenever the time line wraps.
    ''' </summary>
    Dim mStartTime As DateTime = Now
    Dim mTimeStamp As String = String.Empty
    ''' <summary>
    ''' X position of the time line. It starts at 0, so the first paint takes the wrap branch and
    ''' captures the first timestamp.
    ''' </summary>
    Dim mPosition As Integer
    ''' <summary>
    ''' tmrGraph interval in milliseconds. 3000 is the 3-second default the help text mentions, and
    ''' the refresh list changes it.
    ''' </summary>
    Dim mRefreshValue As Integer = 3000
    ''' <summary>
    ''' Scalar query read in Load from GraphFinalValue.sql; GetFinalValue runs it on every tick.
    ''' </summary>
    Dim sSPIDQueryText As String = String.Empty
    ''' <summary>
    ''' EnableTh and iThresholdValue are set by tbThreshold_Click and read by CheckThreshold.
    ''' </summary>
    Private EnableTh As Boolean = False
    Private iThresholdValue As Integer = 100
    ''' <summary>
    ''' Throttle for threshold e-mails: CheckThreshold sends only while this list is empty, adds one
    ''' entry per call, and clears it once it holds more than 20 entries.
    ''' </summary>
    Dim arrSent As New ArrayList
    ''' <summary>
    ''' Bitmap that m_PrintDocument_PrintPage draws on the page.
    ''' </summary>
    Private m_PrintBitmap As Bitmap
#End Region

#Region " Procedures "

    ''' <summary>
    ''' Sends an e-mail when monitoring is on and GraphPoint, rounded by CInt, is at or above
    ''' iThresholdValue, but only while arrSent is empty. Each call then adds an entry, or clears
    ''' the list once it holds 21. Trace: call 1 may send and leaves 1 entry; calls 2 to 21 raise
    ''' the count to 21; call 22 clears it; call 23 may send again. So only the first call of each
    ''' 22-call cycle can send, about once every 66 s at the 3 s refresh.
    ''' </summary>
    Private Sub CheckThreshold()
        Dim mDate As String = Now.ToLongDateString
        Dim mSpace As String = " "
        Dim mTime As Date = Now
        ' Rebuilds the current time from the long date and short time strings and parses it back,
        ' so it keeps only what the short time format shows.
        Dim CurDateTime As Date = CDate(mDate + mSpace + mTime.ToShortTimeString)
        Dim mBody As String()
        Try
            If arrSent.Count = 0 Then
                If EnableTh = True And CInt(GraphPoint) >= iThresholdValue Then
                    Dim mSubject As String = "Overall Workload Theshold Reached at " & CurDateTime.ToString
                    ' The body is built as a one-element array and joined into a single string for
                    ' the e-mail.
                    mBody = New String() {"SQL Server: " & sServer & vbNewLine & _
                                          "Overall Workload Theshold Value is set at : " & iThresholdValue.ToString & vbNewLine & _
                                          " Overall Workload Value was: " & GraphPoint.ToString & vbNewLine & _
                                          "DateTime: " & CurDateTime & vbNewLine}

                    Call mEmail.ThresholdEmail(mSubject, String.Concat(mBody))
                End If
            End If
            If arrSent.Count > 20 Then
                arrSent.Clear()
            Else
                arrSent.Add(CurDateTime)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Formats the whole seconds between two times through mHTML.Duration, clamping a negative span
    ''' to 0; SetVals uses it for the time elapsed since mStartTime. Returns an empty string after a
    ''' logged failure.
    ''' </summary>
    Private Shared Function Datex(ByVal start As DateTime, ByVal mEnd As DateTime) As String
        Try
            Dim Seconds As Long
            Seconds = DateDiff(DateInterval.Second, start, mEnd)
            If Seconds < 0 Then
                Seconds = 0
            End If
            Datex = mHTML.Duration(Seconds, 2)
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            Datex = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Runs on the worker thread: advances the grid offset and appends one sample. With mGrid 24
    ''' and intDivision 2, mover steps 0, 2, ..., 22 and then wraps to 0 because 22 &gt;= 22. That
    ''' is a 12-sample cycle, one 24 px grid cell at 2 px per sample. values receives the current
    ''' GraphPoint and MoveList one marker.
    ''' </summary>
    Private Sub GraphThread()
        Try
            If mover >= mGrid - intDivision Then
                mover = 0
            Else
                mover += intDivision
            End If
            Application.DoEvents()
            values.Add(GraphPoint)
            MoveList.Add(1)
            Application.DoEvents()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same as Datex but without clamping: a negative span is passed through as is, and a span
    ''' beyond Integer range fails CInt and returns an empty string.
    ''' </summary>
    Private Shared Function LapTime(ByVal StartTime As DateTime, ByVal EndTime As DateTime) As String
        Try
            LapTime = mHTML.Duration(CInt(DateDiff(DateInterval.Second, StartTime, EndTime)), 2)
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            LapTime = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Runs on the UI thread on each tick, after the worker is started. It sets the status text by
    ''' the number of samples so far, then queries the server for the next GraphPoint. Counts 0–4,
    ''' 5–8 and 9–11 show the three start-up steps. From 12 on, the label shows the time since
    ''' mStartTime. At one sample per 3 s tick, start-up lasts about 36 s.
    ''' </summary>
    Private Sub SetVals()
        ''collect values
        Try
            Dim c As Integer = values.Count
            If c >= 0 And c <= 4 Then
                lblStatusBar.Text = " Step 1 of 3: Building Buffer..."
                FlatComboBox1.Enabled = True
            ElseIf c >= 5 And c <= 8 Then
                lblStatusBar.Text = " Step 2 of 3: Measuring Baseline Points..."
                FlatComboBox1.Enabled = True
            ElseIf c >= 9 And c <= 11 Then
                lblStatusBar.Text = " Step 3 of 3: Processing Baseline Points..."
                FlatComboBox1.Enabled = True
            ElseIf c > 11 Then
                lblStatusBar.Text = " (Time: " & Datex(mStartTime, Now) & ")"
                FlatComboBox1.Enabled = True
            Else
            End If
            ' tmrGraph_Tick starts the worker before calling SetVals, so the value stored here is
            ' normally the one the next tick's sample carries.
            GraphPoint = GetFinalValue()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs sSPIDQueryText as a scalar on cnn, reopening the connection when it is closed, and
    ''' returns the result passed through Common.FixVal with a floor of 3. A value that FixVal turns
    ''' into 0, 1 or 2 becomes 3. An empty result set makes ExecuteScalar return Nothing, and a NULL
    ''' converts to an empty string that CLng rejects. Both land in the general handler, which also
    ''' returns 3.
    ''' </summary>
    Private Function GetFinalValue() As Integer
        Try
            Dim spid As String = String.Empty
            Dim cmdSPids As New SqlClient.SqlCommand(sSPIDQueryText, cnn)
            With cmdSPids
                .CommandType = CommandType.Text
                ' This runs on the UI thread, so a stalled server may hold it only as long as
                ' SqlCommand's default of 30 s, the limit the gauges' query uses.
                .CommandTimeout = 30
            End With
            ' Clears the pool for cnn's connection string on every call, so a later Open gets a
            ' new physical connection rather than one kept in the pool.
            Call SqlConnection.ClearPool(cnn)
            If cnn.State = ConnectionState.Closed Then
                cnn.Open()
            End If
            spid = cmdSPids.ExecuteScalar.ToString
            If spid Is DBNull.Value Then
                spid = "3"
            Else
                spid = CStr(Common.FixVal(CLng(spid)))
            End If

            If CInt(spid) < 3 Then spid = "3"
            If Not cmdSPids Is Nothing Then
                cmdSPids.Dispose()
            End If
            Return CInt(spid)
        Catch q As SqlException
            If Err.Number <> 0 Then
                lblStatusBar.Text = "Connection Lost! Closing graph in 5"
                If Err.Number = 5 Then
                    ErrHandler(3743, "SQL SPY Error: Connection Lost " & q.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString & ":GetFinalValue")
                Else
                    ErrHandler(Err.Number, q.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
                    Return 3
                End If
                tmrClose.Enabled = True
                tmrClose.Start()
            End If
        Catch ex As Exception
            Return 3
        End Try
    End Function

    ''' <summary>
    ''' Removes this window's Tag from the shared child list and calls Common.SelectParentNode; when
    ''' frmMain has at most one child window left, the list is cleared. It runs from Disposed, after
    ''' frmGraphPic_Closing has already removed the same tag.
    ''' </summary>
    Private Sub CleanWindowTag()
        Try
            Common.ManageChildTag(Me.Tag.ToString, Common.ChildAction.RemoveFromChildrenArray)
            Common.SelectParentNode()
            If Common.CountChildWindows(frmMain) <= 1 Then
                Common.arrChildren.Clear()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Double buffering takes effect only with UserPaint and AllPaintingInWmPaint set alongside it.
    ''' ResizeRedraw repaints the whole form on every size change, and UpdateStyles applies the bits
    ''' to the already-created window.
    ''' </summary>
    Private Sub EnableDoubleBuffering()

        'Set the value of the double-buffering style bits to true.
        Try
            Me.SetStyle(ControlStyles.DoubleBuffer Or _
                ControlStyles.UserPaint Or _
                ControlStyles.ResizeRedraw Or _
                ControlStyles.AllPaintingInWmPaint, _
                True)
            Me.UpdateStyles()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the status label, graph, refresh list and help icon from the form size; nothing
    ''' happens while minimized. The label is sized first because the graph's height is computed
    ''' from it. With a form height of 400 and themes on, the label's top is 329 and the graph's
    ''' height is 400 − 30 − 55 = 315; without themes they are 339 and 325. The list is
    ''' right-aligned to the label, and the help icon sits just left of it.
    ''' </summary>
    Private Sub ReSizeIt()
        Try
            If Me.WindowState <> FormWindowState.Minimized Then
                Application.DoEvents()
                If safeNativeMethods.isXPThemesEnabled() Then
                    With lblStatusBar
                        .Left = ToolStrip1.Left + ToolStrip1.Width + 1
                        .Top = Me.Height - 71
                        .Width = Me.Width - 20
                        .Height = 30
                    End With
                    Application.DoEvents()
                    With picGraph
                        .Top = 7
                        .Height = Me.Height - lblStatusBar.Height - 55
                        .Left = lblStatusBar.Left
                        .Width = lblStatusBar.Width - 5
                    End With
                Else
                    With lblStatusBar
                        .Left = ToolStrip1.Left + ToolStrip1.Width + 1
                        .Top = Me.Height - 61
                        .Width = Me.Width - (ToolStrip1.Width + 1) - 15
                        .Height = 30
                    End With
                    Application.DoEvents()
                    With picGraph
                        .Top = 7
                        .Height = Me.Height - lblStatusBar.Height - 45
                        .Left = lblStatusBar.Left
                        .Width = Me.Width - (ToolStrip1.Width + 1) - 15
                    End With
                End If
                Application.DoEvents()
                With FlatComboBox1
                    .Left = lblStatusBar.Width - FlatComboBox1.Width + 18
                    .Top = lblStatusBar.Top + 3
                End With
                With picHelp
                    .Left = FlatComboBox1.Left - picHelp.Width
                    .Top = FlatComboBox1.Top + 1
                    ToolTip1.SetToolTip(picHelp, "Help")
                End With
                Me.Invalidate(Me.Region, True)
                Me.Update()
                Application.DoEvents()
                lblStatusBar.Refresh()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    Private WithEvents m_PrintDocument As PrintDocument

    ''' <summary>
    ''' Copies the graph only while the worker isn't running.
    ''' </summary>
    Private Sub picGraph_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picGraph.DoubleClick
        If Not mBkWorkerEx.IsBusy Then CopyImage()
    End Sub

    ''' <summary>
    ''' Copies the pixels currently in picGraph's client area into a new bitmap of the same size
    ''' with BitBlt SRCCOPY. Both device contexts are released before returning. On failure it logs
    ''' the error and returns Nothing.
    ''' </summary>
    Private Function GetFormImage() As Bitmap
        Dim Dc As System.Drawing.Graphics = Nothing
        Dim myImage As Bitmap
        Dim MyGraphics As Graphics = Nothing
        Dim DestDC As IntPtr
        Dim SrcDC As IntPtr
        Try
            Dc = picGraph.CreateGraphics
            myImage = New Bitmap(picGraph.ClientSize.Width, picGraph.ClientSize.Height, Dc)
            MyGraphics = Graphics.FromImage(myImage)
            DestDC = MyGraphics.GetHdc
            SrcDC = Dc.GetHdc
            safeNativeMethods.BitBlt(DestDC, 0, 0, picGraph.ClientSize.Width, picGraph.ClientSize.Height, SrcDC, 0, 0, safeNativeMethods.TernaryRasterOperations.SRCCOPY)
            Dc.ReleaseHdc(SrcDC)
            MyGraphics.ReleaseHdc(DestDC)
            Return myImage
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            Return Nothing
        Finally
            ' Disposing a Graphics also releases a device context it still holds after a failure.
            If MyGraphics IsNot Nothing Then MyGraphics.Dispose()
            If Dc IsNot Nothing Then Dc.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Puts GetFormImage's bitmap on the clipboard and shows the confirmation only while Err.Number
    ''' is still 0.
    ''' </summary>
    Private Sub CopyImage()
        Try
            Clipboard.SetDataObject(GetFormImage)
            If Err.Number = 0 Then MsgBox("Image copied to clipboard", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, Common.mInfoMessageTitle)
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Draws m_PrintBitmap at x 0, the page's edge rather than the margin, centered vertically
    ''' within the margins. With a margin top of 100, a margin height of 900 and a 300 px bitmap, y
    ''' = 100 + 600 \ 2 = 400. One page is printed.
    ''' </summary>
    Private Sub m_PrintDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles m_PrintDocument.PrintPage
        Try
            Dim PageX As Integer = 0
            Dim PageY As Integer = e.MarginBounds.Y + (e.MarginBounds.Height - m_PrintBitmap.Height) \ 2

            e.Graphics.DrawImage(m_PrintBitmap, PageX, PageY)

            e.HasMorePages = False
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws everything from the shared lists on each invalidate: first the server name and clock
    ''' near the bottom, then the grid, then one segment per pair of adjacent samples, and last the
    ''' time line.
    ''' </summary>
    Private Sub picGraph_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picGraph.Paint
        Try
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
            Dim dtFormat As StringFormat
            dtFormat = New StringFormat
            dtFormat.Alignment = StringAlignment.Center
            Dim p As Pen
            p = New Pen(Color.White)
            Dim i As Integer = 0
            g.DrawString("[" & sServer & "] " & Format(Date.Now, "dd\-MMM\-yyyy HH:mm:ss"), Me.Font, Brushes.Orange, picGraph.Left, picGraph.Height - 20)
            Dim x As String = picGraph.BackColor.Name
            Dim y As String = GLPen.Color.Name
            ' The grid is drawn only when the background and grid pen colors have different names,
            ' so choosing the same color for both hides the grid.
            If String.Compare(x, y, True) <> 0 Then
                ' Horizontal lines run every mGrid px down the form's height; the vertical lines
                ' below are shifted left by mover so they scroll with the samples.
                For i = 1 To CInt(Me.Height / mGrid)
                    e.Graphics.DrawLine(GLPen, 0, (i * mGrid), Me.Width, (i * mGrid))
                Next i
                i = 0
                ''drawgrid 
                'mGrid=space between lines
                'I=number of lines
                For i = 1 To CInt(Me.Width / mGrid)
                    e.Graphics.DrawLine(GLPen, CInt(i * mGrid) - mover, 0, CInt(i * mGrid) - mover, Me.Height)
                Next i
            End If

            Dim mBottom As Integer = picGraph.Height - 1
            Dim X1, Y1, X2, Y2 As Integer
            bottomVAlue = 2
            X1 = 0
            Y1 = 0
            X2 = 0
            Y2 = 0
            Application.DoEvents()
            i = 0
            ' Sample i is joined to sample i − 1, with the newest at the right edge; fewer than
            ' two samples draw nothing.
            For i = 1 To values.Count - 1
                Select Case GraphStyle
                    Case 0 'normal line
                        YPen.Width = 1
                        ' Each sample takes 2 px, and the newest ends 2 px left of the graph's
                        ' right edge. Y maps MaxValue to the top. With mBottom 254 and bottomVAlue
                        ' 2, a value of 50 gives 254*50/98 = 129.6, which rounds to 130. The floor
                        ' value 3 gives 251, and anything over 100 lands above the top.
                        e.Graphics.DrawLine(YPen, picGraph.Width - (2 * (values.Count - i)), CInt((mBottom * (MaxValue - CInt(values(i)))) / (MaxValue - bottomVAlue)), picGraph.Width - (2 * (values.Count - i + 1)), CInt((mBottom * (MaxValue - CInt(values(i - 1)))) / (MaxValue - bottomVAlue)))
                    ' Draws a short 2 px curve that starts at the previous sample's point, with
                    ' its last two control points a few pixels up and to the right of that start.
                    Case 1 'bezier 
                        YPen.Width = 2
                        X1 = picGraph.Width - (2 * (values.Count - i + 1))
                        Y1 = CInt((mBottom * (MaxValue - CInt(values(i - 1)))) / (MaxValue - bottomVAlue))
                        X2 = picGraph.Width - (2 * (values.Count - i + 1))
                        Y2 = (mBottom * (MaxValue - CInt(values(i - 1)))) * (MaxValue - bottomVAlue)
                        e.Graphics.DrawBezier(YPen, X1, Y1, X2, Y2, X1 + 3, Y1 - 3, X1 + 4, Y1 - 10)
                    Case Else 'normal system default
                        YPen.Width = 1
                        e.Graphics.DrawLine(YPen, picGraph.Width - (2 * (values.Count - i)), CInt((mBottom * (MaxValue - CInt(values(i)))) / (MaxValue - bottomVAlue)), picGraph.Width - (2 * (values.Count - i + 1)), CInt((mBottom * (MaxValue - CInt(values(i - 1)))) / (MaxValue - bottomVAlue)))
                End Select
            Next
            ' The white line moves left 2 px per sample as MoveList grows. With a 400 px graph and
            ' 150 markers it sits at 400 − 298 = 102. At 201 markers it reaches 0, and the next
            ' paint resets MoveList to one marker, restarts mStartTime and takes a new timestamp.
            ' The line then jumps back to x 400, and the elapsed time in the status bar restarts.
            If Not blnHideTimeLine Then
                If mPosition <= 0 Then
                    MoveList.Clear()
                    MoveList.Add(1)
                    mStartTime = Now
                    mPosition = picGraph.Width - (2 * (MoveList.Count - 1))
                    mTimeStamp = Format(Now, "HH:mm:ss")
                    g.DrawString(mTimeStamp, Me.Font, Brushes.LightGray, mPosition, CInt(picGraph.Height / 2))
                    g.DrawLine(p, mPosition, 1, mPosition, Me.Height - 1)
                Else
                    mPosition = picGraph.Width - (2 * (MoveList.Count - 1))
                    g.DrawString(mTimeStamp, Me.Font, Brushes.LightGray, mPosition, CInt(picGraph.Height / 2))
                    g.DrawLine(p, mPosition, 1, mPosition, Me.Height - 1)
                End If
            End If
            p.Dispose()
            dtFormat.Dispose()
            System.GC.Collect()
            g.Flush()

            Application.DoEvents()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Passes RunQuery's 0 or 1 on as the worker result and marks the run cancelled if a cancel was
    ''' requested meanwhile. Thread.ResetAbort stops a ThreadAbortException from being rethrown at
    ''' the end of this handler. Any other failure is logged and cancels the worker.
    ''' </summary>
    Private Sub mBkWorkerEx_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles mBkWorkerEx.DoWork
        Try
            e.Result = RunQuery()
            If mBkWorkerEx.CancellationPending Then e.Cancel = True
            Application.DoEvents()
        Catch ex As ThreadAbortException
            Thread.ResetAbort()
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
                If mBkWorkerEx.IsBusy AndAlso Not mBkWorkerEx.CancellationPending Then mBkWorkerEx.CancelAsync()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. Result 0 repaints the graph with the new sample. Any other result,
    ''' including Nothing, stops tmrGraph, so no further samples are taken. A cancellation only
    ''' updates the status text, and a worker error is logged under code 7014545; neither stops the
    ''' timer.
    ''' </summary>
    Private Sub mBkWorkerEx_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles mBkWorkerEx.RunWorkerCompleted
        Try
            If e.Cancelled Then
                lblStatusBar.Text = "Operation Cancelled"
            ElseIf Not (e.Error Is Nothing) Then
                Dim msg As String = String.Format("An error occurred: {0}", e.Error.Message)
                ErrHandler(7014545, msg, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            Else
                '0=success
                If Not (e.Result Is Nothing) And CInt(e.Result) = 0 Then
                    picGraph.Invalidate()
                Else
                    tmrGraph.Enabled = False
                End If
            End If
        Catch ex As Reflection.TargetInvocationException
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        Catch t As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, t.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False, which converts to 0 for success; a logged failure cancels the worker and
    ''' returns 1. If Err.Number is 0 inside the handler, the function ends without a Return and
    ''' also yields 0.
    ''' </summary>
    Private Function RunQuery() As Integer
        Try
            Call GraphThread()
            Return False
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
                If mBkWorkerEx.IsBusy Then mBkWorkerEx.CancelImmediately()
                Return 1
            End If
        End Try
    End Function

    ''' <summary>
    ''' Forces a full collection once this form has survived into generation 1 or 2. On failure the
    ''' timer is switched off, so the same error isn't logged on every tick.
    ''' </summary>
    Private Sub tmrGarbageCollector_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrGarbageCollector.Tick
        Try
            If System.GC.GetGeneration(Me) > 0 Then
                System.GC.Collect()
            End If
        Catch ex As Exception
            tmrGarbageCollector.Enabled = False
            ErrHandler(333, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick counts GphKillSwitch down by one and shows the new value. At 0 the timer stops,
    ''' the window closes and Common.SetActiveNodeToRoot is called. The garbage-collection timer is
    ''' switched off on the first tick.
    ''' </summary>
    Private Sub tmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        Try
            tmrGarbageCollector.Enabled = False
            GphKillSwitch -= 1
            Application.DoEvents()
            lblStatusBar.Text = "Connection Lost! Closing graph in " & GphKillSwitch
            If GphKillSwitch = 0 Then
                tmrClose.Enabled = False
                Me.Close()
                Application.DoEvents()
                Call Common.SetActiveNodeToRoot()
            End If
            Application.DoEvents()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The worker is started first, so it appends the value already in GraphPoint; SetVals then
    ''' fetches the next value on the UI thread. The threshold button is enabled from the chkWL
    ''' setting, and CheckThreshold runs while the button's Tag holds the "1" set by
    ''' tbThreshold_Click. A busy worker skips its sample for this tick, but the query and the
    ''' threshold check still run.
    ''' </summary>
    Private Sub tmrGraph_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrGraph.Tick
        Try
            If Not mBkWorkerEx.IsBusy Then mBkWorkerEx.RunWorkerAsync()
            Call SetVals()
            If My.Settings.chkWL = True Then tbThreshold.Enabled = True Else tbThreshold.Enabled = False
            If tbThreshold.Tag Is "1" Then CheckThreshold()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Removes the window's tag through CleanWindowTag and ignores any error, since the form is
    ''' already disposed.
    ''' </summary>
    Private Sub frmGraphPic_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            Call CleanWindowTag()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the connection string from the constructor's fields, using Windows authentication or
    ''' the SQL login, always against master. It then lays out the controls and reads the scalar
    ''' query from GraphFinalValue.sql. The second block opens the connection and starts tmrGraph at
    ''' mRefreshValue; a failure in either block starts the tmrClose countdown. The refresh list
    ''' stays disabled until SetVals enables it on the first tick.
    ''' </summary>
    Private Sub frmGraphPic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FlatComboBox1.Enabled = False
            ' The status-bar label is added after the list and its help icon; Mono would draw it
            ' over them.
            FlatComboBox1.BringToFront()
            picHelp.BringToFront()
            GphKillSwitch = 6
            ' "3" shows the 3-second default that mRefreshValue already holds.
            FlatComboBox1.Text = "3"
            lblStatusBar.Text = "Starting ..."
            Me.Text = sServer & "\" & sNodeTextString & "\" & Format(Date.Now, "dd\-MMM\-yyyy HH:mm:ss")
            If WinAuth Then
                cnn.ConnectionString = "integrated security=SSPI;data source=" & sServer & ";persist security info=False;initial catalog=master;Application Name=SQL Monitoring By FensaRel;Workstation ID=SQL Monitoring By FensaRel"
            Else
                cnn.ConnectionString = "password=" & sPasswordString & ";user id=" & sLoginName & ";data source=" & sServer & ";persist security info=False;initial catalog=master;Application Name=SQL Monitoring By FensaRel;Workstation ID=SQL Monitoring By FensaRel"
            End If

            mStartTime = Now
            Call ReSizeIt()
            sSPIDQueryText = Common.ReadSQLScript("GraphFinalValue.sql", "srv")
            ToolTip1.ToolTipTitle = "Filter Help"
            ToolTip1.ToolTipIcon = Common.ToolTipIcon
            ToolTip1.UseAnimation = True
            ToolTip1.UseFading = True
            ToolTip1.BackColor = Common.ToolTipBackColor
            ToolTip1.ForeColor = Common.ToolTipForeColor
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
                lblStatusBar.Text = "Connection Lost! Closing graph in 5"
                tmrClose.Enabled = True
                tmrClose.Start()
            End If
        End Try
        Try
            cnn.Open()
            GraphPoint = 0
            tmrGraph.Interval = mRefreshValue
            tmrGraph.Enabled = True
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            lblStatusBar.Text = "Connection Lost! Closing graph in 5"
            tmrClose.Enabled = True
            tmrClose.Start()
        Finally
            ' Runs whether or not the connection opened, so the window is shown at normal size
            ' even while it counts down to close.
            Me.WindowState = FormWindowState.Normal
        End Try
    End Sub

    ''' <summary>
    ''' Re-lays out the controls on each size change, with the graph's layout suspended meanwhile.
    ''' </summary>
    Private Sub frmGraphPic_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If Me.WindowState <> FormWindowState.Minimized Then
                Me.picGraph.SuspendLayout()
                Application.DoEvents()
                Call ReSizeIt()
                Application.DoEvents()
                picGraph.ResumeLayout()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Removes this window's tag from the shared child list and resets the active node to root;
    ''' when no child windows remain, the list is cleared. The garbage-collection timer is stopped
    ''' and both sample lists are emptied.
    ''' </summary>
    Private Sub frmGraphPic_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            Common.ManageChildTag(Me.Tag.ToString, Common.ChildAction.RemoveFromChildrenArray)
            Common.SetActiveNodeToRoot()
            If Common.CountChildWindows(frmMain) <= 0 Then
                Common.SetActiveNodeToRoot()
                Common.arrChildren.Clear()
            End If
            tmrGarbageCollector.Enabled = False
            values.Clear()
            MoveList.Clear()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A right-click opens the context menu at the cursor; any button press then repaints the form.
    ''' </summary>
    Private Sub picGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picGraph.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                mContextMnu.Show(picGraph, New Point(e.X, e.Y))
            End If
            Me.Refresh()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the chosen seconds to milliseconds, so "10" gives 10000. Text that isn't numeric
    ''' fails CInt and is logged, and the interval stays as it was.
    ''' </summary>
    Private Sub FlatComboBox1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlatComboBox1.SelectedIndexChanged
        Try
            mRefreshValue = CInt(FlatComboBox1.Text) * 1000
            tmrGraph.Interval = mRefreshValue
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    Private Sub picHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picHelp.Click
        Try
            MsgBox("The SQL SPY monitoring graph displays the overall workload of a SQL Server. The display is a cumulative representation " & vbCr & _
                "of CPU, I\O, Locking, Procedure Cache Hit Ratio and Memory usage. You can select a refresh rate between " & vbCr & _
                "1 and 120 seconds. The default is 3 seconds. Selecting a refresh rate less than 3 seconds could effect SQL SPY " & vbCr & _
                "and SQL Server performance. A change in the refresh rate will only take effect after the previous value has cycled.", MsgBoxStyle.Information, "SQL SPY Help")
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    Private Sub picGraph_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picGraph.MouseHover
        Try

        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles tmrGraph and swaps the button icon from the application's images folder: the running
    ''' icon with the tooltip Start while paused, and the paused icon with the tooltip Pause while
    ''' running. Stopping the timer only halts new ticks; a worker already running still completes
    ''' and repaints.
    ''' </summary>
    Private Sub tbPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPause.Click
        Try
            If tmrGraph.Enabled Then
                tmrGraph.Enabled = False
                Dim imgpath As String = Common.sAppPAth & "/images/servicerunning.ico"
                Dim imgbtn As Image
                imgbtn = Image.FromFile(imgpath)
                ' The icon it replaces is disposed, which also releases its file.
                Dim oldImage As Image = tbPause.Image
                tbPause.Image = imgbtn
                If oldImage IsNot Nothing Then oldImage.Dispose()
                tbPause.ToolTipText = "Start"
            ElseIf Not tmrGraph.Enabled Then
                tmrGraph.Enabled = True
                tmrGraph.Start()
                Dim imgpath As String = Common.sAppPAth & "/images/servicepaused.ico"
                Dim imgbtn As Image
                imgbtn = Image.FromFile(imgpath)
                Dim oldImage As Image = tbPause.Image
                tbPause.Image = imgbtn
                If oldImage IsNot Nothing Then oldImage.Dispose()
                tbPause.ToolTipText = "Pause"
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    Private Sub tbCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbCopy.Click
        CopyImage()
    End Sub

    ''' <summary>
    ''' Uses the button's Tag as the on/off state, "0" for off and "1" for on. Turning monitoring on
    ''' reloads iThresholdValue from the thWorkload setting, so a changed setting takes effect the
    ''' next time monitoring is switched on. Any Tag other than "0" switches monitoring off.
    ''' </summary>
    Private Sub tbThreshold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbThreshold.Click
        Try
            If tbThreshold.Tag Is "0" Then
                Dim imgbtn As Image
                iThresholdValue = My.Settings.thWorkload
                tbThreshold.Tag = "1"
                imgbtn = My.Resources.imgChecked.ToBitmap
                tbThreshold.Image = imgbtn
                tbThreshold.ToolTipText = "Turn Off Threshold Monitoring"
                EnableTh = True
            Else
                Dim imgbtn2 As Image
                imgbtn2 = My.Resources.imgUnChecked.ToBitmap
                tbThreshold.Image = imgbtn2
                tbThreshold.ToolTipText = "Turn On Threshold Monitoring"
                tbThreshold.Tag = "0"
                EnableTh = False
            End If

        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The chosen color shows on the next paint, and choosing the grid's color hides the grid. If
    ''' the dialog fails, the background falls back to black.
    ''' </summary>
    Private Sub muBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles muBackColor.Click
        Try
            Dim cDLG As New ColorDialog
            With cDLG
                .AllowFullOpen = True
                .AnyColor = True
                .FullOpen = True
            End With
            If cDLG.ShowDialog() = DialogResult.OK Then
                Me.picGraph.BackColor = cDLG.Color
            End If
            Me.Refresh()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            Me.picGraph.BackColor = Color.Black
        End Try
    End Sub

    ''' <summary>
    ''' Replaces GLPen with a 1 px pen in the chosen color, used from the next paint on. On failure
    ''' the graph's background is set to SteelBlue.
    ''' </summary>
    Private Sub muGridColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles muGridColor.Click
        Try
            Dim gLDLG As New ColorDialog
            With gLDLG
                .AllowFullOpen = True
                .AnyColor = True
                .FullOpen = True
            End With
            If gLDLG.ShowDialog() = DialogResult.OK Then
                glColor = gLDLG.Color
                GLPen = New Pen(glColor)
            End If
            Me.Refresh()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            Me.picGraph.BackColor = Color.SteelBlue
        End Try
    End Sub

    ''' <summary>
    ''' Replaces YPen with a 1 px pen in the chosen color; on failure the line is drawn in white.
    ''' </summary>
    Private Sub muLineColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles muLineColor.Click
        Try
            Dim gDLG As New ColorDialog
            With gDLG
                .AllowFullOpen = True
                .AnyColor = True
                .FullOpen = True
            End With
            If gDLG.ShowDialog() = DialogResult.OK Then
                gColor = gDLG.Color
                YPen = New Pen(gColor, 1)
            End If
            Me.Refresh()
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            gColor = Color.White
            YPen = New Pen(gColor)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the menu item's check state into the flag that picGraph_Paint reads.
    ''' </summary>
    Private Sub mnHideTimeLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnHideTimeLine.Click
        Try
            If mnHideTimeLine.Checked Then
                blnHideTimeLine = True
            Else
                blnHideTimeLine = False
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

    Private Sub muStandardLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles muStandardLine.Click
        GraphStyle = 0
    End Sub

    ''' <summary>
    ''' Switches to the curve style and raises the refresh list to at least 10 s; text that CDbl
    ''' can't convert is logged, with the style already changed.
    ''' </summary>
    Private Sub muVertFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles muVertFill.Click
        Try
            GraphStyle = 1
            If CDbl(FlatComboBox1.Text) < 10 Then FlatComboBox1.Text = "10"
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub

End Class
