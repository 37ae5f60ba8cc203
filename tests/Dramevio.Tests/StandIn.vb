Imports System.Net
Imports System.Net.Sockets
Imports Dramevio

''' <summary>
''' Runs the SQL Server stand-in (stubs/SqlServer) on a free port of this machine for the tests,
''' and registers and connects the program to it as a user does.
''' </summary>
Friend Module StandIn
    Friend Const Login As String = "sa"
    Friend Const Password As String = "StandIn#2005"
    Private ReadOnly Started As New Dictionary(Of String, Process) ' holds their stdin open until the tests end
    Private mShared As String

    Friend ReadOnly Property RepoRoot() As String
        Get
            Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            Do Until File.Exists(Path.Combine(d.FullName, "stubs/SqlServer/seed.sql"))
                d = d.Parent
            Loop
            Return d.FullName
        End Get
    End Property

    ''' <summary>
    ''' Starts a stand-in with its own copy of the seed, at the given major version and with more
    ''' seed SQL after it; returns its server name.
    ''' </summary>
    Friend Function Start(Optional ByVal version As Integer = 9, Optional ByVal moreSeed As String = "") As String
        Dim seed As String = Path.GetTempFileName()
        File.WriteAllText(seed, File.ReadAllText(Path.Combine(RepoRoot, "stubs/SqlServer/seed.sql")).Replace("VALUES ('SQLSTANDIN', 9,", "VALUES ('SQLSTANDIN', " & version & ",") & vbLf & moreSeed)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim p As Process = Launch("stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe", String.Format("--port {0} --seed ""{1}""", port, seed))
        Started.Add("127.0.0.1," & port, p)
        Return "127.0.0.1," & port
    End Function

    ''' <summary>
    ''' Runs a stand-in of stubs/ under mono until it says it is listening. It ends when this
    ''' process, which holds its stdin, is gone.
    ''' </summary>
    Friend Function Launch(ByVal exe As String, ByVal args As String) As Process
        Dim info As New ProcessStartInfo("mono", String.Format("""{0}"" {1} --until-stdin-closes 1", Path.Combine(RepoRoot, exe), args))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.RedirectStandardInput = True
        Dim p As Process = Process.Start(info)
        p.BeginErrorReadLine()
        Do
            Dim line As String = p.StandardOutput.ReadLine()
            If line Is Nothing Then Throw New InvalidOperationException(exe & " did not start")
            If line.StartsWith("listening") Then Return p
        Loop
    End Function

    ''' <summary>Stops a stand-in this module started: it ends when its stdin closes.</summary>
    Friend Sub [Stop](ByVal server As String)
        Started(server).StandardInput.Close()
        Started(server).WaitForExit(10000)
    End Sub

    ''' <summary>Registers a server with registersql, as File > Register Server does.</summary>
    Friend Sub Register(ByVal server As String, Optional ByVal pwd As String = Password)
        Dim frm As New registersql
        frm.Show()
        Ui.Pump(100)
        frm.chkWinAuth.Checked = False
        frm.txtServer.Text = server
        frm.txtUID.Text = Login
        frm.txtPassword.Text = pwd
        frm.btnSave.PerformClick()
        Ui.Pump(100)
        frm.btnClose.PerformClick()
        Ui.Pump(100)
    End Sub

    ''' <summary>
    ''' The main window, connected to a stand-in that Start gave (registered first), or else to a
    ''' shared stand-in of version 9.
    ''' </summary>
    Friend Function Connect(Optional ByVal server As String = Nothing) As frmMain
        If server IsNot Nothing Then
            Register(server)
        ElseIf mShared Is Nothing Then
            mShared = Start()
            Register(mShared)
        End If
        Dim main As frmMain = Dramevio.My.MyProject.Forms.frmMain
        main.Show()
        main.ConnectTo(If(server, mShared))
        Return main
    End Function

    ''' <summary>The tree node at a path of node texts below the root.</summary>
    Friend Function Node(ByVal main As frmMain, ByVal ParamArray path() As String) As TreeNode
        Dim n As TreeNode = main.XTree.Nodes(0)
        For Each part As String In path
            n = n.Nodes.Cast(Of TreeNode)().First(Function(c) c.Text = part)
        Next
        Return n
    End Function
End Module
