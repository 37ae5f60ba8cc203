' Provides a form for registering SQL Server connections: a list box shows saved server names, and
' the text boxes and Windows-authentication check box edit one entry. The list is loaded from the
' settings-named file when the form loads. On close it is written back as names joined by "~".
' Save first calls GetSQLVersion and checks the shared ErrCode. Only if that passes does it write
' the entry to per-server .c7f files and record "server~version^" through SaveSQLVersionInfo.
' Clicking a name reads those files back into the text boxes, and Remove drops a name from the
' list and its version record.
Imports System.Globalization
Imports System.IO

Public Class registersql

    ''' <summary>
    ''' Built up by MakeODX: each list name plus a trailing "~" is appended here, then the last "~"
    ''' is cut off before the text is written to the list file.
    ''' </summary>
    Private savestring As String = String.Empty
    ''' <summary>
    ''' Name of the list entry last clicked or removed; RetrieveConnInfo uses it as the key for
    ''' reading the connection and password files.
    ''' </summary>
    Private sServerItem As String = String.Empty
    Private skipWinAuthChange As Boolean = False
    ''' <summary>
    ''' Loop index shared by several methods; btnRemove_Click also stores the selected index here
    ''' before removing that item.
    ''' </summary>
    Private i As Integer = 0

#Region " Windows Form Code "

    ''' <summary>
    ''' The designer needs InitializeComponent to run before Load, so the controls exist when the
    ''' list file is read into ListBox1.
    ''' </summary>
    Sub New()

        MyBase.New()

        InitializeComponent()
    End Sub

#End Region

#Region " Subs & Functions"

    Private Sub registersql_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
Reentry:
        Try
            Application.DoEvents()

            ' Remove stays disabled until a name is clicked; RetrieveConnInfo enables it.
            btnRemove.Enabled = False
            Me.StartPosition = FormStartPosition.CenterScreen

            ' The list file is read only if it exists, so on first run the list box starts empty.
            If File.Exists(sAppPAth & My.Settings.odregfilepath) Then
                ReadODXfile()
            End If


            '''''''''''''''' Adding Tool Tips
            ToolTip1.ToolTipTitle = "Filter Help"
            ToolTip1.ToolTipIcon = Common.ToolTipIcon
            ToolTip1.UseAnimation = True
            ToolTip1.UseFading = True
            ToolTip1.BackColor = ToolTipBackColor
            ToolTip1.ForeColor = ToolTipForeColor
            ToolTip1.SetToolTip(btnClean, "This feature should ONLY be used if you can not see the 'Query & Connection Info' " & vbCrLf & _
                                "node when you expand a SQL 2005 node. Each SQL 2005 Server that " & vbCrLf & _
                                "you have registered with SQL SPY will have to be re-registered. " & vbCrLf & _
                                "Simply highlight the SQL Server and click save. This is needed " & vbCrLf & _
                                "if you upgrade SQL SPY.")

        Catch ex As Exception
            ' Err.Number is an Integer, so comparing it with Nothing means comparing with 0; only
            ' nonzero errors reach the handler.
            If Err.Number <> Nothing Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills the edit boxes from the saved files for the clicked name. The connection text is split
    ''' on "~" and read by position: 0 is the server with "@" for "\", 1 is the login and 2 is
    ''' "True" or "False". This is the same layout WriteConnectionInfo writes.
    ''' </summary>
    Private Sub RetrieveConnInfo()
        Dim sConn() As String
        Dim sConnServer As String

