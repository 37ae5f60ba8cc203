''' <summary>
''' The SMTP and browser stand-ins (stubs/Smtp, stubs/Browser) for the tests. The program's mail
''' goes to 127.0.0.1, port 2525, as saved in Options, where the SMTP stand-in writes it to a folder;
''' test.sh puts the browser on PATH, and it records each page in DRAMEVIO_BROWSER_DIR.
''' </summary>
Friend Module Outside
    Private mMailDir As String
    Private mSmtp As Process

    ''' <summary>Points the program's e-mail settings at the SMTP stand-in, started once.</summary>
    Friend Sub UseMail()
        If mSmtp Is Nothing Then
            mMailDir = Path.Combine(Path.GetTempPath(), "dramevio-mail-" & Process.GetCurrentProcess().Id)
            mSmtp = StandIn.Launch("stubs/Smtp/bin/Debug/net48/SmtpStandIn.exe", String.Format("--port 2525 --dir ""{0}""", mMailDir))
        End If
        With Dramevio.My.MySettings.Default
            .smtp = "127.0.0.1"
            .smtpport = 2525
            .useemail = True
            .eFrom = "dba@example.com"
            .thSendTo = "oncall@example.com"
        End With
    End Sub

    ''' <summary>The messages the SMTP stand-in has received, oldest first, each as its raw text.</summary>
    Friend Function Mails() As String()
        If mMailDir Is Nothing OrElse Not Directory.Exists(mMailDir) Then Return New String() {}
        Return Directory.GetFiles(mMailDir, "*.eml").OrderBy(Function(f) f).Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    ''' <summary>The lines of the browser stand-in's log: time, URL, and the file it found.</summary>
    Friend Function Opened() As String()
        Dim log As String = Path.Combine(Environment.GetEnvironmentVariable("DRAMEVIO_BROWSER_DIR"), "opened.log")
        If Not File.Exists(log) Then Return New String() {}
        Return File.ReadAllLines(log)
    End Function
End Module
