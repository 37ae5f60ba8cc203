Imports Dramevio

Public Class RegisterTests

    <Fact>
    Public Sub Saving_a_server_that_does_not_answer_reports_the_connection_error()
        Ui.WatchDialogs()
        Dim frm As New registersql
        frm.Show()
        Ui.Pump(200)
        frm.chkWinAuth.Checked = False
        frm.txtServer.Text = "127.0.0.1,1"
        frm.txtUID.Text = "sa"
        frm.txtPassword.Text = "secret"
        frm.btnSave.PerformClick()
        Ui.Pump(300)
        Assert.True(Ui.Said("Connect"), String.Join("|", Ui.Messages))
        Assert.DoesNotContain("127.0.0.1,1", frm.ListBox1.Items.Cast(Of String)())
        frm.Close()
    End Sub
End Class
