' Turns the database objects checked in a list into HTML biography pages with a table of contents,
' CREATE and DROP script files, and an object-dependency page. Radio-button handlers run a listing
' script through QueryString and fill chkBoxRpt with items of one kind, which later steps split at
' their first dot into schema and name. tbGenerateRpt and tbSQL reach GenerateBigTableReport,
' which writes the contents page and calls BuildTableBio, BuildHtmlReport and BuildHtmlTable for
' each page; tbSQL first runs GenerateSQLScripts and GenerateDropScripts, and tbDep runs
' RunDependReport and SaveDepends. The steps share mObject, the item in progress, blnBigReport,
' which lets report sections query, and the module flag blnCancel.
Imports System
Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel
''' <summary>
''' One child window per server and database. Its Tag is the key under which the main form tracks
''' it, and CleanWindowTag removes that key when the window is disposed. Everything the window
''' produces comes from the items checked in chkBoxRpt and from the database named in dbname.
''' </summary>
Public Class frmBio
    ''' <summary>
    ''' Text read back from ObjDep.txt by RunDependReport. SaveDepends inserts it as is into the
    ''' body of ObjDep.html, so RunDependReport sets it just before calling SaveDepends, and the
    ''' page shows whatever the latest dependency run left here.
    ''' </summary>
    Dim mDependsText As String = String.Empty
    ''' <summary>
    ''' Holds the listing SQL inside each radio-button handler. Every handler creates a new builder,
    ''' reads its script into it, runs it and then sets the field back to Nothing, so the field
    ''' carries nothing from one handler to the next.
    ''' </summary>
    Private str As StringBuilder                    ' 11/09/07 ADDED StringBuilder to build code
    ''' <summary>
    ''' The checked item being processed, in the form 'schema.name', e.g. 'dbo.Orders'. The loops
    ''' set it before calling BuildTableBio, and BuildHtmlTable reads it instead of taking a
    ''' parameter, so a page's sections describe whatever mObject holds when BuildHtmlReport runs.
    ''' </summary>
    Dim mObject As String = String.Empty
    ''' <summary>
    ''' Database name given to the constructor. Every query here runs against it, and it also
    ''' appears in the window title, in the single-file script name '&lt;dbname&gt;.sql' and in the
    ''' output folder path built by tbSQL_Click.
    ''' </summary>
    Dim dbname As String = String.Empty
    ''' <summary>
    ''' Starts False. Most BuildHtmlTable sections run their query only while it is True and
    ''' otherwise keep the empty DataSet made at the start of that method; tbGenerateRpt_Click and
    ''' tbSQL_Click set it to True before any page is built.
    ''' </summary>
    Dim blnBigReport As Boolean
    ''' <summary>
    ''' Value that the next select-all toggle gives to every item. It starts True, so the first
    ''' right-click or label click checks all items and the next one clears them; both handlers flip
    ''' it afterwards, so they alternate together.
    ''' </summary>
    Dim blnCheckFlag As Boolean = True
    ''' <summary>
    ''' Form-level row used as the loop variable of the For Each dr loops in the list handlers, the
    ''' bound-column builders and BuildHtmlTable; rbBC_CheckedChanged declares a local dr that hides
    ''' it.
    ''' </summary>
    Dim dr As DataRow
    ''' <summary>
    ''' Server name given to the constructor. tbSQL_Click replaces it with sSRX in which '/' and '\'
    ''' become '-', so it can serve as one folder level in the script output path.
    ''' </summary>
    Dim sqlserver As String = String.Empty
    ''' <summary>
    ''' Runs when the form is disposed and only updates the shared child-window bookkeeping through
    ''' CleanWindowTag; any error is passed to the shared handler and not raised further.
    ''' </summary>
    Private Sub frmBio_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            CleanWindowTag()

        Catch ex As Exception
            ' Entering a Catch block fills the Visual Basic Err object from the exception, so
            ' Err.Number is set here and the error goes to mxErrorHandler with the name of the
            ' current method. Most methods in this class end with the same pattern.
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.ToString, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sets the title, lays out the controls, refreshes the server version and checks rbTables,
    ''' whose handler fills the list with tables, then styles the tooltip. The Finally block puts
    ''' the window back into the normal state even when a step throws.
    ''' </summary>
    Private Sub frmBio_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' sSRX joined to dbname with a backslash: with sSRX 'SRV1' and dbname 'Sales' the
            ' title reads 'SRV1\Sales'.
            Me.Text = sSRX & "\" & dbname
            ResizeStuff()
            ' MajorVersionSQL is refreshed first: rbTables.Checked fires rbTables_CheckedChanged,
            ' which fills the list at once with the listing script of that version.
            '0.24
            mScriptObj.MajorVersionSQL = mScripts.GetSQLVersion()
            rbTables.Checked = True

            ' ToolTip1 already holds the lblSelect hint set by ResizeStuff; these lines only
            ' change how tooltips look, using the icon and colours from shared module values.
            ToolTip1.ToolTipTitle = "Filter Help"
            ToolTip1.ToolTipIcon = ToolTipIcon
            ToolTip1.UseAnimation = True
            ToolTip1.UseFading = True
            ToolTip1.BackColor = ToolTipBackColor
            ToolTip1.ForeColor = ToolTipForeColor

        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Finally
            Me.WindowState = FormWindowState.Normal
        End Try
    End Sub
#Region " Form Code Region "
    ''' <summary>
    ''' Stores the window key, server and database; nothing is queried here. The list stays empty
    ''' until Load checks rbTables, so dbname has to be set before the form is shown.
    ''' </summary>
    Public Sub New(ByVal mTag As String, ByVal srv As String, ByVal db As String)
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Places the window at the top-left corner of its container.
            Me.Location = New Point(0, 0)
            Me.Tag = mTag
            sqlserver = srv
            dbname = db
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Re-runs the layout on every size change; ResizeStuff itself does nothing while the window is
    ''' minimized.
    ''' </summary>
    Private Sub frmBio_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeStuff()
    End Sub
    ''' <summary>
    ''' Writes CREATE scripts for the checked items. For each item it looks up the object's type
    ''' code, calls the matching generator on mScriptObj, and writes that item's text through
    ''' WriteScripts into '&lt;dbname&gt;.sql' when xOneFile is set and into per-type folders when
    ''' xSepFolders is set. The user-defined data type script is produced once per call, during the
    ''' first item. The string returned is empty on every path, because build is cleared before the
    ''' final return; callers learn of a cancel or failed lookup through blnCancel.
    ''' </summary>
    Public Function GenerateSQLScripts(ByVal savepath As String, ByVal blnSepFldrs As Boolean) As String
        Try
            ' With nothing checked the method stops at once, except in bound-columns mode, where
            ' the loop below then has no items to script.
            If chkBoxRpt.CheckedItems.Count <= 0 AndAlso rbBC.Checked = False Then
                MsgBox("No Items Checked!", MsgBoxStyle.Exclamation, mInfoMessageTitle)
                Return String.Empty
            End If
            Dim size As Integer = 0
            Dim p As Integer = 0
            Dim schema As String = String.Empty
            Dim tabl As String = String.Empty
            Dim ds As New DataSet
            Dim build As New StringBuilder
            Dim dbuddt As Boolean = False
            Dim udtscript As String = String.Empty
            Dim xtype As String = String.Empty
            ' ADDED PROGRESS BAR 04/09/2007
            build.Length = 0
            ' Number of checked items; it is passed to frmStatus and equals the number of loop
            ' passes below.
            size = chkBoxRpt.CheckedItems.Count
            p = 0
            Dim pb As New frmStatus(size)
            pb.Show()
            Application.DoEvents()
            pb.ProgressBar1.Step = 1
            ' pbVal is a shared counter, so each run resets it; each pass sets the bar to pbVal,
            ' adds one and steps once, so the first item leaves pbVal at 1.
            pbVal = 0                       ' 09/18/2008
            ' In single-file mode the old '<dbname>.sql' under savepath is deleted first, so
            ' nothing from an earlier run remains in it; WriteScripts is then called once per item
            ' for that same database name.
            If mScriptObj.xOneFile = True Then
                If My.Computer.FileSystem.FileExists(savepath & "\" & dbname.ToString & ".sql") Then My.Computer.FileSystem.DeleteFile(savepath & "\" & dbname.ToString & ".sql")
            End If
            ' CheckedIndices yields positions in list order, so scripts follow the order of the
            ' list, not the order in which items were checked.
            For Each i As Integer In chkBoxRpt.CheckedIndices       ' for each checked item in the report checkbox list
                mObject = chkBoxRpt.Items(i).ToString           ' copy the selected item to string
                ' For 'dbo.Orders': cnt = 4, tableName = 'Orders', schema = 'dbo'. The part before
                ' the dot is passed as the schema argument of the generators. An item without a
                ' dot gives Mid a negative length, and the Catch returns an empty string.
                Dim cnt As Integer = InStr(mObject, ".")
                Dim tableName As String = Mid(mObject, cnt + 1)
                schema = Mid(mObject, 1, cnt - 1)
                pb.Label2.Text = mObject
                pb.Label1.Text = "Generating SQL Script"
                Application.DoEvents()
                ' The bar is set to the number of items already done and then stepped once, so
                ' after the k-th item, counting from 1, it stands at k.
                pb.ProgressBar1.Value = pbVal   ' 09/18/2008
                pbVal += 1                      ' 09/18/2008
                pb.ProgressBar1.PerformStep()   ' 09/18/2008
                ' GetObjectXtype.sql is read as text and each '?' in it replaced by the bare
                ' object name, without its schema: for 'dbo.Orders' the query looks up 'Orders'.
                tabl = ReadSQLScript("GetObjectXtype.sql", "db")
                tabl = Replace(tabl, "?", tableName)
                ' QueryString's first argument names the result table, as the ds.Tables("xxx")
                ' reads in BuildHtmlTable show; the lookup runs against dbname.
                ds = QueryString("xtype", tabl, dbname, 30)
                ' A failed lookup ends the whole run, not just this item; the items after it get
                ' no script, and blnCancel stops the caller's drop and biography steps.
                If ds Is Nothing Then
                    If Not ds Is Nothing Then
                        ds.Dispose()
                        ds = Nothing
                    End If
                    blnCancel = True
                    Return String.Empty
                End If

                ' With several rows the last one wins; with none, xtype keeps its previous value.
                For Each row As DataRow In ds.Tables(0).Rows
                    xtype = LTrim(RTrim(row(0)))
                Next
                ' Type codes are compared in lower case: u goes to the table generator, v to
                ' views, p to procedures, and if, tf and fn all to the UDF generator. Any other
                ' code appends nothing, and the writes below then receive an empty string for that
                ' item.
                Select Case LCase(xtype)
                    Case "u"
                        build.Append(mScriptObj.GenerateTableScript(dbname, tableName, schema) & vbNewLine)
                    Case "v"
                        build.Append(mScriptObj.GenerateViewScript(dbname, tableName, schema) & vbNewLine)
                    Case "p"
                        build.Append(mScriptObj.GenerateProcsScript(dbname, tableName, schema) & vbNewLine)
                    Case "if"
                        build.Append(mScriptObj.GenerateUDFScript(dbname, tableName, schema) & vbNewLine)
                    Case "tf"
                        build.Append(mScriptObj.GenerateUDFScript(dbname, tableName, schema) & vbNewLine)
                    Case "fn"
                        build.Append(mScriptObj.GenerateUDFScript(dbname, tableName, schema) & vbNewLine)
                End Select
                ' build holds only this item's text, since it is cleared at the end of every pass,
                ' so each call writes one object's script.
                If mScriptObj.xOneFile Then
                    mScriptObj.WriteScripts(build.ToString, savepath, dbname, True)
                End If
                ' Both output modes can be on at once, and each receives the same text; the
                ' per-folder writer is given the object name and type code along with it.
                If mScriptObj.xSepFolders Then
                    mScriptObj.WriteScripts2SepFolders(build.ToString, savepath, tableName, xtype)
                    build.Length = 0
                End If
                ' Clearing here, after both writers, is what keeps the next item's script from
                ' repeating this one.
                build.Length = 0
                ' dbuddt makes the user-defined data type script run at most once per call, during
                ' the first item. It is set even when the script fails the check below, so a short
                ' or empty script is not tried again for later items.
                If dbuddt = False Then
                    If mScriptObj.xUDDT Then
                        udtscript = Trim(mScriptObj.GenerateUDDTScript(dbname))
                        Dim validator As New StringValidator.RegExSV.StringValidator
                        ' The script is written when its trimmed length is over 5 characters;
                        ' shorter text is written only if the validator accepts it as
                        ' alphanumeric.
                        If udtscript.Length > 5 OrElse validator.IsAlphaNumeric(udtscript) Then
                            ' Without separate folders the type script goes with the object
                            ' scripts under savepath for dbname; with them it goes to UDDT.sql
                            ' inside a UDDT folder that is created on demand, and WriteScripts
                            ' gets False as its last argument.
                            If blnSepFldrs = False Then
                                mScriptObj.WriteScripts(udtscript, savepath, dbname, True)
                            Else
                                If Not System.IO.Directory.Exists(savepath & "\UDDT") Then System.IO.Directory.CreateDirectory(savepath & "\UDDT")
                                mScriptObj.WriteScripts(udtscript, savepath & "\UDDT\UDDT.sql", dbname, False)
                            End If
                        End If
                        If Not validator Is Nothing Then
                            validator.Dispose()
                            validator = Nothing
                        End If
                        dbuddt = True
                    End If
                End If
                ds.Clear()
                Application.DoEvents()
                ' blnCancel is read right after DoEvents, so a cancel set while pending events ran
                ' stops the loop after the current item has been written. The flag is left True,
                ' which makes tbSQL_Click skip its later steps.
                If blnCancel Then
                    MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return String.Empty
                End If
            Next
            build.Length = 0            ' must clear build
            dbuddt = False          ' must reset udt flag 11/09/07
            pb.Close()
            If Not pb Is Nothing Then
                pb.Dispose()
                pb = Nothing
            End If
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            ' build was emptied above, so this returns an empty string; the generated scripts
            ' exist only in the files WriteScripts produced.
            Return build.ToString
        Catch ex As System.IO.IOException
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Writes one DROP script for all checked items. Each item goes through the same type-code
    ''' lookup as in GenerateSQLScripts and the matching Drop generator; the statements collect in
    ''' one builder, drops for user-defined data types are appended after them when xUDDT is set,
    ''' and a single WriteScripts call writes the lot. tbSQL_Click passes a file path ending in
    ''' 'Drops.sql' as savepath, not a folder.
    ''' </summary>
    Public Sub GenerateDropScripts(ByVal savepath As String)
        Try
            If chkBoxRpt.CheckedItems.Count <= 0 AndAlso rbBC.Checked = False Then
                MsgBox("No Items Checked!", MsgBoxStyle.Exclamation, mInfoMessageTitle)
                Exit Sub
            End If
            Dim size As Integer = 0
            Dim p As Integer = 0
            Dim schema As String = String.Empty
            Dim tabl As String = String.Empty
            Dim ds As New DataSet
            Dim build As New StringBuilder
            Dim xtype As String = String.Empty
            ' ADDED PROGRESS BAR 04/09/2007
            build.Length = 0
            size = chkBoxRpt.CheckedItems.Count
            p = 0
            Dim pb As New frmStatus(size)
            pb.Show()
            Application.DoEvents()
            pb.ProgressBar1.Step = 1
            pbVal = 0                       ' 09/18/2008
            For Each i As Integer In chkBoxRpt.CheckedIndices       ' for each checked item in the report checkbox list
                mObject = chkBoxRpt.Items(i).ToString           ' copy the selected item to string
                ' Split at the first dot as in GenerateSQLScripts; an item with no dot throws here
                ' and the Catch ends the method with nothing written.
                Dim cnt As Integer = InStr(mObject, ".")
                Dim tableName As String = Mid(mObject, cnt + 1)
                schema = Mid(mObject, 1, cnt - 1)
                pb.Label2.Text = mObject
                pb.Label1.Text = "Generating Drop Script"
                Application.DoEvents()
                pb.ProgressBar1.Value = pbVal   ' 09/18/2008
                pbVal += 1                      ' 09/18/2008
                pb.ProgressBar1.PerformStep()   ' 09/18/2008
                tabl = ReadSQLScript("GetObjectXtype.sql", "db")
                tabl = Replace(tabl, "?", tableName)
                ' As in the CREATE pass, the bare name replaces '?' in GetObjectXtype.sql and the
                ' query runs against dbname.
                ds = QueryString("xtype", tabl, dbname, 30)
                ' A failed lookup ends the method with nothing written and, unlike
                ' GenerateSQLScripts, leaves blnCancel False, so tbSQL_Click still goes on to the
                ' biographies.
                If ds Is Nothing Then
                    If Not ds Is Nothing Then
                        ds.Dispose()
                        ds = Nothing
                    End If
                    If Not pb Is Nothing Then
                        pb.Dispose()
                        pb = Nothing
                    End If
                    Exit Sub
                End If
                ' The last row wins, and an item whose lookup returns no row reuses the previous
                ' item's type code.
                For Each row As DataRow In ds.Tables(0).Rows
                    xtype = LTrim(RTrim(row(0)))
                Next
                ' Same type-code mapping as the CREATE pass; codes outside it add no DROP
                ' statement.
                Select Case LCase(xtype)
                    Case "u"
                        build.Append(mScriptObj.DropTableScript(dbname, tableName, schema) & vbNewLine)
                    Case "v"
                        build.Append(mScriptObj.DropViewScript(dbname, tableName, schema) & vbNewLine)
                    Case "p"
                        build.Append(mScriptObj.DropProcsScript(dbname, tableName, schema) & vbNewLine)
                    Case "if"
                        build.Append(mScriptObj.DropUDFScript(dbname, tableName, schema) & vbNewLine)
                    Case "tf"
                        build.Append(mScriptObj.DropUDFScript(dbname, tableName, schema) & vbNewLine)
                    Case "fn"
                        build.Append(mScriptObj.DropUDFScript(dbname, tableName, schema) & vbNewLine)
                End Select

                ds.Clear()
                Application.DoEvents()
                ' Cancelling here exits before the single write below, so nothing from this run
                ' reaches the drop file.
                If blnCancel Then
                    MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Next
            ' The type drops are appended once, after every object drop, so they come last in the
            ' file.
            If mScriptObj.xUDDT Then
                build.Append(mScriptObj.DropGenerateUDDTScript(dbname))
            End If
            mScriptObj.WriteScripts(build.ToString, savepath, dbname, False) ' the false value is for stripping the create syntax. 10/16/2007
            build.Length = 0
            build = Nothing
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            pb.Close()
            If Not pb Is Nothing Then
                pb.Dispose()
                pb = Nothing
            End If
        Catch ex As System.IO.IOException
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds ALTER text for a list of entries of the form 'schema.name~type name' and shows it in
    ''' a frmScript dialog. The type name after '~' is matched, in lower case, against labels such
    ''' as 'user table', 'view', 'trigger' or 'primary key'; most cases call an Alter generator on
    ''' mScriptObj, while defaults, triggers and constraints first look up extra data with a script
    ''' from ReadSQLScript. Results are joined in entry order, and the dialog opens only when some
    ''' text was produced.
    ''' </summary>
    Private Sub GenSQLCode(ByVal arr As ArrayList)
        Try
            Dim name As String = String.Empty  '11/09/07
            Dim objectName As String = String.Empty
            Dim mCode As String = String.Empty
            Dim mDefaultColumnName As String = String.Empty
            Dim mDefaultValue As String = String.Empty
            Dim nLen As Integer = 0
            Dim mText As String = String.Empty
            Dim ds As DataSet
            Dim i As Integer = 0
            ' The status form gets the number of entries, which equals the number of loop passes.
            Dim pb As New frmStatus(arr.Count)
            pb.Show()
            Application.DoEvents()
            pb.ProgressBar1.Step = 1
            pbVal = 0                       ' 09/18/2008
            ' Entries are processed in ArrayList order.
            For Each element As String In arr
                nLen = 0
                ' For 'dbo.Orders~user table': nLen = 11, objectName = 'dbo.Orders', name = 'user
                ' table'. Below, i = 4 splits that into schema 'dbo' and objectName 'Orders'. A
                ' missing '~' or '.' gives Mid a negative length, and the Catch ends the whole
                ' method.
                nLen = InStr(element.ToString, "~")
                objectName = Mid(element.ToString, 1, nLen - 1)
                name = Mid(element.ToString, nLen + 1, element.ToString.Length)
                ' mObject is not set by this method, so the label first shows the form's last item
                ' and then, once the entry is parsed, objectName.
                pb.Label2.Text = mObject
                pb.Label1.Text = "Gathering SQL Code"
                Application.DoEvents()
                pb.ProgressBar1.Value = pbVal   ' 09/18/2008
                pbVal += 1                      ' 09/18/2008
                pb.ProgressBar1.PerformStep()   ' 09/18/2008
