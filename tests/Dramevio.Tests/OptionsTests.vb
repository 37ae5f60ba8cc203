Imports Dramevio

Public Class OptionsTests

    <Fact>
    Public Sub Saved_options_and_keywords_come_back_when_options_open_again()
        Ui.WatchDialogs()
        File.Delete(Path.Combine(Common.sAppPAth, "words.txt"))
        Dim frm As New frmOptions
        frm.Show()
        Ui.Pump(200)
        frm.chkActivateEmail.Checked = True
        frm.txtSMTP.Text = "127.0.0.1"
        frm.txtPort.Text = "2525"
        frm.txtFrom.Text = "dba@example.com"
        frm.chkDriveSpace.Checked = True
        frm.txtDriveSpace.Text = "750"
        frm.txtSendTo.Text = "oncall@example.com"
        frm.txtBlockThreshold.Text = "3"
        Dim words As DataTable = CType(frm.DataGrid1.DataSource, DataTable)
        words.Rows(0)("Word") = "DROP"
        words.Rows.Add("TRUNCATE", True)
        frm.btnSave.PerformClick()
        Ui.Pump(300)
        Assert.True(Ui.Said("Options Saved"), String.Join("|", Ui.Messages))
        frm.Close()

        Dim again As New frmOptions
        again.Show()
        Ui.Pump(200)
        Assert.Equal("127.0.0.1", again.txtSMTP.Text)
        Assert.Equal("2525", again.txtPort.Text)
        Assert.Equal("750", again.txtDriveSpace.Text)
        Assert.True(again.chkActivateEmail.Checked)
        Assert.True(again.chkDriveSpace.Checked)
        Assert.Equal("oncall@example.com", again.txtSendTo.Text)
        Dim back As DataTable = CType(again.DataGrid1.DataSource, DataTable)
        Assert.Equal(2, back.Rows.Count)
        Assert.Equal("TRUNCATE", back.Rows(1)("Word"))
        Assert.True(CBool(back.Rows(1)("Exact Match")))
        again.Close()
    End Sub

    <Fact>
    Public Sub Restore_defaults_resets_the_values_and_backup_reports_a_missing_key()
        Ui.WatchDialogs()
        Dim frm As New frmOptions
        frm.Show()
        Ui.Pump(200)
        frm.txtPort.Text = "2525"
        frm.txtDriveSpace.Text = "750"
        frm.btnDefaults.PerformClick()
        Assert.Equal("25", frm.txtPort.Text)
        Assert.Equal("500", frm.txtDriveSpace.Text)
        Assert.Equal(1, CType(frm.DataGrid1.DataSource, DataTable).Rows.Count)
        frm.btnBackupOpt.PerformClick()
        Ui.Pump(300)
        Assert.True(Ui.Said("Key not found"), String.Join("|", Ui.Messages))
        frm.Close()
    End Sub
End Class
