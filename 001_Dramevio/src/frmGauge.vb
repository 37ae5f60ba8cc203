' Shows how busy one SQL Server is as three gauges (CPU, memory, I/O) that a timer refreshes. The
' constructor stores the server, login, password and auth flag. Load builds the connection string
' and starts Timer1. Each tick calls SetGaugeValues, which runs the BusyGauge1 query with this
' window's credentials, clamps each value to 0..100, and hands the values to the speed controls
' and the Paint labels through shared fields. A query failure stops Timer1 and starts tmrClose,
' which counts down in the title and then closes the form; Closing and Disposed both remove the
' window's tag from Common's child list.
Option Strict On
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports speed

Public Class frmGauge
    ''' <summary>
    ''' Set once in the constructor; Load reads them for the connection string, and every tick
    ''' passes them to QueryString.
    ''' </summary>
    Private sServer As String = String.Empty
    Private sLoginName As String = String.Empty
    Private sPasswordString As String = String.Empty
    Private WinAuth As Boolean
    ''' <summary>
    ''' tmrClose_Tick decrements before it displays, so the title runs 5, 4, 3, 2, 1, 0, matching
    ''' the "Closing in 5" set on failure, and the form closes on the sixth tick.
    ''' </summary>
    Dim GphKillSwitch As Integer = 6
    Dim arrDT As New ArrayList
    ''' <summary>
    ''' Latest readings, kept in 0..100 by SetGaugeValues and read by the speed controls and the
    ''' three Paint handlers that print them in the labels.
    ''' </summary>
    Dim iIO As Long = 0
    Dim iMem As Long = 0
    Dim iCPU As Long = 0

    ''' <summary>
    ''' An empty server logs, warns and calls Close. A missing login (without Windows auth) or a
    ''' missing title only logs and warns, and construction carries on.
    ''' </summary>
    Public Sub New(ByVal mTag As String, ByVal s As String, ByVal u As String, ByVal p As String, ByVal n As Boolean, ByVal title As String)
        Me.Hide()

        If s Is Nothing OrElse s.Length = 0 Then
            mxErrorHandler.WriteToErrorLog("Gauge Error:Input param is null, srv= " & s)
            MsgBox("Server is null. Input param is null, please send the ErrorLog.txt located in the install folder of this app to; support@vendor.example")
            Me.Close()
        End If

        'login name can only be null if WinAuth is selected
        If Not n Then
            ' In VB, "= Nothing" on a String is also true for an empty string, so a blank login is
            ' reported as well.
            If u = Nothing Then
                mxErrorHandler.WriteToErrorLog("Gauge Error:Input param is null, UID= " & u)
                MsgBox("Login is null. Input param is null, please send the ErrorLog.txt located in the install folder of this app to; support@vendor.example")
            End If
        End If

        If n Then
            If Not n Then
                mxErrorHandler.WriteToErrorLog("Gauge Error:Input param is null, UseWinAuth= " & n.ToString)
                MsgBox("UseWinAuth is null. Input param is null, please send the ErrorLog.txt located in the install folder of this app to; support@vendor.example")
            End If
        End If
        ' As with the login, an empty title counts as Nothing here.
        If title = Nothing Then
            mxErrorHandler.WriteToErrorLog("Gauge Error:Input param is null, title= " & title)
            MsgBox("title is null. Input param is null, please send the ErrorLog.txt located in the install folder of this app to; support@vendor.example")
        End If

        InitializeComponent()
        'setting the location here, will make sure that its always loaded in the first position
        'this is to to overcome centerscreen issues when opening from the tray
        Me.Location = New Point(0, 0)

        'mTag represents a unique Tag which gets set with each call to this form
        Me.Tag = mTag

        ' The caption is built from the server name, so open gauge windows can be told apart by
        ' server.
        Me.Text = s & " (Percentage of Resources Used)"

        sServer = s
        sLoginName = u
        sPasswordString = p
        WinAuth = n

        ' Double buffering with user and WM_PAINT-only painting keeps the gauges from flickering
        ' when Resize invalidates the form.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.UpdateStyles()

    End Sub

   
    ''' <summary>
    ''' Runs after Closing has already removed the tag. CleanWindowTag clears arrChildren at a child
    ''' count of at most 1, where Closing uses at most 0.
    ''' </summary>
    Private Sub frmGauge_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        CleanWindowTag()
    End Sub

    Private Sub frmGauge_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Timer1.Enabled = True
            If WinAuth Then
                ' Windows authentication carries no user or password, and both branches open in
                ' master.
                Me.cnn.ConnectionString = "integrated security=SSPI;data source=" & sServer & ";persist security info=False;Application Name=SQL Monitoring By Sample Vendor;initial catalog=master;Workstation ID=SQL Monitoring By Sample Vendor"
            Else
                ' With SQL authentication, the stored login and password go into the string as
                ' given.
                Me.cnn.ConnectionString = "password=" & sPasswordString & ";user id=" & sLoginName & ";data source=" & sServer & ";Application Name=SQL Monitoring By Sample Vendor;persist security info=False;initial catalog=master;Workstation ID=SQL Monitoring By Sample Vendor"
            End If
            Me.Visible = True
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try

    End Sub

    Private Sub frmGauge_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Try
            ' A minimized form has nothing to show, so the repaint is skipped until it is
            ' restored.
            If Me.WindowState <> FormWindowState.Minimized Then
                Me.Invalidate()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try

    End Sub

    Private Sub frmGauge_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' The tree is reset to its root before the tag is removed, and reset again once no
            ' child windows remain.
            Common.SetActiveNodeToRoot()
            Common.ManageChildTag(Me.Tag.ToString, Common.ChildAction.RemoveFromChildrenArray)
            If Common.CountChildWindows(frmMain) <= 0 Then
                Common.SetActiveNodeToRoot()
                Common.arrChildren.Clear()
            End If
            arrDT.Clear()
            arrDT = Nothing
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Rechecked on every tick, so a change to the useemail setting reaches the threshold
            ' button within one interval.
            If My.Settings.useemail Then
                tbEnable.Enabled = True
            Else
                tbEnable.Enabled = False
            End If
            SetGaugeValues()
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Removes this window's tag, reselects the parent node, and empties the shared child list when
    ''' at most one child window is counted.
    ''' </summary>
    Private Sub CleanWindowTag()
        Try
            Common.ManageChildTag(Me.Tag.ToString, Common.ChildAction.RemoveFromChildrenArray)
            Common.SelectParentNode()
            If Common.CountChildWindows(frmMain) <= 1 Then
                Common.arrChildren.Clear()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.ToString, MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ' Capture the image of the form. 
    Private Function GetFormImage() As Bitmap
        Dim g As Graphics = Nothing
        Dim mg As Graphics = Nothing
        Try
            g = Me.CreateGraphics()
            ' The bitmap takes its resolution from the screen Graphics and the size of the client
            ' area only, so borders and the title bar are left out.
            Dim bmp As New Bitmap(ClientSize.Width, ClientSize.Height, g)
            mg = Graphics.FromImage(bmp)
            ' Both device contexts are held only for the BitBlt. They are released before the
            ' Finally disposes the Graphics objects, and the caller owns the returned bitmap.
            Dim dc1 As IntPtr = mg.GetHdc()
            Dim dc2 As IntPtr = g.GetHdc()
            safeNativeMethods.BitBlt(dc1, 0, 0, ClientSize.Width, ClientSize.Height, dc2, 0, 0, safeNativeMethods.TernaryRasterOperations.SRCCOPY)
            g.ReleaseHdc(dc2)
            mg.ReleaseHdc(dc1)
            Return bmp
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return Nothing
        Finally
            ' Disposing a Graphics also releases a device context it still holds after a failure.
            If mg IsNot Nothing Then mg.Dispose()
            If g IsNot Nothing Then g.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Opens the connection only when it reports Closed, so an unreachable server throws here and
    ''' goes to the catch blocks that start the countdown.
    ''' </summary>
    Private Sub SetGaugeValues()
        Try
            If cnn.State = ConnectionState.Closed Then
                cnn.Open()
            End If
            Dim dstCT As New DataSet
            ' This window's own server and login, not the module's, which follow the main window.
            dstCT = QueryString("gauge", ReadSQLScript("BusyGauge1.sql", "srv"), "master", 30, sServer, sLoginName, sPasswordString, WinAuth)

            ' With no data set, table or row, all three readings become 0. The Finally still runs,
            ' so the gauges drop to zero.
            If dstCT Is Nothing OrElse dstCT.Tables.Count <= 0 OrElse dstCT.Tables(0).Rows.Count <= 0 Then
                iCPU = 0
                iMem = 0
                iIO = 0
                Exit Sub
            End If

            ' Columns 0, 1 and 2 are taken as CPU, memory and I/O. With several rows the last one
            ' wins, and DBNull counts as 0. CLng rounds half to even, so 42.5 gives 42 and 42.6
            ' gives 43.
            For Each row As DataRow In dstCT.Tables(0).Rows
                If IsDBNull(row(0)) Then
                    iCPU = 0
                Else
                    iCPU = CLng(row(0))
                End If
                If IsDBNull(row(1)) Then
                    iMem = 0
                Else
                    iMem = CLng(row(1))
                End If
                If IsDBNull(row(2)) Then
                    iIO = 0
                Else
                    iIO = CLng(row(2))
                End If
            Next

            If Not dstCT Is Nothing Then
                dstCT.Dispose()
                dstCT = Nothing
            End If

            If IsDBNull(iCPU) Then
                iCPU = 0
            ElseIf CInt(iCPU) < 0 Then
                iCPU = 0
            End If
            If IsDBNull(iMem) Then
                iMem = 0
            ElseIf CInt(iMem) < 0 Then
                iMem = 0
            End If
            If IsDBNull(iIO) Then
                iIO = 0
            ElseIf CInt(iIO) < 0 Then
                iIO = 0
            End If
            ' Clamps to 0..100, so -5 becomes 0 and 130 becomes 100. A value beyond the Int32
            ' range makes CInt throw and lands in the OverflowException handler.
            If CInt(iCPU) > 100 Then
                iCPU = 100
            End If
            If CInt(iMem) > 100 Then
                iMem = 100
            End If
            If CInt(iIO) > 100 Then
                iIO = 100
            End If
        Catch ex As OverflowException
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As DivideByZeroException
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Data.SqlClient.SqlException
            If Err.Number <> 0 Then
                Me.Text = "Connection Lost! Closing in 5"
                Timer1.Enabled = False
                tbEnable.Enabled = False
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
                tmrClose.Enabled = True
                tmrClose.Start()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Me.Text = "Connection Lost! Closing in 5"
                Timer1.Enabled = False
                tbEnable.Enabled = False
                ' This error number is logged under a fixed code, with a connection-lost message
                ' tagged with GetFinalValue.
                If Err.Number = 5 Then
                    mxErrorHandler.ErrHandler(3743, "SQL SPY Error: Connection Lost " & ex.Message, MethodBase.GetCurrentMethod.Name.ToString & ":GetFinalValue")
                Else
                    mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
                End If
                tmrClose.Enabled = True
                tmrClose.Start()
            End If
        Finally
            ' Runs on every path, including the early Exit Sub, so the gauges show the latest
            ' clamped values or zeros.
            Me.speedCPU.Speed = iCPU
            Me.speedMem.Speed = iMem
            Me.speedIO.Speed = iIO
        End Try

    End Sub

    Private Sub tbCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbCopy.Click
        Try
            ' When GetFormImage returns Nothing, SetDataObject throws, so the failure is logged by
            ' the Catch instead of showing the success message.
            Clipboard.SetDataObject(Me.GetFormImage())
            If Err.Number = 0 Then
                MsgBox("Image copied to clipboard", MsgBoxStyle.Information, mInfoMessageTitle)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        Try
            GphKillSwitch = GphKillSwitch - 1
            Me.Text = "Connection Lost! Closing in " & GphKillSwitch
            ' The countdown ends at exactly 0. Close is called first and the tree is reset to root
            ' afterwards.
            If GphKillSwitch = 0 Then
                tmrClose.Enabled = False
                Me.Close()
                Common.SetActiveNodeToRoot()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub tbEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEnable.Click
        Try
            ' The Tag toggles case-insensitively. "r" switches to the checked image and "s", and
            ' any other tag switches to the unchecked image and "r". A Nothing tag throws on
            ' ToString and is only logged.
            If String.Compare(tbEnable.Tag.ToString, "r", True) = 0 Then
                Dim imgTranslist As Image = My.Resources.imgChecked.ToBitmap
                tbEnable.Image = imgTranslist
                tbEnable.ToolTipText = "Threshold Monitoring Disabled"
                tbEnable.Tag = "s"
            Else
                Dim imgTranslist As Image = My.Resources.imgUnChecked.ToBitmap
                tbEnable.Image = imgTranslist
                tbEnable.ToolTipText = "Threshold Monitoring Enabled"
                tbEnable.Tag = "r"
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub speedCPU_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles speedCPU.Paint
        ' A failing drawing call is skipped rather than thrown, and the font is still disposed.
        On Error Resume Next
        Dim g As Graphics = e.Graphics
        g.CompositingQuality = Drawing2D.CompositingQuality.Default
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        'setting the location of the String that we are drawing, relative to "g," which has the x and y coordinates. 
        Dim x As Single = -23
        Dim y As Single = 50
        Dim f As New Font("VERDANA", 8, FontStyle.Regular, GraphicsUnit.Point)
        g.DrawString("CPU (" & iCPU.ToString & ")", f, Brushes.Yellow, x, y)
        f.Dispose()
    End Sub

    Private Sub speedIO_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles speedIO.Paint
        On Error Resume Next
        Dim g As Graphics = e.Graphics
        g.CompositingQuality = Drawing2D.CompositingQuality.Default
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        'setting the location of the String that we are drawing, relative to "g," which has the x and y coordinates. 
        Dim x As Single = -19
        Dim y As Single = 50
        Dim f As New Font("VERDANA", 8, FontStyle.Regular, GraphicsUnit.Point)
        g.DrawString("I/O (" & iIO.ToString & ")", f, Brushes.Yellow, x, y)
        f.Dispose()
    End Sub

    Private Sub speedMem_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles speedMem.Paint
        On Error Resume Next
        Dim g As Graphics = e.Graphics
        g.CompositingQuality = Drawing2D.CompositingQuality.Default
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        'setting the location of the String that we are drawing, relative to "g," which has the x and y coordinates. 
        Dim x As Single = -35
        Dim y As Single = 50

        Dim f As New Font("VERDANA", 8, FontStyle.Regular, GraphicsUnit.Point)
        g.DrawString("Memory (" & iMem.ToString & ")", f, Brushes.Yellow, x, y)
        f.Dispose()
    End Sub

End Class