#Region " code block A "
                If name.Length > 0 OrElse name IsNot Nothing Then
                    pb.Label2.Text = objectName
                    Application.DoEvents()

                    i = 0
                    i = InStr(objectName, ".")
                    ' schema holds the schema part and is passed as the schema argument.
                    Dim schema As String = Mid(objectName, 1, i - 1)
                    ' Mid takes objectName.Length - i characters after the dot, e.g. 10 - 4 = 6
                    ' for 'dbo.Orders', so the whole rest is kept even if it holds further dots.
                    objectName = Mid(objectName, i + 1, objectName.Length - i)
                    ' Both sides are lowered before comparing, so the match ignores case, and Trim
                    ' removes spaces around the type name: ' Stored Procedure' matches the
                    ' procedure case.
                    Select Case LCase(Trim(name))
                        Case LCase("user table")
                            mCode = mScriptObj.AlterTableScript(dbname, objectName, schema)
                        Case LCase("view")
                            mCode = mScriptObj.AlterViewScript(dbname, objectName, schema)
                        Case LCase("Stored Procedure")
                            mCode = mScriptObj.AlterProcsScript(dbname, objectName, schema)
                        Case LCase("default")
                            ' GetColumnDefaultHosts.sql gets objectName in place of '?'. Each
                            ' returned row overwrites the column name (column 1) and value (column
                            ' 2), so only the last row reaches AlterDefaultsScript, which receives
                            ' that column name rather than objectName.
                            Dim str As String = ReadSQLScript("GetColumnDefaultHosts.sql", "db")
                            str = Replace(str, "?", objectName)     ' get column info for this table
                            ds = QueryString("de", str, dbname, 30)
                            For Each row As DataRow In ds.Tables(0).Rows
                                mDefaultColumnName = row(1).ToString
                                mDefaultValue = row(2).ToString
                            Next
                            mCode = mScriptObj.AlterDefaultsScript(dbname, mDefaultColumnName, mDefaultValue, schema)
                        Case LCase("rule")
                            mCode = mScriptObj.AlterRuleScript(dbname, objectName, schema)
                        Case LCase("trigger")
                            ' GetTriggerCode.sql is run with the trigger name; each row overwrites
                            ' mCode, so only the last row's text is kept.
                            Dim SQLstring As String = ReadSQLScript("GetTriggerCode.sql", "db")
                            SQLstring = Replace(SQLstring, "?", objectName)    ' get trigger code
                            ds = QueryString("tr", SQLstring, dbname, 30)
                            For Each row As DataRow In ds.Tables(0).Rows
                                mCode = row(0).ToString       ' get sp_helptext result - Line 1
                            Next
                        Case LCase("Inlined Table-Function")
                            mCode = mScriptObj.AlterUDFScript(dbname, objectName, schema)
                        Case LCase("Table Function")
                            mCode = mScriptObj.AlterUDFScript(dbname, objectName, schema)
                        Case LCase("scalar function")
                            mCode = mScriptObj.AlterUDFScript(dbname, objectName, schema)
                        ' Keys are scripted against their host table: GetHostTable.sql returns it
                        ' for the key name, and the first column of the last row is used.
                        Case LCase("Primary Key")
                            Dim hostTable As String = String.Empty
                            Dim SQLstring As String = ReadSQLScript("GetHostTable.sql", "db")
                            SQLstring = Replace(SQLstring, "?", objectName)
                            ds = QueryString("tr", SQLstring, dbname, 30)
                            For Each row As DataRow In ds.Tables(0).Rows
                                hostTable = row(0).ToString         ' get source table for this index
                            Next
                            ' hostTable holds the host table name found above, not SQL text.
                            mCode = mScriptObj.AlterKeysScript(dbname, hostTable, objectName, schema)
                        ' Same lookup as for primary keys; both feed AlterKeysScript with the host
                        ' table and the key name.
                        Case LCase("Foreign Key")
                            Dim hostTable As String = String.Empty
                            Dim SQLstring As String = ReadSQLScript("GetHostTable.sql", "db")
                            SQLstring = Replace(SQLstring, "?", objectName)
                            ds = QueryString("tr", SQLstring, dbname, 30)
                            For Each row As DataRow In ds.Tables(0).Rows
                                hostTable = row(0).ToString         ' get source table for this index
                            Next
                            mCode = mScriptObj.AlterKeysScript(dbname, hostTable, objectName, schema)
                        ' Unique constraints look up their table with GetIndexHosts.sql instead,
                        ' and AlterIndexScript gets no schema argument.
                        Case LCase("Unique Constraint")
                            Dim IndexTable As String = String.Empty
                            Dim SQLstring As String = ReadSQLScript("GetIndexHosts.sql", "db")
                            SQLstring = Replace(SQLstring, "?", objectName)   ' get object id for this index
                            ds = QueryString("idx", SQLstring, dbname, 30)
                            For Each row As DataRow In ds.Tables(0).Rows
                                IndexTable = row(0).ToString
                            Next
                            mCode = mScriptObj.AlterIndexScript(dbname, IndexTable, objectName)
                        ' Check constraints reuse GetHostTable.sql and hand the host table to
                        ' AlterChecksScript with the schema taken from the entry.
                        Case LCase("Check Constraint")
                            Dim IndexTable As String = String.Empty
                            Dim SQLstring As String = ReadSQLScript("GetHostTable.sql", "db")
                            SQLstring = Replace(SQLstring, "?", objectName)   ' get object id for this index
                            ds = QueryString("idx", SQLstring, dbname, 30)
                            For Each row As DataRow In ds.Tables(0).Rows
                                IndexTable = row(0).ToString
                            Next
                            mCode = mScriptObj.AlterChecksScript(dbname, IndexTable, objectName, schema)
                    End Select
                End If
                ' Entries are appended in list order with nothing between them, so each
                ' generator's own text sets the spacing.
                mText = mText & mCode
                Application.DoEvents()
                ' Keeps the progress window above other windows while later entries are processed.
                pb.TopMost = True
                ' Unlike the script generators, this cancel path clears the shared flag before
                ' leaving, and the collected text is dropped without being shown.
                If Common.blnCancel Then
                    Common.blnCancel = False
                    pb.Close()
                    MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
