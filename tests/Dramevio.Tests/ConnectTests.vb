Imports Dramevio

''' <summary>
''' Each test starts with Ui.WatchDialogs, so the messages the program shows during the test collect
''' in Ui.Messages, where the assertions read them back.
''' </summary>
Public Class ConnectTests

    <Fact>
    Public Sub Registering_the_stand_in_saves_the_login_and_its_version()
        Ui.WatchDialogs()
        Dim server As String = StandIn.Start()
        StandIn.Register(server)
        Assert.Empty(Ui.Messages)
        ' The svrversion setting keeps saved servers as server~version^. The default StandIn
        ' server is recorded with version 9.
        Assert.Contains(server & "~9^", Dramevio.My.MySettings.Default.svrversion)
        ' Removing another server from the list (registersql's Remove) keeps this entry whole.
        Common.RemoveSQLVersionInfo("127.0.0.1,1~0^")
        ' The entry removed above names another server, so this server's entry has to come through
        ' unchanged.
        Assert.Contains(server & "~9^", Dramevio.My.MySettings.Default.svrversion)
        Assert.True(Common.Is2005(server))
        ' The registration file's path is sAppPAth joined directly to the odregfilepath setting,
        ' and the file must list the server.
        Assert.Contains(server, File.ReadAllText(Common.sAppPAth & Dramevio.My.MySettings.Default.odregfilepath))
        Assert.Equal(StandIn.Password, Common.ReadPasswordInfo(server))
    End Sub

    <Fact>
    Public Sub A_wrong_password_is_refused_with_the_login_failed_message()
        Ui.WatchDialogs()
        Dim server As String = StandIn.Start()
        ' The second argument replaces the password, so the login is refused.
        StandIn.Register(server, "wrong")
        Assert.True(Ui.Said("Login failed for sa"), String.Join("|", Ui.Messages))
        ' A refused login leaves no server~ entry in svrversion.
        Assert.DoesNotContain(server & "~", Dramevio.My.MySettings.Default.svrversion)
    End Sub

    <Fact>
    Public Sub SQL_Server_2000_and_7_seeds_are_recorded_as_versions_8_and_7()
        Ui.WatchDialogs()
        ' Start takes the major version the server reports: 8 here, 7 below.
        Dim server As String = StandIn.Start(8)
        StandIn.Register(server)
        Assert.Contains(server & "~8^", Dramevio.My.MySettings.Default.svrversion)
        ' SQL Server 7 is saved after a warning.
        server = StandIn.Start(7)
        StandIn.Register(server)
        Assert.True(Ui.Said("Most features will work with SQL Server 7"), String.Join("|", Ui.Messages))
        Assert.Contains(server & "~7^", Dramevio.My.MySettings.Default.svrversion)
        Assert.Equal(StandIn.Password, Common.ReadPasswordInfo(server))
    End Sub

    <Fact>
    Public Sub The_main_window_shows_the_servers_databases()
        Ui.WatchDialogs()
        ' Connect with no argument opens the main window on the default StandIn server, which
        ' reports major version 9.
        Dim main As frmMain = StandIn.Connect()
        Assert.Equal(9, mScriptObj.MajorVersionSQL)
        Assert.Equal(1, main.XTree.Nodes.Count)
        Dim groups As List(Of String) = main.XTree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToList()
        Assert.Equal({"Live Monitoring", "Server Level", "Databases"}, groups)
        Dim dbs As TreeNode = StandIn.Node(main, "Databases")
        ' The expected names run in case-insensitive alphabetical order, so the assertion fixes
        ' the order as well as the set.
        Assert.Equal({"ArchiveDB", "HRDB", "master", "model", "msdb", "SalesDB", "tempdb"}, dbs.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        ' Node follows a path of node texts below the server's root node.
        Assert.NotNull(StandIn.Node(main, "Databases", "SalesDB", "User Defined"))
        Assert.Empty(Ui.Messages)
    End Sub
End Class
