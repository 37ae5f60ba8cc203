Imports System.Drawing
Imports System.Reflection
Imports Dramevio

Public Class OptionsTests

    <Fact>
    Public Sub Saved_options_and_keywords_come_back_when_options_open_again()
        Ui.WatchDialogs()
        ' With no keyword file left from an earlier run, the grid starts from a single row.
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
        ' Percentages as a user whose decimal separator is a comma types them (Options works in en-US).
        frm.chkUserActivity.Checked = True
        ' Options must read the comma as a decimal separator, so "50,5" is read as 50.5 and "75,5"
        ' as 75.5.
        frm.txtUserActivity.Text = "50,5"
        frm.chkOverAll.Checked = True
        frm.txtWorkLoad.Text = "75,5"
        Dim words As DataTable = CType(frm.DataGrid1.DataSource, DataTable)
        words.Rows(0)("Word") = "DROP"
        ' Each added row has a keyword and an Exact Match value of False.
        words.Rows.Add("xp_cmdshell", False)
        words.Rows.Add("TRUNCATE", False)
        ' Each click toggles the Exact Match flag. Row 0 and row 2 end as True. Row 1 is clicked
        ' twice and goes back to False, as the saved file expects.
        ClickExactMatch(frm.DataGrid1, 0)
        ClickExactMatch(frm.DataGrid1, 2)
        ClickExactMatch(frm.DataGrid1, 1)
        ClickExactMatch(frm.DataGrid1, 1)
        frm.btnSave.PerformClick()
        Ui.Pump(300)
        Assert.True(Ui.Said("Options Saved"), String.Join("|", Ui.Messages))
        ' Each keyword is saved as word~flag on its own line, in grid order.
        Assert.Equal({"DROP~True", "xp_cmdshell~False", "TRUNCATE~True"}, File.ReadAllLines(Path.Combine(Common.sAppPAth, "words.txt")))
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
        ' The percentages come back as whole numbers: 50.5 as 50 and 75.5 as 76. Both results fit
        ' rounding half to the nearest even number.
        Assert.Equal("50", again.txtUserActivity.Text)
        Assert.Equal("76", again.txtWorkLoad.Text)
        Dim back As DataTable = CType(again.DataGrid1.DataSource, DataTable)
        Assert.Equal({True, False, True}, back.Rows.Cast(Of DataRow)().Select(Function(r) CBool(r("Exact Match"))).ToArray())
        ' The first row's tick is drawn as the third's (rows of the same colour).
        Assert.Equal(CellPixels(again.DataGrid1, 2), CellPixels(again.DataGrid1, 0))
        ' Enter saves an edited value.
        again.txtDriveSpace.Text = "800"
        ' ProcessDialogKey is protected on Form, so it is called through reflection, as if Enter
        ' had reached the form.
        GetType(Form).GetMethod("ProcessDialogKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(again, New Object() {Keys.Enter})
        Ui.Pump(300)
        ' Enter must also store the typed value in the settings, not only in the text box.
        Assert.Equal(800, Dramevio.My.MySettings.Default.thDriveSpace)
        again.Close()
    End Sub

    ''' <summary>A mouse click on a row's Exact Match cell, as the grid receives it.</summary>
    Private Sub ClickExactMatch(ByVal grid As DataGrid, ByVal row As Integer)
        ' Column 1 is the Exact Match column.
        Dim cell As Rectangle = grid.GetCellBounds(row, 1)
        ' The click lands in the middle of the cell. For example, a cell at X 100 with width 40
        ' gets its click at x = 120.
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2, 0)
        For Each name As String In {"OnMouseDown", "OnMouseUp"}
            ' OnMouseDown and OnMouseUp are protected on Control, so reflection calls them. The
            ' order matches a real click.
            GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {e})
        Next
        Ui.Pump(50)
    End Sub

    ''' <summary>
    ''' Each pixel of the Exact Match cell in the given row is joined as an ARGB integer, so two
    ''' cells with the same drawing give the same string.
    ''' </summary>
    Private Function CellPixels(ByVal grid As DataGrid, ByVal row As Integer) As String
        Dim cell As Rectangle = grid.GetCellBounds(row, 1)
        Using shot As New Bitmap(grid.Width, grid.Height)
            ' The whole grid is drawn, and only the cell's rectangle is read from the drawing.
            ' Right and Bottom are exclusive, which is why each loop stops one pixel short.
            grid.DrawToBitmap(shot, New Rectangle(Point.Empty, grid.Size))
            Dim pixels As New System.Text.StringBuilder
            For y As Integer = cell.Top To cell.Bottom - 1
                For x As Integer = cell.Left To cell.Right - 1
                    pixels.Append(shot.GetPixel(x, y).ToArgb()).Append(" ")
                Next
            Next
            Return pixels.ToString()
        End Using
    End Function

    <Fact>
    Public Sub Restore_defaults_resets_the_values_and_backup_reports_a_missing_key()
        Ui.WatchDialogs()
        Dim frm As New frmOptions
        frm.Show()
        Ui.Pump(200)
        frm.txtPort.Text = "2525"
        frm.txtDriveSpace.Text = "750"
        ' The defaults are port 25, drive space 500 and a single keyword row.
        frm.btnDefaults.PerformClick()
        Assert.Equal("25", frm.txtPort.Text)
        Assert.Equal("500", frm.txtDriveSpace.Text)
        Assert.Equal(1, CType(frm.DataGrid1.DataSource, DataTable).Rows.Count)
        ' No backup key is set, so a backup attempt should report that the key was not found.
        frm.btnBackupOpt.PerformClick()
        Ui.Pump(300)
        Assert.True(Ui.Said("Key not found"), String.Join("|", Ui.Messages))
        frm.Close()
    End Sub
End Class