Reentry:
        Try
            Application.DoEvents()

            'Put in clicked server name item
            sServerItem = ListBox1.SelectedItem.ToString()
            btnRemove.Enabled = True
            sConn = Split(ReadConnectionInfo(sServerItem), "~")

            ' Only "true" and "false" change the check box; any other third field leaves it as it
            ' was.
            Select Case LCase$(sConn.GetValue(2).ToString())
                Case "true"
                    chkWinAuth.CheckState = CheckState.Checked
                Case "false"
                    chkWinAuth.CheckState = CheckState.Unchecked
            End Select

            'Convert back to server display format. Invert the slash to a backslash
            sConnServer = Replace(sConn.GetValue(0).ToString(), "@", "\")
            txtServer.Text = sConnServer
            txtUID.Text = sConn.GetValue(1).ToString()
            ' A password is loaded only for SQL logins, because WriteConnectionInfo writes the
            ' password file only when the auth flag is "False".
            If chkWinAuth.CheckState = CheckState.Unchecked Then
                txtPassword.Text = ReadPasswordInfo(sServerItem)
            End If
            Application.DoEvents()
            Array.Clear(sConn, 0, 0)
            sConn = Nothing
        Catch ex As Exception
            If Err.Number <> Nothing Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
            End If
        End Try
    End Sub

    Private Shared Sub WriteConnectionInfo(ByVal srv As String, ByVal login As String _
                                       , ByVal pwd As String, ByVal nt As String)

        Dim lfilePath As String
        Dim pfilePath As String
        Dim pwdx As String
        Dim fnt As String

Reentry:
        Try
            ' The "\" in a named instance is swapped for "@" so the name can be used inside a file
            ' name.
            srv = Replace(srv, "\", "@")
            lfilePath = sAppPAth & "\c7f\lconfig_" & srv & ".c7f"
            pfilePath = sAppPAth & "\c7f\pconfig_" & srv & ".c7f"
            ' The password is encrypted up front, even for Windows authentication, where it is
            ' then never written.
            pwdx = EncryptPwd(pwd)

            ' nt arrives as CheckState.ToString(); "Checked" and "Unchecked" map to "True" and
            ' "False". Any other text, such as "Indeterminate", is kept as it is, so no password
            ' file is written for it.
            Select Case LCase$(nt)
                Case LCase$("Checked")
                    nt = "True"
                Case LCase$("Unchecked")
                    nt = "False"
            End Select

            fnt = srv & "~" & login & "~" & nt

            ''''''''''''''''''''''''''''''''''''''''''
            If File.Exists(lfilePath) Then
                ' A new StreamWriter on an existing path truncates it, so each file ends up with
                ' exactly one line.
                Dim w As StreamWriter = New StreamWriter(lfilePath)
                w.WriteLine(fnt)
                w.Close()
                w = Nothing
            Else
                Dim fs As StreamWriter = File.CreateText(lfilePath)
                fs.WriteLine(fnt)
                fs.Close()
            End If
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If String.Compare(nt, "false", True, CultureInfo.InvariantCulture) = 0 Then
                If File.Exists(pfilePath) Then
                    Dim pw As StreamWriter = New StreamWriter(pfilePath)
                    pw.WriteLine(pwdx)
                    pw.Close()
                    pw = Nothing
                Else

                    Dim fs2 As StreamWriter = File.CreateText(pfilePath)
                    fs2.WriteLine(pwdx)
                    fs2.Close()
                End If
            End If
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


        Catch ex As IOException
            If Err.Number <> Nothing Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Adds the current server to the list and writes its files. Names are compared without regard
    ''' to case. On a match the user chooses: No leaves everything unchanged, and Yes removes the
    ''' old entry so the new one is added at the end. Only the first match is handled, because the
    ''' loop exits after removing it.
    ''' </summary>
    Private Sub SaveLoginInfoToReg()
Reentry:
        Try
            'Remove duplicates if any
            If ListBox1.Items.Count > 0 Then
                i = 0
                For i = 0 To ListBox1.Items.Count - 1
                    If String.Compare(ListBox1.Items.Item(i).ToString(), txtServer.Text, True, CultureInfo.InvariantCulture) = 0 Then

                        Dim overwriteAnswer As DialogResult = MessageBox.Show("SQL Server already exists. Do you wish to overwrite this entry?", "SQL Server Duplicate Found", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If overwriteAnswer = System.Windows.Forms.DialogResult.No Then
                            Exit Sub
                        ElseIf overwriteAnswer = System.Windows.Forms.DialogResult.Yes Then
                            ListBox1.Items.RemoveAt(i)
                            Exit For
                        End If
                    End If
                Next
            End If

            ' An empty server name is rejected here after the duplicate scan, so nothing is
            ' written for it.
            If Len(txtServer.Text) > 0 Then
                ' 11/2/2006
                'Add the listbox add before the connection string info is written to file
                ListBox1.Items.Add(txtServer.Text)
                ListBox1.Refresh()

                ' The auth state is passed as its enum name, which WriteConnectionInfo turns into
                ' "True" or "False".
                WriteConnectionInfo(txtServer.Text, txtUID.Text, txtPassword.Text, chkWinAuth.CheckState.ToString())
                txtServer.Text = String.Empty
                txtUID.Text = String.Empty
                txtPassword.Text = String.Empty
                ' Unchecking fires chkWinAuth_CheckedChanged, which clears and re-enables the
                ' login and password boxes.
                chkWinAuth.CheckState = CheckState.Unchecked
            Else
                MsgBox("Please Provide a SQL Server!", MsgBoxStyle.Exclamation, "Process Error 359D")
                Exit Sub
            End If

        Catch ex As Exception
            If Err.Number <> Nothing Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the list from the file named in settings. Text containing "~" is split and each
    ''' non-empty piece is added; for example, "A~~B" gives the items A and B. Text without "~" is
    ''' added whole as a single item, which is an empty item if the file is empty.
    ''' </summary>
    Private Sub ReadODXfile()
Reentry:
        Try
            Dim readstring As String
            Dim pList() As String
            Dim lb As Integer

            ' OpenOrCreate creates an empty file if none exists; Load only calls this method when
            ' the file is already there.
            Dim fs As FileStream = New FileStream(sAppPAth & My.Settings.odregfilepath, FileMode.OpenOrCreate)
            Dim r As System.IO.StreamReader = New System.IO.StreamReader(fs)
            readstring = r.ReadToEnd

            If InStr(readstring, "~") <> 0 Then
                pList = Split(readstring, "~")
                i = 0
                For i = 0 To pList.GetUpperBound(0)
                    lb = Len(pList(i))
                    If lb > 0 Then
                        ' BeginUpdate and EndUpdate stop the list box from redrawing while an item
                        ' is added.
                        ListBox1.BeginUpdate()
                        ListBox1.Items.Add(pList(i))
                        ListBox1.EndUpdate()
                    End If
                Next
            Else
                ListBox1.Items.Add(readstring)
            End If

            If Not r Is Nothing Then
                r.Close()
            End If

            If Not fs Is Nothing Then
                fs.Close()
            End If

        Catch ex As Exception
            If Err.Number <> Nothing Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes the list back to the file, replacing it: items A and B give "A~B~" and then "A~B"
    ''' once the trailing "~" is cut. Nothing is written for an empty list; btnClose_Click deletes
    ''' the file in that case.
    ''' </summary>
    Private Sub MakeODX()
Reentry:
        Try
            If ListBox1.Items.Count > 0 Then
                If File.Exists(sAppPAth & My.Settings.odregfilepath) = True Then
                    Kill(sAppPAth & My.Settings.odregfilepath)
                End If
                Dim fs2 As FileStream = New FileStream(sAppPAth & My.Settings.odregfilepath, FileMode.Create)
                Dim r2 As System.IO.StreamWriter = New System.IO.StreamWriter(fs2)
                i = 0
                For i = 0 To ListBox1.Items.Count - 1
                    ' An item that is exactly "~" is skipped, because it would read back as two
                    ' empty pieces.
                    If ListBox1.Items.Item(i).ToString() <> "~" Then
                        savestring = savestring & ListBox1.Items.Item(i).ToString() & "~"
                    End If
                Next

                savestring = Mid(savestring, 1, Len(savestring) - 1)
                r2.Write(savestring)

                If Not r2 Is Nothing Then
                    r2.Close()
                End If

                If Not fs2 Is Nothing Then
                    fs2.Close()
                End If
            End If
        Catch ex As Exception
            If Err.Number <> Nothing Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
            End If
        End Try
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Each click reloads the edit boxes from disk for the selected name.
    ''' </summary>
    Private Sub ListBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox1.Click
Reentry:
        RetrieveConnInfo()

    End Sub

    Private Sub chkWinAuth_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkWinAuth.CheckedChanged

Reentry:
        Try

            ' When skipWinAuthChange is True, one change event only resets the flag and leaves the text boxes
            ' untouched.
            If skipWinAuthChange = True Then
                skipWinAuthChange = False
                Exit Sub
            End If

            'Grey out text boxes if checked
            If chkWinAuth.CheckState = CheckState.Checked Then
                txtUID.Text = String.Empty
                txtPassword.Text = String.Empty
                txtUID.Enabled = False
                txtPassword.Enabled = False
            End If

            If chkWinAuth.CheckState = CheckState.Unchecked Then
                txtUID.Text = String.Empty
                txtPassword.Text = String.Empty
                txtUID.Enabled = True
                txtPassword.Enabled = True
            End If

        Catch ex As Exception
            If Err.Number <> Nothing Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Saves the list on close. For an empty list the user must confirm: No keeps the form open,
    ''' and Yes deletes the list file and sets ErrCode to 1899. Otherwise MakeODX rewrites the file
    ''' and ErrCode becomes 0.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
Reentry:
        Try
            If ListBox1.Items.Count = 0 Then
                Dim emptyListAnswer As DialogResult = MessageBox.Show("SQL Server list is empty. Is this correct?", "Save SQL Server Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If emptyListAnswer = System.Windows.Forms.DialogResult.No Then
                    Exit Sub
                ElseIf emptyListAnswer = System.Windows.Forms.DialogResult.Yes Then
                    If File.Exists(sAppPAth & My.Settings.odregfilepath) = True Then
                        Kill(sAppPAth & My.Settings.odregfilepath)
                    End If

                    ErrCode = 1899
                End If

            Else
                MakeODX()
                ErrCode = 0
            End If
            Me.Close()

        Catch ex As Exception
            If Err.Number <> Nothing Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Validates the input, shows a progress form and calls GetSQLVersion. Then ErrCode and the
    ''' returned major version are checked. Only when ErrCode is still 0 are the entry and the
    ''' "server~version^" record saved.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
Reentry:

        Dim msg As frmMessageReg = Nothing
        Try
            If Len(txtServer.Text) = 0 Then
                MsgBox("Please provide a SQL Server!", MsgBoxStyle.Critical, "No SQL Server Provided")
                Exit Sub
            End If

            ' A login is required only for SQL authentication; with Windows authentication the
            ' login may be empty.
            If chkWinAuth.CheckState = CheckState.Unchecked AndAlso _
               Len(txtUID.Text) = 0 Then
                MsgBox("Please provide a login or use Windows Authorization", _
                       MsgBoxStyle.Critical, _
                       "Login type not provided")
                Exit Sub
            End If

            msg = New frmMessageReg()
            ' DoEvents lets the progress form paint before the version check blocks the UI thread.
            msg.Show()
            Application.DoEvents()

            Cursor.Current = Cursors.WaitCursor
            ' ErrCode is reset to 0 so the checks after GetSQLVersion react only to codes set
            ' during that call.
            ErrCode = 0

            ' The server, login and password are copied into these shared variables before
            ' GetSQLVersion, which takes no arguments. The 198 path and the success path both
            ' clear them again.
            sSRX = txtServer.Text
            sUIDx = txtUID.Text
            sPWDX = txtPassword.Text
            nt = chkWinAuth.CheckState

            ''''''''''''''''''''''''''
            'Very important
            'need to recalibrate that it is a 2K or 2K5 server - set up dual path connection strings and file approaches
            mScriptObj.MajorVersionSQL = mScripts.GetSQLVersion()
            ''''''''''''''''''''''''''

            If ErrCode = 198 Then
                If Not msg Is Nothing Then
                    msg.Close()
                    msg.Dispose()
                    msg = Nothing
                End If
                sSRX = String.Empty
                sUIDx = String.Empty
                sPWDX = String.Empty
                nt = False
                txtServer.Text = ""
                txtUID.Text = ""
                txtPassword.Text = ""
                chkWinAuth.CheckState = CheckState.Unchecked
                ErrCode = 0
                Exit Sub
            End If

            ' For -1 and 170 the method exits without a message. For 17, 18456 and 18452 it shows
            ' a message and exits. Any other code is reset to 0 and saving continues.
            Select Case ErrCode
                Case -1
                    Cursor.Current = Cursors.Default
                    ErrCode = 0
                    msg.Close()
                    Exit Sub
                Case 170
                    Cursor.Current = Cursors.Default
                    ErrCode = 0
                    msg.Close()
                    Exit Sub
                Case 17
                    Cursor.Current = Cursors.Default
                    MsgBox("SQL Server does not exist or login incorrect.", MsgBoxStyle.Exclamation, "Connection Error 17")
                    Cursor.Current = Cursors.Default
                    ErrCode = 0
                    msg.Close()
                    Exit Sub
                Case 18456
                    Cursor.Current = Cursors.Default
                    MsgBox("Login failed for " & txtUID.Text, MsgBoxStyle.Exclamation, "Connection Error 18456")
                    ErrCode = 0
                    msg.Close()
                    Exit Sub
                Case 18452
                    Cursor.Current = Cursors.Default
                    MsgBox("Not a Windows Account", MsgBoxStyle.Exclamation, "Connection Error 18452")
                    ErrCode = 0
                    msg.Close()
                    Exit Sub
                Case Else
                    ErrCode = 0
                    msg.Close()
            End Select

            If Not msg Is Nothing Then
                msg.Close()
                msg.Dispose()
                msg = Nothing
            End If

            ''''''''''''''''''''''''''''''''''''''''''
            ' Add Information to global SQL versions array here
            ' This information is used by tree view to determine which nodes
            ' to add.
            ''''''''''''''''''''''''''''''''''''''''''
            Select Case mScriptObj.MajorVersionSQL

                ' Version 7 only gets a warning; ErrCode stays 0, so the server is still saved.
                Case 7
                    Cursor.Current = Cursors.Default
                    MsgBox("This version of SQL SPY is designed for SQL Server 2000 and above. Most features will work with SQL Server 7 SP3.", MsgBoxStyle.Exclamation, "Version Response")
                    ErrCode = 0
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Case 8
                    ErrCode = 0
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Case 9
                    Cursor.Current = Cursors.Default
                    ErrCode = 0
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Case Else
                    Call mxErrorHandler.ErrHandler(7699652, "Version UnKnown", System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            End Select

            If ErrCode = 0 Then
                Cursor.Current = Cursors.Default
                ' SaveLoginInfoToReg clears txtServer. The label and the version record below
                ' therefore use sSRX, which still holds the name: "HOST\INST" at version 9 gives
                ' "HOST\INST~9^".
                SaveLoginInfoToReg()
                Label1.Text = sSRX & "~" & mScriptObj.MajorVersionSQL.ToString & "^"

                SaveSQLVersionInfo(sSRX & "~" & mScriptObj.MajorVersionSQL.ToString & "^")
                sSRX = String.Empty
                sUIDx = String.Empty
                sPWDX = String.Empty
                chkWinAuth.CheckState = CheckState.Unchecked
            End If

            If Not msg Is Nothing Then
                msg.Close()
                msg.Dispose()
                msg = Nothing
            End If

        Catch ex As System.Data.SqlClient.SqlException
            If Err.Number <> Nothing Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only the first selected index is used. The list file is rewritten when the form closes,
    ''' through MakeODX.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        'Removes registered SQL Server from list

Reentry:
        Try


            If ListBox1.SelectedIndices.Count > 0 Then

                i = ListBox1.SelectedIndices.Item(0)

                sServerItem = ListBox1.Items.Item(i).ToString

                Dim removeAnswer As MsgBoxResult = MsgBox("Remove " & sServerItem & " from list?", MsgBoxStyle.YesNo, "Warning")

                If removeAnswer = MsgBoxResult.Yes Then
                    ListBox1.Items.RemoveAt(i)
                    ' The version record is removed using the key "name~0^", with 0 in the version
                    ' field whatever version was saved.
                    RemoveSQLVersionInfo(sServerItem & "~0^")
                    txtServer.Text = String.Empty
                    txtUID.Text = String.Empty
                    txtPassword.Text = String.Empty
                    chkWinAuth.CheckState = CheckState.Unchecked
                End If

            Else
                MsgBox("Nothing selected.", MsgBoxStyle.Information, "Process Message")
                Exit Sub

            End If

        Catch ex As Exception
            If Err.Number <> Nothing Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString())
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Empties the svrversion setting and saves it, then reads it back to confirm it is empty. On
    ''' success the button is disabled for the rest of the session.
    ''' </summary>
    Private Sub btnClean_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClean.Click
        Dim yesno As MsgBoxResult
        yesno = MsgBox("This feature should ONLY be used if you can not see the 'Query & Connection Info' node when you expand a SQL 2005 node. Each SQL 2005 Server that you have registered with SQL SPY will have to be re-registered.", MsgBoxStyle.YesNo, "Warning")
        If yesno = MsgBoxResult.Yes Then
            My.Settings.svrversion = ""
            My.Settings.Save()
            If My.Settings.svrversion.Length = 0 Then
                MsgBox("Setting Cleaned. Click on each registered SQL Server 2005 in the list, click save and over-write the previous setting.")
                btnClean.Enabled = False
            Else
                MsgBox("Unable to clean setting")
            End If
        End If


    End Sub
#End Region
End Class
