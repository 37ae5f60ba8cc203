''' <summary>
''' Shows a splash screen that calls LoadAMX, keeps frmMain hidden, then reports staged progress
''' text on a 250 ms timer before showing frmMain. The load handler starts the timer. Each tick
''' redraws a status line near the form's bottom and raises pCounter by 10 until it passes 100. It
''' then stops the timer, hides the splash and shows frmMain.
''' </summary>
Public Class frmSplash
    ''' <summary>
    ''' Percentage for the status text; it steps 0, 10, …, 100, and reaching 110 ends the splash.
    ''' </summary>
    Private pCounter As Integer = 0

    Private Sub frmSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadAMX()
            frmMain.Visible = False

            With Timer1
                .Interval = 250
            End With
            Timer1.Enabled = True
        Catch ex As Exception
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Dim g As Graphics = Me.CreateGraphics
            Dim f As New Font("VERDANA", 12, FontStyle.Regular, GraphicsUnit.Point)
            Dim sStage As String = ""

            ' Ranges map values to stages, e.g. 30 and 40 show Initializing while 50 to 70 show
            ' Loading Tree; 110 matches no case and leaves sStage empty.
            Select Case pCounter
                Case Is <= 20
                    sStage = "Unpacking Files..." + pCounter.ToString + "%"
                Case 21 To 40
                    sStage = "Initializing Assemblies..." + pCounter.ToString + "%"
                Case 41 To 70
                    sStage = "Loading Tree..." + pCounter.ToString + "%"
                Case 71 To 100
                    sStage = "Validating Security..." + pCounter.ToString + "%"
            End Select

            g.DrawString("", f, Brushes.Black, CInt(Me.Width / 5), (Me.Height - 75))

            ' Repainting erases the previous tick's text, so the new label is not drawn over the
            ' old one.
            Me.Refresh()
            g.DrawString(sStage, f, Brushes.Black, CInt(Me.Width / 5), (Me.Height - 75))
            f.Dispose()

            If Not g Is Nothing Then
                g.Dispose()
                g = Nothing
            End If

            ' Twelve ticks of 250 ms, about three seconds, pass before pCounter reaches 110 and
            ' the main form appears.
            If pCounter >= 101 Then
                Timer1.Enabled = False

                Me.Hide()

                frmMain.Show()
            Else
                pCounter += 10
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then _
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        End Try
    End Sub
End Class