#End Region
                Application.DoEvents()
            Next
            pb.Close()
            Windows.Forms.Cursor.Current = Cursors.Default
            ' No dialog is shown when the entries produced no text at all.
            If mText.Length > 0 Then
                Dim sqlScript As New frmScript(mText)
                Windows.Forms.Cursor.Current = Cursors.Default
                sqlScript.ShowDialog()
                sqlScript.Dispose()
                sqlScript = Nothing
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds the dependency report for the checked items. In both modes it deletes ObjDep.txt in
    ''' the application folder and calls GenDependsRpt for each item, joining the returned text.
    ''' With cBio False it first asks for a folder, where Cancel ends the run, and afterwards reads
    ''' ObjDep.txt back, if it now exists, and has SaveDepends write it as ObjDep.html in the chosen
    ''' folder. With cBio True there is no dialog and no page.
    ''' </summary>
    Private Function RunDependReport(ByVal cBio As Boolean) As String
        Try
            If chkBoxRpt.CheckedItems.Count <= 0 AndAlso rbBC.Checked = False Then
                MsgBox("No Items Checked!", MsgBoxStyle.Exclamation, mInfoMessageTitle)
                Return String.Empty
            End If
            Dim savepath As String = String.Empty     ' path to save file
            Dim size As Integer = 0         ' count of items selected in the list for the progress bar
            Dim tableN As String = String.Empty
            Dim schema As String = String.Empty
            Dim DependsText As String = String.Empty

            If cBio = False Then
                Dim MyBrowser As New FolderBrowserDialog
                ' Describe the dialog.
                MyBrowser.Description = "Select a Folder to Save this Report."
                MyBrowser.ShowNewFolderButton = True
                Dim mResult As DialogResult = MyBrowser.ShowDialog()
                If mResult = Windows.Forms.DialogResult.OK Then
                    savepath = MyBrowser.SelectedPath
                    MyBrowser.Dispose()
                End If
                If mResult = DialogResult.Cancel Then
                    MyBrowser.Dispose()
                    Return String.Empty
                End If
            End If
            ' Deleting the old file makes the existence test after the loop reflect this run: if
            ' ObjDep.txt does not exist once the loop is done, the user is told no dependencies
            ' were found.
            If System.IO.File.Exists(sAppPAth & "\ObjDep.txt") Then Kill(sAppPAth & "\ObjDep.txt")

            ' read the items selected in the checkboxlist for processing
            size = chkBoxRpt.CheckedItems.Count
            Dim pb As New frmStatus(size)
            pb.Show()
            Application.DoEvents()
            pb.ProgressBar1.Step = 1
            pbVal = 0                       ' 09/18/2008
            ' begin looping through the items selected in the checkboxlist 
            For Each i As Integer In chkBoxRpt.CheckedIndices       ' for each checked item in the report checkbox list
                mObject = chkBoxRpt.Items(i).ToString           ' copy the selected item to string
                pb.Label2.Text = mObject
                pb.Label1.Text = "Generating Dependencies File"
                Application.DoEvents()
                pb.ProgressBar1.Value = pbVal   ' 09/18/2008
                pbVal += 1                      ' 09/18/2008
                pb.ProgressBar1.PerformStep()   ' 09/18/2008
                ' Here the part before the dot goes to schema and the part after it to tableN:
                ' 'dbo.Orders' gives schema 'dbo', tableN 'Orders'. GenDependsRpt takes them
                ' in that order.
                Dim cnt As Integer = InStr(mObject, ".")
                tableN = Mid(mObject, cnt + 1)
                schema = Mid(mObject, 1, cnt - 1)
                ' Each item's result is appended to DependsText, the value this function returns;
                ' the HTML page is built from ObjDep.txt, not from this text.
                DependsText += mScriptObj.GenDependsRpt(schema, tableN, dbname)
                tableN = String.Empty
                schema = String.Empty
                Application.DoEvents()
                ' A cancel closes the progress window and returns an empty string without writing
                ' the page; blnCancel stays True.
                If blnCancel Then
                    pb.Close()
                    If Not pb Is Nothing Then
                        pb.Dispose()
                        pb = Nothing
                    End If
                    MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return String.Empty
                End If
            Next
            pb.Close()
            If Not pb Is Nothing Then
                pb.Dispose()
                pb = Nothing
            End If
            ' Only the interactive run turns the text file into ObjDep.html; an empty file writes
            ' no page and shows no message.
            If cBio = False Then
                If System.IO.File.Exists(sAppPAth & "\ObjDep.txt") Then
                    ' The whole file is read into memory and the reader closed before the page is
                    ' written.
                    Dim streamin As New StreamReader(sAppPAth & "\ObjDep.txt")
                    ' read the data from the file
                    Dim FileText As String = streamin.ReadToEnd()
                    If Not streamin Is Nothing Then
                        streamin.Close()
                        streamin = Nothing
                    End If
                    mDependsText = String.Empty
                    mDependsText = FileText
                    If FileText.Length > 0 Then
                        ' The page title joins server, database and a fixed suffix, e.g. 'SRV1 -
                        ' Sales - Object Dependencies', and the page is saved as ObjDep.html in
                        ' the chosen folder.
                        SaveDepends(sSRX.ToString & " - " & dbname.ToString & " - Object Dependencies", savepath, "ObjDep.html")
                    End If
                Else
                    MsgBox("No Dependencies Found", MsgBoxStyle.Information, mInfoMessageTitle)
                End If
            End If
            ' Returned in both modes; tbDep_Click does not use it.
            Return DependsText
        Catch ex As FileNotFoundException
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Wraps mDependsText in a minimal HTML page titled strTitle, writes it to savepath\mfile,
    ''' replacing any file of that name, and offers to open it. The text is inserted as is, so any
    ''' markup in it is rendered by the browser.
    ''' </summary>
    Private Sub SaveDepends(ByVal strTitle As String, ByVal savepath As String, ByVal mfile As String)
        Try
            Dim mBuild As New StringBuilder
            mBuild.Length = 0
            Dim strHead As String = strTitle
            mBuild.Append("<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN > ")
            mBuild.Append("<html>")
            mBuild.Append("<head>")
            mBuild.Append("<title>" & strTitle & "</title>")
            mBuild.Append("<meta http-equiv=Content-Type content=text/html> ")
            mBuild.Append("</head>")
            mBuild.Append("<body>")
            mBuild.Append("<font face=Arial, Helvetica, sans-serif><strong><font size=3>" & strHead & "</font></strong><br>")
            mBuild.Append("</font></font></p>") 'this line ends the Biography header
            mBuild.Append(mDependsText)
            mBuild.Append("</body>")
            mBuild.Append("</html>")
            Dim fstrm As New FileStream((savepath & "\" & mfile), FileMode.Create)
            ' Encoding.Default writes the page in the system's ANSI code page, and the page's meta
            ' tag names no charset.
            Dim sw As New StreamWriter(fstrm, Encoding.Default)
            sw.AutoFlush = True
            sw.Write(mBuild.ToString)
            mBuild.Length = 0
            mBuild = Nothing
            ' Closing the writer also closes fstrm beneath it; the second Close has no further
            ' effect.
            If Not sw Is Nothing Then
                sw.Close()
            End If
            If Not fstrm Is Nothing Then
                fstrm.Close()
            End If
            ' Only Yes opens the file; No leaves it on disk.
            Dim mResult As DialogResult = MessageBox.Show("Do you want to view the file now?", "Action", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If mResult = Windows.Forms.DialogResult.Yes Then
                Dim s As String = "file:///" & savepath & "/" & mfile
                ProcessOpen(s)
            End If
        Catch ex As System.IO.FileNotFoundException
            If (Err.Number <> 0) Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As System.IO.IOException
            If (Err.Number <> 0) Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As System.Exception
            If (Err.Number <> 0) Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Removes this window's Tag from the shared child list, reselects the parent node in the main
    ''' tree, and clears arrChildren when CountChildWindows reports at most one child window on
    ''' frmMain.
    ''' </summary>
    Private Sub CleanWindowTag()
        Try
            ManageChildTag(Me.Tag.ToString, ChildAction.RemoveFromChildrenArray)
            SelectParentNode()
            If CountChildWindows(My.Forms.frmMain) <= 1 Then ' Clear the treeview if no other child windows are open
                arrChildren.Clear()
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Lays the controls out from the form's current size: GroupBox1 to the right of the toolbar,
    ''' chkBoxRpt under it filling the rest, and lblSelect over the list's lower-right corner.
    ''' </summary>
    Private Sub ResizeStuff()
        Try
            If Not WindowState = FormWindowState.Minimized Then
                With Me.GroupBox1
                    ' With ToolStrip1 at left 0 and 30 wide on an 800-wide form, the group box
                    ' starts at 33 and is 800 - 30 - 17 = 753 wide.
                    .Left = ToolStrip1.Left + ToolStrip1.Width + 3
                    .Width = Me.Width - ToolStrip1.Width - 17
                End With
                With chkBoxRpt
                    .Left = GroupBox1.Left + 2
                    .Top = GroupBox1.Top + GroupBox1.Height + 10
                    .Width = GroupBox1.Width - 2
                    ' The list fills the height left after the group box plus 40, e.g. a 600-high
                    ' form with a 60-high group box gives 600 - 100 = 500.
                    .Height = Me.Height - (GroupBox1.Height + 40)
                End With
                With lblSelect
                    .Width = 100
                    ' The label sits 20 pixels in from the list's right edge and 1 pixel above its
                    ' bottom, inside the list; its width is fixed at 100 first because the
                    ' position is computed from it.
                    .Location = New Point(chkBoxRpt.Left + chkBoxRpt.Width - (lblSelect.Width + 20), chkBoxRpt.Top + chkBoxRpt.Height - (lblSelect.Height + 1))
                    ' The tooltip text is set again on every layout pass; SetToolTip keeps one
                    ' text per control, so this replaces the earlier one.
                    ToolTip1.SetToolTip(lblSelect, "Click here to Select or UnSelect Items")
                End With

            End If
        Catch ex As Exception
            If (Err.Number <> 0) Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Writes the contents page TOC into SavePath and one biography page per object through
    ''' BuildTableBio. objectType 'b' makes a single bound-columns page; 'a' looks up each checked
    ''' item's type code, groups the items into tables, views, procedures and functions, and writes
    ''' each group under its heading; 't', 'v', 'p' and 'f' write one heading and a page for every
    ''' checked item. A cancel closes the contents file as it stands and returns. open_flag opens
    ''' the contents page in the browser at the end.
    ''' </summary>
    Private Sub GenerateBigTableReport(ByVal objectType As String, ByVal SavePath As String, ByVal TOC As String, ByVal open_flag As Boolean)
        Try
            Dim strTOC As String = String.Empty
            Dim strObjectName As String = String.Empty
            ' The old contents file is deleted first, so opening it in Append mode below starts a
            ' new file.
            If System.IO.File.Exists(SavePath & "/" & TOC) Then
                Kill(SavePath & "/" & TOC)
            End If
            ' UnicodeEnc is a shared encoding created on first use and picked when xUNICODE is set.
            ' Otherwise StreamWriter's default UTF-8 is used.
            If UnicodeEnc Is Nothing Then UnicodeEnc = New UnicodeEncoding
            ' Paths here join with '/', while the bound-columns page below uses '\'; Windows
            ' accepts both.
            Dim fstream As New FileStream(SavePath & "/" & TOC, FileMode.Append)
            Dim sw As StreamWriter
            If mScriptObj.xUNICODE = True Then
                sw = New StreamWriter(fstream, UnicodeEnc)
            Else
                sw = New StreamWriter(fstream)
            End If

            Dim mBuild As New StringBuilder
            mBuild.Length = 0
            mBuild.Append("<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN > ")
            mBuild.Append("<html>")
            mBuild.Append("<head>")
            ' The page declares charset=utf-8, which matches StreamWriter's default encoding used
            ' when xUNICODE is off.
            mBuild.Append("<meta http-equiv=Content-Type content=text/html; charset=utf-8> ")
            mBuild.Append("<title>Table of Contents</title></head>")
            mBuild.Append("<body>")
            mBuild.Append("<br>")
            mBuild.Append("<blockquote><p><font color=#AE5700 size=4 face=Verdana, Arial, Helvetica, sans-serif>Table of Contents for: " & dbname & "</font></p></blockquote>")
            ' The header goes out first, and each entry after it is written as soon as its page
            ' exists, so a contents file cut short by a cancel still lists the pages made so far.
            sw.Write(mBuild.ToString)
            sw.Write("<blockquote>")
            mBuild.Length = 0
            ' The status form gets the checked count; in 'a' mode the bar steps only while pages
            ' are written, not during the type lookup.
            Dim size As Integer = chkBoxRpt.CheckedItems.Count
            Dim pb As New frmStatus(size)
            pb.Show()
            Application.DoEvents()
            pb.ProgressBar1.Step = 1
            Dim i As Integer = 0
            pbVal = 0                       ' 09/18/2008
            ' String.Compare with ignoreCase True and the en-US culture, so 'B' matches as well as
            ' 'b'.
            If String.Compare(objectType, "b", True, New System.Globalization.CultureInfo("en-US", True)) = 0 Then
                sw.WriteLine("<font size=4><ul><li>Bound Columns Report</li></font>")
                BuildTableBio(dbname.ToString, "Bound Columns Report", SavePath & "\Bound Columns Report.htm", 0, "b")
                strObjectName = "file:///" & SavePath & "\Bound Columns Report.htm"
                strTOC = "<a href='" & strObjectName & "'><ul><li>Bound Columns</li></ul></a>"
                sw.WriteLine(strTOC)
                sw.WriteLine("</ul>")
            End If
            ' 'All' mode runs in two passes: the first puts each checked item into one of four
            ' lists by type code, the second writes pages group by group, so the contents list
            ' tables, views, procedures and functions in that order whatever the list order.
            If String.Compare(objectType, "a", True, New System.Globalization.CultureInfo("en-US", True)) = 0 Then     ' if they want to have children
                Dim sql As String = String.Empty
                Dim xtype As String = String.Empty  '11/09/07
                Dim ds As New DataSet
                Dim objArray As New ArrayList
                Dim ViewsArray As New ArrayList
                Dim ProcsArray As New ArrayList
                Dim FunctionsArray As New ArrayList
                ds.Locale = New System.Globalization.CultureInfo("", False)
                For Each i In chkBoxRpt.CheckedIndices       ' for each checked item in the report checkbox list
                    mObject = chkBoxRpt.Items(i).ToString           ' copy the selected item to string
                    Dim cnt As Integer = InStr(mObject, ".")
                    Dim tableName As String = Mid(mObject, cnt + 1)
                    pb.Label2.Text = mObject
                    pb.Label1.Text = "Generating Biographies"
                    Application.DoEvents()
                    ' The type lookup is the same as in GenerateSQLScripts: the bare name after
                    ' the first dot replaces '?' in GetObjectXtype.sql.
                    sql = ReadSQLScript("GetObjectXtype.sql", "db")
                    sql = Replace(sql, "?", tableName)
                    ' This lookup runs against dbname, as the page sections do.
                    ds = QueryString("xtype", sql, dbname, 30)
                    ' The last row wins, and xtype is not reset per item, so an item whose lookup
                    ' returns no row is grouped like the one before it.
                    For Each row As DataRow In ds.Tables(0).Rows
                        xtype = LTrim(RTrim(row(0)))
                    Next
                    ' Inline, table-valued and scalar function codes all land in FunctionsArray;
                    ' any other code gets no page.
                    Select Case LCase(xtype)
                        Case "u"
                            objArray.Add(mObject)
                        Case "v"
                            ViewsArray.Add(mObject)
                        Case "p"
                            ProcsArray.Add(mObject)
                        Case "if"
                            FunctionsArray.Add(mObject)
                        Case "tf"
                            FunctionsArray.Add(mObject)
                        Case "fn"
                            FunctionsArray.Add(mObject)
                    End Select
                    ds.Clear()
                    Application.DoEvents()
                    ' A cancel during the lookup pass closes the contents file with only its
                    ' header written and returns.
                    If blnCancel Then
                        sw.Close()
                        fstream.Close()
                        blnCancel = False
                        MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Next
                If objArray.Count > 0 Then
                    sw.WriteLine("<font size=4><ul><li>Tables</li></font>")
                    ' Each table's page is named after the trimmed, lower-cased item, so '
                    ' Dbo.Orders' becomes 'dbo.orders.htm', and mObject is set to that text before
                    ' BuildTableBio so BuildHtmlTable describes this table. BuildHtmlReport picks
                    ' its table sections from the 'u' passed here.
                    For Each obj As String In objArray
                        pb.Label2.Text = mObject
                        Application.DoEvents()
                        pb.ProgressBar1.Value = pbVal   ' 09/18/2008
                        ' pbVal keeps counting across the four groups, so the bar advances once
                        ' per page over the whole run.
                        pbVal += 1                      ' 09/18/2008
                        pb.ProgressBar1.PerformStep()
                        mObject = LCase(RTrim(LTrim(obj)))
                        BuildTableBio(mObject, "Biography for: " & mObject, SavePath & "/" & mObject & ".htm", 0, "u")
                        Application.DoEvents()
                        ' Cancel is tested after the page is written, so that page exists but gets
                        ' no contents entry; blnCancel is cleared here, unlike in
                        ' GenerateSQLScripts.
                        If blnCancel Then
                            sw.Close()
                            fstream.Close()
                            blnCancel = False
                            MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        strObjectName = mObject & ".htm"
                        ' Each entry is its own one-item list inside a link, with an href relative
                        ' to the contents file, which sits in the same folder.
                        strTOC = "<a href='" & strObjectName & "'><ul><li>" & mObject & "</li></ul></a>"
                        sw.WriteLine(strTOC)
                        Application.DoEvents()
                    Next
                    ' Closes the Tables heading list opened before the loop; views, procedures and
                    ' functions repeat the same pattern with their own heading and letter.
                    sw.WriteLine("</ul>")
                End If
                If ViewsArray.Count > 0 Then
                    sw.WriteLine("<font size=4><ul><li>Views</li></font>")
                    For Each obj As String In ViewsArray
                        pb.Label2.Text = mObject
                        Application.DoEvents()
                        pb.ProgressBar1.Value = pbVal   ' 09/18/2008
                        pbVal += 1                      ' 09/18/2008
                        pb.ProgressBar1.PerformStep()
                        mObject = LCase(RTrim(LTrim(obj)))
                        ' Views pass 'v' to pick BuildHtmlReport's view sections.
                        BuildTableBio(mObject, "Biography for: " & mObject, SavePath & "/" & mObject & ".htm", 0, "v")
                        Application.DoEvents()
                        If blnCancel Then
                            sw.Close()
                            fstream.Close()
                            blnCancel = False
                            MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub

                        End If
                        strObjectName = mObject & ".htm"
                        strTOC = "<a href='" & strObjectName & "'><ul><li>" & mObject & "</li></ul></a>"
                        sw.WriteLine(strTOC)
                        Application.DoEvents()
                    Next
                    sw.WriteLine("</ul>")
                End If
                If ProcsArray.Count > 0 Then
                    sw.WriteLine("<font size=4><ul><li>Stored Procedures</li></font>")
                    For Each obj As String In ProcsArray
                        pb.Label2.Text = mObject
                        Application.DoEvents()
                        pb.ProgressBar1.Value = pbVal   ' 09/18/2008
                        pbVal += 1                      ' 09/18/2008
                        pb.ProgressBar1.PerformStep()
                        mObject = LCase(RTrim(LTrim(obj)))
                        ' Procedures pass 'p', which BuildHtmlReport maps to the sections named in
                        ' sProcScripts.
                        BuildTableBio(mObject, "Biography for: " & mObject, SavePath & "/" & mObject & ".htm", 0, "p")
                        Application.DoEvents()
                        If blnCancel Then
                            sw.Close()
                            fstream.Close()
                            blnCancel = False
                            MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub

                        End If
                        strObjectName = mObject & ".htm"
                        strTOC = "<a href='" & strObjectName & "'><ul><li>" & mObject & "</li></ul></a>"
                        sw.WriteLine(strTOC)
                        Application.DoEvents()
                    Next
                    sw.WriteLine("</ul>")
                End If
                If FunctionsArray.Count > 0 Then
                    sw.WriteLine("<font size=4><ul><li>Functions</li></font>")
                    For Each obj As String In FunctionsArray
                        Dim cnt As Integer = InStr(mObject, ".")
                        pb.Label2.Text = mObject
                        Application.DoEvents()
                        pb.ProgressBar1.Value = pbVal   ' 09/18/2008
                        pbVal += 1                      ' 09/18/2008
                        pb.ProgressBar1.PerformStep()
                        mObject = LCase(RTrim(LTrim(obj)))
                        ' Functions pass 'f'; all three function type codes share that one page
                        ' layout.
                        BuildTableBio(mObject, "Biography for: " & mObject, SavePath & "/" & mObject & ".htm", 0, "f")
                        Application.DoEvents()
                        If blnCancel Then
                            sw.Close()
                            fstream.Close()
                            blnCancel = False
                            MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        strObjectName = mObject & ".htm"
                        strTOC = "<a href='" & strObjectName & "'><ul><li>" & mObject & "</li></ul></a>"
                        sw.WriteLine(strTOC)
                    Next
                    sw.WriteLine("</ul>")
                End If
                objArray.Clear()
                ViewsArray.Clear()
                ProcsArray.Clear()
                FunctionsArray.Clear()
                If Not objArray Is Nothing Then objArray = Nothing
                If Not ViewsArray Is Nothing Then ViewsArray = Nothing
                If Not ProcsArray Is Nothing Then ProcsArray = Nothing
                If Not FunctionsArray Is Nothing Then FunctionsArray = Nothing
            End If
            ' Every mode except 'a' comes here, 'b' included. Only 't', 'v', 'p' and 'f' get a
            ' heading; 'b' gets none, and the loop below stops at once, leaving only a closing
            ' '</ul>'.
            If String.Compare(objectType, "a", True, New System.Globalization.CultureInfo("en-US", True)) <> 0 Then
                Select Case objectType
                    Case "t"
                        sw.WriteLine("<font size=4><ul><li>Tables</li></font>")
                    Case "v"
                        sw.WriteLine("<font size=4><ul><li>Views</li></font>")
                    Case "p"
                        sw.WriteLine("<font size=4><ul><li>Stored Procedures</li></font>")
                    Case "f"
                        sw.WriteLine("<font size=4><ul><li>Functions</li></font>")
                End Select
                ' begin looping through the items selected in the checkboxlist 
                For Each i In chkBoxRpt.CheckedIndices       ' for each checked item in the report checkbox list
                    ' In 'b' mode the single bound-columns page was already written above, so no
                    ' per-item entries follow.
                    If objectType = "b" Then Exit For
                    pb.Label2.Text = mObject
                    Application.DoEvents()
                    pb.ProgressBar1.Value = pbVal   ' 09/18/2008
                    pbVal += 1                      ' 09/18/2008
                    pb.ProgressBar1.PerformStep()   ' 09/18/2008
                    ' Here the item text is used as listed, without trimming or lower-casing, so
                    ' page names keep the list's case, unlike in 'a' mode.
                    mObject = chkBoxRpt.Items(i).ToString
                    Dim cnt As Integer = InStr(mObject, ".")
                    pb.Label2.Text = mObject
                    Application.DoEvents()
                    ' The letter passed on is the mode letter itself. For tables that is 't',
                    ' which BuildHtmlReport does not test, so table sections come from rbTables
                    ' being checked, as it is whenever tbGenerateRpt_Click passes 't'.
                    Select Case objectType
                        Case "t"
                            BuildTableBio(mObject, "Biography for: " & mObject, SavePath & "/" & mObject & ".htm", 0, "t")
                        Case "v"
                            BuildTableBio(mObject, "Biography for: " & mObject, SavePath & "/" & mObject & ".htm", 0, "v")
                        Case "p"
                            BuildTableBio(mObject, "Biography for: " & mObject, SavePath & "/" & mObject & ".htm", 0, "p")
                        Case "f"
                            BuildTableBio(mObject, "Biography for: " & mObject, SavePath & "/" & mObject & ".htm", 0, "f")
                    End Select
                    ' The cancel test comes after the page is written, as in 'a' mode, so the last
                    ' page has no contents entry.
                    If blnCancel Then
                        sw.Close()
                        fstream.Close()
                        blnCancel = False
                        MessageBox.Show("Process Cancelled!", "Status Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    strObjectName = mObject & ".htm"
                    strTOC = "<a href='" & strObjectName & "'><ul><li>" & mObject & "</li></ul></a>"
                    sw.WriteLine(strTOC)
                Next
                sw.WriteLine("</ul>")
            End If
            mBuild.Append("</body>")
            mBuild.Append("</html>")
            ' mBuild was emptied after the header, so only the closing tags are written now.
            sw.Write(mBuild.ToString)
            sw.Close()
            fstream.Close()
            If Not mBuild Is Nothing Then mBuild = Nothing
            pb.Close()
            ' tbGenerateRpt_Click passes True to open the contents page; tbSQL_Click passes False.
            If open_flag Then
                Dim s As String = "file:///" & SavePath & "/" & TOC
                ProcessOpen(s)
            End If
        Catch ex As Exception
            If (Err.Number <> 0) Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Writes one page: the file pagename is created or overwritten and filled with
    ''' BuildHtmlReport's result in the system ANSI code page. title goes into the page's
    ''' &lt;title&gt; tag and subtitle into its visible heading; iFlag and xType are passed through
    ''' unchanged.
    ''' </summary>
    Private Sub BuildTableBio(ByVal title As String, ByVal subtitle As String, ByVal pagename As String, ByVal iFlag As Integer, ByVal xType As String)
        Try
            Dim fstream As New FileStream(pagename, FileMode.Create)
            Dim sw As New StreamWriter(fstream, Encoding.Default)
            sw.AutoFlush = True
            sw.Write(BuildHtmlReport(title, subtitle, iFlag, xType))
            If Not sw Is Nothing Then
                sw.Close()
            End If
            If Not fstream Is Nothing Then
                fstream.Close()
            End If
        Catch ex As Exception
            If (Err.Number <> 0) Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Assembles one biography page: a fixed header, then sections chosen by the radio buttons and
    ''' xType, then closing tags. Each section name is rendered by BuildHtmlTable for the object in
    ''' mObject. The bound-columns block is added when rbBC is checked, whatever xType is.
    ''' </summary>
    Private Function BuildHtmlReport(ByVal strTitle As String, ByVal strSubTitle As String, ByVal iFlag As Integer, ByVal xType As String) As String
        Try
            Dim mText As String
            Dim Scripts() As String
            Dim Views() As String
            Dim Procs() As String
            Dim Functions() As String
            Dim mBuild As New StringBuilder
            mBuild.Length = 0
            Dim ChildBuild As New StringBuilder
            mBuild.Length = 0
            Dim i As Integer = 0
            mBuild.Append("<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN > ")
            mBuild.Append("<html>")
            mBuild.Append("<head>")
            mBuild.Append("<title>" & strTitle & "</title>")
            mBuild.Append("<meta http-equiv=Content-Type content=text/html> ")
            mBuild.Append("</head>")
            mBuild.Append("<body>")
            mBuild.Append("<font face=Arial, Helvetica, sans-serif><strong><font size=3>" & strSubTitle & "</font></strong><br>")
            mBuild.Append("</font></font></p>") 'this line ends the Biography header
            '-----------------------------------
            Scripts = Split(My.Settings.sTableScripts, "~")
            Views = Split(My.Settings.sViewScripts, "~")
            Procs = Split(My.Settings.sProcScripts, "~")
            Functions = Split(My.Settings.sFunctionScripts, "~")
            ' i is shared by the four blocks and not reset, so a later block starts where an
            ' earlier one stopped. The table block reads entries 0 to 10 and leaves i at 11, so
            ' after it the view block's While i < 6 does not run; the view block leaves i at 5 and
            ' the procedure block at 4. Each setting must split into at least as many entries as
            ' its block reads (11, 5, 4 and 4), or the index throws and the Catch returns an empty
            ' page.
            If iFlag <> 1 Then
                ' String.Compare with ignoreCase True: 'U' and 'u' both select the table block.
                If rbTables.Checked = True OrElse String.Compare(xType, "u", True) = 0 Then
                    While i < 12
                        ChildBuild.Append(BuildHtmlTable(Scripts(i), "t"))
                        i += 1
                        ' The While bound of 12 is not reached; the exit at 11 ends the loop after
                        ' Scripts(10).
                        If i = 11 Then Exit While
                    End While
                End If
            End If
            If iFlag <> 1 Then
                If rbViews.Checked = True OrElse String.Compare(xType, "v", True) = 0 Then
                    While i < 6
                        ChildBuild.Append(BuildHtmlTable(Views(i), "v"))
                        i += 1
                        If i = 5 Then Exit While
                    End While
                End If
            End If
            If iFlag <> 1 Then
                If rbProcs.Checked = True OrElse String.Compare(xType, "p", True) = 0 Then
                    While i < 5
                        ChildBuild.Append(BuildHtmlTable(Procs(i), "p"))
                        i += 1
                        If i = 4 Then Exit While
                    End While
                End If
            End If
            If iFlag <> 1 Then
                If rbFunctions.Checked = True OrElse String.Compare(xType, "f", True) = 0 Then
                    While i < 5
                        ChildBuild.Append(BuildHtmlTable(Functions(i), "f"))
                        i += 1
                        If i = 4 Then Exit While
                    End While
                End If
            End If
            If iFlag <> 1 Then
                ' The bound-columns block depends on rbBC alone. When MajorVersionSQL is 9, the
                ' same value that picks the '05-' listing scripts, it queries XBoundColumns.sql
                ' directly; otherwise it uses mScriptObj's bound-columns report.
                If rbBC.Checked = True Then
                    If mScriptObj.MajorVersionSQL = 9 Then
                        ChildBuild.Append(BuildBoundColHTML05())
                    Else
                        ChildBuild.Append(BuildBoundColHTML())
                    End If
                End If
            End If
            iFlag = 0
            ' ChildBuild collects the sections so they are appended to the header in one step.
            mBuild.Append(ChildBuild.ToString)
            ' ******************NOTE TO SELF
            'THIS WORKS BUT IF THE CONTENT WAS GENERATED THROUGH 
            'A THREAD, THE CONTENTS AREN'T ADDED CORRECTLY TO THIS DATASOURCE
            'BUT WORKS AOK WHEN GENEREATED ON THE CALLING PROCESS. DON"T WASTE TIME
            'TRYING TO GO THE THREAD ROUTE AGAIN
            ' ******************
            '----------------------------------
            ChildBuild.Length = 0
            mBuild.Append("</body>")
            mBuild.Append("</html>")
            mText = mBuild.ToString
            Return mText
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Bound-columns table built from mScriptObj.GenerateBoundColumnsReport: a header row, one row
    ''' per result row with Object Type, Table, Column and Bound Object passed through
    ''' ManageBioNullStr, then an empty row, a break and a rule. If the report returns Nothing, only
    ''' the header rows are returned.
    ''' </summary>
    Private Function BuildBoundColHTML() As String
        Try
            Dim StringBuilder As New System.Text.StringBuilder
            StringBuilder.Length = 0
            Dim HTMLCode As String
            Dim ds As New DataSet
            ds.Locale = System.Globalization.CultureInfo.CurrentCulture
            StringBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
            StringBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Bound Objects</font></strong></td>")
            StringBuilder.Append("<tr>")
            StringBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Type</font></strong></td>")
            StringBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Table</font></strong></td>")
            StringBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Column</font></strong></td>")
            StringBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Bound Object</font></strong></td>")
            StringBuilder.Append("</tr>")
            ' The same call backs the item count in rbBC_CheckedChanged, which reads its
            ' 'boundcols' table; here the first table is read.
            ds = mScriptObj.GenerateBoundColumnsReport(dbname)
            If Not ds Is Nothing Then
                ' The loop variable is the form-level dr field.
                For Each dr In ds.Tables(0).Rows
                    StringBuilder.Append("<tr>")
                    StringBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Object Type").ToString) & "</font></td>")
                    StringBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Table").ToString) & "</font></td>")
                    StringBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column").ToString) & "</font></td>")
                    StringBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Bound Object").ToString) & "</font></td>")
                    StringBuilder.Append("</tr>")
                Next
                StringBuilder.Append("<tr>")
                StringBuilder.Append("<td></td>")
                StringBuilder.Append("<td></td>")
                StringBuilder.Append("<td></td>")
                StringBuilder.Append("<td></td>")
                StringBuilder.Append("</tr>")
                StringBuilder.Append("<br>")
                StringBuilder.Append("<HR>")
                If Not ds Is Nothing Then
                    ds.Dispose()
                End If
            End If
            HTMLCode = StringBuilder.ToString
            Return HTMLCode
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Variant built from XBoundColumns.sql through QueryString: columns Table_Name, Bound To
    ''' Column, Bound Default and Bound Rule, the last two passed through ManageBioNullStrRule
    ''' instead of ManageBioNullStr. It ends with an empty row and a break, without the rule line
    ''' the other variant adds.
    ''' </summary>
    Private Function BuildBoundColHTML05() As String
        Try
            Dim StringBuilder As New System.Text.StringBuilder
            StringBuilder.Length = 0
            Dim HTMLCode As String
            Dim ds As New DataSet
            ds.Locale = System.Globalization.CultureInfo.CurrentCulture
            StringBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
            StringBuilder.Append("<tr>")
            StringBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Table</font></strong></td>")
            StringBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Bound To Column</font></strong></td>")
            StringBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Bound Default</font></strong></td>")
            StringBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Bound Rule</font></strong></td>")
            StringBuilder.Append("</tr>")
            ' No placeholder is replaced in this script, so it runs the same for every page.
            ds = QueryString("xxx", ReadSQLScript("XBoundColumns.sql", "db"), dbname, 30)
            If Not ds Is Nothing Then
                For Each dr In ds.Tables(0).Rows
                    StringBuilder.Append("<tr>")
                    StringBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Table_Name").ToString) & "</font></td>")
                    StringBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Bound To Column").ToString) & "</font></td>")
                    StringBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStrRule(dr("Bound Default").ToString) & "</font></td>")
                    StringBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStrRule(dr("Bound Rule").ToString) & "</font></td>")
                    StringBuilder.Append("</tr>")
                Next
                StringBuilder.Append("<tr>")
                StringBuilder.Append("<td></td>")
                StringBuilder.Append("<td></td>")
                StringBuilder.Append("<td></td>")
                StringBuilder.Append("<td></td>")
                StringBuilder.Append("</tr>")
                StringBuilder.Append("<br>")
                If Not ds Is Nothing Then
                    ds.Dispose()
                End If
            End If
            HTMLCode = StringBuilder.ToString
            Return HTMLCode
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the HTML for one named section of the page for mObject. type chooses the block for
    ''' tables, views, procedures or functions, compared without case; sFunction then chooses the
    ''' section by exact name, and a name the block does not know yields an empty string. Query
    ''' sections get their SQL from mScripts and run it only while blnBigReport is True; the
    ''' object-code sections for tables and views call mScriptObj's generators directly.
    ''' </summary>
    Private Function BuildHtmlTable(ByVal sFunction As String, ByVal type As String) As String
        Try
            Dim mText As String = String.Empty
            Dim ds As New DataSet
            Dim textBuilder As New System.Text.StringBuilder
            textBuilder.Length = 0
            Dim i As Integer = 0
            Dim TableName As String = String.Empty
            Dim SchemaName As String = String.Empty
            Dim Script As String = String.Empty
            ds.Locale = New System.Globalization.CultureInfo("", True)
            If String.Compare(type, "t", True, New System.Globalization.CultureInfo("en-US", True)) = 0 Then 'start table section
                ' Names are the entries split from My.Settings.sTableScripts in BuildHtmlReport; a
                ' setting entry spelled differently from these labels renders nothing.
                Select Case sFunction       ' 09/24/08 
                    Case "tblextprop"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Table Level Extended Properties</font></strong></td>")
                        textBuilder.Append("</tr>")
                        ' 'dbo.Orders' gives TableName 'Orders' and SchemaName 'dbo'; both go to
                        ' the extended-property query.
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            SchemaName = Mid(mObject, 1, i - 1)
                            ' mScripts.TableExtProp returns SQL text; QueryString names its result
                            ' 'xxx', the table read below.
                            ds = QueryString("xxx", mScripts.TableExtProp(TableName, SchemaName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                ' The quoted column name has to match the result of TableExtProp
                                ' exactly; each row becomes one line of the section.
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif> " & ManageExtPropNullStr(dr("Table Level Extended Properties").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                        End If
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td></td>")
                        textBuilder.Append("</tr>")
                        textBuilder.Append("<br>")
                        textBuilder.Append("<HR>")
                    Case "sTblCode"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Code</font></strong></td>")
                        textBuilder.Append("</tr>")
                        ' The object-code section runs without checking blnBigReport: it generates
                        ' the table's CREATE script from name and schema and shows it inside
                        ' <pre>, so its line breaks are kept.
                        i = InStr(mObject, ".")
                        TableName = Mid(mObject, i + 1)
                        SchemaName = Mid(mObject, 1, i - 1)
                        Script = mScriptObj.GenerateTableScript(dbname, TableName, SchemaName)
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td vAlign=top align=left><font size=3 face=Arial, Helvetica, sans-serif><pre>" & ManageBioNullStr(Script) & "</pre></font></td>")
                        textBuilder.Append("</tr>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td></td>")
                        textBuilder.Append("</tr>")
                        textBuilder.Append("<br>")
                        textBuilder.Append("<HR>")
                    ' The creation-date query gets the name part only, without the schema. This
                    ' table has no heading row; each result row becomes one labelled line.
                    Case "TableCreateDate"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#FFFFFF>")
                        If blnBigReport Then
                            i = 0
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            SchemaName = Mid(mObject, 1, i - 1)
                            ds = QueryString("xxx", mScripts.TableCreateDate(TableName), dbname, 30)

                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif><strong>Table Creation Date:</strong> " & ManageBioNullStr(dr("Creation date").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                        End If
                    ' Size section: five columns from mScripts.TableSize for the name part; the
                    ' trailing empty row and rule are added only when a result set came back.
                    Case "TableSize"
                        textBuilder.Append("<table width=100% border=0 cellpadding=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Table Size</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Number of Rows</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Reserved</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Data</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Index Size</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Unused</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.TableSize(TableName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Number_of_Rows").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Reserved_MB").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Data_MB").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Index_Size_MB").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Unused_MB").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    ' Column list: TableSchema1 gets name and schema, and the result supplies nine
                    ' columns, from Column_Name to Column Level Extended Properties, each cell
                    ' passed through ManageBioNullStr.
                    Case "TableSchema"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Schema</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Column Name</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Data Type</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Length</font></strong></td>")
                        textBuilder.Append("<td width=5% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Precision</font></strong></td>")
                        textBuilder.Append("<td width=5% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Column Order</font></strong></td>")
                        textBuilder.Append("<td width=5% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Allow Nulls</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Default</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>IsUDDT</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Column Level Extended Properties</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            SchemaName = Mid(mObject, 1, i - 1)
                            ds = QueryString("xxx", mScripts.TableSchema1(TableName, SchemaName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column_Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("DataType").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("length").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Precision").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column_Order").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Allow_Nulls").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column_Default").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("IsUDDT").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column Level Extended Properties").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    ' TriggerName holds the part after the dot, the table's own name, and is what
                    ' mScripts.Triggers receives; the result supplies the trigger name and the
                    ' three For columns.
                    Case "Triggers"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Triggers</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Trigger Name</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>For Delete</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>For Insert</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>For Update</font></strong></td>")
                        textBuilder.Append("</tr>")
                        Dim TriggerName As String = String.Empty
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            TriggerName = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.Triggers(TriggerName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Trigger_name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("For Delete").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("For Insert").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("For Update").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    Case "FindForeignKeyTable"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Tables that hold Foreign Keys</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=80% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Foreign Key Table</font></strong></td>")
                        textBuilder.Append("</tr>")
                        ' This query, like the dependency section, receives the full 'schema.name'
                        ' text in mObject, not the split name.
                        If blnBigReport Then ds = QueryString("xxx", mScripts.FindForeignKeyTable(mObject), dbname, 30)
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Foreign Key Table").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    Case "TableDepends"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Dependencies</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object</font></strong></td>")
                        textBuilder.Append("<td width=70% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Type</font></strong></td>")
                        textBuilder.Append("</tr>")
                        ' ObjectDependsOn also gets the whole 'schema.name'; each result row gives
                        ' an object name and its type.
                        If blnBigReport Then ds = QueryString("xxx", mScripts.ObjectDependsOn(mObject), dbname, 30)
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Object Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Object Type").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    ' Defaults use the name part only; each row gives default name, column and
                    ' value.
                    Case "TableDefaults"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Column Defaults</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Default Name</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Column Name</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Default Value</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            Dim tblDefaults As String = String.Empty
                            tblDefaults = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.TableDefaults(tblDefaults), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Default_Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column_Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Default_Value").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    ' RuleName holds the table's name part, not a rule name; rows give rule name,
                    ' column and rule text.
                    Case "TableRules"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Rules bound to this Table</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Rule Name</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Column Name</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Rule Text</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            Dim RuleName As String = String.Empty
                            RuleName = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.TableRules(RuleName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Rule Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("text").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    Case "TableIndexes"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Indexes</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Index Name</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Index Description</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Index Columns</font></strong></td>")
                        textBuilder.Append("</tr>")
                        ' TableIndexes receives the full 'schema.name'.
                        If blnBigReport Then ds = QueryString("xxx", mScripts.TableIndexes(mObject), dbname, 30)
                        ' A DataSet with no tables, as when blnBigReport is False and ds is still
                        ' the one created above, makes Exit Select leave only this section's
                        ' header rows.
                        If ds.Tables.Count <= 0 Then Exit Select
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("index_name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("index_description").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("index_keys").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                End Select
            End If      ' end table section

            ' View block: the table block's section names where they overlap, plus 'sViewScript'
            ' for the code and 'ViewRPT' for columns; the names come from
            ' My.Settings.sViewScripts.
            If String.Compare(type, "v", True, New System.Globalization.CultureInfo("en-US", True)) = 0 Then 'start view section
                Select Case sFunction
                    Case "sViewScript"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Code</font></strong></td>")
                        textBuilder.Append("</tr>")
                        ' The view's CREATE text comes from mScriptObj.GenerateViewScript with
                        ' name and schema, whatever blnBigReport holds.
                        i = InStr(mObject, ".")
                        TableName = Mid(mObject, i + 1)
                        SchemaName = Mid(mObject, 1, i - 1)
                        Script = mScriptObj.GenerateViewScript(dbname, TableName, SchemaName)
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td vAlign=top align=left><font size=3 face=Arial, Helvetica, sans-serif><pre>" & ManageBioNullStr(Script) & "</pre></font></td>")
                        textBuilder.Append("</tr>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td></td>")
                        textBuilder.Append("</tr>")
                        textBuilder.Append("<br>")
                        textBuilder.Append("<HR>")

                    Case "TableCreateDate"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#FFFFFF>")
                        If blnBigReport Then
                            i = 0
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            ' The view's creation date uses the same mScripts.TableCreateDate
                            ' query as tables, with only the label changed.
                            ds = QueryString("xxx", mScripts.TableCreateDate(TableName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif><strong>View Creation Date:</strong> " & ManageBioNullStr(dr("Creation date").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                        End If
                    Case "TableIndexes"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Indexes</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Index Name</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Index Description</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Index Columns</font></strong></td>")
                        textBuilder.Append("</tr>")

                        ' Index section identical to the table block, including the early exit
                        ' when no result table exists.
                        If blnBigReport Then ds = QueryString("xxx", mScripts.TableIndexes(mObject), dbname, 30)
                        If ds.Tables.Count <= 0 Then Exit Select
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("index_name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("index_description").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("index_keys").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    Case "TableDepends"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Dependencies</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object</font></strong></td>")
                        textBuilder.Append("<td width=70% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Type</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then ds = QueryString("xxx", mScripts.ObjectDependsOn(mObject), dbname, 30)
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Object Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Object Type").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    Case "ViewRPT"
                        ' View columns: mScripts.ViewRPT gets the name part only, and rows fill
                        ' seven columns; views have no default or extended-property column here.
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Schema</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Column Name</font></strong></td>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Data Type</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Length</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Precision</font></strong></td>")
                        textBuilder.Append("<td width=15% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Column Order</font></strong></td>")
                        textBuilder.Append("<td width=25% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Allow Nulls</font></strong></td>")
                        textBuilder.Append("<td width=25% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>IsUDDT</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.ViewRPT(TableName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column_Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("DataType").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("length").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Precision").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column_Order").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Allow_Nulls").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("IsUDDT").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    Case "tblextprop"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>View Description</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then
                            i = 0
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            SchemaName = Mid(mObject, 1, i - 1)
                            ' ViewExtProp receives name and schema; the cell is passed to
                            ' ManageExtPropNullStr as the raw field, without ToString, unlike the
                            ' table variant.
                            ds = QueryString("xxx", mScripts.ViewExtProp(TableName, SchemaName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif> " & ManageExtPropNullStr(dr("View Description")) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                        End If
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td></td>")
                        textBuilder.Append("</tr>")
                        textBuilder.Append("<br>")
                        textBuilder.Append("<HR>")
                End Select
            End If      ' end view section

            ' Procedure block: creation date, dependencies, parameters and code. Procedure code
            ' comes from the mScripts.ProcTextRPT query rather than from a script generator.
            If String.Compare(type, "p", True, New System.Globalization.CultureInfo("en-US", True)) = 0 Then 'start procs section
                Select Case sFunction
                    Case "TableCreateDate"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#FFFFFF>")
                        If blnBigReport Then
                            i = 0
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.TableCreateDate(TableName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif><strong>Stored Procedure Creation Date:</strong> " & ManageBioNullStr(dr("Creation date").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                        End If

                    Case "TableDepends"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Dependencies</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object</font></strong></td>")
                        textBuilder.Append("<td width=70% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Type</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then ds = QueryString("xxx", mScripts.ObjectDependsOn(mObject), dbname, 30)
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Object Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Object Type").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    ' Parameters: mScripts.ProcParamsRPT gets the procedure's name part, and rows
                    ' fill six columns.
                    Case "ProcParamsRPT"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Stored Procedure Input Parameter(s)</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Parameter Name</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Data Type</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Length</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Precision</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Column Order</font></strong></td>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Allow Nulls</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.ProcParamsRPT(TableName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column_Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("DataType").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("length").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Precision").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column_Order").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Allow_Nulls").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    ' Each row of column 'text' gets its own table row and <pre> block, so code
                    ' returned over several rows appears as consecutive blocks.
                    Case "ProcTextRPT"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Code</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.ProcTextRPT(TableName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=3 face=Arial, Helvetica, sans-serif><pre>" & ManageBioNullStr(dr("text").ToString) & "</pre></font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                End Select
            End If      ' end procs section

            ' Function block: the same creation-date and dependency sections, a parameter section
            ' with type and scale, and code from the same ProcTextRPT query as procedures.
            If String.Compare(type, "f", True, New System.Globalization.CultureInfo("en-US", True)) = 0 Then 'start function section
                Select Case sFunction
                    Case "TableCreateDate"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#FFFFFF>")
                        If blnBigReport Then
                            i = 0
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.TableCreateDate(TableName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif><strong>Function Creation Date:</strong> " & ManageBioNullStr(dr("Creation date").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                        End If
                    Case "TableDepends"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Dependencies</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object</font></strong></td>")
                        textBuilder.Append("<td width=70% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Type</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then ds = QueryString("xxx", mScripts.ObjectDependsOn(mObject), dbname, 30)
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Object Name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Object Type").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    ' FunctionParamsRPT gets the name part; rows fill eight columns, adding
                    ' Parameter_Type and Scale to the procedure layout.
                    Case "FunctionParamsRPT"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#FFFFFF><strong><font size=2 face=Arial, Helvetica, sans-serif>Function Input\Output Parameter(s)</font></strong></td>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=20% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Input Parameter\Return Value Name</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Parameter Type</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Data Type</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Length</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Precision</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Scale</font></strong></td>")
                        textBuilder.Append("<td width=10% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Column Order</font></strong></td>")
                        textBuilder.Append("<td width=15% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Allow Nulls</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.FunctionParamsRPT(TableName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Parameter_name").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Parameter_Type").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("DataType").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("length").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Precision").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Scale").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Column_Order").ToString) & "</font></td>")
                                textBuilder.Append("<td vAlign=top align=left><font size=2 face=Arial, Helvetica, sans-serif>" & ManageBioNullStr(dr("Allow_Nulls").ToString) & "</font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                    Case "ProcTextRPT"
                        textBuilder.Append("<table width=100% border=0 cellspacing=0 bordercolor=#000000>")
                        textBuilder.Append("<tr>")
                        textBuilder.Append("<td width=30% vAlign=top align=left bgcolor=#d3f2c9><strong><font size=2 face=Arial, Helvetica, sans-serif>Object Code</font></strong></td>")
                        textBuilder.Append("</tr>")
                        If blnBigReport Then
                            i = InStr(mObject, ".")
                            TableName = Mid(mObject, i + 1)
                            ds = QueryString("xxx", mScripts.ProcTextRPT(TableName), dbname, 30)
                        End If
                        If Not ds Is Nothing Then
                            For Each dr In ds.Tables("xxx").Rows
                                textBuilder.Append("<tr>")
                                textBuilder.Append("<td vAlign=top align=left><font size=3 face=Arial, Helvetica, sans-serif><pre>" & ManageBioNullStr(dr("text").ToString) & "</pre></font></td>")
                                textBuilder.Append("</tr>")
                            Next
                            textBuilder.Append("<tr>")
                            textBuilder.Append("<td></td>")
                            textBuilder.Append("</tr>")
                            textBuilder.Append("<br>")
                            textBuilder.Append("<HR>")
                        End If
                End Select
            End If      'end function section
            If Not ds Is Nothing Then
                ds.Dispose()
            End If
            mText = textBuilder.ToString
            Return mText
        Catch ex As Exception
            If (Err.Number <> 0) Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Fills the list with tables when rbTables becomes checked; CheckedChanged also fires on
    ''' uncheck, which the test skips. It re-enables the script and dependency buttons that
    ''' rbBC_CheckedChanged turns off, picks the '05-' listing script when MajorVersionSQL is 9, and
    ''' adds the first column of each row. There is no Nothing test here: a failed query makes
    ''' ds.Tables throw, and the Catch reports it with the list left empty.
    ''' </summary>
    Private Sub rbTables_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTables.CheckedChanged
        Try
            If rbTables.Checked = True Then
                chkBoxRpt.Items.Clear()
                tbSQL.Enabled = True
                tbDep.Enabled = True
                str = New StringBuilder
                str.Length = 0
                If mScriptObj.MajorVersionSQL = 9 Then '0.24
                    str.Append(ReadSQLScript("05-bioListTables.sql", "db"))
                Else
                    str.Append(ReadSQLScript("bioListTables.sql", "db"))
                End If
                Dim ds As New DataSet
                ds.Locale = New System.Globalization.CultureInfo("", False)
                ds = Common.QueryString("xxx", str.ToString, dbname, 30)
                ' Each row's first column becomes one item; later steps split every item at its
                ' first dot, so the listing has to return 'schema.name' text.
                For Each dr In ds.Tables(0).Rows
                    chkBoxRpt.Items.Add(dr.Item(0))
                Next
                str.Remove(0, str.Length)
                str = Nothing
                If Not ds Is Nothing Then
                    ds.Dispose()
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Same as the tables handler but with one listing script for every server version, plus a
    ''' Nothing test: a failed query is reported with a fixed error number and the list stays empty.
    ''' </summary>
    Private Sub rbViews_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbViews.CheckedChanged
        Try
            If rbViews.Checked = True Then
                chkBoxRpt.Items.Clear()
                tbSQL.Enabled = True
                tbDep.Enabled = True
                str = New StringBuilder
                str.Append(ReadSQLScript("bioListViews.sql", "db"))
                Dim ds As New DataSet
                ds.Locale = New System.Globalization.CultureInfo("", False)
                ds = Common.QueryString("xxx", str.ToString, dbname, 30)
                If ds Is Nothing Then
                    mxErrorHandler.ErrHandler(1961, "rbViews_CheckedChanged: DataSet is nothing", Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    If Not ds Is Nothing Then
                        ds.Dispose()
                    End If
                    str = Nothing
                    Exit Sub
                End If
                For Each dr In ds.Tables(0).Rows
                    chkBoxRpt.Items.Add(dr.Item(0))
                Next
                str.Remove(0, str.Length)
                str = Nothing
                If Not ds Is Nothing Then ds.Dispose()
            End If
        Catch ex As DataException
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Procedures: the listing script depends on MajorVersionSQL, as for tables, with the same
    ''' Nothing test as the views handler.
    ''' </summary>
    Private Sub rbProcs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbProcs.CheckedChanged
        Try
            If rbProcs.Checked = True Then
                chkBoxRpt.Items.Clear()
                tbSQL.Enabled = True
                tbDep.Enabled = True
                str = New StringBuilder
                If mScriptObj.MajorVersionSQL = 9 Then '0.24
                    str.Append(ReadSQLScript("05-bioListProcs.sql", "db"))
                Else
                    str.Append(ReadSQLScript("bioListProcs.sql", "db"))
                End If
                Dim ds As New DataSet
                ds.Locale = New System.Globalization.CultureInfo("", False)
                ds = Common.QueryString("xxx", str.ToString, dbname, 30)
                If ds Is Nothing Then
                    mxErrorHandler.ErrHandler(1961, "rbProcs_CheckedChanged: DataSet is nothing", Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    If Not ds Is Nothing Then
                        ds.Dispose()
                    End If
                    str = Nothing
                    Exit Sub
                End If
                For Each dr In ds.Tables(0).Rows
                    chkBoxRpt.Items.Add(dr.Item(0))
                Next
                If Not ds Is Nothing Then
                    ds.Dispose()
                End If
                str.Remove(0, str.Length)
                str = Nothing
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Functions: one listing script for every version; otherwise as the views handler.
    ''' </summary>
    Private Sub rbFunctions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFunctions.CheckedChanged
        Try
            If rbFunctions.Checked = True Then
                tbSQL.Enabled = True
                tbDep.Enabled = True
                chkBoxRpt.Items.Clear()
                str = New StringBuilder
                str.Append(ReadSQLScript("bioListUDFs.sql", "db"))
                Dim ds As New DataSet
                ds.Locale = New System.Globalization.CultureInfo("", False)
                ds = Common.QueryString("xxx", str.ToString, dbname, 30)
                If ds Is Nothing Then
                    mxErrorHandler.ErrHandler(1961, "rbFunctions_CheckedChanged: DataSet is nothing", Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    If Not ds Is Nothing Then
                        ds.Dispose()
                    End If
                    str = Nothing
                    Exit Sub
                End If
                For Each dr In ds.Tables(0).Rows
                    chkBoxRpt.Items.Add(dr.Item(0))
                Next
                If Not ds Is Nothing Then
                    ds.Dispose()
                End If
                str.Remove(0, str.Length)
                str = Nothing
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' All objects: version-dependent script as for tables. The builder is released before the rows
    ''' are read, which makes no difference since ds already holds the results.
    ''' </summary>
    Private Sub rbAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAll.CheckedChanged
        Try
            If rbAll.Checked = True Then
                tbSQL.Enabled = True
                tbDep.Enabled = True
                chkBoxRpt.Items.Clear()
                str = New StringBuilder
                If mScriptObj.MajorVersionSQL = 9 Then '0.24
                    str.Append(ReadSQLScript("05-allBioObjects.sql", "db"))
                Else
                    str.Append(ReadSQLScript("allBioObjects.sql", "db"))
                End If
                Dim ds As New DataSet
                ds.Locale = New System.Globalization.CultureInfo("", False)
                ds = Common.QueryString("xxx", str.ToString, dbname, 30)
                If ds Is Nothing Then
                    mxErrorHandler.ErrHandler(1961, "rbAll_CheckedChanged: DataSet is nothing", Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                    If Not ds Is Nothing Then
                        ds.Dispose()
                    End If
                    str = Nothing
                    Exit Sub
                End If
                str.Remove(0, str.Length)
                str = Nothing
                For Each dr In ds.Tables(0).Rows
                    chkBoxRpt.Items.Add(dr.Item(0))
                Next
                If Not ds Is Nothing Then
                    ds.Dispose()
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' A right-click sets every item to blnCheckFlag and then flips it: the first right-click
    ''' checks all items, the next clears them. An empty list changes nothing, the flag included.
    ''' </summary>
    Private Sub chkBoxRpt_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkBoxRpt.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                If chkBoxRpt.Items.Count = 0 Then Exit Sub
                For itemCnt As Integer = 0 To chkBoxRpt.Items.Count - 1
                    chkBoxRpt.SetItemChecked(itemCnt, blnCheckFlag)
                Next
                blnCheckFlag = Not blnCheckFlag
            End If
        Catch ex As Exception
            If Not Err.Number = 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Same toggle as the right-click, on the same flag, so a label click after a right-click does
    ''' the opposite of it.
    ''' </summary>
    Private Sub lblSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSelect.Click
        Try
            If chkBoxRpt.Items.Count = 0 Then Exit Sub
            For itemCnt As Integer = 0 To chkBoxRpt.Items.Count - 1
                chkBoxRpt.SetItemChecked(itemCnt, blnCheckFlag)
            Next
            blnCheckFlag = Not blnCheckFlag
        Catch ex As Exception
            If Not Err.Number = 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shows a one-line count instead of objects and disables the script and dependency buttons. It
    ''' has no Checked test, so it also runs when rbBC is unchecked; the handler of the button that
    ''' becomes checked re-enables those buttons. With MajorVersionSQL 9 the count is the first
    ''' column of the last row of XCountBoundColumns.sql. A count of 0 leaves the list empty, which
    ''' tbGenerateRpt_Click reports.
    ''' </summary>
    Private Sub rbBC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbBC.CheckedChanged
        Try
            ' Changed to show row counts. 0.13
            chkBoxRpt.Items.Clear()
            tbSQL.Enabled = False
            tbDep.Enabled = False
            Dim ds As New DataSet
            Dim dr As DataRow
            Dim rCount As Integer
            rCount = 0
            If mScriptObj.MajorVersionSQL = 9 Then '0.24
                ds = QueryString("dd", ReadSQLScript("XCountBoundColumns.sql", "db"), dbname, 30)
                For Each dr In ds.Tables(0).Rows
                    ' CInt throws on a NULL or non-numeric first column, and the Catch reports it.
                    rCount = CInt(dr.Item(0))
                Next
                If rCount > 0 Then
                    ' A count of 42 adds the single item '42 Items to report on'; it is a label,
                    ' not an object name.
                    chkBoxRpt.Items.Add(rCount.ToString + " Items to report on")
                End If
            Else
                ds = mScriptObj.GenerateBoundColumnsReport(dbname)
                ' Here the count is the number of rows in table 'boundcols' of the bound-columns report.
                rCount = ds.Tables("boundcols").Rows.Count
                If rCount > 0 Then
                    chkBoxRpt.Items.Add(rCount.ToString + " Items to report on")
                End If
            End If
            ds.Dispose()
            ds = Nothing
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds biographies for the checked items. It checks that there is something to report, turns
    ''' off drops and permissions on mScriptObj, takes the folder from settings or a dialog, sets
    ''' blnBigReport and calls GenerateBigTableReport with the letter of the checked radio button;
    ''' the contents page is opened when done.
    ''' </summary>
    Private Sub tbGenerateRpt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGenerateRpt.Click
        Try
            Dim TOC As String = "_Table_Of_Contents.htm"
            Dim i As Integer = chkBoxRpt.CheckedItems.Count
            Dim s As String = String.Empty
            If i <= 0 AndAlso rbBC.Checked = False Then
                MsgBox("No Items Checked!", MsgBoxStyle.Exclamation, mInfoMessageTitle)
                Exit Sub
            End If
            ' In bound-columns mode the list holds the count line only when there is something to
            ' report, so an empty list means no bound columns.
            If chkBoxRpt.Items.Count <= 0 AndAlso rbBC.Checked = True Then
                MsgBox("No Bound Columns to Report on", MsgBoxStyle.Exclamation, mInfoMessageTitle)
                Exit Sub
            End If
            ' These two options are switched off on the shared mScriptObj before pages are built
            ' and are not restored afterwards.
            mScriptObj.xDROPS = False
            mScriptObj.xPERMISSIONS = False
            ' With biosave set, the stored folder is used with no prompt.
            If My.Settings.biosave Then
                s = My.Settings.biosavepath.ToString
            Else
                Dim MyBrowser As New FolderBrowserDialog
                MyBrowser.Description = "Select a Folder to Save this Report. If you do not wish to be prompted each time for a place to save a Biography, " & _
                    "go to, Edit\Options and uncheck and define a folder. Remember files are overwritten if they have the same name."
                MyBrowser.ShowNewFolderButton = True
                Dim mResult As DialogResult = MyBrowser.ShowDialog()
                ' With OK the selected folder is used; with Cancel nothing is produced.
                If mResult = Windows.Forms.DialogResult.OK Then
                    s = MyBrowser.SelectedPath
                    MyBrowser.Dispose()
                End If
                If mResult = Windows.Forms.DialogResult.Cancel Then
                    MyBrowser.Dispose()
                    Exit Sub
                End If
            End If
            err446 = False

            blnBigReport = True
            ' Each radio button is tested in turn, and each checked one produces its report with
            ' the same contents file name in the same folder.
            If rbTables.Checked Then GenerateBigTableReport("t", s, TOC, True)

            If rbViews.Checked Then GenerateBigTableReport("v", s, TOC, True)

            If rbProcs.Checked Then GenerateBigTableReport("p", s, TOC, True)

            If rbFunctions.Checked Then GenerateBigTableReport("f", s, TOC, True)

            If rbAll.Checked Then GenerateBigTableReport("a", s, TOC, True)

            If rbBC.Checked Then GenerateBigTableReport("b", s, TOC, True)
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Produces script files, then optionally drops and biographies. It shows the options dialog,
    ''' builds the folder &lt;xSavePath&gt;\&lt;server&gt;\&lt;dbname&gt;, runs GenerateSQLScripts
    ''' into it, GenerateDropScripts into Drops.sql beside it when xSepDrops is set, and an 'a'-mode
    ''' biography run into a Biographies subfolder when xBios is set, stopping after any step that
    ''' leaves blnCancel True.
    ''' </summary>
    Private Sub tbSQL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSQL.Click
        Try
            Dim SavePath As String
            Dim ppath As String
            Dim dbpath As String
            Dim i As Integer = Me.chkBoxRpt.CheckedItems.Count
            If i <= 0 AndAlso rbBC.Checked = False Then
                MsgBox("No Items Checked!", MsgBoxStyle.Exclamation, mInfoMessageTitle)
                Exit Sub
            End If

            ' show the script options form
            Dim fopts As New frmScriptOptions
            fopts.ShowDialog()
            ' The options dialog reports a cancel through mScriptObj.xCancel, read after the
            ' dialog closes.
            If mScriptObj.xCancel = True Then
                fopts.Dispose()
                Exit Sub
            End If
            If Not fopts Is Nothing Then
                fopts.Dispose()
                fopts = Nothing
            End If
            ' 0.12 Remove bad path characters in sql server name
            sqlserver = Replace(sSRX, "/", "-")
            sqlserver = Replace(sqlserver, "\", "-")
            ' With xSavePath 'C:\Out', sSRX 'SRV1\INST' and dbname 'Sales': sqlserver is
            ' 'SRV1-INST', dbpath 'C:\Out\SRV1-INST\Sales', the drop file
            ' 'C:\Out\SRV1-INST\Sales\Drops.sql' and the biographies go to
            ' 'C:\Out\SRV1-INST\Sales\Biographies'.
            ppath = mScriptObj.xSavePath & "\" & sqlserver & "\" & dbname & "\Drops"
            dbpath = mScriptObj.xSavePath & "\" & sqlserver & "\" & dbname
            SavePath = dbpath & "\Biographies"
            ' Directory.CreateDirectory also creates any missing parent folders, so the server
            ' level appears on first use.
            If Not System.IO.Directory.Exists(dbpath) Then System.IO.Directory.CreateDirectory(dbpath)
            If mScriptObj.xBios Then
                If Not System.IO.Directory.Exists(SavePath) Then System.IO.Directory.CreateDirectory(SavePath)
            End If
            ' Cleared so a cancel from an earlier run does not stop this one; it is tested after
            ' each of the two script steps.
            blnCancel = False
            ' The return value is not used; GenerateSQLScripts signals a failed lookup or cancel
            ' through blnCancel.
            GenerateSQLScripts(dbpath, mScriptObj.xSepFolders)
            If blnCancel Then Exit Sub
            ' savepath here is a file path, Drops.sql beside the database folder.
            If mScriptObj.xSepDrops Then GenerateDropScripts(ppath & ".sql")    ' only generate drop scripts of the objects selected
            If blnCancel Then Exit Sub
            'run biographies
            If mScriptObj.xBios Then
                ' Set again here because the report sections query only while it is True.
                blnBigReport = True
                ' Biographies here use 'a' mode whatever radio button is checked, so items are
                ' grouped by their looked-up type code, and the browser is not opened.
                GenerateBigTableReport("a", SavePath, "_Table_Of_Contents.htm", False)   ' 05/26/08 added the false ( no auto execution of browser) 
            End If
            ' The completion message depends on Err.Number being zero at this point.
            If Not Err.Number <> 0 Then
                MsgBox("Files saved to " & dbpath, MsgBoxStyle.Information, mInfoMessageTitle)
            End If
        Catch ex As System.IO.DirectoryNotFoundException
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                mxErrorHandler.ErrHandler(Err.Number, ex.Message, Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs the interactive dependency report; its returned text is not used here.
    ''' </summary>
    Private Sub tbDep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDep.Click
        RunDependReport(False)
    End Sub

End Class
