' Shows free space per drive for one SQL Server in a grid, refreshes it on a background worker,
' and can email an alert when a drive falls to or below a configured threshold. The constructor
' stores the connection details and enables Timer1, and Load sets a one-second tick and arms an
' immediate first run. Each tick counts down and starts the worker when the count reaches zero,
' then runs CheckDriveSpace while the chkDS setting is on. DoWork calls RunQuery, and
' RunWorkerCompleted copies the returned DataSet into DSM_ds and binds it to DSMDG, which
' CheckDriveSpace then reads row by row.
Imports System.Data.SqlClient
Imports Dramevio.TeamAgile.Threading
Public Class frmDriveSpace

    Inherits System.Windows.Forms.Form
    Dim sServer As String = String.Empty
    Dim sLoginName As String = String.Empty
    Dim sPasswordString As String = String.Empty
    Dim mUseWinNT As Boolean = False
    ''' <summary>
    ''' Seconds left before the next refresh; with the one-second interval, each tick lowers it by
    ''' one, a run starts when it reaches 0, and the following tick puts it back to 60.
    ''' </summary>
    Dim iCounter As Integer = 60
    Private WithEvents mBkWorkerEx As New BackgroundWorkerEx
    Dim ssServer As String = String.Empty
    ''' <summary>
    ''' Result of the last lookup in arrDT, which is -1 when the drive and space pair has not been
    ''' alerted yet.
    ''' </summary>
    Dim iFound As Integer = 0

    ''' <summary>
    ''' Keys of alerts already sent, each "drive-free space", so an alert repeats only when a
    ''' drive's free-space value changes; the list is emptied once it passes 50 entries, after which
    ''' old alerts can be sent again.
    ''' </summary>
    Dim arrDT As New ArrayList

    ''' <summary>
    ''' Mirrors My.Settings.chkDS on every tick and, together with chkTH, decides whether
    ''' CheckDriveSpace sends alerts.
    ''' </summary>
    Dim blnCheckSpace As Boolean = False
    ''' <summary>
    ''' Set by Load so that the first tick starts a query at once instead of waiting out the
    ''' 60-second countdown.
    ''' </summary>
    Dim blnFirstTime As Boolean = False
    ''' <summary>
    ''' The DataSet the grid is bound to; RunWorkerCompleted replaces it with a copy of each new
    ''' result.
    ''' </summary>
    Dim DSM_ds As New DataSet

    ''' <summary>
    ''' mTag identifies this child window to ManageChildTag when it closes; s, u and p are the
    ''' server, login name and password used for every query.
    ''' </summary>
    Public Sub New(ByVal mTag As String, ByVal s As String, ByVal u As String, ByVal p As String)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Me.Location = New Point(0, 0)

        mBkWorkerEx.WorkerReportsProgress = True
        'Tell the control that it can (and should) report its progress
        '(so that RunWorkerCompleted knows whether it was successful or if it was canceled halfway).
        mBkWorkerEx.WorkerSupportsCancellation = True

        ' Both fields hold the same server name: ssServer feeds the window title, while sServer
        ' feeds the query, the alert text and the saved file name.
        ssServer = s
        sServer = s
        sLoginName = u
        sPasswordString = p
        mUseWinNT = nt

        Me.Text = "Drive Space Monitor\" & ssServer
        Me.Tag = mTag
        Timer1.Enabled = True
    End Sub

    #Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Column 0 of each grid row is read as the drive name and column 2 as its free space, which
    ''' CInt must be able to convert or the catch below handles it. Example: threshold 1000 and row
    ''' C with 800 gives key "C-800", which is new, so one email is sent and the key stored; the
    ''' next second's check skips it, and a later value of 790 makes a new key and a new email.
    ''' </summary>
    Private Sub CheckDriveSpace()
        Try

            Dim sDriveName As String
            Dim sDriveSpace As String
            Dim sTime As String
            Dim iThreshold As Integer
           

            ' Nothing is checked until a result has been bound and its table, named by the same
            ' "SPIDS" that RunQuery passes to QueryString, has rows.
            If DSMDG.DataSource Is Nothing OrElse DSM_ds.Tables("SPIDS").Rows.Count = 0 Then
                Exit Sub
            End If

            sTime = Now.ToLongDateString & " " & Now.ToLongTimeString

            iThreshold = My.Settings.thDriveSpace

            ' Alerts need both the checkbox ticked by the user and the chkDS setting, which sets
            ' blnCheckSpace.
            If chkTH.CheckState = CheckState.Checked And blnCheckSpace = True Then
                For r As Integer = 0 To DSMDG.RowCount - 1

                    sDriveName = DSMDG.Item(0, r).Value
                    sDriveSpace = DSMDG.Item(2, r).Value

                    iFound = arrDT.IndexOf(sDriveName & "-" & sDriveSpace)
                    If arrDT.Count = 0 OrElse iFound < 0 Then
                        If CInt(sDriveSpace) <= iThreshold Then
                            ThresholdEmail("SQL SPY Alert: (" & _
                                                sServer & ") Drive Space is below threshold", _
                                                sTime & _
                                                        vbCrLf & _
                                                        sServer & _
                                                        vbCrLf & " Drive: " & sDriveName & _
                                                        vbCrLf & _
                                                        "Free Space: " & sDriveSpace & _
                                                        vbCrLf & _
                                                        "Threshold: " & iThreshold)
                            arrDT.Add(sDriveName & "-" & sDriveSpace)
                            ' Caps the alert history so it cannot grow without bound on a
                            ' long-running window.
                            If arrDT.Count > 50 Then
                                arrDT.Clear()
                            End If
                        End If
                    End If

                Next
            End If
        Catch ex As Exception
            ' Err.Number is converted to Boolean here, so any non-zero error number is reported.
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Runs from Disposed: removes this window's tag from the child list, reselects the parent
    ''' node, and clears arrChildren once at most one child window remains.
    ''' </summary>
    Private Sub CleanWindowTag()
        Try
            ManageChildTag(Me.Tag.ToString, Common.ChildAction.RemoveFromChildrenArray)
            SelectParentNode()
            If CountChildWindows(frmMain) <= 1 Then
                arrChildren.Clear()
            End If
        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Both branches place the grid to the right of the toolbar and the checkbox just under the
    ''' grid, and differ only in the height margin. Example: a form 400 high with XP themes gives a
    ''' grid 335 high from top 4, so chkTH sits at 339; without themes the grid is 350 high.
    ''' </summary>
    Private Sub ResizeMe()
        Try
            If safeNativeMethods.isXPThemesEnabled = True Then
                With DSMDG
                    .Left = ToolStrip1.Left + ToolStrip1.Width
                    .Top = 4
                    .Width = Me.Width - ToolStrip1.Width - 13
                    .Height = Me.Height - 65
                End With

                With chkTH
                    .Left = DSMDG.Left + 2
                    .Top = DSMDG.Top + DSMDG.Height
                End With

            Else
                With DSMDG
                    .Left = ToolStrip1.Left + ToolStrip1.Width
                    .Top = 4
                    .Width = Me.Width - ToolStrip1.Width - 13
                    .Height = Me.Height - 50
                End With
                With chkTH
                    .Left = DSMDG.Left + 2
                    .Top = DSMDG.Top + DSMDG.Height
                End With
            End If

        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    Private Sub frmDriveSpace_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            CleanWindowTag()
            If Not mBkWorkerEx Is Nothing Then
                mBkWorkerEx.Dispose()
            End If
        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Like CleanWindowTag, but when no child windows remain the tree's active node goes back to
    ''' the root. The alert history is dropped here.
    ''' </summary>
    Private Sub frmDriveSpace_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ManageChildTag(Me.Tag.ToString(), Common.ChildAction.RemoveFromChildrenArray)
            If CountChildWindows(frmMain) <= 0 Then
                SetActiveNodeToRoot()
                arrChildren.Clear()
            End If

            arrDT.Clear()
            arrDT = Nothing

        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    Private Sub frmDriveSpace_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ResizeMe()
        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' blnCheckSpace is still False on first load, so chkTH starts disabled until the first tick
    ''' reads the chkDS setting.
    ''' </summary>
    Private Sub frmDriveSpace_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            DSMDG.Text = "Loading...."
            If blnCheckSpace = True Then
                chkTH.Enabled = True
            Else
                chkTH.Enabled = False
            End If

            Application.DoEvents()
            ResizeMe()
            blnFirstTime = True
            Timer1.Interval = 1000
            Timer1.Enabled = True

            ToolTip1.ToolTipTitle = "Filter Help"
            ToolTip1.ToolTipIcon = Common.ToolTipIcon
            ToolTip1.UseAnimation = True
            ToolTip1.UseFading = True
            ToolTip1.BackColor = ToolTipBackColor
            ToolTip1.ForeColor = ToolTipForeColor

        Catch ex As Exception
            ' Error number 5 is not reported from Load, unlike the other handlers.
            If Err.Number <> 0 And Err.Number <> 5 Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' On the first tick the worker starts at once and the countdown stays at 60. After that
    ''' iCounter falls to 0, a run starts on that tick, and the next tick resets it to 60, so runs
    ''' are about 61 seconds apart. Example: iCounter is 1, becomes 0, the check below starts the
    ''' worker, and the next tick sees 0 and sets 60.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            If blnFirstTime = True Then
                Me.Text = "Drive Space Monitor\" & ssServer

                blnFirstTime = False
                ' RunWorkerAsync throws if the worker is still running, so an overlapping start is
                ' skipped. A cancelled run leaves CancellationPending set until the next
                ' RunWorkerAsync clears it, so that flag does not block a start.
                If Not mBkWorkerEx.IsBusy Then
                    mBkWorkerEx.RunWorkerAsync()
                End If
            Else
                If iCounter <= 0 Then
                    iCounter = 60
                Else
                    iCounter -= 1
                End If
            End If
            If blnFirstTime = False AndAlso iCounter <= 0 Then
                If Not mBkWorkerEx.IsBusy Then
                    mBkWorkerEx.RunWorkerAsync()
                End If
            End If
            Application.DoEvents()
            ' Rewrites the whole title each second, which also removes any "Operation Cancelled"
            ' text appended by RunWorkerCompleted.
            Me.Text = "Drive Space Monitor\" & ssServer & "   Refresh in: " & iCounter.ToString
            ' The setting is read on every tick, so turning it on or off takes effect within a
            ' second; CheckDriveSpace runs each second, and arrDT keeps it from resending the same
            ' alert.
            If My.Settings.chkDS = True Then
                blnCheckSpace = True
                chkTH.Enabled = True
                CheckDriveSpace()
            Else
                blnCheckSpace = False
                chkTH.Enabled = False
            End If
        Catch ex As Exception
            ' Any error stops the timer and cancels the worker, so refreshing stays stopped until
            ' the pause button restarts the timer.
            If Err.Number Then
                Timer1.Enabled = False
                mBkWorkerEx.CancelImmediately()
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Emailing and saving both act only when the grid has rows.
    ''' </summary>
    Private Sub tbEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEmail.Click
        Try

            If DSMDG.RowCount > 0 Then
                SendTheDamnEmailNew(DSMDG, "Drive Space Monitor")
            End If
        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the timer; while paused, the button shows the running icon with a Start tooltip, and
    ''' the other branch swaps it back.
    ''' </summary>
    Private Sub tbPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPause.Click
        Try
            If Timer1.Enabled = True Then
                Timer1.Enabled = False

                ' The icon comes from the images folder under sAppPAth; a missing file is caught
                ' below and reported as error 1961.
                Dim bmp As System.Drawing.Image = Drawing.Image.FromFile(sAppPAth & "/images/servicerunning.ico")
                ' The icon it replaces is disposed, which also releases its file.
                Dim oldImage As System.Drawing.Image = tbPause.Image
                tbPause.Image = bmp
                If oldImage IsNot Nothing Then oldImage.Dispose()
                tbPause.ToolTipText = "Start"
                ' This suffix stays while the timer is stopped, because only a tick rewrites the
                ' title.
                Me.Text = Me.Text & " PAUSED!"
                Exit Sub
            End If

            If Timer1.Enabled = False Then
                Timer1.Enabled = True
                Timer1.Start()
                Dim bmp As System.Drawing.Image = Drawing.Image.FromFile(sAppPAth & "/images/servicepaused.ico")
                Dim oldImage As System.Drawing.Image = tbPause.Image
                tbPause.Image = bmp
                If oldImage IsNot Nothing Then oldImage.Dispose()
                tbPause.ToolTipText = "Pause"
            End If
        Catch ex As System.IO.FileNotFoundException
            If Err.Number Then
                ErrHandler(1961, "tbPause_Click: File Not Found", System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub tbSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSaveAs.Click
        Try

            If DSMDG.RowCount > 0 Then
                ' Backslashes in the server name are replaced, so "HOST\INST" is passed as
                ' "[HOST~INST]".
                SaveMeNew(DSMDG, "[Drive Space Monitor]", Replace("[" & sServer & "]", "\", "~"))
            End If

        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' e.Result is set before cancellation is checked; when Cancel is set, RunWorkerCompleted takes
    ''' its Cancelled branch and the result is not bound.
    ''' </summary>
    Private Sub mBkWorkerEx_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles mBkWorkerEx.DoWork
        Try
            e.Result = RunQuery()

            If mBkWorkerEx.CancellationPending Then
                e.Cancel = True
            End If
            Application.DoEvents()
        Catch ex As Threading.ThreadAbortException
            System.Threading.Thread.ResetAbort()
        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Exactly one branch runs: cancelled, failed (reported as error 7014545), or a non-null
    ''' DataSet that becomes the grid's new source; a null result leaves the grid as it was.
    ''' </summary>
    Private Sub mBkWorkerEx_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles mBkWorkerEx.RunWorkerCompleted
        Try
            Dim message As String

            If e.Cancelled Then
                Me.Text = Me.Text & "Operation Cancelled"
            ElseIf e.Error IsNot Nothing Then
                message = String.Format("An error occurred: {0}", e.Error.Message)
                ErrHandler(7014545, message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            ElseIf CType(e.Result, DataSet) IsNot Nothing Then

                ' The grid is bound to a copy, so the worker's next result does not touch the
                ' bound data.
                DSM_ds = CType(e.Result, DataSet).Copy
                ' Bind the DataGridView control to the DataTable.
                With DSMDG
                    .DataSource = DSM_ds
                    ' Only the first table of the result is shown in the grid.
                    .DataMember = DSM_ds.Tables(0).TableName
                End With
            End If
        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread: it reads the DriveSpace.sql script and runs it against master
    ''' with the stored server, login and authentication choice. On an exception it cancels the
    ''' worker and returns Nothing, so the grid keeps its previous data.
    ''' </summary>
    Private Function RunQuery() As DataSet
        Try
            ' When cancellation is pending no query runs, and whatever DSM_ds currently holds is
            ' returned. The query's result goes to a local, since this runs on the worker thread.
            Dim ds As DataSet = DSM_ds
            If Not mBkWorkerEx.CancellationPending Then
                Application.DoEvents()
                ds = QueryString("SPIDS", ReadSQLScript("DriveSpace.sql", "srv"), "master", _
                                                False, sServer, sLoginName, sPasswordString, mUseWinNT)
            End If

            Return ds
        Catch ex As Exception
            If Err.Number Then
                mBkWorkerEx.CancelImmediately()
                ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return Nothing
        End Try
    End Function
End Class
