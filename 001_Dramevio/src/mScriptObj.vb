' Produces T-SQL scripts and HTML dependency reports for objects in a SQL Server database through
' SQL-DMO, and writes finished script text to disk. The DepX, Drop, Alter and Generate functions
' each open their own SQLServer connection per call, choosing SQL or integrated login from
' module-level connection values. They look up the database and the object by name and owner, and
' return the script trimmed with one trailing CRLF; on failure they usually report through
' mxErrorHandler and return an empty string. Callers set option fields such as xUNICODE, xDROPS,
' xOneDrops and xPERMISSIONS before scripting, and the Generate functions turn them into SQL-DMO
' option masks through SetScriptOpts. WriteScripts and WriteScripts2SepFolders then save the
' returned text as one file, or as one file per object in folders named after the object type.
Imports System.Text
Imports System.Data.SqlClient
Imports System.IO
Friend Module mScriptObj


#Region "Declarations"
    ''' <summary>
    ''' Script2 encoding option, either UnicodeFile or AnsiFile. The scripting functions that pass
    ''' it to Script reassign it from xUNICODE just before the call, so it reflects the current
    ''' setting rather than an earlier call's.
    ''' </summary>
    Private ANSI_Script As SQLDMO.SQLDMO_SCRIPT2_TYPE
    ''' <summary>
    ''' DROPS_Script, PERM_Script and INCLUDEDROPS_Script are filled only by SetScriptOpts. Each
    ''' holds either a real option or SQLDMOScript_Default, so it can be Or-ed into a mask without
    ''' further checks.
    ''' </summary>
    Private DROPS_Script As SQLDMO.SQLDMO_SCRIPT_TYPE
    Private PERM_Script As SQLDMO.SQLDMO_SCRIPT_TYPE
    Private INCLUDEDROPS_Script As SQLDMO.SQLDMO_SCRIPT_TYPE
    Friend MajorVersionSQL As Integer = 7

    ''' <summary>
    ''' Chooses Unicode over ANSI/ASCII output, both for the SQL-DMO script encoding option and for
    ''' the files written by WriteScripts and WriteScripts2SepFolders.
    ''' </summary>
    Friend xUNICODE As Boolean = False
    ''' <summary>
    ''' When set, SetScriptOpts adds the SQL-DMO drop option, and GenerateUDDTScript puts an
    ''' exists-check and sp_droptype batch before each type.
    ''' </summary>
    Friend xDROPS As Boolean = False
    ''' <summary>
    ''' When set, SetScriptOpts adds object permissions to the Generate masks.
    ''' </summary>
    Friend xPERMISSIONS As Boolean = False
    Friend xSepFolders As Boolean = False
    Friend xCancel As Boolean = False
    Friend xSavePath As String = String.Empty
    Friend xBios As Boolean = False

    Friend xSepDrops As Boolean = False

    ''' <summary>
    ''' Mapped by SetScriptOpts into INCLUDEDROPS_Script. It yields the same drop option that xDROPS
    ''' produces.
    ''' </summary>
    Friend xOneDrops As Boolean = False
    Friend xOneFile As Boolean = False
    Friend xUDDT As Boolean = False
    ''' <summary>
    ''' Shared holder for the most recent script text. Every Drop, Alter and Generate function
    ''' overwrites it before trimming and returning it, so its value between calls is just the last
    ''' result.
    ''' </summary>
    Private sScript As String = String.Empty
    ''' <summary>
    ''' Set to 1 by DepXParent, and incremented by DepXChildren when it runs without the root
    ''' heading.
    ''' </summary>
    Private iStep As Integer = 1

#End Region

