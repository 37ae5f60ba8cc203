Public Class frmScript

    Public Sub New(ByVal sqlText As String)
        MyBase.New()
        InitializeComponent()
        txtScript.Text = sqlText
        txtScript.Select(0, 0)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
