Public Class frmStatus

    Public Sub New(ByVal max As Integer)
        MyBase.New()
        InitializeComponent()
        ProgressBar1.Maximum = max
    End Sub

    ' The long-running loops read Common.blnCancel between steps.
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Common.blnCancel = True
    End Sub
End Class
