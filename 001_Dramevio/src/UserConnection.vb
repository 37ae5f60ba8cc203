' A Windows Forms child window that polls one SQL Server for its user connections and shows them
' in a grid the user can filter and sort. It can also log blocking waits and build a resource
' report for one connection. UserConn_Load builds the status-bar filter controls, chooses a
' connection string and opens one SqlConnection. Each tmrScan tick then reruns the script in
' QueryText into SuperTable, which GridBindingSource feeds to ucGrid, reapplies the filter with an
' optional repeating sound, and appends matching rows to a log file while wait-time recording is
' on. If the connection is not open on a tick, scanning stops and tmrClose counts down to closing
' the window; column widths and order go to the current user's registry on closing and come back
' on the first tick that has rows.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Threading
Imports System.Globalization
Imports System.Security.Permissions

<EnvironmentPermissionAttribute(SecurityAction.LinkDemand, Unrestricted:=True)> _
Partial Public Class UserConn
    ''' <summary>
    ''' Grid row count as text, taken at the start of each tick before the reload and shown in the
    ''' caption.
    ''' </summary>
    Private iDisplayedRowCount As String = "0"
    ''' <summary>
    ''' Scan script read in UserConn_Load and run by ReadData on every tick. Its column order must
    ''' match the fixed indices 0 to 12 that ConsumerStats, CheckForWatingTime and ucGrid_MouseMove
    ''' use.
    ''' </summary>
    Private QueryText As String = String.Empty
    Private connstr As String = String.Empty
    ''' <summary>
    ''' The one connection every ReadData call runs on. tmrScan_Tick reads its State to choose
    ''' between scanning and the close countdown, and UserConn_Disposed closes it.
    ''' </summary>
    Private connection As SqlConnection
    Private prevWindowState As System.Windows.Forms.FormWindowState
    ''' <summary>
    ''' True until the saved column layout has been applied. UserConn_Load sets it, and SetColInfo
    ''' and the Finally of the first tmrScan_Tick that finds rows clear it, so the layout is
    ''' restored once per window.
    ''' </summary>
    Private blnCol As Boolean = True
    Private snd As New System.Media.SoundPlayer()
    ''' <summary>
    ''' Path the alert sound plays from; FilterSource checks that the same path exists before
    ''' GetFilteredRows is asked to play it.
    ''' </summary>
    Private sndFile As String = (Common.sAppPAth & "\includes\alert.wav")
    Private WithEvents chkIntruder As CheckBox = New CheckBox
    ''' <summary>
    ''' Countdown from 10 that spaces out audio alerts. GetFilteredRows plays at 10 and resets after
    ''' reaching 0, so a filter that keeps matching sounds once every 10 scans.
    ''' </summary>
    Private iFilterCounter As Integer = 10
    ''' <summary>
    ''' Set by ucGrid_MouseMove while the pointer is over a column header, so ucGrid_DoubleClick
    ''' ignores double-clicks there.
    ''' </summary>
    Private IsColumnHeader As Boolean = False
    ''' <summary>
    ''' Name of the wait-time log under XMLHold, made afresh each time recording is switched on in
    ''' tbThreshold_Click. WriteBlockWaitLog appends to it, and switching recording off hands the
    ''' file on for a report.
    ''' </summary>
    Private WT_FileName As String = String.Empty
    ''' <summary>
    ''' Lines written to the current wait-time log; reset to 0 whenever recording is switched on or
    ''' off.
    ''' </summary>
    Private iCount As Integer = 0
    ''' <summary>
    ''' True from load until recording is first switched on; while it is True, switching recording
    ''' off builds no report.
    ''' </summary>
    Private blnFirstLoad As Boolean = False
    ''' <summary>
    ''' Follows the saved writeWTinfo setting as last set in tbThreshold_Click. CheckForWatingTime
    ''' logs only while this and the toolbar check are both on.
    ''' </summary>
    Private blnWriteBlockingInfo As Boolean = False
    ''' <summary>
    ''' Copied from cboColumns at the start of each tick and used by FilterSource as the column name
    ''' in the filter expression.
    ''' </summary>
    Private colHeaderName As String = String.Empty
    Private WithEvents txtFilter As TextBox = New TextBox
    Private WithEvents cboColumns As ComboBox = New ComboBox
    Private WithEvents cboExpressions As ComboBox = New ComboBox
    Private WithEvents lblFilter As Label = New Label
    ''' <summary>
    ''' Server, login, password and Windows-authentication flag given to the constructor. They build
    ''' the connection string, and they are copied into Common's shared connection fields before
    ''' Common calls that need this server.
    ''' </summary>
    Private sServer As String = String.Empty
    Private sLoginName As String = String.Empty
    Private sPasswordString As String = String.Empty
    Private mUseWinNT As Boolean = False
    ''' <summary>
    ''' Ticks left before a window whose connection is lost closes itself; UserConn_Load sets 6 and
    ''' tmrClose_Tick counts down.
    ''' </summary>
    Private UCKillSwitch As Integer
    Private tempCaption As String = String.Empty
    Private ObjHashTable As DataTable
    ''' <summary>
    ''' Sort direction for the next header click. It toggles between asc and desc on every click,
    ''' whatever the column.
    ''' </summary>
    Private Cdirection As String = " asc"
    ''' <summary>
    ''' Sits between SuperTable and ucGrid, so filter and sort act on the view while ReadData
    ''' replaces the rows underneath on each tick.
    ''' </summary>
    Private GridBindingSource As New BindingSource
    ''' <summary>
    ''' Holds every row of the last scan, unfiltered. Save As exports this table, while e-mail is
    ''' given the grid itself.
    ''' </summary>
    Private SuperTable As New DataTable

    '************************ Generic Event Handlers *************************************


    Private Sub SetCols(ByVal ColName As String, ByVal ColWidth As Integer, ByVal ColPos As Integer)
        ' Applies one saved column's width and display position. A width of 0 or less becomes 30,
        ' and a negative position skips the column. For a name the grid no longer has,
        ' Columns(ColName) returns Nothing, and the empty NullReferenceException catch skips that
        ' column without a message.
        Try
            If ColName Is Nothing OrElse ColName.Length = 0 Then
                Exit Sub
            End If
            If ColWidth <= 0 Then
                ColWidth = 30
            End If
            If ColPos < 0 Then
                Exit Sub
            End If
            With ucGrid
                .Columns(ColName).Width = ColWidth
                .Columns(ColName).DisplayIndex = ColPos
            End With
        Catch ex As NullReferenceException
        Catch ex As Exception
            ' Inside a Catch, Err is filled from the caught exception, so Err.Number is normally
            ' non-zero and the error goes to ErrHandler.
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    Private Sub SetColInfo()
        Try
            Dim sColOrder As String = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\ucColOrder", "ucColOrder", ""))
            ' Nothing saved yet (no key, or an empty value the first time) leaves the layout as is.
            If String.IsNullOrEmpty(sColOrder) OrElse Not blnCol Then
                Exit Sub
            End If
            Dim sColName, sColWidth, sColPos As String
            Dim i, ColPos As Integer
            sColName = String.Empty
            sColWidth = String.Empty
            sColPos = String.Empty
            i = 0
            ColPos = 0
            ' Cleared before parsing, so the layout is applied at most once even if an entry
            ' throws partway.
            blnCol = False
            Dim arr As String() = Split(sColOrder, ",")
            Dim s As String
            For Each s In arr
                ' Example: for Name=SPID~Width=60!Index=0 the ~ is at 10, so characters 1 to 9
                ' give Name=SPID and then SPID. The ! is at 19, so the 9 characters from 10 give
                ' ~Width=60 and then 60. The text after 19 gives Index=0 and then 0, and
                ' SetCols("SPID", 60, 0) follows. An entry with no ~ gives InStr 0 and a Mid
                ' length of -1, which throws and ends the loop.
                i = InStr(s, "~")
                sColName = Replace(Mid(s, 1, i - 1), "Name=", "")
                ColPos = InStr(s, "!")
                sColWidth = Replace(Mid(s, i, ColPos - i), "~Width=", "")
                sColPos = Replace(Mid(s, ColPos + 1, (s.Length) - ColPos), "Index=", "")
                If sColName Is Nothing OrElse sColName.Length = 0 Then
                    Exit For
                End If
                ' A non-numeric width or index makes CInt throw InvalidCastException, and the
                ' entries after it are not applied.
                SetCols(sColName, CInt(sColWidth), CInt(sColPos))
            Next s
            System.Array.Clear(arr, 0, 0)
            arr = Nothing
        Catch ex As InvalidCastException
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes every column's name, width and DisplayIndex into the single registry value that
    ''' SetColInfo reads, then clears the grid's columns. Width and DisplayIndex are what the user
    ''' changes by dragging; the name is how SetCols finds the column again.
    ''' </summary>
    Private Shared Sub SaveColInfo(ByVal dg As DataGridView)
        Try
            Dim Names As String = String.Empty
            With dg.Columns
                Dim Col As DataGridViewColumn
                For Each Col In dg.Columns
                    Names = Names & "Name=" & Col.Name & "~Width=" & Col.Width.ToString() & "!" & "Index=" & Col.DisplayIndex.ToString() & ","
                Next Col
                ' Names ends with a comma, and Mid keeps all but that last character. With no
                ' columns nothing is written, and any earlier saved layout stays.
                If Names.Length > 0 Then
                    Names = Mid(Names, 1, Names.Length - 1)
                    My.Computer.Registry.CurrentUser.CreateSubKey("ucColOrder")
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\ucColOrder", "ucColOrder", Names)
                End If
                ' The grid's columns are removed after saving; UserConn_FormClosing is the only
                ' caller.
                .Clear()
            End With
        Catch ex As InvalidCastException
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Click runs after the CheckBox has toggled, so Checked already holds the new state.
    ''' Unchecking rearms iFilterCounter at 10, so when audio is next turned on the first matching
    ''' scan sounds at once.
    ''' </summary>
    Private Sub chkIntruder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIntruder.Click
        If chkIntruder.Checked Then
            Exit Sub
        End If
        iFilterCounter = 10
    End Sub


    'If Connection failed what to do, if Network is down what happens to a connection\
    Private Sub OpenConnection(ByVal connectionString As String)
        ' Called once from UserConn_Load with the string from SQLConnWinAuth or SQLConnSQLAuth; no
        ' other method here opens the connection.
        Try
            connection = New SqlConnection(connectionString)
            ' ClearAllPools empties every connection pool in the process, not only this server's,
            ' so Open gets a new physical connection. If Open fails, connection stays assigned but
            ' closed, and the first tmrScan_Tick starts the close countdown.
            SqlConnection.ClearAllPools()
            connection.Open()
        Catch ex As SqlException
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Runs the scan script once on the shared connection and reloads SuperTable from it. Clear
    ''' keeps the table's columns and Load refills the rows, so after the first scan the grid keeps
    ''' its columns and only the values change.
    ''' </summary>
    Private Sub ReadData()
        Dim results As SqlDataReader = Nothing
        Try
            ' BeginEdit and EndEdit bracket the reload only when the grid is bound and already has
            ' rows, so the first scan skips both.
            If Not GridBindingSource.DataSource Is Nothing Then
                If ucGrid.RowCount > 0 Then
                    ucGrid.BeginEdit(True)
                End If
            End If
            Dim command As New SqlCommand(QueryText, connection)
            results = command.ExecuteReader
            If Not results Is Nothing Then
                SuperTable.Clear()
                SuperTable.Load(results)
                GridBindingSource.DataSource = SuperTable
                ' Under Mono the grid makes no columns for a source whose columns appear after it
                ' was bound (the table is empty at Load), so it is bound again once the first scan
                ' has given the table its columns.
                If ucGrid.ColumnCount = 0 AndAlso SuperTable.Columns.Count > 0 Then
                    ucGrid.DataSource = Nothing
                    ucGrid.DataSource = GridBindingSource
                End If
            End If
            If Not GridBindingSource.DataSource Is Nothing Then
                If ucGrid.RowCount > 0 Then
                    ucGrid.EndEdit()
                End If
            End If
            If Not command Is Nothing Then
                command.Dispose()
            End If
            ' The reader is closed here and again in Finally; Close on an already closed
            ' SqlDataReader does nothing.
            If Not results Is Nothing Then
                results.Close()
            End If
        Catch ex As SqlException
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        Finally
            ' A reader left open by a failure midway would block every later query on the connection.
            If Not results Is Nothing Then
                results.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only stores the connection details and the window tag; UserConn_Load opens the connection.
    ''' </summary>
    Public Sub New(ByVal s As String, ByVal u As String, ByVal p As String, ByVal nt As Boolean, ByVal sTag As String)
        Try
            If s Is Nothing Then
                Me.Close()
            End If
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.DoubleBuffer, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            Me.SetStyle(ControlStyles.ResizeRedraw, True)
            Me.UpdateStyles()
            prevWindowState = Me.WindowState
            Me.Location = New Point(0, 0)
            ' The tag identifies this window to Common, and CleanWindowTag passes it to
            ' Common.ManageChildTag when the window goes.
            Me.Tag = sTag
            '******************
            '*** Pass Stuff ***
            '******************
            sServer = s
            sLoginName = u
            sPasswordString = p
            mUseWinNT = nt
            tempCaption = "User Connections"
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets the same double-buffer style bits as the constructor; UserConn_Load calls it again.
    ''' </summary>
    Public Sub EnableDoubleBuffering()
        'Set the value of the double-buffering style bits to true.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
        Me.UpdateStyles()
    End Sub

    ''' <summary>
    ''' The Pause key toggles tmrScan, and returning True marks the key as handled, so it goes no
    ''' further; every other key takes the base route. Only the tooltip changes here, not the button
    ''' image or the caption that tbPause_Click updates.
    ''' </summary>
    <SecurityPermission(SecurityAction.LinkDemand, Unrestricted:=True)> Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            Select Case keyData
                Case Keys.Pause
                    System.Windows.Forms.Application.DoEvents()
                    If tmrScan.Enabled = True Then
                        tmrScan.Enabled = False
                        tbPause.ToolTipText = "Monitoring is Paused"
                    Else
                        tmrScan.Enabled = True
                        tmrScan.Start()
                        tbPause.ToolTipText = "Monitoring is Running"
                    End If
                    Return True
                Case Else
                    Return MyBase.ProcessDialogKey(keyData)
            End Select
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds a DataView filter from the column combo, the operator combo and the filter text, and
    ''' applies it to GridBindingSource on every scan. The placeholder ??? in any letter case, or
    ''' any empty part, removes the filter. The four ordered operators need numeric text: CPU, &gt;
    ''' and 500 give CPU &gt; 500, while CPU, &gt; and abc remove the filter.
    ''' </summary>
    Private Sub FilterSource()
        Try
            If String.Compare(txtFilter.Text, "???", True) = 0 Then
                GridBindingSource.RemoveFilter()
                Exit Sub
            End If
            Dim mExpression As String = String.Empty
            If cboColumns.Text.Length > 0 AndAlso txtFilter.Text.Length > 0 AndAlso cboExpressions.Text.Length > 0 Then
                Select Case LCase(cboExpressions.Text)
                    Case "="
                        ' Text values are wrapped in single quotes as typed. A quote inside the
                        ' text makes the expression unparsable, and the Catch then removes the
                        ' filter.
                        mExpression = colHeaderName & " = '" & Trim(txtFilter.Text) & "'"
                    Case ">"
                        If IsNumeric(txtFilter.Text) Then
                            mExpression = colHeaderName & " > " & Trim(txtFilter.Text)
                        Else
                            GridBindingSource.RemoveFilter()
                            Exit Sub
                        End If
                    Case ">="
                        If IsNumeric(txtFilter.Text) Then
                            mExpression = colHeaderName & " >= " & Trim(txtFilter.Text)
                        Else
                            GridBindingSource.RemoveFilter()
                            Exit Sub
                        End If
                    Case "<"
                        If IsNumeric(txtFilter.Text) Then
                            mExpression = colHeaderName & " < " & Trim(txtFilter.Text)
                        Else
                            GridBindingSource.RemoveFilter()
                            Exit Sub
                        End If
                    Case "<="
                        If IsNumeric(txtFilter.Text) Then
                            mExpression = colHeaderName & " <= " & Trim(txtFilter.Text)
                        Else
                            GridBindingSource.RemoveFilter()
                            Exit Sub
                        End If
                    ' <> accepts both forms: numeric text is compared as a number, anything else
                    ' as a quoted string.
                    Case "<>"
                        If IsNumeric(txtFilter.Text) Then
                            mExpression = colHeaderName & " <>" & Trim(txtFilter.Text)
                        Else
                            mExpression = colHeaderName & " <> '" & Trim(txtFilter.Text) & "'"
                        End If
                    ' LCase makes the match case-insensitive, so the combo's Like and Not Like
                    ' reach these branches. DataView LIKE accepts * or % as a wildcard at the
                    ' start or end, as the txtFilter tooltip suggests.
                    Case "like"
                        mExpression = colHeaderName & " like '" & Trim(txtFilter.Text) & "'"
                    Case "not like"
                        mExpression = colHeaderName & " Not Like '" & Trim(txtFilter.Text) & "'"
                    Case Else
                        'Just exit sub and build another string
                        GridBindingSource.RemoveFilter()
                        Exit Sub
                End Select
                GridBindingSource.Filter = mExpression
                'If Filtered And Audio Alert checked then
                If System.IO.File.Exists(Common.sAppPAth & "\includes\alert.wav") Then
                    If chkIntruder.Checked = True Then
                        GetFilteredRows()
                    End If
                Else
                    ErrHandler(170001, "File not found " & Common.sAppPAth & "\includes\alert.wav", System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
                End If
            Else
                GridBindingSource.RemoveFilter()
            End If
        Catch ex As Exception
            ' Any failure, such as an expression DataView cannot parse, falls back to showing all
            ' rows.
            If Err.Number <> 0 Then
                GridBindingSource.RemoveFilter()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Called after a filter is applied with audio on. A filter that shows no rows rearms the
    ''' counter, so the first later match sounds at once. Trace with a match on every scan: 10 plays
    ''' and drops to 9, then 8 down to 1. The tenth scan takes 1 to 0 and resets to 10, and the
    ''' eleventh plays again.
    ''' </summary>
    Private Sub GetFilteredRows()
        Try
            If Not GridBindingSource.DataSource Is Nothing Then
                If ucGrid.Rows.Count > 0 Then
                    'Check to see if we match our search criteria
                    If iFilterCounter = 10 Then
                        FilterAudioAlert()
                        iFilterCounter -= 1
                    Else
                        'If not decrement your iCounter
                        iFilterCounter -= 1
                        If iFilterCounter = 0 Then
                            iFilterCounter = 10
                        End If
                    End If
                Else
                    iFilterCounter = 10
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' SoundPlayer.Play loads and plays the file on a new thread, so the scan does not wait for the
    ''' sound to finish.
    ''' </summary>
    Private Sub FilterAudioAlert()
        Try
            snd.SoundLocation = sndFile
            snd.Play()
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    Private Sub LoadHashTable()
        Dim ds As DataSet
        Dim strkey As String
        Dim strvalue As String
        Try
            Dim row As DataRow = Nothing
            ds = New DataSet
            ds.Locale = CultureInfo.InvariantCulture
            ObjHashTable.Clear()
            strkey = String.Empty
            strvalue = String.Empty
            Common.sSRX = sServer
            Common.sUIDx = sLoginName
            Common.sPWDX = sPasswordString
            Common.nt = mUseWinNT
            ds = Common.QueryString("dbUsage", Common.ReadSQLScript("DataBaseBusyPercent.sql", "srv"), "master", 0)
            Dim mRow As DataRow = Nothing
            If Not ds Is Nothing Then
                For Each row In ds.Tables(0).Rows
                    strkey = row.Item("Database").ToString
                    strvalue = row.Item("Percent of Total").ToString
                    ObjHashTable.BeginLoadData()
                    mRow(0) = strkey
                    mRow(1) = strvalue
                    ObjHashTable.Rows.Add(mRow)
                    ObjHashTable.EndLoadData()
                    ObjHashTable.Rows.Add(strkey, strvalue)
                Next row
            End If
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Runs for Panel0 because LoadStatusBar makes that panel owner-drawn; the status bar raises
    ''' DrawItem for such a panel each time it repaints.
    ''' </summary>
    Private Sub StatusBar1_DrawItem(ByVal sender As Object, ByVal sbdevent As System.Windows.Forms.StatusBarDrawItemEventArgs) Handles StatusBar1.DrawItem
        Try
            Dim B As Brush
            Dim G As Graphics
            Dim p As StatusBarPanel, R As RectangleF
            Dim F As StringFormat

            G = sbdevent.Graphics
            ' Draws the panel text right-aligned in blue over the bar's background.
            ' ucGrid_MouseMove sets that text and turns the bar dark green.
            B = New SolidBrush(StatusBar1.BackColor)
            F = New StringFormat()
            R = CType(sbdevent.Bounds, RectangleF)
            p = sbdevent.Panel
            ' Set some formatting properties. Only when they differ: under Mono each set repaints the
            ' bar at once, which would draw this panel again without end (stack overflow).
            If p.Alignment <> System.Windows.Forms.HorizontalAlignment.Right Then p.Alignment = System.Windows.Forms.HorizontalAlignment.Right
            If p.Style <> StatusBarPanelStyle.OwnerDraw Then p.Style = StatusBarPanelStyle.OwnerDraw
            F.Alignment = StringAlignment.Far ' Horizontal alignment
            F.LineAlignment = StringAlignment.Center ' Vertical alignment
            ' Fill the panel.
            G.FillRectangle(B, R)
            ' Draw the Text.
            G.DrawString(p.Text, StatusBar1.Font, Brushes.Blue, R, F)
            ' Dispose of the GDI+ objects made here. G belongs to the status bar, which draws on
            ' with it after this handler (its sizing grip), so it is not disposed.
            B.Dispose()
            F.Dispose()
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The column names are listed in grid position order 0 to 12, the same order ucGrid_MouseMove
    ''' describes. The chosen text goes straight into the filter expression, so each item must equal
    ''' a column name in the scan result.
    ''' </summary>
    Private Sub LoadColumnCombo()
        Try
            'Add to the Combo Box
            cboColumns.Items.Clear()
            cboColumns.Items.Add("SPID")
            cboColumns.Items.Add("Blocker")
            cboColumns.Items.Add("Command")
            cboColumns.Items.Add("Login")
            cboColumns.Items.Add("DB")
            cboColumns.Items.Add("App")
            cboColumns.Items.Add("Host")
            cboColumns.Items.Add("IO")
            cboColumns.Items.Add("CPU")
            cboColumns.Items.Add("Pages")
            cboColumns.Items.Add("Memory")
            cboColumns.Items.Add("Locks")
            cboColumns.Items.Add("Minutes")
            cboColumns.SelectedItem = "SPID"
            'Add to the Combo Box
            cboExpressions.Items.Clear()
            cboExpressions.Items.Add("=")
            cboExpressions.Items.Add(">")
            cboExpressions.Items.Add(">=")
            cboExpressions.Items.Add("<")
            cboExpressions.Items.Add("<=")
            cboExpressions.Items.Add("<>")
            cboExpressions.Items.Add("Like")
            cboExpressions.Items.Add("Not Like")
            ' The defaults make SPID and = the starting filter parts. They have no effect while
            ' txtFilter still holds ???.
            cboExpressions.SelectedItem = "="
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds the filter strip inside StatusBar1: a label, the two combos, the text box and the
    ''' audio check box, each placed just right of the control before it. Every position comes from
    ''' the previous control's Left and Width, so the order of these blocks matters. Panel0 is made
    ''' owner-drawn and springs to fill the bar, and StatusBar1_DrawItem paints it.
    ''' </summary>
    Private Sub LoadStatusBar()
        Dim mLoc As System.Drawing.Point
        Try
            With Me.Panel0
                StatusBar1.Font = Common.fb
                .BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.None
                .AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
                .Alignment = HorizontalAlignment.Right
                .Style = StatusBarPanelStyle.OwnerDraw
            End With
            With Me.lblFilter
                .Text = "Filtering:"
                .AutoSize = True
                .TextAlign = ContentAlignment.MiddleLeft
                mLoc = New Point(25, 5)
                .Location = mLoc
            End With
            StatusBar1.Controls.Add(lblFilter)
            With Me.cboColumns
                .Width = 125
                .DropDownStyle = ComboBoxStyle.DropDownList
                mLoc = New Point(lblFilter.Left + lblFilter.Width + 1, 3)
                .Location = mLoc
            End With
            StatusBar1.Controls.Add(cboColumns)
            With Me.cboExpressions
                .Width = 75
                .SelectedItem = 1
                .DropDownStyle = ComboBoxStyle.DropDownList
                mLoc = New Point(cboColumns.Left + cboColumns.Width + 1, 3)
                .Location = mLoc
            End With
            StatusBar1.Controls.Add(cboExpressions)
            With Me.txtFilter
                ' ??? is the placeholder that FilterSource treats as no filter.
                .Text = "???"
                .Width = 125
                mLoc = New Point(cboExpressions.Left + cboExpressions.Width + 1, 3)
                .Location = mLoc
            End With
            StatusBar1.Controls.Add(txtFilter)
            With Me.chkIntruder
                .Text = "Enable Audio"
                mLoc = New Point(txtFilter.Left + txtFilter.Width + 3, 3)
                .Location = mLoc
                .CheckState = CheckState.Unchecked
            End With
            StatusBar1.Controls.Add(Me.chkIntruder)
            StatusBar1.ShowPanels = True
            StatusBar1.BringToFront()
            Me.Controls.Add(Me.StatusBar1)
            Me.Invalidate()
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the HTML resource report for the double-clicked connection. spid, read by the caller
    ''' from column 0, is shown and passed to GetSQLText. The other figures come from the grid's
    ''' current row by fixed index: 3 Login, 4 DB, 5 App, 6 Host, 7 IO, 8 CPU, 9 Pages, 10 Memory,
    ''' 12 Minutes. Blank figures become 0.0, blank text becomes UnKnown, and any failure returns an
    ''' empty string.
    ''' </summary>
    Private Function ConsumerStats(ByVal spid As String) As String
        Try
            If spid Is Nothing OrElse spid.Length = 0 Then
                Return String.Empty
            End If
            ' CStr of a DBNull cell throws, so a row with a null in any of these columns ends in
            ' the Catch with an empty report.
            Dim DBx As String = CStr(ucGrid(4, ucGrid.CurrentRow.Index).Value)
            Dim LoginX As String = CStr(ucGrid(3, ucGrid.CurrentRow.Index).Value)
            Dim ProgramX As String = CStr(ucGrid(5, ucGrid.CurrentRow.Index).Value)
            Dim MinsX As String = CStr(ucGrid(12, ucGrid.CurrentRow.Index).Value)
            Dim HostX As String = CStr(ucGrid(6, ucGrid.CurrentRow.Index).Value)
            Dim CPUX As String = CStr(ucGrid(8, ucGrid.CurrentRow.Index).Value)
            Dim MemX As String = CStr(ucGrid(10, ucGrid.CurrentRow.Index).Value)
            Dim IOX As String = CStr(ucGrid(7, ucGrid.CurrentRow.Index).Value)
            Dim PagesX As String = CStr(ucGrid(9, ucGrid.CurrentRow.Index).Value)
            Dim RUC As String = String.Empty
            Dim strFilloutReport As String = String.Empty
            Dim strCoreReport As String
            Dim strHTML_Report As String
            If CPUX = String.Empty Then
                CPUX = "0.0"
            End If
            If MemX = String.Empty Then
                MemX = "0.0"
            End If
            If IOX = String.Empty Then
                IOX = "0.0"
            End If
            If PagesX = String.Empty Then
                PagesX = "0.0"
            End If
            If (HostX.Length = 0) Or (HostX Is Nothing) Then
                HostX = "UnKnown"
            End If
            If (DBx.Length = 0) Or (DBx Is Nothing) Then
                DBx = "UnKnown"
            End If
            If (ProgramX.Length = 0) Or (ProgramX Is Nothing) Then
                ProgramX = "UnKnown"
            End If
            If (LoginX.Length = 0) Or (LoginX Is Nothing) Then
                LoginX = "UnKnown"
            End If
            If (MinsX.Length = 0) Or (MinsX Is Nothing) Then
                MinsX = "0"
            End If
            Dim NFI As NumberFormatInfo = NumberFormatInfo.CurrentInfo
            ' Only a culture whose decimal separator is a comma is switched. The change stays on
            ' the UI thread after this method returns.
            If NumberFormatInfo.CurrentInfo.NumberDecimalSeparator.Equals(",") Then
                Dim newCultureInfo As New CultureInfo("en-US", True)
                Thread.CurrentThread.CurrentCulture = newCultureInfo
            End If
            ' The cells were read as text above, in the culture before that switch, so they are
            ' parsed with its format (NFI).
            Dim CPU As Decimal = Decimal.Parse(CPUX, NFI)
            Dim MEM As Decimal = Decimal.Parse(MemX, NFI)
            Dim IO As Decimal = Decimal.Parse(IOX, NFI)
            Dim PagesC As Decimal = Decimal.Parse(PagesX, NFI)
            ' Negative CPU, memory and page figures are raised to 0 before scoring.
            If (CPU < 0) Then
                CPU = 0
            End If
            If (MEM < 0) Then
                MEM = 0
            End If
            If (IO = 0) Then
                IO = 0
            End If
            If (PagesC < 0) Then
                PagesC = 0
            End If
            RUC = "0.0"
            ' Minutes go in as an integer, and CInt rounds any fraction. An empty result, which is
            ' what GenerateConsumedResources returns on failure, becomes 0.0.
            RUC = GenerateConsumedResources(CInt(MinsX), CPU, MEM, IO, PagesC)
            If RUC.Length = 0 Or RUC Is Nothing Then
                RUC = "0.0"
            End If
            strCoreReport = String.Empty
            ' strCoreReport is the fixed page head with the generation time; strFilloutReport
            ' below is the body.
            strCoreReport = "<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN > "
            strCoreReport &= "<html>"
            strCoreReport &= "<head>"
            strCoreReport &= "<title>Resource Usage Cost</title>"
            strCoreReport &= "<meta http-equiv=Content-Type content=text/html> "
            strCoreReport &= "</head>"
            strCoreReport &= "<body>"
            strCoreReport &= "<p><font face=Arial, Helvetica, sans-serif><strong><font size=3>Resource Usage Cost</font></strong><br>"
            strCoreReport &= "<font size=2>Report generated on: " & Now.ToLongDateString() & Space(1) & Now.ToLongTimeString() & "<br>"
            strCoreReport &= "</font></font></p>"
            strFilloutReport = String.Empty
            If MinsX Is Nothing Then
                MinsX = "0"
            End If
            ' Server, SPID, login, program, host, database and the SQL text come from the server
            ' and are HTML-encoded before they go into the page. The figures are written as
            ' Decimal values in the current culture. The score is rounded to two places, so 1.139
            ' shows as 1.14, while RUC_Scale gets the unrounded value.
            strFilloutReport = "SQL SPY measures multiple resources that are consumed by a particular connection.<br> " & _
            "Based on an algorithm that evaluates those resources, SQL SPY rates the level of usage for a connection. <br> " & _
            "See the 'Resource Usage Cost'(RUC) rating at the end of this report. <br>" & _
            "<b><i>RUC ratings do not apply to SQL Agent connections. </i></b><br><br> " & _
            "<b><font color='#0000A0'>Connection Info:</font></b><br><br>" & _
            "<b><font color='#0000A0'>SQL Server:" & System.Net.WebUtility.HtmlEncode(sServer) & "</font></b><br>" & _
            "SPID:" & System.Net.WebUtility.HtmlEncode(spid) & "<br>" & _
            "Login:" & System.Net.WebUtility.HtmlEncode(LoginX) & "<br>" & _
            "Program:" & System.Net.WebUtility.HtmlEncode(ProgramX) & "<br>" & _
            "Host:" & System.Net.WebUtility.HtmlEncode(HostX) & "<br>" & _
            "Database:" & System.Net.WebUtility.HtmlEncode(DBx) & "<br>" & _
            "-----------------<br>" & _
            "<b><font color='#0000A0'>Connection Stats:</font></b><br>" & _
            "CPU Usage: " & CPU & "<br>" & _
            "I/O Usage: " & IO & "<br>" & _
            "Memory Usage in mb: " & MEM & "<br>" & _
            "Pages used in Cache: " & PagesC & "<br>" & _
            "Time Connected: " & _
            (mHTML.Duration(CLng(MinsX) * 60, 2) & _
            "<br>-----------------" & _
            "<br><b><font color='#0000A0'>SQL Code(First 255 Characters):</font></b><br>" & _
            System.Net.WebUtility.HtmlEncode(mScripts.GetSQLText(CInt(spid))) & _
            "<br>-----------------" & _
            "<br><br><b><font color='#0000A0'>RUC Score:</font></b><br>" & _
            "Resource Usage Cost: " & CDec(FormatNumber(RUC, 2, TriState.True, TriState.False)) & Space(1) & _
            mHTML.RUC_Scale(CDbl(RUC)).ToString() & _
            "<br><br>* RUC Rating Scale:" & _
            "<br>0.00 to 847.99 is low" & _
            "<br>848.00 to 1254.99 is moderate" & _
            "<br>1255.00 to 2541.00 is high" & _
            "<br>2541.01 and greater is heavy" & _
            "</body></html>")
            strHTML_Report = String.Empty
            If strCoreReport Is Nothing OrElse strCoreReport.Length = 0 OrElse strFilloutReport Is Nothing OrElse strFilloutReport.Length = 0 Then
                strFilloutReport = "Error 155"
                strHTML_Report = strCoreReport & strFilloutReport
            Else
                strHTML_Report = strCoreReport & strFilloutReport
            End If
            Return strHTML_Report
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Scores a connection. It sums CPU, IO, memory, pages and minutes, divides by 1000, multiplies
    ''' by 1.064 and then by a factor that grows with minutes connected: 2.128 for 1 to 5, 4.256 for
    ''' 6 to 10, 6.384 for 11 to 20 and 8.512 from 21, which is 2.128 times 1 to 4. Each step is
    ''' rounded to three places through FormatNumber and CDec. Example: 100, 200, 50, 150 and 3
    ''' minutes sum to 503, giving 0.503, then 0.535192, then 1.138888576, which is returned as
    ''' 1.139.
    ''' </summary>
    Private Shared Function GenerateConsumedResources(ByVal mMin As Integer, ByVal CPU As Decimal, ByVal Mem As Decimal, ByVal IO As Decimal, ByVal PC As Decimal) As String
        Try
            Dim BaseHarmonic As Decimal = CDec(FormatNumber(1.064D, 3, TriState.True, TriState.False, TriState.False))
            Dim Largest As Integer = 1000
            Dim DeliveredValue As Decimal = 0
            Dim Pi As Decimal = CDec(FormatNumber((CPU + IO + Mem + PC + mMin), 3, TriState.True, TriState.False, TriState.False))
            Dim PiOverLargest As Decimal = CDec(FormatNumber((Pi / CDec(Largest)), 3, TriState.True, TriState.False, TriState.False))
            ' Minutes of 0 or less are raised to 1 only after the sum, so the sum keeps the
            ' original value while the 1 to 5 band is used.
            If mMin <= 0 Then
                mMin = 1
            End If
            Select Case CLng(mMin)
                Case 0
                    DeliveredValue = CDec(FormatNumber((PiOverLargest * BaseHarmonic), 3, TriState.True, TriState.False, TriState.False))
                Case 1 To 5
                    DeliveredValue = CDec(FormatNumber((Convert.ToDouble((PiOverLargest * BaseHarmonic)) * 2.128), 3, TriState.True, TriState.False, TriState.False))
                Case 6 To 10
                    DeliveredValue = CDec(FormatNumber((Convert.ToDouble((PiOverLargest * BaseHarmonic)) * 4.256), 3, TriState.True, TriState.False, TriState.False))
                Case 11 To 20
                    DeliveredValue = CDec(FormatNumber((Convert.ToDouble((PiOverLargest * BaseHarmonic)) * 6.384), 3, TriState.True, TriState.False, TriState.False))
                Case Is >= 21
                    DeliveredValue = CDec(FormatNumber((Convert.ToDouble((PiOverLargest * BaseHarmonic)) * 8.512), 3, TriState.True, TriState.False, TriState.False))
                Case Else

            End Select
            If DeliveredValue = 0 Then DeliveredValue = 0
            ' CStr formats with the current culture, and ConsumerStats reads the result back with
            ' CDbl and FormatNumber in that same culture.
            Return CStr(DeliveredValue)
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Collects column 0, the SPID, of every selected row into a new list and into
    ''' Common.arrSelectedRows, which is cleared first, so Common.KillMenuSetup works on the same
    ''' selection. ucGrid_MouseUp uses only the returned count.
    ''' </summary>
    Private Shared Function GetSelectedRows(ByVal dg As DataGridView) As System.Collections.ArrayList
        Dim al As ArrayList
        Try
            al = New ArrayList()
            Dim row As DataGridViewRow
            Common.arrSelectedRows.Clear()
            For Each row In dg.SelectedRows
                al.Add(row.Cells(0).Value)
                Common.arrSelectedRows.Add(row.Cells(0).Value)
            Next row
            Return al
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The polling step, and its order matters. The filter column is read before ReadData, ReadData
    ''' reloads before FilterSource filters, and CheckForWatingTime then walks the filtered rows.
    ''' The caption's row count is taken before the reload, so it shows what the previous tick left
    ''' on screen.
    ''' </summary>
    Private Sub tmrScan_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScan.Tick
        Try
            If connection.State = ConnectionState.Open Then
                colHeaderName = cboColumns.Text
                iDisplayedRowCount = ucGrid.RowCount.ToString()
                ReadData()
                FilterSource()
                CheckForWatingTime()
                Application.DoEvents()
                Me.Text = sServer & ":User Connections" & " " & "(" & iDisplayedRowCount & ")"
            Else
                ' The connection was lost (ReadData reported why), so the close countdown starts.
                Me.tmrScan.Enabled = False
                Me.tmrClose.Enabled = True
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
            ' Any failure in the scan also stops polling and starts the close countdown.
            Me.tmrScan.Enabled = False
            Me.tmrClose.Enabled = True
        Finally
            ' The saved layout is applied on the first tick that leaves rows in the grid, when its
            ' columns certainly exist.
            If ucGrid.RowCount > 0 Then
                If blnCol Then
                    SetColInfo()
                    blnCol = False
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' GC.GetGeneration reports which generation holds this form. Once the form has survived a
    ''' collection and left generation 0, every tick forces a full collection.
    ''' </summary>
    Private Sub tmrGarbageCollector_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrGarbageCollector.Tick
        Try
            If GC.GetGeneration(Me) > 0 Then
                GC.Collect()
            End If
        Catch ex As Exception
            Me.tmrGarbageCollector.Enabled = False
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Countdown after a lost connection; it also stops the garbage-collection timer. UCKillSwitch
    ''' starts at 6, so the grid text reads 5, 4, 3, 2, 1 and 0, and the window closes on the sixth
    ''' tick.
    ''' </summary>
    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        Try
            Me.tmrGarbageCollector.Enabled = False
            UCKillSwitch -= 1
            ucGrid.Text = "Connection Lost! Closing window in " & CStr(UCKillSwitch)
            If UCKillSwitch <= 0 Then
                Me.tmrClose.Enabled = False
                Me.CleanWindowTag()
                Me.Close()
            End If
            Application.DoEvents()
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    Private Function SQLConnSQLAuth() As String
        ' Persist Security Info=False keeps the password out of the connection string once it is
        ' open. Connect Timeout is 5 seconds.
        ' The builder quotes a value that holds ";", "=" or quotes, such as a password.
        Dim ConnString As New SqlConnectionStringBuilder()
        ConnString.Password = sPasswordString.ToString()
        ConnString.PersistSecurityInfo = False
        ConnString.UserID = sLoginName.ToString()
        ConnString.InitialCatalog = "tempdb"
        ConnString.DataSource = sServer.ToString()
        ConnString.WorkstationID = "SQL Monitoring By ExampleSoft"
        ConnString.ApplicationName = "SQL Monitoring By ExampleSoft"
        ConnString.ConnectTimeout = 5
        Return ConnString.ConnectionString
    End Function

    ''' <summary>
    ''' Trusted_Connection=yes logs in as the Windows account that runs the program, so the stored
    ''' login and password are not used here. The server name is the only value put into this
    ''' string.
    ''' </summary>
    Private Function SQLConnWinAuth() As String
        Dim ConnString As String = "Data Source=" + sServer.ToString() + ";"
        ConnString += "Initial Catalog=tempdb;"
        ConnString += "Trusted_Connection=yes;"
        ConnString += "Workstation ID=SQL Monitoring By ExampleSoft;"
        ConnString += "Application Name=SQL Monitoring By ExampleSoft;"
        ConnString += "Connect Timeout=5"
        Return ConnString
    End Function

    ''' <summary>
    ''' Closes and disposes the shared connection when the form is disposed. Errors here are
    ''' swallowed because the window is already going away.
    ''' </summary>
    Private Sub UserConn_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            If Not (connection Is Nothing) Then
                SqlConnection.ClearAllPools()
                connection.Close()
                connection.Dispose()
            End If
        Catch ex As IndexOutOfRangeException
        Catch ex As Exception
        End Try
    End Sub
    '******************** Event Handlers *****************************////
    Private Sub UserConn_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' SaveColInfo records the layout the user arranged in this session and then removes the
        ' grid's columns.
        SaveColInfo(ucGrid)
    End Sub
    ''' <summary>
    ''' Set-up runs in this order: the scan script and status-bar filter controls first, then the
    ''' grid is bound, the connection string is chosen by mUseWinNT and the connection opened, and
    ''' only then is tmrScan started. UCKillSwitch is armed here for tmrClose_Tick. blnCol is set so
    ''' the first tick with rows restores the saved column layout.
    ''' </summary>
    Private Sub UserConn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            EnableDoubleBuffering()
            ' With an invariant-culture locale, filter and sort comparisons on SuperTable's text
            ' do not change with the user's regional settings.
            SuperTable.Locale = CultureInfo.InvariantCulture
            QueryText = Common.ReadSQLScript("SPidStatsSQL.sql", "srv")
            tbThreshold.Enabled = False
            Application.DoEvents()
            blnFirstLoad = True
            UCKillSwitch = 6
            ' The grid's Text also carries the lost-connection countdown that tmrClose_Tick
            ' writes.
            ucGrid.Text = Space(6) & "All values are cumulative based on Minutes Connected"
            Me.Text = sServer & ":User Connections"
            LoadStatusBar()
            ucGrid.DataSource = GridBindingSource
            If mUseWinNT Then
                connstr = SQLConnWinAuth()
            Else
                connstr = SQLConnSQLAuth()
            End If
            OpenConnection(connstr)
            tmrScan.Enabled = True
            LoadColumnCombo()
            ucGrid.TabStop = False
            cboColumns.TabIndex = 0
            cboExpressions.TabIndex = 1
            txtFilter.TabIndex = 2
            blnCol = True
            Application.DoEvents()
            Me.ToolTip1.ToolTipTitle = "Filter Help"
            Me.ToolTip1.ToolTipIcon = Common.ToolTipIcon
            Me.ToolTip1.UseAnimation = True
            Me.ToolTip1.UseFading = True
            Me.ToolTip1.BackColor = Common.ToolTipBackColor
            Me.ToolTip1.ForeColor = Common.ToolTipForeColor
            Me.ToolTip1.SetToolTip(Me.txtFilter, "For Numbers use: (>,>=,<,<=, or =)" & vbNewLine & "For Characters: (*)Like(*), (*)Not Like(*), or = " & vbNewLine & "Clear text to show all")
            ToolTip1.SetToolTip(Me.chkIntruder, "Wav file is played every 20 seconds as long as the filter criteria is met.")
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        Finally
            Me.WindowState = FormWindowState.Normal
        End Try
    End Sub
    ''' <summary>
    ''' Remembers the last window state that is not minimized; minimizing leaves prevWindowState as
    ''' it was.
    ''' </summary>
    Private Sub UserConn_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If Me.WindowState <> prevWindowState And Me.WindowState <> FormWindowState.Minimized Then
                prevWindowState = Me.WindowState
                Application.DoEvents()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    Private Sub CleanWindowTag()
        Try
            'This makes isowindow function work but prevents them from updating grid with new info until the form has reloaded
            Common.ManageChildTag(Me.Tag.ToString(), Common.ChildAction.RemoveFromChildrenArray)
            ' The Nothing check and the reset to Nothing let this method run twice, from
            ' tmrClose_Tick and then from UserConn_Closing, with the table disposed only once.
            If Not (ObjHashTable Is Nothing) Then
                ObjHashTable.Clear()
                ObjHashTable.Dispose()
                ObjHashTable = Nothing
            End If
            Common.SelectParentNode()
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deregisters the window, resets Common.ErrCode and stops the scan and garbage-collection
    ''' timers.
    ''' </summary>
    Private Sub UserConn_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            CleanWindowTag()
            Common.ErrCode = 0
            tmrScan.Enabled = False
            tmrGarbageCollector.Enabled = False
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds "&lt;server&gt;~&lt;date&gt;_&lt;time&gt;.odwt" from the current culture's short date
    ''' and time. Commas, colons and the letters d and y are removed, slashes become "-" and spaces
    ''' "_". A backslash in the server name, as in SRV\INST, becomes "-", giving "SRV-INST~...".
    ''' </summary>
    Private Shared Function GenerateFileDateName(ByVal TitlePath As String) As String
        ' Replace here is the Visual Basic function, which compares case-sensitively by default,
        ' so only lowercase d and y are removed and capital D and Y stay.
        Try
            Dim fName As String = Replace(Now.ToShortDateString & " " & Now.ToShortTimeString, ",", "")
            fName = Replace(fName, ":", "")
            fName = Replace(fName, "d", "")
            fName = Replace(fName, "y", "")
            fName = Replace(fName, "/", "-")
            fName = Replace(fName, " ", "_")
            Return Replace(TitlePath, "\", "-") & "~" & fName & ".odwt"
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Appends one line to the log; FileMode.Append creates the file if it is missing, and an empty
    ''' string writes nothing. ASCII encoding turns any non-ASCII character, such as one in captured
    ''' SQL text, into ?. A missing folder makes the FileStream throw, which ends in ErrHandler.
    ''' </summary>
    Private Shared Sub WriteWTLog(ByVal FileNamePath As String, ByVal str As String)
        Try
            If Len(str) > 0 Then
                Dim fileWriter As System.IO.FileStream = New System.IO.FileStream(FileNamePath, System.IO.FileMode.Append)
                Dim logWriter As System.IO.StreamWriter = New System.IO.StreamWriter(fileWriter, System.Text.Encoding.ASCII)
                logWriter.WriteLine(str)
                If Not (logWriter Is Nothing) Then
                    logWriter.Close()
                End If
                If Not (fileWriter Is Nothing) Then
                    fileWriter.Close()
                    fileWriter = Nothing
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Logs blocked connections while wait-time recording is on. It walks the grid rows as
    ''' filtered: column 0 is the waiting SPID, column 1 the blocker (0 meaning none), and column 2
    ''' the command and the wait. A row is written only when its wait reaches Common.CheckWaitValue
    ''' and it has a blocker.
    ''' </summary>
    Private Sub CheckForWatingTime()
        If GridBindingSource.DataSource Is Nothing Then
            Exit Sub
        End If
        Try
            If (tbThreshold.CheckState = CheckState.Checked) Then
                If blnWriteBlockingInfo = True Then
                    Dim BackslashPos As Integer = 0
                    Dim SPIDBlocker As Integer = 0
                    Dim SPIDBlockee As Integer = 0
                    Dim SPIDWaitTime As Double = 0
                    Dim SPIDBlockerSQL As String = String.Empty
                    Dim SPIDBlockeeSQL As String = String.Empty
                    ' The threshold is read once per scan for the comparison; the value written to
                    ' the log is read again from Common.CheckWaitValue.
                    Dim ThresholdTime As Decimal = Common.CheckWaitValue()
                    For Each RowItem As DataGridViewRow In Me.ucGrid.Rows
                        SPIDBlockee = CInt(Me.ucGrid(0, RowItem.Index).Value)
                        SPIDBlocker = CInt(Me.ucGrid(1, RowItem.Index).Value)
                        BackslashPos = InStr(ucGrid(2, RowItem.Index).Value.ToString(), "\", CompareMethod.Binary)
                        ' The wait time is the text after the first backslash in column 2, cut to
                        ' four characters. "AWAITING COMMAND\12.5" gives 12.5, and a wait of 12345
                        ' is read as 1234. With no backslash InStr returns 0, so the first four
                        ' characters of the cell are parsed instead. If they are not numeric, the
                        ' parse throws and the remaining rows wait for the next tick. The server
                        ' writes the wait with a "." whatever the culture here.
                        SPIDWaitTime = Double.Parse(Mid(ucGrid(2, RowItem.Index).Value.ToString(), BackslashPos + 1, 4), CultureInfo.InvariantCulture)
                        ' The SQL text of both SPIDs is fetched on every row, before the threshold
                        ' test decides whether the row is logged.
                        If SPIDBlockee <= 0 Then
                            SPIDBlockeeSQL = "UnKnown"
                        Else
                            SPIDBlockeeSQL = mScripts.GetSQLText(SPIDBlockee)
                        End If
                        If SPIDBlocker <= 0 Then
                            SPIDBlockerSQL = "UnKnown"
                        Else
                            SPIDBlockerSQL = mScripts.GetSQLText(SPIDBlocker)
                        End If
                        If (CDec(SPIDWaitTime) >= ThresholdTime) And (SPIDBlocker > 0) Then
                            WriteBlockWaitLog(sServer, SPIDBlockee.ToString(), SPIDBlockeeSQL, SPIDBlocker.ToString(), SPIDBlockerSQL, SPIDWaitTime.ToString(), Common.CheckWaitValue.ToString())
                        End If
                        Application.DoEvents()
                    Next RowItem
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes one log line of eight fields joined by (*&gt;7), in this order: time, server, blocker
    ''' SPID, blockee SQL, blockee SPID, blocker SQL, wait and threshold. The line goes to the file
    ''' under XMLHold that tbThreshold_Click named, and that file is passed to mHTML.GenWT_Report
    ''' when recording is switched off.
    ''' </summary>
    Private Sub WriteBlockWaitLog(ByVal srv As String, ByVal SPIDBlockeeX As String, ByVal SPIDBlockeeSQL As String, ByVal SPIDBlockerX As String, ByVal SPIDBlockerSQL As String, ByVal WaitTime As String, ByVal Threshold As String)
        Try
            ' In this format / is replaced by the current culture's date separator. HH is a
            ' 24-hour clock, so tt only adds the AM/PM marker.
            Dim DateNow As String = Format(Now, "MM/dd/yyyy HH:mm:ss tt")
            Dim strX As String = String.Empty
            strX = DateNow.ToString() & "(*>7)" & _
            srv.ToString() & "(*>7)" & _
            SPIDBlockerX.ToString() & "(*>7)" & _
            SPIDBlockeeSQL.ToString() & "(*>7)" & _
            SPIDBlockeeX.ToString() & "(*>7)" & _
            SPIDBlockerSQL.ToString() & "(*>7)" & _
            WaitTime.ToString() & "(*>7)" & _
            Threshold.ToString()
            WriteWTLog(Common.sAppPAth & "\XMLHold\" & WT_FileName, strX)
            iCount += 1
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Left-clicking a header sorts by that column, flipping direction on each click whatever
    ''' column was clicked before. Cdirection starts at asc, so the first click sorts descending.
    ''' </summary>
    Private Sub ucGrid_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ucGrid.ColumnHeaderMouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Exit Sub
            End If
            Application.DoEvents()
            Dim asc As String = Cdirection
            If String.Compare(Trim(asc), "asc", True) = 0 Then
                Cdirection = " desc"
            Else
                Cdirection = " asc"
            End If
            GridBindingSource.Sort = ucGrid.Columns(e.ColumnIndex).Name & " " & Cdirection
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    Private Sub ucGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucGrid.DoubleClick
        Dim sSPID As String
        Dim FileItem As String
        Try
            If ucGrid.DataSource Is Nothing OrElse IsColumnHeader Then
                Exit Sub
            End If
            ucGrid.MultiSelect = False
            sSPID = CStr(ucGrid(0, ucGrid.CurrentRow.Index).Value)
            If (Not (sSPID) Is Nothing) OrElse (sSPID.Length > 0) Then
                ' While polling is paused the grid is not refreshed, yet the report's SQL text is
                ' fetched live for that SPID number, which the server may by then have given to
                ' another connection.
                If tbPause.CheckState = CheckState.Checked Then
                    MsgBox("User Connection Monitor is paused!" & vbCr & _
                           "SPID numbers are recycled and what you are querying on could now apply " & _
                           "to another connection." & vbCr & _
                           "Review the results closely.", MsgBoxStyle.Information, "SPID Warning!")
                End If
                If sSPID.Length = 0 Then
                    MsgBox("Len=0", MsgBoxStyle.OkOnly)
                    Exit Sub
                End If

                My.Computer.FileSystem.WriteAllText(Common.sAppPAth & My.Settings.rucpath, ConsumerStats(sSPID), False)
                FileItem = "file:///" & Common.sAppPAth & My.Settings.rucpath
                Common.ProcessOpen(FileItem)
            End If
            ucGrid.MultiSelect = True
        Catch ex As System.IO.FileNotFoundException
            If Err.Number <> 0 Then
                ErrHandler(1961, "DataGridView2_DoubleClick: File Not Found", System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Pressing a row header stops tmrScan, so ReadData does not reload rows under a selection in
    ''' progress. It also sets tbPause to its paused look, so the next tbPause click resumes. The
    ''' caption does not get the PAUSED! suffix that tbPause_Click adds.
    ''' </summary>
    Private Sub ucGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucGrid.MouseDown
        Try
            Dim hti As DataGridView.HitTestInfo
            hti = ucGrid.HitTest(e.X, e.Y)
            If Not ucGrid.DataSource Is Nothing Then
                If hti.Type = DataGridViewHitTestType.RowHeader Then
                    tmrScan.Enabled = False
                    Dim sImage As Image = Image.FromFile(Common.sAppPAth & "/images/servicerunning.ico")
                    tbPause.Image = sImage
                    tbPause.ToolTipText = "Start"
                End If
            End If
        Catch ex As System.IO.FileNotFoundException
            If Err.Number <> 0 Then
                ErrHandler(1961, "DataGridView2_MouseDown: File Not Found", System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Tracks whether the pointer is over a column header and shows a description of the column
    ''' under it in Panel0, which StatusBar1_DrawItem draws in blue on the now dark green bar. The
    ''' cases are column indices, not display positions, so they follow the scan's column order even
    ''' after the user drags columns. Outside any column the index is -1, no case matches, and the
    ''' panel is blanked.
    ''' </summary>
    Private Sub ucGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucGrid.MouseMove
        Try
            With ucGrid
                Dim Hti As DataGridView.HitTestInfo
                Hti = .HitTest(e.X, e.Y)
                If Hti.Type = DataGridViewHitTestType.ColumnHeader Then
                    IsColumnHeader = True
                Else
                    IsColumnHeader = False
                End If
                Dim ToolTipText As String = String.Empty
                Dim HeaderText As String = String.Empty
                Select Case Hti.ColumnIndex
                    Case 12
                        ToolTipText = "Total Minutes Connected"
                        HeaderText = ToolTipText
                    Case 11
                        ToolTipText = "Total Overall Number of Locks (Number of Exclusive Locks)"
                        HeaderText = ToolTipText
                    Case 10
                        ToolTipText = "Amount of Memory (mb) Connection has Consumed"
                        HeaderText = ToolTipText
                    Case 9
                        ToolTipText = "Number of Pages in use by Connection"
                        HeaderText = ToolTipText
                    Case 8
                        ToolTipText = "Amount of CPU Connection has Consumed"
                        HeaderText = ToolTipText
                    Case 7
                        ToolTipText = "Amount of I/O Connection has Consumed"
                        HeaderText = ToolTipText
                    Case 6
                        ToolTipText = "Machine Name from which Connection is based"
                        HeaderText = ToolTipText
                    Case 5
                        ToolTipText = "Application Making Connection"
                        HeaderText = ToolTipText
                    Case 4
                        ToolTipText = "Database that the Connection is Using"
                        HeaderText = ToolTipText
                    Case 3
                        ToolTipText = "Login Used"
                        HeaderText = ToolTipText
                    Case 2
                        ToolTipText = "SQL Command being Used \ Total amount of time the SPID has to wait (Seconds)"
                        HeaderText = ToolTipText
                    Case 1
                        ToolTipText = "SPID causing the Block, 0 = No Block"
                        HeaderText = ToolTipText
                    Case 0
                        ToolTipText = "SQL Process ID for this Connection"
                        HeaderText = ToolTipText
                End Select
                With StatusBar1
                    .Panels(0).Text = ToolTipText
                    .Panels(0).ToolTipText = HeaderText
                    .BackColor = Color.DarkGreen
                End With
            End With
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A right-click on a row header or a cell, with at least one row selected, opens Common's kill
    ''' menu for the selection; the menu is given tmrScan and tbPause.
    ''' </summary>
    Private Sub ucGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ucGrid.MouseUp
        Try
            If Not (ucGrid.DataSource Is Nothing) Then
                Dim hti As DataGridView.HitTestInfo = ucGrid.HitTest(e.X, e.Y)
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    ' Terminate runs its KILL through Common's connection fields, so they are set to
                    ' this window's server and login before the menu opens.
                    Common.sSRX = sServer
                    Common.sUIDx = sLoginName
                    Common.sPWDX = sPasswordString
                    Common.nt = mUseWinNT
                    Select Case hti.Type
                        Case DataGridViewHitTestType.RowHeader
                            If GetSelectedRows(ucGrid).Count > 0 Then
                                Common.KillMenuSetup(ucGrid, e.X, e.Y, Me.tmrScan, Me.tbPause)
                            End If
                        Case Windows.Forms.DataGridViewHitTestType.Cell
                            If GetSelectedRows(ucGrid).Count > 0 Then
                                Common.KillMenuSetup(ucGrid, e.X, e.Y, Me.tmrScan, Me.tbPause)
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Passes the grid itself, as displayed, rather than SuperTable.
    ''' </summary>
    Private Sub tbEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEmail.Click
        If ucGrid.RowCount > 0 Then
            If Not (ucGrid.DataSource Is Nothing) Then
                mEmail.SendTheDamnEmailNew(ucGrid, tempCaption)
            Else
                MsgBox("Unable to define DataSet", MsgBoxStyle.Exclamation, "Process Error")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves SuperTable, which holds every scanned row whatever the filter; backslashes in the
    ''' server name become ~ in the name passed on.
    ''' </summary>
    Private Sub tbSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSaveAs.Click
        If ucGrid.RowCount > 0 Then
            If Not (ucGrid.DataSource Is Nothing) Then
                Common.SaveMeNew(SuperTable, "[" & tempCaption & "]", Replace("[" & sServer & "]", "\", "~"))
            Else
                MsgBox("Unable to define DataSet", MsgBoxStyle.Exclamation, "Process Error")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Turns wait-time recording on or off, stores the choice in My.Settings.writeWTinfo and swaps
    ''' the check image. Switching on starts a new log name and warns when
    ''' Common.CountUserConnWindows reports more than one window. Switching off, once a log name
    ''' exists, passes the file to mHTML.GenWT_Report if it was written.
    ''' </summary>
    Private Sub tbThreshold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbThreshold.Click
        Try
            If tbThreshold.CheckState = CheckState.Checked Then
                Dim sImage As Image = My.Resources.imgChecked.ToBitmap
                tbThreshold.Image = sImage
                ' *********** Are there any other servers being monitored with Blocking Checkbox being checked
                If Common.CountUserConnWindows(frmMain) > 1 Then
                    MsgBox("Warning! Monitoring more than one SQL Server with the User Connections window while recording Wait Time can SERIOUSLY degrade performance.", MsgBoxStyle.Exclamation, "Warning!")
                End If
                My.Settings.writeWTinfo = True
                My.Settings.Save()
            Else
                Dim sImage As Image = My.Resources.imgUnChecked.ToBitmap
                tbThreshold.Image = sImage
                My.Settings.writeWTinfo = False
                My.Settings.Save()
            End If
            If My.Settings.writeWTinfo Then
                blnWriteBlockingInfo = True
                blnFirstLoad = False
                WT_FileName = GenerateFileDateName(sServer.ToString())
                iCount = 0
            Else
                blnWriteBlockingInfo = False
                'Is there something left over to be written
                If Not blnFirstLoad Then
                    If System.IO.File.Exists(Common.sAppPAth & "\XMLHold\" & WT_FileName) Then
                        mHTML.GenWT_Report(Common.sAppPAth & "\XMLHold\" & WT_FileName)
                    End If
                End If
                iCount = 0
            End If
        Catch ex As System.IO.FileNotFoundException
            If Err.Number <> 0 Then
                ErrHandler(1961, "tbThreshold_Click: File Not Found", System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Toggles polling. Pausing shows the running icon with the Start tooltip and adds PAUSED! to
    ''' the caption. Resuming shows the paused icon and resets the caption, and its row count
    ''' returns on the next tick. The Exit Sub after pausing keeps the second test from undoing the
    ''' pause at once.
    ''' </summary>
    Private Sub tbPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPause.Click
        Try
            If tmrScan.Enabled = True Then
                tmrScan.Enabled = False
                Dim sImage As Image = Image.FromFile(Common.sAppPAth & "/images/servicerunning.ico")
                tbPause.Image = sImage
                tbPause.ToolTipText = "Start"
                Me.Text = Me.Text & " PAUSED!"
                Exit Sub
            End If
            If tmrScan.Enabled = False Then
                tmrScan.Enabled = True
                tmrScan.Start()
                Dim sImage As Image = Image.FromFile(Common.sAppPAth & "/images/servicepaused.ico")
                tbPause.Image = sImage
                tbPause.ToolTipText = "Pause"
                Me.Text = sServer.ToString() & ":User Connections"
                Exit Sub
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod().Name.ToString())
            End If
        End Try
    End Sub
End Class