#Region "SetScriptOpts"
    ''' <summary>
    ''' Translates xOneDrops, xDROPS and xPERMISSIONS into SQL-DMO script options. The Generate
    ''' functions call it just before building their masks, so flag changes made between calls take
    ''' effect on the next script.
    ''' </summary>
    Private Sub SetScriptOpts()
        Try
            ' xOneDrops and xDROPS fill different fields with the same Drops option, so turning on
            ' either one is enough to put drop statements in a Generate mask.
            If xOneDrops = True Then
                INCLUDEDROPS_Script = SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Drops
            Else
                INCLUDEDROPS_Script = SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default
            End If
            If xDROPS = True Then
                DROPS_Script = SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Drops
            Else
                DROPS_Script = SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default
            End If

            If xPERMISSIONS = True Then
                PERM_Script = SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_ObjectPermissions
            Else
                PERM_Script = SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default
            End If
        Catch ex As Exception
            ' Inside a Catch the VB Err object mirrors the caught exception. The handler receives
            ' its number, the message and the name of the current method; a zero number skips
            ' reporting.
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Appends one line to ObjDep.txt in the sAppPAth folder, opening and closing the file on each
    ''' call. Nothing in this module truncates that file, so the output of repeated dependency
    ''' reports accumulates.
    ''' </summary>
    Private Sub DependReport(ByVal s As String)
        Dim sw As New StreamWriter(sAppPAth & "\ObjDep.txt", True)
        sw.WriteLine(s)
        sw.Close()
        sw = Nothing
    End Sub
    ''' <summary>
    ''' Looks up obj's type code and dispatches on it. Tables and the three function codes go to
    ''' DepXChildren with root True, while procedures, views and triggers go to DepXParent. The
    ''' returned HTML fragment lists the related objects, and the same lines are also appended to
    ''' ObjDep.txt.
    ''' </summary>
    Friend Function GenDependsRpt(ByVal owner As String, ByVal obj As String, ByVal db As String) As String

        Try
            Dim ds As DataSet = New DataSet
            Dim Report As String = String.Empty
            ds.Locale = New System.Globalization.CultureInfo("", False)
            ' The DataSet created above is replaced here by the query result. The first column of
            ' each row is then read as the object's type code.
            ds = QueryString("getXtype", GetObjType(obj), db, 30)
            Dim r As DataRow
            For Each r In ds.Tables(0).Rows
                ' Codes are trimmed and lowercased before comparison, so a padded value such as "U
                ' " matches "u".
                Dim type As String = (Trim$(LCase(r(0).ToString)))
                ' Report is overwritten rather than appended for each row, so when several rows
                ' come back the last matching one wins. Codes outside this list leave Report
                ' unchanged, which may mean empty.
                If type = "u" Then
                    Report = DepXChildren(db, obj, owner, True, "u")
                ElseIf type = "p" Then
                    Report = DepXParent(db, obj, owner, "p")
                ElseIf type = "v" Then
                    Report = DepXParent(db, obj, owner, "v")
                ElseIf type = "tr" Then
                    Report = DepXParent(db, obj, owner, "tr")
                ElseIf type = "tf" Then
                    Report = DepXChildren(db, obj, owner, True, "tf")
                ElseIf type = "if" Then
                    Report = DepXChildren(db, obj, owner, True, "if")
                ElseIf type = "fn" Then
                    Report = DepXChildren(db, obj, owner, True, "fn")
                End If

            Next
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            ' An unhandled type, or an object with no related rows, yields an empty string here.
            Return Report
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Maps a type code to the parenthesised label used in report headings; for example "tf", "if"
    ''' and "fn" all give "(UDF)". Codes not listed give an empty string, so the heading shows no
    ''' label.
    ''' </summary>
    Private Function bObjType(ByVal type As String) As String
        Dim objtype As String = String.Empty

        Select Case type
            Case Is = "u"
                objtype = "(Table)"
            Case Is = "v"
                objtype = "(View)"
            Case Is = "p"
                objtype = "(Proc)"
            Case Is = "tf"
                objtype = "(UDF)"
            Case Is = "if"
                objtype = "(UDF)"
            Case Is = "fn"
                objtype = "(UDF)"
            Case Is = "r"
                objtype = "(Rule)"
            Case Is = "tr"
                objtype = "(Trigger)"
            Case Is = "uddt"
                objtype = "(UDDT)"
            Case Is = "d"
                objtype = "(Default)"
            Case Else
                objtype = String.Empty
        End Select
        Return objtype
    End Function

    ''' <summary>
    ''' Runs sp_MSdependencies for the owner-qualified object and lists the rows it returns as
    ''' numbered HTML blockquotes. With root True it first writes a bold heading with obj and its
    ''' type label to ObjDep.txt; otherwise it increments iStep. Returns the concatenated fragments
    ''' trimmed, or an empty string when the query returns no rows or fails.
    ''' </summary>
    Private Function DepXChildren(ByVal db As String, ByVal obj As String, ByVal ObjOwner As String, ByVal root As Boolean, ByVal xType As String) As String
        Try
            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim report As String = String.Empty
            Dim sqlserver As New SQLDMO.SQLServer
            ' The branch on nt chooses SQL authentication with sSRX, sUIDx and sPWDX, or
            ' integrated security with the server name alone. The same connection pattern repeats
            ' in the functions below.
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)
            ' Owner and name are each wrapped in brackets with "]" doubled, then single quotes are
            ' doubled for the literal. For example, owner dbo and name a]b'c become
            ' [dbo].[a]]b''c].
            Dim objName As String = Replace("[" & Replace(ObjOwner, "]", "]]") & "].[" & Replace(obj, "]", "]]") & "]", "'", "''")
            ' The call text is built by concatenation inside an N'' literal, so the quote doubling
            ' above keeps a name containing a quote inside the literal.
            Dim s As SQLDMO.QueryResults = dbs.ExecuteWithResults("sp_MSdependencies N'" & objName & "',  null,  266751")

            ' If the current result set has no rows, the connection is closed and an empty string
            ' is returned before any heading is written.
            If s.Rows = 0 Then
                sqlserver.Close()
                sqlserver = Nothing
                dbs = Nothing
                Return String.Empty
            Else

                Dim objtyp As String = String.Empty
                ' root is passed ByVal, so setting it False affects only this call. GenDependsRpt
                ' passes True, so the heading branch is the one taken from there.
                If root = True Then
                    DependReport("<b>" & obj & "</b><font face=arial color=blue size=2>" & Space(1) & bObjType(xType) & "</font>" & " has the following children:")
                    root = False

                Else : iStep += 1


                End If
                ' Result sets are numbered from 1. Setting CurrentResultSet makes Rows and
                ' GetColumnString refer to that set.
                For j = 1 To s.ResultSets
                    s.CurrentResultSet = j

                    If Not s Is Nothing Then

                        If s.ResultSets > 0 Then
                            ' The index i restarts at 1 in each result set, and it is also the
                            ' number printed before each entry, so the numbering restarts per set.
                            For i = 1 To s.Rows
                                ' Column 1 holds a numeric type code. Non-numeric text makes CType
                                ' throw, and the method returns an empty string, although lines
                                ' already appended to ObjDep.txt stay there.
                                Dim otype As Integer = CType(s.GetColumnString(i, 1), Integer)
                                ' Known codes become blue HTML labels; for example 8 gives
                                ' "(Table)" and 16 gives "(Proc)". Any other code is shown as its
                                ' raw column text.
                                If otype = 1 Then
                                    objtyp = "<font face=arial color=blue size=2>(UDF)</font>"
                                ElseIf otype = 4 Then
                                    objtyp = "<font face=arial color=blue size=2>(View)</font>"
                                ElseIf otype = 8 Then
                                    objtyp = "<font face=arial color=blue size=2>(Table)</font>"
                                ElseIf otype = 16 Then
                                    objtyp = "<font face=arial color=blue size=2>(Proc)</font>"
                                ElseIf otype = 256 Then
                                    objtyp = "<font face=arial color=blue size=2>(Trigger)</font>"
                                ElseIf otype = 4096 Then
                                    objtyp = "<font face=arial color=blue size=2>(UDDT)</font>"
                                Else : objtyp = s.GetColumnString(i, 1).ToString

                                End If
                                ' A row passes when its name in column 2 differs from obj ignoring
                                ' case, or when that name is non-empty. Each passing row is added
                                ' to the returned string and appended to ObjDep.txt as the same
                                ' blockquote.
                                If String.Compare(s.GetColumnString(i, 2).ToString, obj, True) <> 0 Or s.GetColumnString(i, 2).ToString.Length > 0 Then
                                    report = report & (("<blockquote>" & i.ToString & ". " & (s.GetColumnString(i, 2).ToString) & Space(1) & objtyp & "</blockquote>"))
                                    DependReport("<blockquote>" & i.ToString & ". " & (s.GetColumnString(i, 2).ToString) & Space(1) & objtyp & "</blockquote>")
                                End If
                            Next
                        End If
                    End If
                Next
                sqlserver.Close()
                sqlserver = Nothing
                dbs = Nothing
                ' WriteLine of vbCrLf adds a line break of its own, so consecutive reports in
                ' ObjDep.txt are separated by a blank line.
                DependReport(vbCrLf)
                Return Trim(report)
            End If
        Catch ex As Exception
            ' Errors with this particular number are dropped without reporting, while other errors
            ' go to the handler. Both paths return an empty string.
            If Err.Number <> 0 AndAlso Err.Number <> -2147206503 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Counterpart of DepXChildren that calls sp_MSdependencies with a different flag value and
    ''' always writes a "Dependencies:" heading before listing the rows. It labels two extra codes,
    ''' 64 and 128, and filters rows with a different condition.
    ''' </summary>
    Private Function DepXParent(ByVal db As String, ByVal obj As String, ByVal ObjOwner As String, ByVal xtype As String) As String
        Try


            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim objtyp As String = String.Empty
            Dim report As String = String.Empty
            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If
            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)
            Dim objName As String = Replace("[" & Replace(ObjOwner, "]", "]]") & "].[" & Replace(obj, "]", "]]") & "]", "'", "''")
            Dim s As SQLDMO.QueryResults = dbs.ExecuteWithResults("sp_MSdependencies N'" & objName & "',  null,  4607")
            If s.Rows = 0 Then
                sqlserver.Close()
                sqlserver = Nothing
                dbs = Nothing
                Return String.Empty
            Else

                ' Reset before the heading is written; after the increment iStep holds 1.
                iStep = 0
                iStep += 1
                DependReport("<b>" & obj & "</b><font face=arial color=blue size=2>" & Space(1) & bObjType(xtype) & "</font> Dependencies:")
                For j = 1 To s.ResultSets
                    s.CurrentResultSet = j
                    If Not s Is Nothing Then
                        If s.ResultSets > 0 Then
                            For i = 1 To s.Rows
                                Dim otype As Integer = CType(s.GetColumnString(i, 1), Integer)
                                ' The final Else assigns nothing, so a code not listed keeps the
                                ' previous row's label, or an empty label on the first row.
                                If otype = 1 Then
                                    objtyp = "<font face=arial color=blue size=2>(UDF)</font>"
                                ElseIf otype = 4 Then
                                    objtyp = "<font face=arial color=blue size=2>(View)</font>"
                                ElseIf otype = 8 Then
                                    objtyp = "<font face=arial color=blue size=2>(Table)</font>"
                                ElseIf otype = 16 Then
                                    objtyp = "<font face=arial color=blue size=2>(Proc)</font>"
                                ElseIf otype = 64 Then
                                    objtyp = "<font face=arial color=blue size=2>(Default)</font>"
                                ElseIf otype = 128 Then
                                    objtyp = "<font face=arial color=blue size=2>(Rule)</font>"
                                ElseIf otype = 256 Then
                                    objtyp = "<font face=arial color=blue size=2>(Trigger)</font>"
                                ElseIf otype = 4096 Then
                                    objtyp = "<font face=arial color=blue size=2>(UDDT)</font>"
                                Else
                                End If
                                ' A row is listed when its name differs from obj ignoring case and
                                ' its code text is not "64". Skipped rows still use up their
                                ' index, so a list can read 1, 3, 4 when row 2 was skipped. VB's
                                ' And evaluates both comparisons.
                                If String.Compare(s.GetColumnString(i, 2).ToString, obj, True) <> 0 And String.Compare(s.GetColumnString(i, 1).ToString, "64", True) <> 0 Then
                                    report = report & (("<blockquote>" & i.ToString & ". " & (s.GetColumnString(i, 2).ToString) & Space(1) & objtyp & "</blockquote>"))
                                    DependReport("<blockquote>" & i.ToString & ". " & (s.GetColumnString(i, 2).ToString) & Space(1) & objtyp & "</blockquote>")
                                End If
                            Next
                        End If
                    End If
                Next

                sqlserver.Close()
                sqlserver = Nothing
                dbs = Nothing
                DependReport(vbCrLf)
                Return Trim(report)
            End If
        Catch ex As Exception
            If Err.Number <> 0 AndAlso Err.Number <> -2147206503 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns only the DROP statement for a table, because SQLDMOScript_Drops is passed alone as
    ''' the script type, with the encoding option chosen from xUNICODE.
    ''' </summary>
    Friend Function DropTableScript(ByVal db As String, ByVal tbl As String, ByVal ObjOwner As String) As String


        Try

            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)

            ' Tables take the Script2 options one argument later than views and procedures do,
            ' which is why two positional arguments are left empty here.
            sScript = dbs.Tables.Item(tbl, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Drops, , , ANSI_Script)
            sqlserver.Close()
            sqlserver = Nothing
            dbs = Nothing
            ' Trimming and then appending one CRLF gives each returned script exactly one trailing
            ' line break, so callers can concatenate results directly.
            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty

        End Try

    End Function
    ''' <summary>
    ''' Same as DropTableScript but for a view. It disconnects before closing, and on failure it
    ''' reports and returns an empty string.
    ''' </summary>
    Friend Function DropViewScript(ByVal db As String, ByVal vw As String, ByVal ObjOwner As String) As String


        Try

            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            Dim dbs As SQLDMO.Database
            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If

            dbs = sqlserver.Databases.Item(db)

            sScript = (dbs.Views.Item(vw, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Drops, , ANSI_Script))

            sqlserver.DisConnect()
            sqlserver.Close()

            dbs = Nothing

            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns the DROP statement for a stored procedure looked up by name and owner, with the
    ''' Script2 option in the third argument position.
    ''' </summary>
    Friend Function DropProcsScript(ByVal db As String, ByVal sp As String, ByVal ObjOwner As String) As String

        Try

            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            Dim dbs As SQLDMO.Database
            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If

            dbs = sqlserver.Databases.Item(db)

            sScript = (dbs.StoredProcedures.Item(sp, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Drops, , ANSI_Script))

            sqlserver.DisConnect()
            sqlserver.Close()
            dbs = Nothing
            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' User-defined functions are reached through the Database2 interface, so the database object
    ''' is cast first. A failed cast lands in the Catch and yields an empty string.
    ''' </summary>
    Friend Function DropUDFScript(ByVal db As String, ByVal udf As String, ByVal ObjOwner As String) As String

        Try

            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            Dim dbs As SQLDMO.Database2
            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If

            dbs = CType(sqlserver.Databases.Item(db), SQLDMO.Database2)

            sScript = (dbs.UserDefinedFunctions.Item(udf, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Drops, , ANSI_Script))

            sqlserver.DisConnect()
            sqlserver.Close()
            dbs = Nothing
            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Scripts a table's CREATE statement owner-qualified and with extended properties. It leaves
    ''' out the trigger, index, DRI, drop and permission options that GenerateTableScript can add.
    ''' </summary>
    Friend Function AlterTableScript(ByVal db As String, ByVal tbl As String, ByVal ObjOwner As String) As String
        Try

            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)

            sScript = dbs.Tables.Item(tbl, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify, , , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)
            sqlserver.Close()
            sqlserver = Nothing
            dbs = Nothing
            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Scripts a view's definition owner-qualified with extended properties. Unlike
    ''' GenerateViewScript it does not read xDROPS, xOneDrops or xPERMISSIONS.
    ''' </summary>
    Friend Function AlterViewScript(ByVal db As String, ByVal vw As String, ByVal ObjOwner As String) As String

        ' Declared outside the Try so that the Finally block can close the connection whether
        ' Script succeeded or threw.
        Dim sqlserver As SQLDMO.SQLServer = Nothing
        Try

            sqlserver = New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            Dim dbs As SQLDMO.Database
            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If

            dbs = sqlserver.Databases.Item(db)
            sScript = dbs.Views.Item(vw, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)
            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        Finally
            ' Runs after the return value has been computed, so the connection is closed on both
            ' the success path and the error path.
            If Not sqlserver Is Nothing Then sqlserver.Close()
        End Try
    End Function

    ''' <summary>
    ''' Scripts a stored procedure's definition owner-qualified with extended properties, and closes
    ''' the connection in Finally.
    ''' </summary>
    Friend Function AlterProcsScript(ByVal db As String, ByVal sp As String, ByVal ObjOwner As String) As String


        Dim sqlserver As SQLDMO.SQLServer = Nothing
        Try

            sqlserver = New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If
            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)

            sScript = dbs.StoredProcedures.Item(sp, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        Finally
            If Not sqlserver Is Nothing Then sqlserver.Close()
        End Try
    End Function

    ''' <summary>
    ''' Scripts the DRI default constraint attached to column col of table tbl. AlterDefaultsScript
    ''' falls back to this when tbl is not found as a standalone default.
    ''' </summary>
    Friend Function AlterRealDefaultsScript(ByVal db As String, ByVal tbl As String, ByVal col As String, ByVal ObjOwner As String) As String


        Dim sqlserver As SQLDMO.SQLServer = Nothing
        Try

            sqlserver = New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If
            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)

            sScript = dbs.Tables.Item(tbl, ObjOwner).Columns.Item(col).DRIDefault.Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        Finally
            If Not sqlserver Is Nothing Then sqlserver.Close()
        End Try
    End Function
    
    ''' <summary>
    ''' Tries first to script a standalone default object; if that fails, it scripts the column
    ''' default constraint instead.
    ''' </summary>
    Friend Function AlterDefaultsScript(ByVal db As String, ByVal tbl As String, ByVal col As String, ByVal ObjOwner As String) As String


        Dim sqlserver As SQLDMO.SQLServer = Nothing
        Try

            sqlserver = New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If
            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)

            ' Here tbl is looked up in the database's Defaults collection, so it is treated as the
            ' name of a default object, not a table.
            sScript = dbs.Defaults.Item(tbl, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                ' A nonzero error, such as no default with that name, is retried as a column DRI
                ' default without being reported. The fallback opens its own connection while this
                ' one waits for Finally to close it.
                Return (AlterRealDefaultsScript(db, tbl, col, ObjOwner))
            End If
            Return String.Empty
        Finally
            If Not sqlserver Is Nothing Then sqlserver.Close()
        End Try
    End Function

    ''' <summary>
    ''' Scripts a rule object by name and owner, owner-qualified and with extended properties.
    ''' </summary>
    Friend Function AlterRuleScript(ByVal db As String, ByVal rl As String, ByVal ObjOwner As String) As String

        Dim sqlserver As SQLDMO.SQLServer = Nothing
        Try

            sqlserver = New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If
            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)

            sScript = dbs.Rules.Item(rl, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        Finally
            If Not sqlserver Is Nothing Then sqlserver.Close()
        End Try
    End Function
    
    ''' <summary>
    ''' Scripts one CHECK constraint of a table. chks is looked up in the table's Checks collection
    ''' by name only, without an owner.
    ''' </summary>
    Friend Function AlterChecksScript(ByVal db As String, ByVal tbl As String, ByVal chks As String, ByVal ObjOwner As String) As String


        Dim sqlserver As SQLDMO.SQLServer = Nothing
        Try

            sqlserver = New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If
            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If

            Dim dbs As SQLDMO.Database2 = sqlserver.Databases.Item(db)

            sScript = dbs.Tables.Item(tbl, ObjOwner).Checks.Item(chks).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        Finally
            If Not sqlserver Is Nothing Then sqlserver.Close()
        End Try
    End Function

    ''' <summary>
    ''' Scripts one key of a table, such as a primary or foreign key, looked up by name in the
    ''' table's Keys collection.
    ''' </summary>
    Friend Function AlterKeysScript(ByVal db As String, ByVal tbl As String, ByVal key As String, ByVal ObjOwner As String) As String

        Dim sqlserver As SQLDMO.SQLServer = Nothing
        Try

            sqlserver = New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If
            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If

            Dim dbs As SQLDMO.Database2 = sqlserver.Databases.Item(db)

            sScript = dbs.Tables.Item(tbl, ObjOwner).Keys.Item(key).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        Finally
            If Not sqlserver Is Nothing Then sqlserver.Close()
        End Try

    End Function

    ''' <summary>
    ''' Scripts a user-defined function with the broad option mask used by GenerateUDFScript,
    ''' including bindings, but without the drop and permission options.
    ''' </summary>
    Friend Function AlterUDFScript(ByVal db As String, ByVal udf As String, ByVal ObjOwner As String) As String


        Dim sqlserver As SQLDMO.SQLServer = Nothing
        Try

            sqlserver = New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If

            Dim dbs As SQLDMO.Database2 = sqlserver.Databases.Item(db)

            sScript = dbs.UserDefinedFunctions.Item(udf, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Triggers Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Indexes Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRI_All Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRIWithNoCheck Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Bindings, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        Finally
            If Not sqlserver Is Nothing Then sqlserver.Close()
        End Try
    End Function

    ''' <summary>
    ''' SQLDMOScript_Indexes is passed alone as the script type, so the output is the table's index
    ''' statements rather than its CREATE TABLE.
    ''' </summary>
    Friend Function AlterIndexScript(ByVal db As String, ByVal tbl As String, ByVal ObjOwner As String) As String
        Dim sqlserver As SQLDMO.SQLServer = Nothing
        Try

            sqlserver = New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If

            Dim dbs As SQLDMO.Database2 = sqlserver.Databases.Item(db)

            sScript = dbs.Tables.Item(tbl, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Indexes, , , ANSI_Script)

            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        Finally
            If Not sqlserver Is Nothing Then sqlserver.Close()
        End Try
    End Function

    ''' <summary>
    ''' Full table script: CREATE plus triggers, indexes, DRI constraints with NOCHECK, owner
    ''' qualification and extended properties. Drops and permissions are added according to the
    ''' option fields.
    ''' </summary>
    Friend Function GenerateTableScript(ByVal db As String, ByVal tbl As String, ByVal ObjOwner As String) As String

        Try

            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            ' Must run before the mask below is built, because it refreshes DROPS_Script,
            ' INCLUDEDROPS_Script and PERM_Script from the current flags. Without it, options left
            ' over from an earlier call would be used.
            SetScriptOpts()
            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)

            ' With xDROPS, xOneDrops and xPERMISSIONS all off, the three option fields hold
            ' SQLDMOScript_Default, which is already in the mask, so the result is the plain full
            ' script.
            sScript = dbs.Tables.Item(tbl, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Triggers Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Indexes Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRI_All Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRIWithNoCheck Or DROPS_Script Or INCLUDEDROPS_Script Or PERM_Script, , , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            sqlserver.Close()
            sqlserver = Nothing
            dbs = Nothing
            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try

    End Function


    ''' <summary>
    ''' View counterpart of GenerateTableScript, using the same option mask and placing the Script2
    ''' options in the third argument position.
    ''' </summary>
    Friend Function GenerateViewScript(ByVal db As String, ByVal vw As String, ByVal ObjOwner As String) As String

        Try

            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            SetScriptOpts()

            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)

            sScript = dbs.Views.Item(vw, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Triggers Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Indexes Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRI_All Or INCLUDEDROPS_Script Or (SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRIWithNoCheck) Or DROPS_Script Or PERM_Script, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            sqlserver.DisConnect()
            sqlserver.Close()

            dbs = Nothing

            Return (Trim(sScript) & vbCrLf)

        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Uses the same option mask as GenerateViewScript for a stored procedure, including the index,
    ''' trigger and DRI options.
    ''' </summary>
    Friend Function GenerateProcsScript(ByVal db As String, ByVal sp As String, ByVal ObjOwner As String) As String

        Try

            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            SetScriptOpts()

            Dim dbs As SQLDMO.Database = sqlserver.Databases.Item(db)

            sScript = dbs.StoredProcedures.Item(sp, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Triggers Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Indexes Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRI_All Or INCLUDEDROPS_Script Or (SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRIWithNoCheck) Or DROPS_Script Or PERM_Script, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            sqlserver.DisConnect()
            sqlserver.Close()
            dbs = Nothing
            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Like GenerateProcsScript but reaches the function through Database2 and also adds
    ''' SQLDMOScript_Bindings to the mask.
    ''' </summary>
    Friend Function GenerateUDFScript(ByVal db As String, ByVal udf As String, ByVal ObjOwner As String) As String
        Try

            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            SetScriptOpts()
            Dim dbs As SQLDMO.Database2 = sqlserver.Databases.Item(db)

            sScript = dbs.UserDefinedFunctions.Item(udf, ObjOwner).Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Triggers Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Indexes Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRI_All Or INCLUDEDROPS_Script Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRIWithNoCheck Or SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Bindings Or DROPS_Script Or PERM_Script, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty Or ANSI_Script)

            sqlserver.DisConnect()
            sqlserver.Close()
            dbs = Nothing
            Return (Trim(sScript) & vbCrLf)
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds a DataSet with one table and four text columns, listing which table columns are bound
    ''' to user-defined data types, rules or defaults. The Bound Object column holds the name of the
    ''' bound object.
    ''' </summary>
    Friend Function GenerateBoundColumnsReport(ByVal db As String) As System.Data.DataSet
        Try
            Dim ds As System.Data.DataSet
            Dim dt As System.Data.DataTable = New System.Data.DataTable("boundcols")
            dt.Columns.Add("Object Type")
            dt.Columns.Add("Table")
            dt.Columns.Add("Column")
            dt.Columns.Add("Bound Object")

            ' A fresh row is prepared before the loops and replaced right after each Add, so the
            ' same DataRow is not added twice. The last prepared row is left detached.
            Dim dr As DataRow = dt.NewRow
            Dim SqlServer As New SQLDMO.SQLServer
            If nt = False Then
                SqlServer.LoginSecure = False
                SqlServer.Connect(sSRX, sUIDx, sPWDX)
            Else
                SqlServer.LoginSecure = True
                SqlServer.Connect(sSRX)
            End If

            Dim dbs As SQLDMO.Database2 = SqlServer.Databases.Item(db)

            ' Data types, rules and defaults are scanned in that order, giving one row per bound
            ' column. For example, a rule bound to two columns yields two "Rule" rows.
            For Each u As SQLDMO.UserDefinedDatatype In dbs.UserDefinedDatatypes
                For Each c As SQLDMO.Column In u.ListBoundColumns
                    ' A bound column's Parent is cast to Table. A parent of another kind would
                    ' throw, and the method would return Nothing.
                    Dim t As SQLDMO.Table = CType(c.Parent, SQLDMO.Table)
                    dr.Item("Object Type") = "User Defind Data Type"
                    dr.Item("Table") = t.Name.ToString
                    dr.Item("Column") = c.Name.ToString
                    dr.Item("Bound Object") = u.Name.ToString
                    dt.Rows.Add(dr)
                    dr = dt.NewRow
                Next
            Next
            For Each r As SQLDMO.Rule In dbs.Rules
                For Each c As SQLDMO.Column In r.ListBoundColumns
                    Dim t As SQLDMO.Table = CType(c.Parent, SQLDMO.Table)
                    dr.Item("Object Type") = "Rule"
                    dr.Item("Table") = t.Name.ToString
                    dr.Item("Column") = c.Name.ToString
                    dr.Item("Bound Object") = r.Name.ToString
                    dt.Rows.Add(dr)
                    dr = dt.NewRow
                Next
            Next
            For Each d As SQLDMO.Default In dbs.Defaults
                For Each c As SQLDMO.Column In d.ListBoundColumns
                    Dim t As SQLDMO.Table = CType(c.Parent, SQLDMO.Table)
                    dr.Item("Object Type") = "Default"
                    dr.Item("Table") = t.Name.ToString
                    dr.Item("Column") = c.Name.ToString
                    dr.Item("Bound Object") = d.Name.ToString
                    dt.Rows.Add(dr)
                    dr = dt.NewRow
                Next
            Next

            SqlServer.DisConnect()
            SqlServer.Close()
            dbs = Nothing

            ' The table is wrapped in a DataSet named "bc", so callers reach it as Tables(0) or
            ' Tables("boundcols").
            ds = New System.Data.DataSet("bc")
            ds.Tables.Add(dt)
            Return ds
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            ' On failure callers receive Nothing, not an empty DataSet, and must check for it.
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Writes a single file with all Object
    ''' </summary>
    ''' <param name="str">Object Script</param>
    ''' <param name="path">path location to save the script</param>
    ''' <param name="FileName">File Name</param>
    ''' <param name="Appned">Appends to the file</param>
    Friend Sub WriteScripts(ByVal str As String, ByVal path As String, ByVal FileName As String, ByVal Appned As Boolean)

        ' Declared outside the Try so that the Finally block can close a writer left open by an
        ' exception.
        Dim sw As StreamWriter = Nothing
        Try
            ' The shared encoder objects are created lazily on first use and reused by later
            ' calls.
            If UnicodeEnc Is Nothing Then
                UnicodeEnc = New UnicodeEncoding()
            End If
            If AnsiX Is Nothing Then
                AnsiX = New ASCIIEncoding()
            End If

            ' With Appned False, path is used as the full file name and the file is overwritten.
            ' With Appned True, the text is appended to FileName plus ".sql" inside folder path,
            ' creating the file if it is absent; the folder itself must already exist.
            If Appned = False Then
                If xUNICODE = True Then
                    ' UnicodeEncoding writes UTF-16 with a byte order mark at the start of a new
                    ' file. The ASCII branch turns characters outside 7-bit ASCII into "?".
                    sw = New StreamWriter(path, False, UnicodeEnc)
                Else : sw = New StreamWriter(path, False, System.Text.Encoding.ASCII)
                End If

                sw.Write(str)
            End If


            If Appned = True Then
                If xUNICODE = True Then
                    sw = New StreamWriter(path & "\" & FileName & ".sql", True, UnicodeEnc)
                Else : sw = New StreamWriter(path & "\" & FileName & ".sql", True, System.Text.Encoding.ASCII)
                End If
                sw.Write(str)

            End If
            ' Setting sw to Nothing after closing it keeps the Finally block from closing it again
            ' on the normal path.
            If Not sw Is Nothing Then
                sw.Close()
                sw = Nothing
            End If
        Catch ex As UnauthorizedAccessException
            ' Access-denied errors are caught separately but handled the same way as other
            ' exceptions, so none propagate to the caller.
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        Finally
            If Not sw Is Nothing Then sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes text files with the Scripts in seperate folders.
    ''' </summary>
    Friend Sub WriteScripts2SepFolders(ByVal str As String, ByVal path As String, ByVal FileName As String, ByVal ObjType As String)
        Dim sw As StreamWriter = Nothing
        Try


            Dim sFoldTbl As String = "Tables"
            Dim sFoldViw As String = "Views"
            Dim sFoldPrc As String = "StoredProcedures"
            Dim sFoldUDF As String = "User Defined Functions"
            Dim sExtTBAL As String = ".TAB"
            Dim sExtViw As String = ".VIW"
            Dim sExtPRC As String = ".PRC"
            Dim sExtUDF As String = ".UDF"
            Dim NewFolder As String = String.Empty
            Dim NewExt As String = String.Empty
            ' The type code picks both the subfolder and the extension. For example, "p" saves
            ' FileName.PRC in path\StoredProcedures, while "if", "tf" and "fn" share the User
            ' Defined Functions folder with .UDF. An existing file is overwritten.
            Select Case LCase(ObjType)
                Case Is = "u"
                    NewFolder = sFoldTbl
                    NewExt = sExtTBAL
                Case Is = "v"
                    NewFolder = sFoldViw
                    NewExt = sExtViw
                Case Is = "p"
                    NewFolder = sFoldPrc
                    NewExt = sExtPRC
                Case Is = "if"
                    NewFolder = sFoldUDF
                    NewExt = sExtUDF
                Case Is = "tf"
                    NewFolder = sFoldUDF
                    NewExt = sExtUDF
                Case Is = "fn"
                    NewFolder = sFoldUDF
                    NewExt = sExtUDF
                ' Other codes leave the folder and extension empty, so the file is written
                ' directly under path with no extension.
                Case Else
            End Select


            ' The subfolder is created on demand. CreateDirectory also creates path itself if it
            ' is missing.
            If Not System.IO.Directory.Exists(path & "\" & NewFolder) Then
                System.IO.Directory.CreateDirectory(path & "\" & NewFolder)
            End If
            If UnicodeEnc Is Nothing Then
                UnicodeEnc = New UnicodeEncoding()
            End If

            ' Non-Unicode output here uses the system's default ANSI code page, not the ASCII
            ' encoding used by WriteScripts.
            If xUNICODE = True Then
                sw = New StreamWriter(path & "\" & NewFolder & "\" & FileName & NewExt, False, UnicodeEnc)
            Else : sw = New StreamWriter(path & "\" & NewFolder & "\" & FileName & NewExt, False, System.Text.Encoding.Default)
            End If


            sw.Write(str)
            If Not sw Is Nothing Then
                sw.Close()
                sw = Nothing
            End If
        Catch ex2 As IO.IOException
            ' Only IOException and its subclasses are caught here. Other exceptions, such as
            ' UnauthorizedAccessException, reach the caller.
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex2.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            If Not sw Is Nothing Then sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Concatenates the CREATE scripts of the database's user-defined data types into one string.
    ''' When xDROPS is set, a guarded drop batch is put before each type.
    ''' </summary>
    Friend Function GenerateUDDTScript(ByVal db As String) As String

        Try

            Dim tmp As String = String.Empty
            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            Dim dbs As SQLDMO.Database2 = sqlserver.Databases.Item(db)

            For Each ut As SQLDMO.UserDefinedDatatype In dbs.UserDefinedDatatypes
                If xDROPS = True Then
                    ' For a type named Phone this adds "if exists (select * from dbo.systypes
                    ' where name = N'Phone')", then "EXEC sp_droptype 'Phone'" and "GO", each on
                    ' its own line.
                    tmp = tmp & "if exists (select * from dbo.systypes where name = N'" & ut.Name.ToString & "')" & vbCrLf
                    tmp = tmp & "EXEC sp_droptype '" & ut.Name.ToString & "'" & vbCrLf & "GO" & vbCrLf
                    ' Type scripts use the default Script2 options rather than ANSI_Script.
                    tmp = tmp & ut.Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default)
                Else
                    tmp = tmp & ut.Script(SQLDMO.SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default, , SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default)
                End If

            Next

            sqlserver.DisConnect()
            sqlserver.Close()
            dbs = Nothing
            ' With no user-defined types the result is just a CRLF.
            Return Trim(tmp) & vbCrLf
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Returns only the guarded sp_droptype batches, one for each user-defined data type in the
    ''' database, in the same text format that GenerateUDDTScript uses when xDROPS is set.
    ''' </summary>
    Friend Function DropGenerateUDDTScript(ByVal db As String) As String

        Try

            Dim tmp As String = String.Empty
            Dim sqlserver As New SQLDMO.SQLServer
            If nt = False Then
                sqlserver.LoginSecure = False
                sqlserver.Connect(sSRX, sUIDx, sPWDX)
            Else
                sqlserver.LoginSecure = True
                sqlserver.Connect(sSRX)
            End If

            If xUNICODE = True Then
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile
            Else
                ANSI_Script = SQLDMO.SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_AnsiFile
            End If
            Dim dbs As SQLDMO.Database2 = sqlserver.Databases.Item(db)

            For Each ut As SQLDMO.UserDefinedDatatype In dbs.UserDefinedDatatypes
                tmp = tmp & "if exists (select * from dbo.systypes where name = N'" & ut.Name.ToString & "')" & vbCrLf
                tmp = tmp & "EXEC sp_droptype '" & ut.Name.ToString & "'" & vbCrLf & "GO" & vbCrLf
            Next

            sqlserver.DisConnect()
            sqlserver.Close()
            dbs = Nothing
            Return Trim(tmp) & vbCrLf
        Catch ex As Exception
            If Err.Number <> 0 Then
                Call mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
            Return String.Empty
        End Try

    End Function

End Module
