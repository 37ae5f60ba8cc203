' Stand-in for an SMTP server, written for this project's runs and tests (not part of the program).
' SmtpStandIn.exe [--port 25] [--dir PATH] [--until-stdin-closes 1]: listens on 127.0.0.1 (the SMTP work is done by the
' netDumbster package) and writes each message it receives, raw, as one .eml file in PATH
' (default "mail" beside this exe). Prints "listening on 127.0.0.1:PORT" when ready, then runs
' until it is killed (exit code 1 when the port is taken).
Imports System.IO
Imports System.Net
Imports netDumbster.smtp

Module Smtp
    Private server As SimpleSmtpServer
    Private mailDir As String
    Private count As Integer

    Function Main(args As String()) As Integer
        Dim port = 25
        mailDir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mail")
        For i = 0 To args.Length - 2
            Select Case args(i).ToLowerInvariant()
                Case "--port" : port = Integer.Parse(args(i + 1))
                Case "--dir" : mailDir = Path.GetFullPath(args(i + 1))
                Case "--until-stdin-closes"
                    ' Started by a test: ends when the test process, which holds stdin, is gone.
                    Dim watch As New Threading.Thread(Sub()
                                                          Console.In.ReadToEnd()
                                                          Environment.Exit(0)
                                                      End Sub) With {.IsBackground = True}
                    watch.Start()
            End Select
        Next
        Directory.CreateDirectory(mailDir)

        ' netDumbster raises MessageReceived only when its message store is on; Save empties it. Without
        ' DoNotReuseAddress, Mono lets a second server listen on the same port and share the mail.
        Try
            server = Configuration.Configure().WithAddress(IPAddress.Loopback).WithPort(port).
                DoNotReuseAddress().EnableMessageStore(True).Build()
        Catch ex As Sockets.SocketException
            Console.Error.WriteLine("cannot listen on 127.0.0.1:" & port & ": " & ex.Message)
            Return 1
        End Try
        AddHandler server.MessageReceived, AddressOf Save
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
        Return 0
    End Function

    ' One file per message, named by time and a running number so that names sort in arrival order.
    Private Sub Save(sender As Object, e As MessageReceivedArgs)
        Dim n = Threading.Interlocked.Increment(count)
        Dim name = DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") & "-" & n.ToString("D4") & ".eml"
        File.WriteAllText(Path.Combine(mailDir, name), RawMessage(e.Message.Data))
        Console.WriteLine("received " & name)
        server.ClearReceivedEmail()
    End Sub

    ' netDumbster keeps the DATA lines as they came: drop the two-line "Received:" header it puts
    ' first and undo the client's dot-stuffing (a line that begins with "." came with one more).
    Private Function RawMessage(data As String) As String
        Dim lines = data.Split({vbCrLf}, StringSplitOptions.None).ToList()
        If lines.Count > 2 AndAlso lines(0).StartsWith("Received: from (") Then lines.RemoveRange(0, 2)
        Return String.Join(vbCrLf, lines.Select(Function(l) If(l.StartsWith("."), l.Substring(1), l)))
    End Function
End Module
