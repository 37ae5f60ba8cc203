Imports Dramevio

Public Class StartTests

    <Fact>
    Public Sub Splash_shows_the_main_window_and_closing_it_ends_the_program()
        ' WatchDialogs clears Messages first, so the final Assert.Empty only counts boxes raised
        ' during this test.
        Ui.WatchDialogs()
        Dim splash As frmSplash = Dramevio.My.MyProject.Forms.frmSplash
        splash.Show()
        ' PumpUntil runs the message loop for up to 8000 ms and returns true as soon as the main
        ' window is visible.
        Assert.True(Ui.PumpUntil(Function() Dramevio.My.MyProject.Forms.frmMain.Visible, 8000))
        Assert.False(splash.Visible)
        Dim main As frmMain = Dramevio.My.MyProject.Forms.frmMain
        Assert.True(main.IsMdiContainer)
        Assert.NotNull(Common.arrChildren)
        main.Close()
        ' Pumping lets the main window's close messages run before the splash is checked for
        ' disposal.
        Ui.Pump(300)
        Assert.True(splash.IsDisposed)
        Assert.Empty(Ui.Messages)
    End Sub
End Class
