''' <summary>
''' Each row in arrSelectedRows is converted with CInt and passed to KillSPID, and the result is
''' sent to QueryString. Then a stopped timer is started and the button switches to a pause icon and
''' tooltip. Both write-only properties must be set before the first click, because the handler uses
''' the timer and the button directly.
''' </summary>
Module TerminateSPID
    Private mTimerX As Timer
    Private mButton As ToolStripButton

    Friend WithEvents mnuKill As New MenuItem("Terminate")

    Public WriteOnly Property TheButton() As ToolStripButton
        Set(ByVal value As ToolStripButton)
            mButton = value
        End Set
    End Property
    Public WriteOnly Property TheTimer() As Timer
        Set(ByVal value As Timer)
            mTimerX = value
        End Set
    End Property
    Friend Sub mnuKill_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuKill.Click
        Try
            Dim sX As String = String.Empty

            ' A row that CInt cannot convert throws, which ends the loop early and skips the timer
            ' step.
            For Each o As Object In arrSelectedRows
                sX = KillSPID(CInt(o))
                QueryString("KillSpid", sX, "x", 30)
            Next

            ' If the timer is already running, the button's icon and tooltip are left unchanged.
            If Not mTimerX.Enabled Then
                mTimerX.Enabled = True
                mTimerX.Start()
                Dim myImage As Image = Image.FromFile(sAppPAth + "/images/servicepaused.ico")
                ' The icon it replaces is disposed, which also releases its file.
                Dim oldImage As Image = mButton.Image
                mButton.Image = myImage
                If oldImage IsNot Nothing Then oldImage.Dispose()
                mButton.ToolTipText = "Pause"
            End If

        Catch ex As Exception
            ' Error numbers 0 and 6160 are swallowed silently; any other number goes to ErrHandler
            ' with this method's name.
            Select Case Err.Number
                Case 0
                Case 6160
                Case Else
                    If Not Err.Number = 0 Then
                        ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                    End If
            End Select
        End Try
    End Sub
End Module
