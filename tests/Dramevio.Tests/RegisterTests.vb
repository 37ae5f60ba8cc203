Imports Dramevio

Public Class RegisterTests

    <Fact>
    Public Sub Saving_a_server_that_does_not_answer_reports_the_connection_error()
        Ui.WatchDialogs()
        Dim frm As New registersql
        frm.Show()
        Ui.Pump(200)
        frm.chkWinAuth.Checked = False
        ' In host,port form this is port 1 on the local machine.
        frm.txtServer.Text = "127.0.0.1,1"
        frm.txtUID.Text = "sa"
        frm.txtPassword.Text = "secret"
        frm.btnSave.PerformClick()
        Ui.Pump(300)
        ' Any message containing "Connect" satisfies the check.
        Assert.True(Ui.Said("Connect"), String.Join("|", Ui.Messages))
        ' A server that fails to connect must not be added to the list.
        Assert.DoesNotContain("127.0.0.1,1", frm.ListBox1.Items.Cast(Of String)())

        ' Again with the error log unwritable (a folder in its place): the error and the failed
        ' write show once each. (A timer frees the log after a few boxes, ending an endless retry.)
        Dim shown As Integer = Ui.Messages.Count
        Dim log As String = Path.Combine(Common.sAppPAth, "ErrorLog.txt")
        ' Any existing log is set aside and put back in the Finally block.
        If File.Exists(log) Then File.Move(log, log & ".kept")
        ' A folder with the log's name makes every write to the file fail.
        Directory.CreateDirectory(log)
        Dim free As New Timer With {.Interval = 50}
        ' Past 10 messages the folder is removed, so a later write can succeed.
        AddHandler free.Tick, Sub() If Ui.Messages.Count > 10 AndAlso Directory.Exists(log) Then Directory.Delete(log)
        free.Start()
        Try
            Ui.Messages.Clear()
            frm.txtServer.Text = "127.0.0.1,1"
            frm.txtUID.Text = "sa"
            frm.txtPassword.Text = "secret"
            frm.btnSave.PerformClick()
            Ui.Pump(300)
            ' The count must be twice the first run's count. For example, with shown = 1 the
            ' connection error and the failed write give 2.
            Assert.True(Ui.Messages.Count = 2 * shown, String.Join("|", Ui.Messages))
        Finally
            free.Stop()
            ' If the timer removed the folder, a log file may have been written in its place, and
            ' it is deleted instead.
            If Directory.Exists(log) Then Directory.Delete(log) Else File.Delete(log)
            If File.Exists(log & ".kept") Then File.Move(log & ".kept", log)
        End Try
        frm.Close()
    End Sub

    <Fact>
    Public Sub Closing_with_an_empty_list_answered_yes_removes_the_list_and_closes()
        Ui.WatchDialogs()
        ' The list file's path is the app folder followed by the relative path from the settings.
        ' Its content is kept so it can be restored.
        Dim list As String = Common.sAppPAth & Dramevio.My.MySettings.Default.odregfilepath
        Dim kept As String = If(File.Exists(list), File.ReadAllText(list), Nothing)
        ' Yes to the box, in place of Ui's watcher (paused), which closes boxes unanswered.
        Dim watcher As Timer = Ui.mWatcher
        Dim yes As New Timer With {.Interval = 20}
        AddHandler yes.Tick, Sub()
                                 ' OpenForms is copied into an ArrayList first, because setting
                                 ' DialogResult can close a form while the loop runs.
                                 For Each f As Form In New ArrayList(Application.OpenForms)
                                     If f.GetType().Name.Contains("MessageBox") Then f.DialogResult = DialogResult.Yes
                                 Next
                             End Sub
        Dim frm As New registersql
        frm.Show()
        Ui.Pump(200)
        ' The watcher is stopped only after the form is shown, and is started again in Finally.
        watcher.Stop()
        yes.Start()
        Try
            ' The list is emptied, so Close must ask about removing the list file.
            frm.ListBox1.Items.Clear()
            frm.btnClose.PerformClick()
            Ui.Pump(100)
            ' Answering Yes must delete the file and close the form.
            Assert.False(File.Exists(list))
            Assert.True(frm.IsDisposed)
        Finally
            yes.Stop()
            watcher.Start()
            ' The saved content is written back, so later tests see the list they had before.
            If kept IsNot Nothing Then File.WriteAllText(list, kept)
            frm.Close()
        End Try
    End Sub
End Class
