' Shared helpers for a SQL Server monitoring client: they build connection strings from
' module-level login fields, run ad hoc queries into DataSets, list a server's logins through SMO
' into an HTML report, and keep small lists both in application settings and in an in-memory list
' of child-window tags. Most state travels through Friend fields that callers set before calling,
' above all sSRX, sUIDx, sPWDX, sDBx, nt and ErrCode; the parameterless connection builders read
' them, and ConnectToSQLServer fills private SMO fields that getLoginInfo then uses and releases.
' File paths are rooted at sAppPAth, the folder of the running assembly, including a delimited
' export that WriteDataSetToFile appends and ReadDs3file reads back into a report. Nearly every
' method catches its own exceptions, passes them to ErrHandler and returns an empty string, zero
' or Nothing instead of throwing.
Imports Dramevio.mxErrorHandler
Imports Dramevio.mAppHelpers
Imports Dramevio.SaveDataGridToHTML
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.IO
Imports System.Text.RegularExpressions

Module Common

    Public Const xDel As String = "(*>7)"
    Friend mFreshnessDate As String = String.Empty
    Friend blnCheck4Keywords As Boolean
    Friend dgs As DataGridTableStyle
    Friend onHold As Boolean
    Friend ToolTipBackColor As System.Drawing.Color = System.Drawing.Color.GhostWhite
    Friend ToolTipForeColor As System.Drawing.Color = System.Drawing.Color.Black
    Friend ToolTipIcon As System.Windows.Forms.ToolTipIcon = ToolTipIcon.Info
    ''' <summary>
    ''' Becomes True after the first report of SQL error 446 in either QueryString overload, so
    ''' later 446 errors return Nothing without another ErrHandler call.
    ''' </summary>
    Friend err446 As Boolean
    ''' <summary>
    ''' Holds 151 slots, indexed 0 to 150. LoadColorArray fills only 1 to 132, so slot 0 and slots
    ''' 133 to 150 keep the default empty Color until something else assigns them.
    ''' </summary>
    Friend cColorArray(150) As Color
    Friend blnCloseFlag As Boolean = False
    Friend UnicodeEnc As New System.Text.UnicodeEncoding
    Friend AnsiX As New System.Text.ASCIIEncoding
    Friend OdessaHeader As String = String.Empty
    Friend arrSelectedRows As New ArrayList()
    Friend mInfoMessageTitle As String = "SQL SPY Infomation Message"
    Friend blnRecord As Boolean
    Friend blnStartStopMonitor As Boolean
    ''' <summary>
    ''' getLoginInfo polls this flag at the top of each login and again before reading roles.
    ''' Setting it True from a UI event, which the loop's DoEvents calls let run, ends the report
    ''' early.
    ''' </summary>
    Friend blnCancel As Boolean
    ''' <summary>
    ''' Declared without New, so it stays Nothing until assigned elsewhere. SearchChildArray and
    ''' ManageChildTag check for Nothing before they touch it.
    ''' </summary>
    Friend arrChildren As ArrayList
    ''' <summary>
    ''' ElapsedTime subtracts mStartTime from mFinishTime, so both must be set before it is called.
    ''' </summary>
    Friend mStartTime As DateTime
    Friend mFinishTime As DateTime
    'Check the stored version list for a SQL Server 2005 entry of this server
    Friend Function Is2005(ByVal srv As String) As Boolean
        ' Each stored entry has srv, "^" and "~" stripped from it, and what remains is compared
        ' with "9". For a setting "SRV1~9^SRV2~8^" and srv "SRV1", the first piece "SRV1~9"
        ' becomes "9" and the loop stops with True.
        Dim found As Boolean = False
        If srv IsNot Nothing AndAlso srv.Length > 0 Then
            Dim arrSVR() As String = Split(My.Settings.svrversion, "^")
            For Each item As String In arrSVR
                If item.Length > 0 Then
                    item = Replace(item, srv, "")
                    item = Replace(item, "^", "")
                    item = Replace(item, "~", "")
                    ' The comparison ignores case. An entry that matches sets found and breaks out
                    ' at once, so a later non-matching entry cannot reset it.
                    If String.Compare(item, "9", True) = 0 Then
                        found = True
                        Exit For
                    Else
                        found = False
                    End If
                End If
            Next
        Else
            ' A Nothing or empty server name shows a warning box and returns False without reading
            ' the setting.
            MsgBox("SQL Server is null", MsgBoxStyle.Exclamation, "Is2005")
            Return False
        End If
        Return found
    End Function
    ''' <summary>
    ''' Appends item to the "^"-separated version list only when DoesItemExist cannot find it, so
    ''' the same entry is never stored twice. The item must already carry its trailing "^", because
    ''' it is concatenated as is and looked up in that form.
    ''' </summary>
    Friend Sub SaveSQLVersionInfo(ByVal item As String)
        Try
            If item IsNot Nothing AndAlso item.Length > 0 Then
                If Not DoesItemExist(item) Then
                    ' The setting is saved right away, so the entry survives a restart even if the
                    ' application ends abnormally later.
                    My.Settings.svrversion += item
                    My.Settings.Save()
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the version list without any piece equal to item, ignoring case. As with
    ''' SaveSQLVersionInfo, item is expected with its trailing "^", so passing "SRV1~9^" removes the
    ''' stored piece "SRV1~9".
    ''' </summary>
    Friend Sub RemoveSQLVersionInfo(ByVal item As String)
        Try
            If item IsNot Nothing AndAlso item.Length > 0 Then
                Dim arr() As String = Split(My.Settings.svrversion, "^")
                Dim mStr As String = String.Empty
                ' When the setting holds no "^" at all, Split returns a single element, the loop
                ' is skipped, and mStr stays empty, so the saved list is cleared.
                If arr.GetUpperBound(0) > 0 Then
                    ' Pieces are compared and kept in their stored form ending in "^", as
                    ' SaveSQLVersionInfo writes them and DoesItemExist finds them.
                    For Each xItem As String In arr
                        If xItem.Length > 0 AndAlso String.Compare(item, xItem + "^", True) <> 0 Then
                            mStr = mStr + xItem + "^"
                        End If
                    Next
                End If
                ' The rebuilt string replaces the setting as a whole and is saved at once. Every
                ' kept piece is written back followed by "^".
                My.Settings.svrversion = mStr
                My.Settings.Save()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Reports whether item is in the stored version list. A Nothing or empty item falls through to
    ''' the end of the function and yields the Boolean default, False.
    ''' </summary>
    Friend Function DoesItemExist(ByVal item As String) As Boolean
        If item IsNot Nothing AndAlso item.Length > 0 Then
            Dim arr() As String = Split(My.Settings.svrversion, "^")
            Dim arrVersion As New ArrayList
            For Each item1 As String In arr
                If item1.Length > 0 Then
                    ' Each non-empty piece gets its "^" back, so item has to be passed in the same
                    ' "name~version^" form that SaveSQLVersionInfo stores.
                    arrVersion.Add(item1 + "^")
                End If
            Next
            Dim checkExist As Boolean = False
            Try
                ' An empty or blank setting leaves the list empty. That returns False before any
                ' sort or search runs.
                If arrVersion.Count = 0 Then
                    Return False
                Else
                    arrVersion.Sort()
                    ' BinarySearch needs a sorted list, so the Sort on the line above must come
                    ' first. A zero or positive result is the index of a match; a negative result
                    ' means not found.
                    Dim pos As Integer = arrVersion.BinarySearch(item, New System.Collections.CaseInsensitiveComparer())
                    If pos > -1 Then
                        checkExist = True
                    Else
                        checkExist = False
                    End If
                    Array.Clear(arr, 0, 0)
                    arrVersion.Clear()
                    arrVersion = Nothing
                    Return checkExist
                End If
            Catch ex As System.ArgumentNullException
                If Err.Number <> 0 Then
                    Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                End If
                Return False
            Catch ex As System.RankException
                If Err.Number <> 0 Then
                    Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                End If
                Return False
            Catch ex As System.ArgumentException
                If Err.Number <> 0 Then
                    Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                End If
                Return False
            Catch ex As System.InvalidOperationException
                If Err.Number <> 0 Then
                    Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                End If
                Return False
            Catch ex As Exception
                If Err.Number <> 0 Then
                    Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                End If
                Return False
            End Try
        End If
    End Function 'DoesItemExist
    ''' <summary>
    ''' Returns the full text of a script stored under the application folder in Scripts, in
    ''' subfolder sFolder, or an empty string when the file is missing or cannot be read.
    ''' </summary>
    Friend Function ReadSQLScript(ByVal fiName As String, ByVal sFolder As String) As String
        Dim fiPath, mStrText As String
        Dim srPath As System.IO.StreamReader
        mStrText = String.Empty
        Try
            fiPath = sAppPAth + "\Scripts\\" + sFolder + "\" + fiName
            If IO.File.Exists(fiPath) = True Then
                srPath = New System.IO.StreamReader(fiPath)
                mStrText = srPath.ReadToEnd()
                srPath.Close()
                srPath = Nothing
                Return mStrText
            Else
                ' A missing file shows a box and is also logged through ErrHandler with a fixed
                ' code, and the caller still gets the empty string rather than an exception.
                MsgBox("File " & fiPath & " not found", MsgBoxStyle.Critical, "File Error 7")
                Call ErrHandler(1704521, "File " & fiPath & " not found", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return mStrText
            End If
        Catch fnfEx As FileNotFoundException
            Return mStrText
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return mStrText
        End Try
    End Function
    ''' <summary>
    ''' Writes a fixed value into the mModLevel setting and saves it. EncryptPwd and DecryptPwd both
    ''' load that setting into IvyEn as its KeyPhrase.
    ''' </summary>
    Friend Sub LoadAMX()
        Try
            My.Settings.mModLevel = "<KEY_PHRASE>"
            My.Settings.Save()
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        End Try
    End Sub
    'Connects to SQL Server
    Dim smoSQLServer As Server
    ''' <summary>
    ''' These private fields are filled by ConnectToSQLServer and read by getLoginInfo, which
    ''' disconnects the connection and sets the server back to Nothing when it finishes.
    ''' </summary>
    Dim smoSQLConn As ServerConnection
    ''' <summary>
    ''' Opens an SMO connection to the server named in sSRX and wraps it in a Server object. It
    ''' returns True on success and False after reporting the error. Credentials come from the
    ''' module fields, so they must be set before the call.
    ''' </summary>
    Public Function ConnectToSQLServer() As Boolean
        smoSQLConn = New ServerConnection()
        smoSQLConn.ServerInstance = sSRX
        ' The connect timeout is given in seconds, so an unreachable server fails after about 15
        ' seconds instead of blocking longer.
        smoSQLConn.ConnectTimeout = 15
        ' With pooling off, the later Disconnect closes the physical connection rather than
        ' handing it back to a pool.
        smoSQLConn.NonPooledConnection = True
        Try
            ' nt False selects SQL authentication with sUIDx and sPWDX. nt True uses the Windows
            ' identity of the running process and sets no login or password.
            If nt = False Then
                smoSQLConn.LoginSecure = False
                smoSQLConn.Login = sUIDx
                smoSQLConn.Password = sPWDX
                smoSQLConn.Connect()
                smoSQLServer = New Server(smoSQLConn)
            Else
                smoSQLConn.LoginSecure = True
                smoSQLConn.Connect()
                smoSQLServer = New Server(smoSQLConn)
            End If
            Return True
        Catch SmoEx As SmoException
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, SmoEx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return False
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return False
        End Try
    End Function 'ConnectToSQLServer
    ''' <summary>
    ''' Writes an HTML report of every login on the current server to the temp folder under the name
    ''' sTitle, then opens it in a browser. The report lists each login's basic properties, its
    ''' server roles and its database mappings. Afterwards it removes mTag from the child tag list
    ''' and moves the tree selection.
    ''' </summary>
    Public Sub getLoginInfo(ByVal sTitle As String, ByVal mTag As String)
        Dim nSearch As Integer
        Dim arrDbMappings As Array
        Dim mStr As New Text.StringBuilder
        Dim rnt As String = String.Empty
        Dim mBeReport As New Text.StringBuilder
        Dim frmS As frmStatus = Nothing
        ' A report left over from an earlier run is deleted first. The Append mode on the next
        ' line therefore always starts a fresh file.
        If IO.File.Exists(sAppPAth + My.Settings.tempfolderpath + "\" + sTitle) = True Then Kill(sAppPAth + My.Settings.tempfolderpath + "\" + sTitle)
        Dim fsb As New FileStream(sAppPAth + My.Settings.tempfolderpath + "/" + sTitle, FileMode.Append)
        Dim strmw As New StreamWriter(fsb)
        'Construct Report Header Begin
        mBeReport.Append("<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN > ")
        mBeReport.Append("<html>")
        mBeReport.Append("<head>")
        mBeReport.Append("<meta http-equiv=Content-Type content=text/html; charset=utf-8> ")
        mBeReport.Append("<title>Login Report</title></head>")
        mBeReport.Append("<body>")
        mBeReport.Append("<blockquote><p><font color=#AE5700 size=4 face=Verdana, Arial, Helvetica, sans-serif>SQL SPY Login Report for " + sSRX + "</font><br />")
        mBeReport.Append(Now().ToString + "</p></blockquote>")
        ' The header goes to the stream before the connection is tried, so the file already exists
        ' and holds a header even when the connection fails.
        strmw.Write(mBeReport)
        mBeReport.Length = 0
        strmw.Write("<blockquote>")
        strmw.Write("<hr />")
        'Construct Report Header ends here
        If Not mBeReport Is Nothing Then mBeReport = Nothing
        Try
            If ConnectToSQLServer() = True Then
                ' The status form is given the last login index, and ProgressBar1.Value is later
                ' set to the loop counter, from 0 up to that index.
                frmS = New frmStatus(smoSQLServer.Logins.Count - 1)
                frmS.Show()
                ' The DoEvents calls let the status form paint and let other UI events run during
                ' the long SMO loop.
                Application.DoEvents()
                frmS.ProgressBar1.Step = 1
                For nSearch = 0 To smoSQLServer.Logins.Count - 1
                    If blnCancel = True Then Exit For
                    Application.DoEvents()
                    frmS.Label2.Text = "Checking Login: " + smoSQLServer.Logins(nSearch).Name
                    Application.DoEvents()
                    frmS.ProgressBar1.Value = nSearch
                    'Get Default Information
                    mStr.Append("<p>")
                    ' Each property read sits in its own Try. A login whose properties cannot be
                    ' retrieved still gets the rest of its entry written, and only a missing name
                    ' or default database leaves a placeholder behind.
                    Try
                        mStr.Append("<b>" & (nSearch + 1).ToString + ". Login: </b>" & smoSQLServer.Logins(nSearch).Name + "<br />")
                    Catch PBef As PropertyCannotBeRetrievedException
                        mStr.Append("<b>Login:</b> [???]<br />")
                    End Try
                    Try
                        mStr.Append("<b>&nbsp &nbsp Created: </b>" + smoSQLServer.Logins(nSearch).CreateDate.ToString & "<b>&nbsp &nbsp Modified: </b>" + smoSQLServer.Logins(nSearch).DateLastModified.ToString + "<br />")
                    Catch PRef As PropertyCannotBeRetrievedException
                    End Try
                    Try
                        mStr.Append("<b>&nbsp &nbsp Login Type: </b>" + smoSQLServer.Logins(nSearch).LoginType.ToString + "<b>&nbsp &nbsp Language: </b>" + smoSQLServer.Logins(nSearch).LanguageAlias + "<br />")
                    Catch ptrex As PropertyCannotBeRetrievedException
                    End Try
                    Try
                        mStr.Append("<b>&nbsp &nbsp Default Database: </b>" & smoSQLServer.Logins(nSearch).DefaultDatabase & "<br />")
                    Catch drp As PropertyCannotBeRetrievedException
                        mStr.Append("<b>Default Database:</b><font color=#FF0000> <em>[NONE]</em></font><br />")
                    End Try
                    mStr.Append("</p>")
                    'Get database roles
                    mStr.Append("<p>")
                    If blnCancel = True Then Exit For
                    ' ListMembers returns the server roles of the login. An empty collection
                    ' prints "1. NONE", and any empty role name also prints "1. NONE" in place of
                    ' its numbered line.
                    Dim arrStrings As System.Collections.Specialized.StringCollection = smoSQLServer.Logins(nSearch).ListMembers()
                    If Not arrStrings Is Nothing OrElse arrStrings.Count > 0 Then
                        mStr.Append("<b>&nbsp &nbsp &nbsp &nbsp Server Role(s):</b><br />")
                        If arrStrings.Count = 0 Then
                            mStr.Append("&nbsp &nbsp &nbsp &nbsp &nbsp 1. NONE")
                        End If
                        For siLoop As Integer = 0 To arrStrings.Count - 1
                            If arrStrings(siLoop).ToString.Length > 0 Then
                                mStr.Append("&nbsp &nbsp &nbsp &nbsp &nbsp &nbsp " + (siLoop + 1).ToString + ". " + UCase(arrStrings(siLoop).ToString) + "<br />")
                            Else
                                mStr.Append("&nbsp &nbsp &nbsp &nbsp &nbsp &nbsp 1. NONE")
                            End If
                        Next
                        arrStrings.Clear()
                    Else
                        mStr.Append("<br />")
                    End If
                    mStr.Append("</p>")
                    '*******************************************************************************
                    'Get Database Mappings
                    mStr.Append("<p>")
                    ' Each database mapping is turned into text and cut between "Database=" and
                    ' "User=". For the text "Database=[db1];User=[u1]", nDbPos is 1 and nUserPos
                    ' is 16. Mid takes from position 10, which gives "[db1];User=[u1]"; removing
                    ' brackets and semicolons leaves "db1User=u1", and the replacement makes it
                    ' "db1 <b>as User: </b>u1".
                    arrDbMappings = smoSQLServer.Logins(nSearch).EnumDatabaseMappings()
                    mStr.Append("<b>&nbsp &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp Has Database Access To:</b><br />")
                    ' When EnumDatabaseMappings returns Nothing, the default database alone is
                    ' listed as entry 1, if it can be read.
                    If Not arrDbMappings Is Nothing Then
                        Dim nMap, nDbPos, nUserPos As Integer
                        For nMap = 0 To arrDbMappings.GetUpperBound(0)
                            nDbPos = InStr(arrDbMappings.GetValue(nMap).ToString, "Database=")
                            nUserPos = InStr(arrDbMappings.GetValue(nMap).ToString, "User=")
                            rnt = Mid(arrDbMappings.GetValue(nMap).ToString, nDbPos + 9, nUserPos + 5)
                            rnt = Replace(Replace(rnt, "[", ""), "]", "")
                            rnt = Replace(rnt, ";", "")
                            rnt = Replace(rnt, "User=", " <b>as User: </b>", )
                            mStr.Append("&nbsp &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp" + (nMap + 1).ToString + ". " + rnt + "<br />")
                            rnt = String.Empty
                        Next nMap
                    Else
                        Try
                            mStr.Append("&nbsp &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp" + "1" + ". " + smoSQLServer.Logins(nSearch).DefaultDatabase + "<br />")
                        Catch within As PropertyCannotBeRetrievedException
                        End Try
                    End If
                    mStr.Append("</p>")
                    If Not arrDbMappings Is Nothing Then
                        Array.Clear(arrDbMappings, 0, 0)
                    End If
                    ' Every login block is closed with body and html end tags and followed by a
                    ' row of 33 asterisks. The file is written login by login, so mStr never holds
                    ' more than one login's HTML.
                    rnt = StrDup(33, "*")
                    mStr.Append("<br />")
                    mStr.Append("</body>")
                    mStr.Append("</html>")
                    strmw.Write(mStr.ToString) 'Write the string already
                    mStr.Length = 0 'Free up string
                    strmw.Write(rnt)
                Next nSearch
                ' On the normal path the SMO connection is closed here, and smoSQLServer is set to
                ' Nothing so the Finally block does not disconnect a second time.
                If Not smoSQLServer Is Nothing Then
                    smoSQLConn.Disconnect()
                    smoSQLServer = Nothing
                End If
                frmS.Close()
            Else
                MsgBox("Unable to Connect")
            End If
            ' Both streams must be closed before the browser is started, so the file is complete
            ' on disk when it is opened.
            strmw.Close()
            fsb.Close()
            If IO.File.Exists(sAppPAth + My.Settings.tempfolderpath + "/" + sTitle) = True Then
                Dim sText As String = "file:///" + sAppPAth + My.Settings.tempfolderpath + "/" + sTitle

                Call ProcessOpen(sText)
            End If
            Try
                ' Removes this report's tag from arrChildren and moves the tree selection. The
                ' list is cleared completely when at most one MDI child window remains open.
                ManageChildTag(mTag, ChildAction.RemoveFromChildrenArray)
                SelectParentNode()
                If CountChildWindows(frmMain) <= 1 Then arrChildren.Clear()
            Catch x As Exception
                If Err.Number <> 0 Then Call ErrHandler(Err.Number, x.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End Try
        Catch pc As PropertyCannotBeRetrievedException
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, pc.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        Catch Ino As InvalidSmoOperationException
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, Ino.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        Catch sx As SmoException
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, sx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        Catch ex As Exception
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        Finally
            ' A failure inside the loop still releases the report file, the connection and the
            ' status form.
            strmw.Close()
            fsb.Close()
            ' Runs on every exit, including an exception in the loop, so the SMO connection is
            ' released even when the report stops partway.
            If Not smoSQLServer Is Nothing Then
                smoSQLConn.Disconnect()
                smoSQLServer = Nothing
            End If
            If Not frmS Is Nothing Then frmS.Close()
        End Try
    End Sub
    'Get assembly version of exe
    Public Function Version() As String
        Try
            ' Takes the file version of the executing assembly and returns only its major, minor
            ' and build parts joined by dots; the revision part is dropped. On failure it returns
            ' an empty string.
            Dim fi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Return CStr(fi.FileMajorPart) & "." & CStr(fi.FileMinorPart) & "." & CStr(fi.FileBuildPart)
        Catch ex As Exception
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            Return String.Empty
        End Try
    End Function
    'Valid email address
    Public Function IsValidEmail(ByVal strIn As String) As Boolean
        ' strIn must not be Nothing, because its Length is read before the pattern runs. An empty
        ' string returns False.
        If strIn.Length = 0 Then Return False
        Return System.Text.RegularExpressions.Regex.IsMatch(strIn, "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$")
    End Function
    'Filter datatable
    Public Function SelectDistinct(ByVal dt As DataTable, ByVal fArray As ArrayList) As DataTable
        ' Returns a new table with dt's columns and one row for each distinct combination of the
        ' fields named in fArray, sorted by those fields in ascending order. A Nothing table or an
        ' empty field list returns Nothing.
        Try
            If dt Is Nothing OrElse fArray.Count = 0 Then
                SelectDistinct = Nothing
                Exit Function
            End If
            'Sort the table first
            Dim strSort As String = ""
            For i As Integer = 0 To fArray.Count - 1
                ' For fields Name and Type, the loop builds "Name ASC, Type ASC, ", and the Remove
                ' below drops only the last comma, leaving "Name ASC, Type ASC " for dt.Select.
                strSort += CStr(fArray(i)) & " ASC, "
            Next
            strSort = strSort.Remove(strSort.LastIndexOf(","), 1)

            'create the table that you want (columns only)
            Dim newTable As DataTable = dt.Clone()
            newTable.Clear()
            Dim curentRow As DataRow = Nothing
            Dim previousRow As DataRow
            'output the rows
            For Each previousRow In dt.Select("", strSort)
                ' Rows come in sorted order, so equal rows are adjacent. A row is imported when it
                ' is the first row or when it differs from the row just before it in any listed
                ' field.
                If curentRow Is Nothing OrElse Not CompareRows(curentRow, previousRow, fArray) Then
                    newTable.ImportRow(previousRow)
                End If
                curentRow = previousRow
            Next
            Return newTable
        Catch ex As Exception
            If (Err.Number <> 0) Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            Return Nothing
        End Try
    End Function
    'Filter datatable
    Private Function CompareRows(ByVal prevRow As DataRow, ByVal curRow As DataRow, ByVal fArray As ArrayList) As Boolean
        Try
            ' A null in the first column of either row counts as different, so such a row is
            ' always imported by SelectDistinct even if its listed fields match.
            If prevRow.IsNull(0) OrElse curRow.IsNull(0) OrElse fArray.Count = 0 Then Return False
            Dim blnEquals As Boolean = True
            For i As Integer = 0 To fArray.Count - 1
                Dim fieldName As String = CStr(fArray(i))
                ' Fields are compared by their string forms, so 1 and "1" are equal. If CStr
                ' throws, for example on a DBNull, the error is reported and the function returns
                ' the Boolean default, False.
                If CStr(prevRow(fieldName)) <> CStr(curRow(fieldName)) Then
                    blnEquals = False
                End If
            Next
            Return blnEquals
        Catch ex As Exception
            If (Err.Number <> 0) Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        End Try
    End Function

    Friend Function ElapsedTime() As String
        Try
            Dim ts As TimeSpan = mFinishTime.Subtract(mStartTime)
            ' Only the Hours component is used, so spans of a day or more wrap around. 25 hours, 3
            ' minutes and 4 seconds is shown as "01:03:04 (hh:mm:ss)".
            Return ts.Hours.ToString("00") + ":" + ts.Minutes.ToString("00") + ":" + ts.Seconds.ToString("00") + " (hh:mm:ss)"
        Catch ex As Exception
            If (Err.Number <> 0) Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            Return String.Empty
        End Try
    End Function
    Friend Function CheckWaitValue() As Decimal
        Try
            ' Converts the blockthres setting to a Decimal. If the conversion raises VB error 13,
            ' a type mismatch, it returns 2 without reporting. Any other error is reported and the
            ' result is zero.
            Dim dblVal As New Decimal(My.Settings.blockthres)
            Return dblVal
        Catch ex As Exception
            If Err.Number <> 0 Then
                If Err.Number = 13 Then
                    Return New Decimal(2)
                End If
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return Decimal.Zero
        End Try
    End Function
    Friend Function SearchChildArray(ByVal mTag As String) As Integer
        Try
            If arrChildren IsNot Nothing Then
                ' Sorting arrChildren in place is needed before BinarySearch. It also reorders the
                ' list, so any index returned refers to the sorted order.
                arrChildren.Sort()
                Dim pos As Integer = arrChildren.BinarySearch(mTag, New System.Collections.CaseInsensitiveComparer())
                ' A non-negative result is the position of mTag, ignoring case, and a negative
                ' result means it is absent. When arrChildren is Nothing the function ends without
                ' a Return and gives 0. After an exception it returns -1000.
                Return pos
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            Return -1000
        End Try
    End Function
    Friend Enum ChildAction
        RemoveFromChildrenArray = 1
    End Enum
    ''' <summary>
    ''' mAction 0 adds mTag if it is absent, 1 removes it if present, and 2 does nothing. An empty
    ''' tag or a Nothing list is ignored.
    ''' </summary>
    Friend Sub ManageChildTag(ByVal mTag As String, ByVal mAction As Integer)
        Try
            If mTag.Length = 0 Then Exit Sub
            If arrChildren IsNot Nothing Then
                ' The index comes from the list just sorted inside SearchChildArray. RemoveAt(i)
                ' therefore removes the right entry, because nothing changes the order between the
                ' search and the removal.
                Dim i As Integer = SearchChildArray(mTag)
                Select Case mAction
                    Case 0
                        If i < 0 Then
                            arrChildren.Add(mTag)
                        End If
                    Case 1
                        If i >= 0 Then arrChildren.RemoveAt(i)
                    Case 2
                End Select
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        End Try
    End Sub
    'Primitive Number Increaser or Decreaser
    Friend Function FixVal(ByVal new_value As Long) As Integer
        Try
            Dim retstr As String = String.Empty
            Dim retlong As Double = 0
            ' Scales a count into roughly 10 to 100. Values of zero or less give 0, and 1 to 100
            ' come back unchanged. Larger values are divided by a power of ten chosen from their
            ' digit count, so 250 gives 25, 4567 gives 46 and 12345 gives 12.
            Select Case new_value
                'Just return the value as is.
                Case Is <= 0
                    Return 0
                Case 1 To 100
                    Return CInt(Math.Round(CDec(new_value), 0))
                Case Is > 100
                    Dim xstr As String = new_value.ToString
                    ' ix is the digit count minus two. A 3-digit value gives 1 and is divided by
                    ' 10, a 4-digit value gives 2 and is divided by 100, and 5 or more digits
                    ' divide by 1 followed by ix zeros.
                    Dim ix As Integer = xstr.Length - 2
                    If ix > 2 Then
                        retstr = "1" + StrDup(ix, "0")
                        ' With 5 or more digits, dividing by 10 to the power ix leaves two whole
                        ' digits, so 98765 gives 98.765, which rounds to 99.
                        retlong = CDbl(new_value) / CLng(retstr)
                        If retlong < 101 Then
                            Return CInt(Math.Round(retlong, 0))
                        Else
                            retlong = new_value / 10
                            Return CInt(retlong)
                        End If
                    ElseIf ix = 2 Then
                        ' CInt rounds halves to the nearest even number, so 4550 divided by 100 is
                        ' 45.5 and becomes 46, while 4450 gives 44.
                        retlong = new_value / 100
                        Return CInt(retlong)
                    ElseIf ix = 1 Then
                        retlong = new_value / 10
                        Return CInt(retlong)
                    ElseIf ix = 0 Then
                        Return 0
                    End If
            End Select
        Catch dz As DivideByZeroException
            If Err.Number <> 0 Then
                Return 0
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Return 0
            End If
        End Try
    End Function 'FixVal
    'Export the DataSet to file in DS3 format: Consists of a header row as the first line and data rows by CRLF.
    Friend Sub WriteDataSetToFile(ByVal ds As DataSet, ByVal dsname As String)
        Dim sLine As ArrayList
        Dim nLine As Integer
        Dim sTxt As String
        Dim strmw As StreamWriter = Nothing
        ' A Nothing DataSet or table name stops with a warning box before any file is touched.
        If ds Is Nothing Then
            MsgBox("Common.WriteDataSetToFile - ds is Nothing", MsgBoxStyle.Exclamation, "Param is Nothing")
            Exit Sub
        ElseIf dsname = Nothing Then
            MsgBox("Common.WriteDataSetToFile - dsname is Nothing", MsgBoxStyle.Exclamation, "Param is Nothing")
            Exit Sub
        End If
        Try
            ' Only the first table's row count is checked here, while the rows written below come
            ' from the table named dsname.
            If ds.Tables(0).Rows.Count > 0 Then
                Dim strDelim As String = String.Empty
                ' The field delimiter is the four characters after the first "=" on the schema
                ' file's first line. A first line "key=;;;;" gives ";;;;". A line with no "="
                ' stops the export with a message.
                If File.Exists(sAppPAth + My.Settings.xSchema) = True Then
                    Dim srSchema As New System.IO.StreamReader(sAppPAth + My.Settings.xSchema)
                    Dim xItem As String = srSchema.ReadLine()
                    srSchema.Close()
                    If xItem.Length > 0 Then
                        Dim i As Integer = InStr(xItem, "=")
                        If i > 0 Then
                            strDelim = Mid(xItem, i + 1, 4)
                        Else
                            MsgBox("Common.WriteDataSetToFile - i=0", MsgBoxStyle.Exclamation, "Value is Nothing")
                            Exit Sub
                        End If
                    End If
                Else
                    MsgBox("Common.WriteDataSetToFile - " + sAppPAth + My.Settings.xSchema + " not found", MsgBoxStyle.Exclamation, "File Not Found")
                    Exit Sub
                End If

                'build your arraylist
                sLine = New ArrayList
                Dim x, y As Integer
                ' Each row becomes its values joined by a double quote followed by the delimiter,
                ' with one double quote after the last value. With values a and b and delimiter D,
                ' the row becomes a"Db", which ReadDs3file turns back into a and b by removing
                ' quotes and splitting.
                For x = 0 To ds.Tables(dsname).Rows.Count - 1
                    Dim sb As New Text.StringBuilder
                    sLine.Add(sb)
                    For y = 0 To ds.Tables(dsname).Columns.Count - 1
                        sb.Append(ds.Tables(dsname).Rows(x)(y).ToString)
                        If y <> ds.Tables(dsname).Columns.Count - 1 Then sb.Append("""" + strDelim)
                        If y = ds.Tables(dsname).Columns.Count - 1 Then sb.Append("""")
                    Next
                Next
                'write your arraylist to the file
                sTxt = ""
                ' The True argument opens the export file in append mode, so every call adds rows
                ' after what earlier calls wrote. No header line is written.
                strmw = New StreamWriter(sAppPAth + My.Settings.ds3FilePath, True)
                For nLine = 0 To sLine.Count - 1
                    ' Carriage returns and line feeds inside values are removed, so each row stays
                    ' on a single physical line and ReadDs3file reads one row per ReadLine.
                    sTxt = Replace(sLine.Item(nLine).ToString, vbCr, "")
                    sTxt = Replace(sTxt, vbCr, "")
                    sTxt = Replace(sTxt, vbLf, "")
                    strmw.WriteLine(sTxt)
                Next
                strmw.Flush()
                strmw.Close()
                sLine.Clear()
                sLine = Nothing
            End If
        Catch ex As System.IO.IOException
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        Finally
            ' Runs after the explicit Close on the normal path as well. It closes the writer when
            ' an exception stops the export partway through.
            If Not strmw Is Nothing Then strmw.Close()
        End Try
    End Sub
    'Read the Ds3file and Build the HTML report
    Friend Sub ReadDs3file()
        Dim strDelim As String = String.Empty
        Dim ds3 As DataSet
        Dim srr As StreamReader = Nothing
        Try
            ' The delimiter is taken from the schema file exactly as WriteDataSetToFile takes it,
            ' so both sides split on the same four characters. A missing "=" only shows a box, and
            ' reading goes on with an empty delimiter.
            If File.Exists(sAppPAth + My.Settings.xSchema) = True Then
                Dim srSchema As New System.IO.StreamReader(sAppPAth + My.Settings.xSchema)
                Dim xItem As String = srSchema.ReadLine()
                srSchema.Close()
                srSchema = Nothing
                If xItem.Length > 0 Then
                    Dim i As Integer = InStr(xItem, "=")
                    If i > 0 Then
                        strDelim = Mid(xItem, i + 1, 4)
                    Else
                        MsgBox("Length is 0")
                    End If
                End If
            Else
                MsgBox("Common.ReadDs3file - " + sAppPAth + My.Settings.xSchema + " not found", MsgBoxStyle.Exclamation, "File Not Found")
                Exit Sub
            End If
            ds3 = New DataSet()
            ' The empty culture name gives the invariant culture, so the table's sorting and
            ' comparison rules do not depend on the user's regional settings.
            ds3.Locale = New System.Globalization.CultureInfo("", True)
            If File.Exists(sAppPAth + My.Settings.ds3FilePath) = True Then
                ' The table has twelve fixed text columns, Col1 to Col12, filled by position from
                ' each line's fields.
                Dim dt3 As New DataTable("ds3")
                dt3.Columns.Add("Col1")
                dt3.Columns.Add("Col2")
                dt3.Columns.Add("Col3")
                dt3.Columns.Add("Col4")
                dt3.Columns.Add("Col5")
                dt3.Columns.Add("Col6")
                dt3.Columns.Add("Col7")
                dt3.Columns.Add("Col8")
                dt3.Columns.Add("Col9")
                dt3.Columns.Add("Col10")
                dt3.Columns.Add("Col11")
                dt3.Columns.Add("Col12")
                ' An empty row is added before any file data, so the table passed to
                ' BuildHtmlTable always starts with a row whose columns are all null.
                Dim row0 As DataRow = dt3.NewRow()
                dt3.Rows.Add(row0)
                ' Each line has every double quote removed and is then split on the delimiter.
                ' With an empty delimiter, Split returns the whole line as a single field in Col1.
                srr = New StreamReader(sAppPAth + My.Settings.ds3FilePath)
                Dim str As String = String.Empty
                Do
                    str = srr.ReadLine()
                    If Not str Is Nothing Then
                        ' A line with more than twelve fields makes Rows.Add throw, which ends the
                        ' whole read in the handler below, where the file is closed. Shorter lines
                        ' fill the leading columns and leave the rest null.
                        dt3.Rows.Add(Split(Replace(str, """", ""), strDelim))
                    End If
                Loop While Not str Is Nothing
                If Not srr Is Nothing Then
                    srr.Close()
                    srr = Nothing
                End If
                ' A new DataSet named ds3 replaces the unnamed one built earlier, and dt3 is added
                ' to it before CreateBaseFile and BuildHtmlTable run in that order.
                ds3 = New DataSet("ds3")
                ds3.Locale = New System.Globalization.CultureInfo("", True)
                ds3.Tables.Add(dt3)
                CreateBaseFile()
                BuildHtmlTable(ds3)
                If Not ds3 Is Nothing Then ds3.Dispose()
                If Not dt3 Is Nothing Then dt3.Dispose()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            If Not srr Is Nothing Then srr.Close()
        End Try
    End Sub
    'Decrypt the Password
    Friend Function DecryptPwd(ByVal en As String) As String
        Dim strPwd As String = String.Empty
        Dim oDe As IvyEN.IvyEncrypt.IvyEn
        Try
            ' An empty input returns an empty string without creating IvyEn. Only
            ' ApplicationException is caught here, so other exceptions, such as one from a Nothing
            ' argument, reach the caller.
            If en.Length <= 0 Then Return String.Empty
            oDe = New IvyEN.IvyEncrypt.IvyEn
            ' The KeyPhrase comes from the mModLevel setting that LoadAMX writes. The decrypted
            ' result is trimmed of surrounding spaces before it is returned.
            oDe.KeyPhrase = My.Settings.mModLevel.ToString()
            strPwd = Trim(oDe.Text2Decrypt(en))
            If Not oDe Is Nothing Then
                oDe.Dispose()
                oDe = Nothing
            End If
            Return strPwd
        Catch ae As System.ApplicationException
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ae.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function
    'Encrypt Password
    Friend Function EncryptPwd(ByVal plain As String) As String
        Dim strPwd As String = String.Empty
        Dim oEn As IvyEN.IvyEncrypt.IvyEn
        Try
            oEn = New IvyEN.IvyEncrypt.IvyEn
            oEn.KeyPhrase = My.Settings.mModLevel.ToString()
            ' The same mModLevel setting is used as the key phrase as in DecryptPwd, and the
            ' result is trimmed. A Nothing argument throws, and that exception is not caught here.
            strPwd = Trim(oEn.Text2Encrypt(plain.ToString()))
            If Not oEn Is Nothing Then
                oEn.Dispose()
                oEn = Nothing
            End If
            Return strPwd
        Catch ae As System.ApplicationException
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ae.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function
    'Read the ConnectionInfo file settings
    '*************************************************
    Friend Function ReadConnectionInfo(ByVal srv As String) As String
        Dim fiConn As String
        Dim srConn As System.IO.StreamReader
        Try
            fiConn = sAppPAth + "/c7f/lconfig_" + Replace(srv.ToString, "\", "@").ToString + ".c7f"
            If IO.File.Exists(fiConn) = True Then
                Dim mstr As String = String.Empty
                If IO.File.Exists(fiConn) = True Then
                    srConn = New System.IO.StreamReader(fiConn)
                    mstr = srConn.ReadLine()
                    srConn.Close()
                    srConn = Nothing
                End If
                ' Only the first line of the file is returned. An empty file returns Nothing from
                ' ReadLine.
                Return mstr
            Else
                ' A missing file returns the literal text "File not found" instead of an empty
                ' string, so callers must compare against that text.
                Return "File not found"
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function
    'Read the password info file
    Friend Function ReadPasswordInfo(ByVal srv As String) As String
        Dim fiConn As String
        Dim srConn As System.IO.StreamReader
        Try
            ' Uses the same naming rule as ReadConnectionInfo but with the pconfig_ prefix. The
            ' first line is passed through DecryptPwd before it is returned.
            fiConn = sAppPAth + "\c7f\pconfig_" + Replace(srv.ToString, "\", "@").ToString + ".c7f" 'Decryption needed
            If IO.File.Exists(fiConn) = True Then
                Dim mstr As String = String.Empty
                If IO.File.Exists(fiConn) = True Then
                    srConn = New System.IO.StreamReader(fiConn)
                    mstr = DecryptPwd(srConn.ReadLine())
                    srConn.Close()
                    srConn = Nothing
                End If
                Return mstr
            Else
                Return "File not found"
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Shared by all four connection-string builders. Each call overwrites it completely before
    ''' returning it.
    ''' </summary>
    Dim sConnect As String = String.Empty
    ''' <summary>
    ''' Builds an SQL-authentication connection string from sPWDX, sUIDx, sDBx and sSRX. Persist
    ''' Security Info=False keeps the password out of the connection's ConnectionString once it is
    ''' open. Timeout is in seconds, so 30 appends "Connect Timeout=30".
    ''' </summary>
    Friend Function SQLConnSQLAuth(ByVal Timeout As Integer) As String
        Try
            ' The password is quoted; the other values are joined without quoting, so none of them
            ' may contain a semicolon. sConnect is shared by all four builders, and each call
            ' overwrites it.
            sConnect = "Password=""" + Replace(sPWDX, """", """""") + """;"
            sConnect += "Persist Security Info=False;"
            sConnect = sConnect + "User ID=" + sUIDx + ";"
            sConnect = sConnect + "Initial Catalog=" + sDBx + ";"
            sConnect = sConnect + "Data Source=" + sSRX + ";"
            sConnect += "Application Name=SQL Monitoring By FensaRel;"
            sConnect += "Workstation ID=SQL Monitoring By FensaRel;"
            sConnect = sConnect + "Connect Timeout=" & Timeout
            Return sConnect
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function 'SQLConnSQLAuth
    ''' <summary>
    ''' Same layout as the parameterless overload, but it takes the database, server, login and
    ''' password as arguments and reads no module fields.
    ''' </summary>
    Friend Function SQLConnSQLAuth(ByVal Timeout As Integer, ByVal db As String, ByVal srv As String, ByVal uid As String, ByVal pwd As String) As String
        Try
            sConnect = "Password=""" + Replace(pwd, """", """""") + """;"
            sConnect += "Persist Security Info=False;"
            sConnect = sConnect + "User ID=" + uid + ";"
            sConnect = sConnect + "Initial Catalog=" + db + ";"
            sConnect = sConnect + "Data Source=" + srv + ";"
            sConnect += "Application Name=SQL Monitoring By FensaRel;"
            sConnect += "Workstation ID=SQL Monitoring By FensaRel;"
            sConnect = sConnect + "Connect Timeout=" & Timeout
            Return sConnect
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function 'SQLConnSQLAuth
    ''' <summary>
    ''' Builds a Windows-authentication string from sSRX and sDBx. Trusted_Connection=yes makes the
    ''' client log in with the current Windows identity, so no login or password is included.
    ''' </summary>
    Friend Function SQLConnWinAuth(ByVal Timeout As Integer) As String
        Try
            sConnect = "Data Source=" + sSRX + ";"
            sConnect = sConnect + "Initial Catalog=" + sDBx + ";"
            sConnect += "Trusted_Connection=yes;"
            sConnect += "Application Name=SQL Monitoring By FensaRel;"
            sConnect += "Workstation ID=SQL Monitoring By FensaRel;"
            sConnect = sConnect + "Connect Timeout=" & Timeout
            Return sConnect
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function 'SQLConnWinAuth
    ''' <summary>
    ''' The same string as the parameterless overload, built from the given database and server
    ''' instead of the module fields.
    ''' </summary>
    Friend Function SQLConnWinAuth(ByVal Timeout As Integer, ByVal db As String, ByVal srv As String) As String
        Try
            sConnect = "Data Source=" + srv + ";"
            sConnect = sConnect + "Initial Catalog=" + db + ";"
            sConnect += "Trusted_Connection=yes;"
            sConnect += "Application Name=SQL Monitoring By FensaRel;"
            sConnect += "Workstation ID=SQL Monitoring By FensaRel;"
            sConnect = sConnect + "Connect Timeout=" & Timeout
            Return sConnect
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function 'SQLConnWinAuth
    ''' <summary>
    ''' Runs Qstr against the current server and returns a DataSet with the results in a table named
    ''' sQueryName. It returns Nothing after any error. ErrCode tells the caller which kind of SQL
    ''' error occurred: 0 before the query, 170 or 233 for the cases below, and 198 for the
    ''' remaining handled SQL errors.
    ''' </summary>
    Friend Function QueryString(ByVal sQueryName As String, ByVal Qstr As String, ByVal db As String, ByVal Timeout As Integer) As DataSet
        Dim ds_ As New DataSet
        Try
            ' A missing argument is logged with code 12256 and the function exits without a value,
            ' so the caller gets Nothing.
            If sQueryName Is Nothing OrElse Len(sQueryName) <= 0 Then
                ErrHandler(12256, "sQueryName=NULL", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString() & ":QueryString:1Null")
                Exit Function
            ElseIf Qstr Is Nothing OrElse Len(Qstr) <= 0 Then
                ErrHandler(12256, "Qstr=NULL", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString() & ":QueryString:2Null")
                Exit Function
            ElseIf db Is Nothing OrElse Len(db) <= 0 Then
                ErrHandler(12256, "db=NULL", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString() & ":QueryString:3Null")
                Exit Function
            End If
            ''''****** End Function Param checks ******
            ErrCode = 0
            ' "x", in any case, selects master. The choice is stored in the shared sDBx, so it
            ' also changes the database that later parameterless connection-string calls use.
            If String.Compare(LCase(db), LCase("x"), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                sDBx = "master"
            Else
                sDBx = db
            End If
            'Create connection object
            Dim sqlConn As New SqlClient.SqlConnection
            ds_.Locale = New System.Globalization.CultureInfo("", True)
            ' nt chooses between the two parameterless builders, which read sSRX, sDBx and the
            ' login fields.
            If nt = True Then
                sqlConn.ConnectionString = SQLConnWinAuth(Timeout)
            Else
                sqlConn.ConnectionString = SQLConnSQLAuth(Timeout)
            End If
            'Create adapters object
            Dim sqlA As New SqlClient.SqlDataAdapter
            Dim sqlCmd As New SqlClient.SqlCommand(Qstr)
            sqlCmd.CommandTimeout = Timeout
            sqlCmd.CommandType = CommandType.Text
            sqlA.SelectCommand = sqlCmd
            sqlA.SelectCommand.Connection = sqlConn
            ds_.Clear()
            ' Fill opens the closed connection itself and closes it again when done. The Close and
            ' Dispose calls below still run on the normal path.
            sqlA.Fill(ds_, sQueryName)
            If Not sqlA Is Nothing Then sqlA.Dispose()
            If Not sqlCmd Is Nothing Then sqlCmd.Dispose()
            If Not sqlConn Is Nothing Then
                sqlConn.Close()
                sqlConn.Dispose()
            End If
            Return ds_
        Catch sqx As SqlClient.SqlException
            Dim nerr As Integer
            'Error checking turned OFF or Ignore errors done here....
            ErrCode = 198
            nerr = sqx.Number
            If nerr = 170 Then
                MsgBox(sqx.Message, MsgBoxStyle.Critical, "Script Error")
                ErrCode = 170
                ErrHandler(sqx.Number, sqx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            ElseIf nerr = 911 Then
                MsgBox(sqx.Message, MsgBoxStyle.Critical, "Script Error")
                ErrCode = 170
                ErrHandler(sqx.Number, sqx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            ElseIf nerr = 233 Then 'A connection was successfully established with the server, but then an error occurred during the login process
                MsgBox("Unable to create connection. Make sure that Allow Remote Connections is enabled if this is a SQL Server is 2005.", MsgBoxStyle.Exclamation, "Connection Error")
                ErrCode = 233
                ErrHandler(sqx.Number, sqx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            ElseIf nerr = 446 Then
                ' Error 446 is reported only on its first occurrence in the session. After err446
                ' is set, the same error returns Nothing without a message.
                If err446 = False Then
                    ErrHandler(sqx.Number, "This is a known Bug that FensaRel is aware of. We are currently working on it." + Constants.vbCrLf + "Object dependencies will not be shown due to this bug." + Constants.vbCrLf + Constants.vbCrLf + sqx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                    err446 = True
                End If
                Return Nothing
            ElseIf nerr = 15009 Then
                ErrHandler(sqx.Number, "Object is not owned by dbo. Unable to process request.", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            ElseIf nerr = 18456 Then
                ErrCode = 170
                ErrHandler(sqx.Number, "Login Wrong. Could be incorrect password or login is not valid. The password may have been changed since the last time you used SQL SPY.", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            ElseIf nerr = 53 Then
                ErrHandler(sqx.Number, "SQL Server does not exist or is offline.", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            Else
                ErrCode = 170
                ErrHandler(sqx.Number, sqx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            End If
        Catch se As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, se.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return Nothing
        End Try
    End Function 'QueryString
    ''' <summary>
    ''' Same flow as the other overload, but the server, login, password and authentication mode
    ''' come from the arguments, so no shared login field is changed. Error 53 here falls into the
    ''' general branch and sets ErrCode to 170.
    ''' </summary>
    Friend Function QueryString(ByVal sQueryName As String, ByVal Qstr As String, ByVal db As String, ByVal Timeout As Integer, ByVal srv As String, ByVal uid As String, ByVal pwd As String, ByVal usewin As Boolean) As DataSet
        Dim ds_ As New DataSet
        Try
            If sQueryName Is Nothing OrElse Len(sQueryName) <= 0 Then
                ErrHandler(12256, "sQueryName=NULL", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString() & ":QueryString:1Null")
                Exit Function
            ElseIf Qstr Is Nothing OrElse Len(Qstr) <= 0 Then
                ErrHandler(12256, "Qstr=NULL", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString() & ":QueryString:2Null")
                Exit Function
            ElseIf db Is Nothing OrElse Len(db) <= 0 Then
                ErrHandler(12256, "db=NULL", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString() & ":QueryString:3Null")
                Exit Function
            End If
            ''''****** End Function Param checks ******
            ErrCode = 0
            ' Only the local db argument is changed here. Unlike the other overload, sDBx is left
            ' as it was.
            If String.Compare(LCase(db), LCase("x"), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                db = "master"
            Else
                db = db
            End If
            'Create connection object
            Dim sqlConn As New SqlClient.SqlConnection
            ds_.Locale = New System.Globalization.CultureInfo("", True)
            If usewin = True Then
                sqlConn.ConnectionString = SQLConnWinAuth(Timeout, db, srv)
            Else
                sqlConn.ConnectionString = SQLConnSQLAuth(Timeout, db, srv, uid, pwd)
            End If
            'Create adapters object
            Dim sqlA As New SqlClient.SqlDataAdapter
            Dim sqlCmd As New SqlClient.SqlCommand(Qstr)
            sqlCmd.CommandTimeout = Timeout
            sqlCmd.CommandType = CommandType.Text
            sqlA.SelectCommand = sqlCmd
            sqlA.SelectCommand.Connection = sqlConn
            ds_.Clear()
            sqlA.Fill(ds_, sQueryName)
            If Not sqlA Is Nothing Then sqlA.Dispose()
            If Not sqlCmd Is Nothing Then sqlCmd.Dispose()
            If Not sqlConn Is Nothing Then
                sqlConn.Close()
                sqlConn.Dispose()
            End If
            Return ds_
        Catch sqx As SqlClient.SqlException
            Dim nerr As Integer
            'Error checking turned OFF or Ignore errors done here....
            ErrCode = 198
            nerr = sqx.Number
            If nerr = 170 Then
                MsgBox(sqx.Message, MsgBoxStyle.Critical, "Script Error")
                ErrCode = 170
                ErrHandler(sqx.Number, sqx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            ElseIf nerr = 911 Then
                MsgBox(sqx.Message, MsgBoxStyle.Critical, "Script Error")
                ErrCode = 170
                ErrHandler(sqx.Number, sqx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            ElseIf nerr = 233 Then 'A connection was successfully established with the server, but then an error occurred during the login process
                MsgBox("Unable to create connection. Make sure that Allow Remote Connections is enabled if this is a SQL Server is 2005.", MsgBoxStyle.Exclamation, "Connection Error")
                ErrCode = 233
                ErrHandler(sqx.Number, sqx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            ElseIf nerr = 446 Then
                If err446 = False Then
                    ErrHandler(sqx.Number, "This is a known Bug that FensaRel is aware of. We are currently working on it." + Constants.vbCrLf + "Object dependencies will not be shown due to this bug." + Constants.vbCrLf + Constants.vbCrLf + sqx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                    err446 = True
                End If
                Return Nothing
            ElseIf nerr = 15009 Then
                ErrHandler(sqx.Number, "Object is not owned by dbo. Unable to process request.", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            ElseIf nerr = 18456 Then
                ErrCode = 170
                ErrHandler(sqx.Number, "Login Wrong. Could be incorrect password or login is not valid. The password may have been changed since the last time you used SQL SPY.", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            Else
                ErrCode = 170  'fix for sqlserver.stop()
                ErrHandler(sqx.Number, sqx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Return Nothing
            End If
        Catch se As Exception
            If Err.Number <> 0 Then
                ErrHandler(Err.Number, se.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
            Return Nothing
        Finally
            ' Puts ErrCode back to 0 when no VB error number is set, so the code set in a handler
            ' survives only while Err.Number is nonzero.
            If Err.Number = 0 Then ErrCode = 0
        End Try
    End Function 'QueryString
    ''' <summary>
    ''' Moves the tree selection after a child window closes. Selecting one of the four category
    ''' nodes changes nothing. With no MDI children left, the root is selected; otherwise selection
    ''' moves to the selected node's parent.
    ''' </summary>
    Friend Sub SelectParentNode()
        Try
            If frmMain.XTree.SelectedNode Is Nothing Then Return
            Dim pText As String = frmMain.XTree.SelectedNode.Text
            Dim xParent As TreeNode = frmMain.XTree.SelectedNode.Parent
            frmMain.XTree.HideSelection = False
            Select Case LCase(pText)
                Case "databases"
                Case "user defined"
                Case "server level"
                Case "live monitoring"
                Case Else
                    ' The colon joins two statements on one line, so the root is selected and the
                    ' Sub exits only when no child windows remain.
                    If CountChildWindows(frmMain) < 1 Then SetActiveNodeToRoot() : Exit Sub
                    If String.Compare(frmMain.XTree.SelectedNode.Text, "databases", True, System.Globalization.CultureInfo.InvariantCulture) <> 0 Then
                        frmMain.XTree.SelectedNode = xParent
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
            If Not (Err.Number = 0 AndAlso Err.Number = 91) Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Selects the first top-level node and keeps the selection visible while the tree has no
    ''' focus. An empty tree throws on Nodes(0), and the handler reports it.
    ''' </summary>
    Friend Sub SetActiveNodeToRoot()
        Try
            With frmMain.XTree
                .HideSelection = False
                .SelectedNode = .Nodes(0) 'Only one root
            End With
        Catch ex As Exception
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Counts MDI children whose title ends with "User Connections", because Like treats the
    ''' leading "*" as any run of characters. After an exception the function returns 0.
    ''' </summary>
    Friend Function CountUserConnWindows(ByVal xParentForm As Form) As Integer
        Try
            Dim intNumberOfChildForms As Integer = 0
            ' This local frmMain hides the module-level main form inside this function, so frmMain
            ' here is only the loop variable.
            Dim frmMain As Form
            Dim frmName As String = "*User Connections"
            For Each frmMain In xParentForm.MdiChildren
                If frmMain.Text Like frmName Then
                    intNumberOfChildForms += 1
                End If
            Next frmMain
            CountUserConnWindows = intNumberOfChildForms
        Catch ex As Exception
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Counts the open MDI children of xParentForm by walking the MdiChildren array, returning 0 if
    ''' that fails.
    ''' </summary>
    Friend Function CountChildWindows(ByVal xParentForm As Form) As Integer
        Try
            Dim intNumberOfChildForms As Integer = 0
            Dim frmMain As Form
            For Each frmMain In xParentForm.MdiChildren
                intNumberOfChildForms += 1
            Next frmMain
            CountChildWindows = intNumberOfChildForms
        Catch ex As Exception
            If Err.Number <> 0 Then Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
        End Try
    End Function
    ''' <summary>
    ''' A String argument comes back unchanged and Nothing gives an empty string. For any other
    ''' type, including DBNull, TryCast yields Nothing, and that Nothing is what is returned.
    ''' </summary>
    Friend Function ManageExtPropNullStr(ByVal aValue As Object) As String
        If aValue Is Nothing Then
            Return String.Empty
        End If
        Try
            If IsDBNull(TryCast(aValue, String)) Then
                Return "None"
            Else
                Return TryCast(aValue, String)
            End If
        Catch ex As InvalidCastException
            Return String.Empty
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString + ":ManageBioNullStr")
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Like ManageBioNullStr, except that a Nothing argument gives "--" instead of an empty string.
    ''' A non-String value still passes through TryCast and comes back as Nothing.
    ''' </summary>
    Friend Function ManageBioNullStrRule(ByVal aValue As Object) As String
        If aValue Is Nothing Then
            Return "--"
        End If
        Try
            If (IsDBNull(TryCast(aValue, String))) Or (aValue Is Nothing) Then
                Return "--"
            Else
                Return TryCast(aValue, String)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString + ":ManageBioNullStr")
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a String argument unchanged and an empty string for Nothing. Values of any other
    ''' type become Nothing through TryCast.
    ''' </summary>
    Friend Function ManageBioNullStr(ByVal aValue As Object) As String
        If aValue Is Nothing Then
            Return String.Empty
        End If
        Try
            If (IsDBNull(TryCast(aValue, String))) Or (aValue Is Nothing) Then
                Return String.Empty
            Else
                Return TryCast(aValue, String)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString + ":ManageBioNullStr")
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Shows a one-item context menu over grid at client point x, y. The item is
    ''' TerminateSPID.mnuKill, and the timer and button are stored on TerminateSPID before the menu
    ''' appears.
    ''' </summary>
    Friend Sub KillMenuSetup(ByVal grid As DataGridView, ByVal x As Integer, ByVal y As Integer, ByVal cTimer As Timer, ByVal cButton As ToolStripButton)
        Try
            Dim xCon As New ContextMenu
            ' The item is owner-drawn off and the menu is cleared before the shared item is added,
            ' so each call shows only that item.
            TerminateSPID.mnuKill.OwnerDraw = False
            xCon.MenuItems.Clear()
            xCon.MenuItems.Add(TerminateSPID.mnuKill)
            TerminateSPID.TheTimer = cTimer
            TerminateSPID.TheButton = cButton
            xCon.Show(grid, New Point(x, y))
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Passes q plus ".htm" as the file name, servername joined directly with q, and True to
    ''' SaveDataGridContentsToHTMLNew. The DataTable overload below does the same for a table.
    ''' </summary>
    Friend Sub SaveMeNew(ByVal dg As DataGridView, ByVal q As String, ByVal servername As String)
        Try
            Call SaveDataGridContentsToHTMLNew(dg, q + ".htm", servername + q, True)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        End Try
    End Sub
    Friend Sub SaveMeNew(ByVal dt As DataTable, ByVal q As String, ByVal servername As String)
        Try
            Call SaveDataGridContentsToHTMLNew(dt, q + ".htm", servername + q, True)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' search is a regular-expression pattern, not plain text, so "." counts every character. An
    ''' invalid pattern is reported, and the function returns 0.
    ''' </summary>
    Function CountOccurrences(ByVal source As String, ByVal search As String, Optional ByVal ignoreCase As Boolean = False) As Integer
        Try
            Dim matches As System.Text.RegularExpressions.MatchCollection
            Dim options As System.Text.RegularExpressions.RegexOptions
            If ignoreCase Then
                options = System.Text.RegularExpressions.RegexOptions.IgnoreCase
            Else
                options = System.Text.RegularExpressions.RegexOptions.None
            End If
            matches = System.Text.RegularExpressions.Regex.Matches(source, search, options)
            CountOccurrences = matches.Count
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Fills slots 1 to 132 of cColorArray. Several colors appear more than once, and slot 125 is
    ''' Transparent, so a caller cannot rely on every entry being distinct or visible.
    ''' </summary>
    Public Sub LoadColorArray()
        cColorArray(1) = Color.SteelBlue
        cColorArray(2) = Color.Lime
        cColorArray(3) = Color.Orange
        cColorArray(4) = Color.Chocolate
        cColorArray(5) = Color.HotPink
        cColorArray(6) = Color.Gold
        cColorArray(7) = Color.Red
        cColorArray(8) = Color.Turquoise
        cColorArray(9) = Color.Lavender
        cColorArray(10) = Color.MediumSpringGreen
        cColorArray(11) = Color.PowderBlue
        cColorArray(12) = Color.Moccasin
        cColorArray(13) = Color.Yellow
        cColorArray(14) = Color.OrangeRed
        cColorArray(15) = Color.Goldenrod
        cColorArray(16) = Color.LightGray
        cColorArray(17) = Color.LightGreen
        cColorArray(18) = Color.DarkKhaki
        cColorArray(19) = Color.LightSalmon
        cColorArray(20) = Color.OliveDrab
        cColorArray(21) = Color.Orange
        cColorArray(22) = Color.Orchid
        cColorArray(23) = Color.PaleGoldenrod
        cColorArray(24) = Color.OrangeRed
        cColorArray(25) = Color.SeaGreen
        cColorArray(26) = Color.SlateBlue
        cColorArray(27) = Color.SlateGray
        cColorArray(28) = Color.Turquoise
        cColorArray(29) = Color.SeaShell
        cColorArray(30) = Color.Pink
        cColorArray(31) = Color.Silver
        cColorArray(32) = Color.Gray
        cColorArray(33) = Color.Teal
        cColorArray(34) = Color.SteelBlue
        cColorArray(35) = Color.FloralWhite
        cColorArray(36) = Color.ForestGreen
        cColorArray(37) = Color.Fuchsia
        cColorArray(38) = Color.Gainsboro
        cColorArray(39) = Color.LawnGreen
        cColorArray(40) = Color.Gold
        cColorArray(41) = Color.Goldenrod
        cColorArray(42) = Color.Gray
        cColorArray(43) = Color.Green
        cColorArray(44) = Color.GreenYellow
        cColorArray(45) = Color.Honeydew
        cColorArray(46) = Color.HotPink
        cColorArray(47) = Color.IndianRed
        cColorArray(48) = Color.Indigo
        cColorArray(49) = Color.Ivory
        cColorArray(50) = Color.Khaki
        cColorArray(51) = Color.Lavender
        cColorArray(52) = Color.LavenderBlush
        cColorArray(53) = Color.LawnGreen
        cColorArray(54) = Color.LemonChiffon
        cColorArray(55) = Color.LightBlue
        cColorArray(56) = Color.LightCoral
        cColorArray(57) = Color.LightCyan
        cColorArray(58) = Color.LightGoldenrodYellow
        cColorArray(59) = Color.LightGray
        cColorArray(60) = Color.LightGreen
        cColorArray(61) = Color.LightPink
        cColorArray(62) = Color.LightSalmon
        cColorArray(63) = Color.LightSeaGreen
        cColorArray(64) = Color.LightSkyBlue
        cColorArray(65) = Color.LightSlateGray
        cColorArray(66) = Color.LightSteelBlue
        cColorArray(67) = Color.LightYellow
        cColorArray(68) = Color.Lime
        cColorArray(69) = Color.LimeGreen
        cColorArray(70) = Color.Linen
        cColorArray(71) = Color.Magenta
        cColorArray(72) = Color.Maroon
        cColorArray(73) = Color.MediumAquamarine
        cColorArray(74) = Color.MediumBlue
        cColorArray(75) = Color.MediumOrchid
        cColorArray(76) = Color.MediumPurple
        cColorArray(77) = Color.MediumSeaGreen
        cColorArray(78) = Color.MediumSlateBlue
        cColorArray(79) = Color.MediumSpringGreen
        cColorArray(80) = Color.MediumTurquoise
        cColorArray(81) = Color.MediumVioletRed
        cColorArray(82) = Color.MidnightBlue
        cColorArray(83) = Color.MintCream
        cColorArray(84) = Color.MistyRose
        cColorArray(85) = Color.Moccasin
        cColorArray(86) = Color.NavajoWhite
        cColorArray(87) = Color.Navy
        cColorArray(88) = Color.OldLace
        cColorArray(89) = Color.Olive
        cColorArray(90) = Color.OliveDrab
        cColorArray(91) = Color.Orange
        cColorArray(92) = Color.OrangeRed
        cColorArray(93) = Color.Orchid
        cColorArray(94) = Color.PaleGoldenrod
        cColorArray(95) = Color.PaleGreen
        cColorArray(96) = Color.PaleTurquoise
        cColorArray(97) = Color.PaleVioletRed
        cColorArray(98) = Color.PapayaWhip
        cColorArray(99) = Color.PeachPuff
        cColorArray(100) = Color.Peru
        cColorArray(101) = Color.Pink
        cColorArray(102) = Color.Plum
        cColorArray(103) = Color.PowderBlue
        cColorArray(104) = Color.Purple
        cColorArray(105) = Color.Red
        cColorArray(106) = Color.RosyBrown
        cColorArray(107) = Color.RoyalBlue
        cColorArray(108) = Color.SaddleBrown
        cColorArray(109) = Color.Salmon
        cColorArray(110) = Color.SandyBrown
        cColorArray(111) = Color.SeaGreen
        cColorArray(112) = Color.SeaShell
        cColorArray(113) = Color.Sienna
        cColorArray(114) = Color.Silver
        cColorArray(115) = Color.SkyBlue
        cColorArray(116) = Color.SlateBlue
        cColorArray(117) = Color.SlateGray
        cColorArray(118) = Color.Snow
        cColorArray(119) = Color.SpringGreen
        cColorArray(120) = Color.SteelBlue
        cColorArray(121) = Color.Tan
        cColorArray(122) = Color.Teal
        cColorArray(123) = Color.Thistle
        cColorArray(124) = Color.Tomato
        cColorArray(125) = Color.Transparent
        cColorArray(126) = Color.Turquoise
        cColorArray(127) = Color.Violet
        cColorArray(128) = Color.Wheat
        cColorArray(129) = Color.LightBlue
        cColorArray(130) = Color.LightCoral
        cColorArray(131) = Color.Pink
        cColorArray(132) = Color.YellowGreen
    End Sub

    Friend BioBrowserName As String = String.Empty
    Friend fb As New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    ''' <summary>
    ''' The folder of the executing assembly. Every file path in this module is built by appending
    ''' to it, the script folder, the temp report folder, the schema and export files and the c7f
    ''' files.
    ''' </summary>
    Friend sAppPAth As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    Friend nParentSQL As String = String.Empty
    Friend FireFoxBrowserPath As String = mAppHelpers.GetApplicationPath("firefox.exe")
    Friend sActiveNode As String = String.Empty
    Friend ErrCode As Integer = 0
    ''' <summary>
    ''' sSRX is used as the SMO ServerInstance and as the Data Source. sUIDx and sPWDX are the SQL
    ''' login name and password, and all three must be set before the parameterless connection
    ''' helpers run.
    ''' </summary>
    Friend sSRX As String = String.Empty
    Friend sUIDx As String = String.Empty
    Friend sPWDX As String = String.Empty
    ''' <summary>
    ''' The database for parameterless connection strings. The first QueryString overload overwrites
    ''' it on each call.
    ''' </summary>
    Friend sDBx As String = "master"
    ''' <summary>
    ''' True selects Windows authentication in ConnectToSQLServer and in the first QueryString
    ''' overload, and False selects SQL authentication.
    ''' </summary>
    Friend nt As Boolean = True
    Friend pbVal As Integer = 0
    ''' <summary>
    ''' Starts a browser process with SavePath as its argument. An empty BioBrowserName or any
    ''' unrecognized name falls back to the default executable, and a recognized name is started
    ''' directly.
    ''' </summary>
    Friend Sub ProcessOpen(ByVal SavePath As String)
        Dim BrowserName As String = String.Empty
        Try
            ' An empty path is logged with code 975 and nothing is started.
            If String.Compare(SavePath, "", True) = 0 Then
                Call ErrHandler(975, "ProcessOpen: File path is empty", System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
                Exit Sub
            ElseIf IO.File.Exists(SavePath) = True Then
                Kill(SavePath)
            End If
            ' The whole path is lowercased, and spaces, apostrophes and quotes are encoded before
            ' it is passed on as a single argument, which Mono splits as a shell does.
            SavePath = LCase(SavePath)
            SavePath = Replace(SavePath, " ", "%20")
            SavePath = Replace(Replace(SavePath, "'", "%27"), """", "%22")
            Select Case BioBrowserName
                Case String.Empty
                    System.Diagnostics.Process.Start("IExplore.exe", SavePath)
                Case "IExplore.exe"
                    System.Diagnostics.Process.Start(BioBrowserName, SavePath)
                Case "firefox.exe"
                    System.Diagnostics.Process.Start(BioBrowserName, SavePath)
                Case Else
                    System.Diagnostics.Process.Start("IExplore.exe", SavePath)
            End Select
        Catch afx As IO.FileNotFoundException
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, afx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        Catch fx As IO.IOException
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, fx.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString)
            End If
        End Try
    End Sub
End Module
