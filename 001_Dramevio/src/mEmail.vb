' Sends HTML email through the SMTP server and port stored in My.Settings, with SendTheDamnMail as
' the one place a message is built and sent. ThresholdEmail mails given text to the configured
' threshold recipients. The SendEmailNew overloads render a grid or data set to an HTML file, read
' it back and mail its text. The SendTheDamnEmailNew subs check for a From address, ask the user
' for recipients and check them against a pattern before sending. Option Compare Text makes the
' string comparisons and Like tests below case-insensitive.
Option Compare Text
Imports System.Net.Mail
Module mEmail

    ''' <summary>
    ''' Returns True only when Send finishes and Err.Number is still 0. A missing server returns
    ''' False, and so does each handled exception path, either directly or by falling out with the
    ''' default False.
    ''' </summary>
    Friend Function SendTheDamnMail(ByVal [From] As String, _
                             ByVal sendTo As String, _
                             ByVal Subject As String, _
                             ByVal Body As String) As Boolean
        Try
            ' The first argument is the sender and the second the recipient.
            ' The recipients may be a ';'-separated list; MailMessage takes them separated by ','.
            Dim recipients As String = sendTo.Replace(";", ",")
            ' MailAddress throws on an empty or badly formed From value, and the general handler
            ' below catches that.
            Dim senderAddress As New MailAddress([From])
            ' Create the message 
            Using m As New MailMessage(senderAddress.ToString(), recipients)
                With m
                    .Subject = Subject
                    .Body = Body
                    ' Bodies are always sent as HTML, so the grid markup from SendEmailNew renders
                    ' as a table, and plain text from ThresholdEmail is read as HTML too.
                    .IsBodyHtml = True
                End With

                ' Create the client using the server in the settings 
                Dim sC As String = My.Settings.smtp
                ' A blank server or the placeholder from the settings sends nothing and returns
                ' False.
                If sC.Length > 0 And sC <> "my.smtpserver.com" Then
                    ' The port comes from the smtpport setting, and Using disposes the client once
                    ' the send returns or throws.
                    Using s As SmtpClient = New SmtpClient(sC, My.Settings.smtpport)
                        ' SmtpClient.Timeout is in milliseconds, so a send has 100 seconds to finish.
                        s.Timeout = 100000
                        ' Send the message 
                        s.Send(m)
                    End Using
                Else
                    Return False
                End If
            End Using
 
            If Err.Number = 0 Then Return True

        Catch ex As SmtpException
            ' Only this message text turns off the keyword checks. Any other SmtpException is
            ' reported below and the function returns the default False.
            If Err.Number <> 0 And ex.Message = "Failure sending mail." Then
                ' The flag is cleared for this run, and the saved setting is cleared too so the
                ' checks stay off after a restart.
                blnCheck4Keywords = False
                My.Settings.CHKiSQL = False
                My.Settings.Save()
                Call ErrHandler(Err.Number, "Check for invalid SMTP name, From email address, or you may have an AntiVirus application that is blocking the sending of this email.", System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)

                Return False
            End If
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        Catch ex As Exception
            ' Unlike the SMTP branch, any other exception here, such as a malformed From address,
            ' also turns the keyword checks off.
            If Err.Number <> 0 Then
                blnCheck4Keywords = False
                My.Settings.CHKiSQL = False
                My.Settings.Save()
                Dim message As String = String.Empty
                ' Walks the InnerException chain so nested causes are reported too; an outer and
                ' one inner exception give two lines, each ending in vbCrLf.
                Dim exToCheck As Exception = ex
                Do While exToCheck IsNot Nothing
                    message &= exToCheck.Message & vbCrLf
                    exToCheck = exToCheck.InnerException
                Loop
                Call ErrHandler(Err.Number, "Check for invalid SMTP name or From email address - " & message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)

                Return False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Sender and recipients come only from the eFrom and thSendTo settings. The result is
    ''' SendTheDamnMail's result, or False when an exception is reported.
    ''' </summary>
    Friend Function ThresholdEmail(ByVal subject As String, ByVal body As String) As Boolean
        Try

            Dim strFrom As String = My.Settings.eFrom
            Dim strSend2 As String = My.Settings.thSendTo
            If Not (SendTheDamnMail(strFrom, strSend2, subject, body)) Then Return False
            Return True

        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
                Return False
            End If
        End Try
    End Function

    Friend Function SendEmailNew(ByVal sender As String, _
                                 ByVal recipients As String, _
                                 ByVal subject As String, _
                                 ByVal dg As DataGridView, _
                                 ByVal qnameX As String) As Boolean
        Try

            ' Colons are removed because the name becomes part of a file path.
            qnameX = Replace(qnameX, ":", "")
            Dim sResultsTable As String = String.Empty
            ' The read below expects the saved HTML at the application path plus the temp folder
            ' setting plus the cleaned query name.
            Dim htmlfilepath As String = (sAppPAth) & My.Settings.tempfolderpath & "/" & qnameX
            SaveDataGridContentsToHTMLNew(dg, qnameX, sSRX & "_" & qnameX, False)
            'created html file, open it and read its content
            Dim sr As IO.StreamReader
            ' The whole HTML file becomes the message body, unchanged.
            sr = IO.File.OpenText(htmlfilepath)
            sResultsTable = sr.ReadToEnd
            sr.Close()
            sr = Nothing

            If Not (SendTheDamnMail(sender, recipients, subject, sResultsTable)) Then Return False
            Return True

        Catch ex As Exception
            ' After reporting, control leaves the Try with no Return, so the caller gets the
            ' default False.
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Works the same way as the DataGridView overload; only the save call takes a DataSet.
    ''' </summary>
    Friend Function SendEmailNew(ByVal sender As String, _
                                 ByVal recipients As String, _
                                 ByVal subject As String, _
                                 ByVal ds As DataSet, _
                                 ByVal qnameX As String) As Boolean
        Try

            qnameX = Replace(qnameX, ":", "")
            Dim sResultsTable As String = String.Empty
            Dim htmlfilepath As String = (sAppPAth) & My.Settings.tempfolderpath & "/" & qnameX
            ' Passes the data set to the save overload that takes a DataSet, with the same cleaned
            ' name and the sSRX-prefixed title.
            SaveDataGridContentsToHTMLNew(ds, qnameX, sSRX & "_" & qnameX, False)
            'created html file, open it and read its content
            Dim sr As IO.StreamReader
            sr = IO.File.OpenText(htmlfilepath)
            sResultsTable = sr.ReadToEnd
            sr.Close()
            sr = Nothing

            If Not (SendTheDamnMail(sender, recipients, subject, sResultsTable)) Then Return False
            Return True

        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try

    End Function

    Friend Sub SendTheDamnEmailNew(ByVal dg As DataGridView, ByVal q As String)
        Try
            Dim strFrom As String = My.Settings.eFrom
            Dim sTo As String
            'check for address defined
            If strFrom Is Nothing OrElse strFrom.Length = 0 Then
                MsgBox("Unable to send email until a From address is defined. Please go to Options and define one", MsgBoxStyle.Exclamation, "Email Error")
                Return
            End If

            'get address to send to
            sTo = InputBox("Email to: (Seperate addresses by ';')", "Send Email")
            ' InputBox returns an empty string when the user cancels, so cancelling exits without
            ' a message.
            If sTo.Length = 0 Then Return
            Dim StringPattern As String = My.Settings.ValidPattern
            ' The whole entered string, including any ';'-separated list, must match the one
            ' ValidPattern setting.
            Dim IsMatch As Boolean = sTo Like StringPattern
            If Not (IsMatch) Then MsgBox("Invalid format,enter Email address with this Format: myEmail@myServer.com, Please Try again", vbOKOnly) : Exit Sub

            If sTo.Length > 0 Then
                ' strFrom goes in as the sender and sTo as the recipients.
                If SendEmailNew(strFrom, sTo, "Results for: " & sSRX & " " & q.ToString, dg, q) Then MsgBox("Email Sent")
            Else
                Exit Sub
            End If

        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the DataGridView overload, passing the DataSet through to the matching
    ''' SendEmailNew.
    ''' </summary>
    Friend Sub SendTheDamnEmailNew(ByVal ds As DataSet, ByVal q As String)
        Try
            Dim strFrom As String = My.Settings.eFrom
            Dim sTo As String
            'check for address defined
            If strFrom Is Nothing OrElse strFrom.Length = 0 Then
                MsgBox("Unable to send email until a From address is defined. Please go to Options and define one", MsgBoxStyle.Exclamation, "Email Error")
                Return
            End If

            'get address to send to
            sTo = InputBox("Email to: (Seperate addresses by ';')", "Send Email")
            ' Cancelling the input box gives an empty string and ends the sub quietly.
            If sTo.Length = 0 Then Return
            Dim StringPattern As String = My.Settings.ValidPattern
            Dim IsMatch As Boolean = sTo Like StringPattern
            If Not (IsMatch) Then MsgBox("Invalid format,enter Email address with this Format: myEmail@myServer.com, Please Try again", vbOKOnly) : Exit Sub

            If sTo.Length > 0 Then
                ' "Email Sent" appears only when SendEmailNew returns True; a failure shows only
                ' what ErrHandler reports.
                If SendEmailNew(strFrom, sTo, "Results for: " & sSRX & " " & q.ToString, ds, q) Then MsgBox("Email Sent")
            Else
                Exit Sub
            End If

        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

End Module
