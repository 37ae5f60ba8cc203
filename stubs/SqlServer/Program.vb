' Stand-in for SQL Server, written for this project's tests and runs (not part of the program).
' Entry point: SqlServerStandIn.exe [--port 1433] [--seed FILE] [--scripts DIR] [--answers DIR] [--until-stdin-closes 1]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Public AnswersDir As String

    Function Main(args As String()) As Integer
        Dim port = 1433
        Dim root = FindRepoRoot()
        Dim seed = Path.Combine(root, "stubs", "SqlServer", "seed.sql")
        Dim scripts = Path.Combine(root, "001_Dramevio", "src", "Scripts")
        AnswersDir = Path.Combine(root, "stubs", "SqlServer", "answers")
        For i = 0 To args.Length - 2 Step 2
            Select Case args(i).ToLowerInvariant()
                Case "--port" : port = Integer.Parse(args(i + 1))
                Case "--seed" : seed = Path.GetFullPath(args(i + 1))
                Case "--scripts" : scripts = Path.GetFullPath(args(i + 1))
                Case "--answers" : AnswersDir = Path.GetFullPath(args(i + 1))
                Case "--until-stdin-closes"
                    ' Started by a test: ends when the test process, which holds stdin, is gone.
                    Dim watch As New Thread(Sub()
                                                Console.In.ReadToEnd()
                                                Environment.Exit(0)
                                            End Sub) With {.IsBackground = True}
                    watch.Start()
                Case Else
                    Console.Error.WriteLine("usage: SqlServerStandIn.exe [--port 1433] [--seed FILE] [--scripts DIR] [--answers DIR] [--until-stdin-closes 1]")
                    Return 2
            End Select
        Next
        State.Load(seed)
        Session.InitSpids()
        Matching.Load(scripts, AnswersDir)
        Console.Error.WriteLine(String.Format("seed {0}, {1} matchers from {2} and {3}", seed, Matching.Count, scripts, AnswersDir))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Console.Out.Flush()
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim t As New Thread(AddressOf New Session(client).Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    ''' <summary>The folder holding stubs/SqlServer/seed.sql, searched upwards from the exe, then from the current folder.</summary>
    Private Function FindRepoRoot() As String
        For Each start In {AppDomain.CurrentDomain.BaseDirectory, Directory.GetCurrentDirectory()}
            Dim d = New DirectoryInfo(start)
            While d IsNot Nothing
                If File.Exists(Path.Combine(d.FullName, "stubs", "SqlServer", "seed.sql")) Then Return d.FullName
                d = d.Parent
            End While
        Next
        Return Directory.GetCurrentDirectory()
    End Function
End Module
