' Small replacement for the outside library SQL-DMO (SQL Distributed Management Objects, the
' Windows COM library "SQLDMO"), written for this project because no package registry serves it.
' It holds only the types, members and constants the project calls (mScriptObj.vb), in the call
' forms used there.
'
' It works through System.Data.SqlClient. SQLServer keeps the connection details (Connect opens
' and closes one connection to check the login); every Database runs its queries on its own
' connection to that database. Objects are looked up by name and owner in the server's catalogue
' (the SQL Server 2000 system tables sysobjects, syscolumns, systypes, syscomments, sysindexes,
' sysindexkeys, sysforeignkeys, sysprotects and fn_listextendedproperty, which SQL Server 2005
' still serves), with parameterised queries; an object that is not there throws. Each Script call
' reads the object's definition from the catalogue and writes its T-SQL: drop guard, CREATE
' statement (table columns and types, or the stored text of views, procedures, functions, defaults
' and rules), indexes, constraints, triggers, bindings, permissions and extended properties, as
' the flags ask. ScriptFilePath, when given, receives the script too (Unicode or ANSI).
'
' Constant values are the documented SQL-DMO values (SQLDMO_SCRIPT_TYPE, SQLDMO_SCRIPT2_TYPE).
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text

Namespace SQLDMO

#Region "Constants"

    ''' <summary>Object scripting options (ScriptType argument of Script); combine with Or.</summary>
    <Flags()>
    Public Enum SQLDMO_SCRIPT_TYPE As Integer
        SQLDMOScript_Drops = 1
        SQLDMOScript_ObjectPermissions = 2
        SQLDMOScript_Default = 4
        SQLDMOScript_PrimaryObject = 4
        SQLDMOScript_ClusteredIndexes = 8
        SQLDMOScript_Triggers = 16
        SQLDMOScript_Bindings = 128
        SQLDMOScript_AppendToFile = 256
        SQLDMOScript_NonClusteredIndexes = 8192
        SQLDMOScript_DRIIndexes = 65536
        SQLDMOScript_Indexes = 73736
        SQLDMOScript_OwnerQualify = 262144
        SQLDMOScript_DRI_Checks = 16777216
        SQLDMOScript_DRI_Defaults = 33554432
        SQLDMOScript_DRI_UniqueKeys = 67108864
        SQLDMOScript_DRI_ForeignKeys = 134217728
        SQLDMOScript_DRI_PrimaryKey = 268435456
        SQLDMOScript_DRI_All = 532676608
        SQLDMOScript_DRIWithNoCheck = 536870912
        SQLDMOScript_NoIdentity = 1073741824
    End Enum

    ''' <summary>Further scripting options (Script2Type argument of Script); combine with Or.</summary>
    <Flags()>
    Public Enum SQLDMO_SCRIPT2_TYPE As Integer
        SQLDMOScript2_Default = 0
        SQLDMOScript2_AnsiFile = 2
        SQLDMOScript2_UnicodeFile = 4
        SQLDMOScript2_ExtendedProperty = 4194304
    End Enum

#End Region

#Region "Catalogue access and script writing"

    ''' <summary>One row of the object lookup: id, name, owner, type code and parent object.</summary>
    Friend Class ObjectInfo
        Public Id As Integer
        Public Name As String
        Public Owner As String
        Public XType As String
        Public ParentId As Integer
    End Class

    ''' <summary>The queries this replacement sends, and the pieces of T-SQL its scripts are made of.</summary>
    Friend Module Catalog
        Friend Const Go As String = "GO" & vbCrLf
        ''' <summary>Ends a statement: a line break, GO and an empty line.</summary>
        Friend Const EndGo As String = vbCrLf & Go & vbCrLf
        Private Const ObjectRows As String = "SELECT o.id, o.name, USER_NAME(o.uid) AS owner, o.xtype, o.parent_obj FROM dbo.sysobjects o "
        Private Const ColumnRows As String = "SELECT USER_NAME(t.uid) AS owner, t.name AS table_name, c.name AS column_name FROM dbo.syscolumns c " &
            "JOIN dbo.sysobjects t ON t.id = c.id "

        Friend Function ConnectionString(ByVal server As SQLServer, ByVal database As String) As String
            Dim b As New SqlConnectionStringBuilder()
            b.DataSource = server.ServerName
            b.InitialCatalog = database
            If server.LoginSecure Then
                b.IntegratedSecurity = True
            Else
                b.UserID = server.LoginName
                b.Password = server.LoginPassword
            End If
            b.ConnectTimeout = 15
            b.ApplicationName = "Dramevio scripting"
            Return b.ConnectionString
        End Function

        ''' <summary>Runs a batch in a database and keeps every result set; args are name/value
        ''' pairs bound as parameters.</summary>
        Friend Function RunBatch(ByVal server As SQLServer, ByVal database As String, ByVal sql As String, ByVal ParamArray args() As Object) As DataSet
            Using cn As New SqlConnection(ConnectionString(server, database))
                Using cmd As New SqlCommand(sql, cn)
                    cmd.CommandTimeout = 60
                    For i As Integer = 0 To args.Length - 2 Step 2
                        cmd.Parameters.AddWithValue(CStr(args(i)), If(args(i + 1), DBNull.Value))
                    Next
                    Dim ds As New DataSet()
                    ds.Locale = Globalization.CultureInfo.InvariantCulture
                    Using a As New SqlDataAdapter(cmd)
                        a.Fill(ds)
                    End Using
                    Return ds
                End Using
            End Using
        End Function

        ''' <summary>The first result set of a query in the database.</summary>
        Friend Function Query(ByVal db As Database, ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
            Return RunBatch(db.Server, db.Name, sql, args).Tables(0)
        End Function

        Friend Function Text(ByVal r As DataRow, ByVal column As String) As String
            If r.IsNull(column) Then Return String.Empty
            Return Convert.ToString(r(column), Globalization.CultureInfo.InvariantCulture)
        End Function

        Friend Function Int(ByVal r As DataRow, ByVal column As String) As Integer
            If r.IsNull(column) Then Return 0
            Return Convert.ToInt32(r(column), Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The object of one of the given types by name, and by owner unless owner is empty;
        ''' Nothing when there is none.</summary>
        Friend Function FindObject(ByVal db As Database, ByVal name As String, ByVal owner As String, ByVal ParamArray types() As String) As ObjectInfo
            Dim t As DataTable = Query(db, ObjectRows &
                "WHERE o.name = @name AND (@owner = N'' OR USER_NAME(o.uid) = @owner) AND o.xtype IN (@type1, @type2, @type3) ORDER BY o.id",
                "@name", If(name, String.Empty), "@owner", If(owner, String.Empty),
                "@type1", types(0), "@type2", types(Math.Min(1, types.Length - 1)), "@type3", types(types.Length - 1))
            If t.Rows.Count = 0 Then Return Nothing
            Return ToInfo(t.Rows(0))
        End Function

        Friend Function ToInfo(ByVal r As DataRow) As ObjectInfo
            Return New ObjectInfo With {.Id = Int(r, "id"), .Name = Text(r, "name"), .Owner = Text(r, "owner"),
                                        .XType = Text(r, "xtype").Trim().ToUpperInvariant(), .ParentId = Int(r, "parent_obj")}
        End Function

        ''' <summary>Throws the error SQL-DMO gives for a name its collection does not hold.</summary>
        Friend Function NotFound(ByVal collection As String, ByVal name As String, ByVal owner As String) As Exception
            Dim full As String = If(String.IsNullOrEmpty(owner), name, owner & "." & name)
            Return New InvalidOperationException("[SQL-DMO]The name '" & full & "' was not found in the " & collection & " collection. If the name is a qualified name, use [] to separate various parts of the name, and try again.")
        End Function

        ''' <summary>The objects of one type that stand on their own (parent_obj 0), by name.</summary>
        Friend Function ListObjects(ByVal db As Database, ByVal xtype As String) As DataTable
            Return Query(db, ObjectRows & "WHERE o.xtype = @xtype AND o.parent_obj = 0 ORDER BY o.name", "@xtype", xtype)
        End Function

        ''' <summary>Source text of an object (syscomments chunks joined).</summary>
        Friend Function ObjectText(ByVal db As Database, ByVal id As Integer) As String
            Dim sb As New StringBuilder()
            For Each r As DataRow In Query(db, "SELECT m.text FROM dbo.syscomments m WHERE m.id = @id ORDER BY m.number, m.colid", "@id", id).Rows
                sb.Append(Text(r, "text"))
            Next
            Return sb.ToString()
        End Function

        Friend Function Columns(ByVal db As Database, ByVal id As Integer) As DataTable
            Return Query(db,
                "SELECT c.colid, c.name, t.name AS type_name, b.name AS base_type, " &
                "CASE WHEN t.xusertype > 256 THEN 1 ELSE 0 END AS is_user_type, c.length, c.xprec, c.xscale, c.isnullable, " &
                "COLUMNPROPERTY(c.id, c.name, 'IsIdentity') AS is_identity, ISNULL(d.name, N'') AS default_name, " &
                "ISNULL(USER_NAME(d.uid), N'') AS default_owner, CASE WHEN d.parent_obj <> 0 THEN 1 ELSE 0 END AS default_is_constraint, " &
                "ISNULL(m.text, N'') AS default_text, ISNULL(r.name, N'') AS rule_name, ISNULL(USER_NAME(r.uid), N'') AS rule_owner " &
                "FROM dbo.syscolumns c JOIN dbo.systypes t ON t.xusertype = c.xusertype " &
                "JOIN dbo.systypes b ON b.xusertype = t.xtype " &
                "LEFT JOIN dbo.sysobjects d ON d.id = c.cdefault LEFT JOIN dbo.syscomments m ON m.id = c.cdefault AND m.colid = 1 " &
                "LEFT JOIN dbo.sysobjects r ON r.id = c.domain " &
                "WHERE c.id = @id AND c.number = 0 ORDER BY c.colid", "@id", id)
        End Function

        ''' <summary>Index key columns, one row per key, in index and key order.</summary>
        Friend Function IndexKeys(ByVal db As Database, ByVal id As Integer) As DataTable
            Return Query(db,
                "SELECT i.indid, i.name, INDEXPROPERTY(i.id, i.name, 'IsClustered') AS is_clustered, " &
                "INDEXPROPERTY(i.id, i.name, 'IsUnique') AS is_unique, CASE WHEN k.xtype = 'PK' THEN 1 ELSE 0 END AS is_primary_key, " &
                "CASE WHEN k.xtype = 'UQ' THEN 1 ELSE 0 END AS is_unique_constraint, i.OrigFillFactor AS fill_factor, c.name AS column_name, " &
                "INDEXKEY_PROPERTY(i.id, i.indid, ik.keyno, 'IsDescending') AS is_descending, ik.keyno " &
                "FROM dbo.sysindexes i JOIN dbo.sysindexkeys ik ON ik.id = i.id AND ik.indid = i.indid " &
                "JOIN dbo.syscolumns c ON c.id = ik.id AND c.colid = ik.colid " &
                "LEFT JOIN dbo.sysobjects k ON k.name = i.name AND k.parent_obj = i.id AND k.xtype IN ('PK', 'UQ') " &
                "WHERE i.id = @id AND i.indid BETWEEN 1 AND 254 AND INDEXPROPERTY(i.id, i.name, 'IsStatistics') = 0 " &
                "AND INDEXPROPERTY(i.id, i.name, 'IsHypothetical') = 0 ORDER BY i.indid, ik.keyno", "@id", id)
        End Function

        Friend Function ForeignKeys(ByVal db As Database, ByVal id As Integer) As DataTable
            Return Query(db,
                "SELECT o.name, c1.name AS column_name, USER_NAME(r.uid) AS ref_owner, r.name AS ref_table, c2.name AS ref_column, f.keyno " &
                "FROM dbo.sysforeignkeys f JOIN dbo.sysobjects o ON o.id = f.constid " &
                "JOIN dbo.syscolumns c1 ON c1.id = f.fkeyid AND c1.colid = f.fkey " &
                "JOIN dbo.sysobjects r ON r.id = f.rkeyid JOIN dbo.syscolumns c2 ON c2.id = f.rkeyid AND c2.colid = f.rkey " &
                "WHERE f.fkeyid = @id ORDER BY o.name, f.keyno", "@id", id)
        End Function

        ''' <summary>Check constraints (xtype C) or triggers (xtype TR) of a table, with their text.</summary>
        Friend Function Children(ByVal db As Database, ByVal id As Integer, ByVal xtype As String) As DataTable
            Return Query(db,
                "SELECT o.id, o.name, USER_NAME(o.uid) AS owner, o.xtype, o.parent_obj, m.text FROM dbo.sysobjects o " &
                "LEFT JOIN dbo.syscomments m ON m.id = o.id AND m.colid = 1 " &
                "WHERE o.parent_obj = @id AND o.xtype = @xtype ORDER BY o.name", "@id", id, "@xtype", xtype)
        End Function

        Friend Function Permissions(ByVal db As Database, ByVal id As Integer) As DataTable
            Return Query(db,
                "SELECT USER_NAME(p.uid) AS grantee, p.action, p.protecttype FROM dbo.sysprotects p " &
                "WHERE p.id = @id ORDER BY USER_NAME(p.uid), p.protecttype, p.action", "@id", id)
        End Function

        ''' <summary>Extended properties of the object (column_name NULL) and, for tables and views,
        ''' of its columns.</summary>
        Friend Function ExtendedProperties(ByVal db As Database, ByVal owner As String, ByVal kind As String, ByVal name As String) As DataTable
            Dim sql As String = "SELECT CAST(NULL AS sysname) AS column_name, p.name, CAST(p.value AS nvarchar(4000)) AS value " &
                "FROM ::fn_listextendedproperty(NULL, N'user', @owner, @kind, @name, NULL, NULL) p"
            If kind = "table" OrElse kind = "view" Then
                sql &= " UNION ALL SELECT p.objname, p.name, CAST(p.value AS nvarchar(4000)) " &
                    "FROM ::fn_listextendedproperty(NULL, N'user', @owner, @kind, @name, N'column', NULL) p"
            End If
            Return Query(db, sql, "@owner", owner, "@kind", kind, "@name", name)
        End Function

        ''' <summary>Table columns bound to a default or rule (by its id).</summary>
        Friend Function BoundColumns(ByVal db As Database, ByVal id As Integer) As DataTable
            Return Query(db, ColumnRows & "WHERE t.xtype = 'U' AND (c.cdefault = @id OR c.domain = @id) " &
                "ORDER BY t.name, c.colid", "@id", id)
        End Function

        Friend Function TypeColumns(ByVal db As Database, ByVal typeName As String) As DataTable
            Return Query(db, ColumnRows & "JOIN dbo.systypes ty ON ty.xusertype = c.xusertype " &
                "WHERE t.xtype = 'U' AND ty.name = @typename ORDER BY t.name, c.colid", "@typename", typeName)
        End Function

        Friend Function UserTypes(ByVal db As Database) As DataTable
            Return Query(db,
                "SELECT t.name, USER_NAME(t.uid) AS owner, b.name AS base_type, t.length, t.xprec, t.xscale, t.allownulls, " &
                "ISNULL(d.name, N'') AS default_name, ISNULL(r.name, N'') AS rule_name FROM dbo.systypes t " &
                "JOIN dbo.systypes b ON b.xusertype = t.xtype LEFT JOIN dbo.sysobjects d ON d.id = t.tdefault " &
                "LEFT JOIN dbo.sysobjects r ON r.id = t.domain WHERE t.xusertype > 256 ORDER BY t.name")
        End Function

        ' ---- T-SQL pieces ----

        Friend Function Q(ByVal name As String) As String
            Return "[" & name.Replace("]", "]]") & "]"
        End Function

        Friend Function Lit(ByVal s As String) As String
            Return "N'" & s.Replace("'", "''") & "'"
        End Function

        Friend Function Has(ByVal flags As SQLDMO_SCRIPT_TYPE, ByVal flag As SQLDMO_SCRIPT_TYPE) As Boolean
            Return (flags And flag) <> 0
        End Function

        Friend Function Named(ByVal owner As String, ByVal name As String, ByVal flags As SQLDMO_SCRIPT_TYPE) As String
            If Has(flags, SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify) AndAlso Not String.IsNullOrEmpty(owner) Then Return Q(owner) & "." & Q(name)
            Return Q(name)
        End Function

        ''' <summary>"if exists (...) drop ..." for an object; property is the OBJECTPROPERTY that tells its kind.</summary>
        Friend Function DropGuard(ByVal owner As String, ByVal name As String, ByVal flags As SQLDMO_SCRIPT_TYPE, ByVal test As String, ByVal kind As String) As String
            Return "if exists (select * from dbo.sysobjects where id = object_id(" & Lit(Q(owner) & "." & Q(name)) & ") and " & test & ")" & vbCrLf &
                "drop " & kind & " " & Named(owner, name, flags) & EndGo
        End Function

        ''' <summary>Declared type of a column or user type: "nvarchar (100)", "decimal(10, 2)", "[Amount]".</summary>
        Friend Function TypeText(ByVal typeName As String, ByVal baseType As String, ByVal isUserType As Boolean, ByVal length As Integer, ByVal prec As Integer, ByVal scale As Integer) As String
            If isUserType Then Return Q(typeName)
            Select Case baseType.ToLowerInvariant()
                Case "nvarchar", "nchar"
                    Return Q(baseType) & " (" & If(length < 0, "max", CStr(length \ 2)) & ")"
                Case "varchar", "char", "varbinary", "binary"
                    Return Q(baseType) & " (" & If(length < 0, "max", CStr(length)) & ")"
                Case "decimal", "numeric"
                    Return Q(baseType) & "(" & prec & ", " & scale & ")"
                Case Else
                    Return Q(baseType)
            End Select
        End Function

        Friend Function Permissions(ByVal db As Database, ByVal id As Integer, ByVal owner As String, ByVal name As String, ByVal flags As SQLDMO_SCRIPT_TYPE) As String
            Dim sb As New StringBuilder()
            Dim groups As New List(Of String)
            Dim actions As New Dictionary(Of String, List(Of String))
            For Each r As DataRow In Permissions(db, id).Rows
                Dim key As String = Int(r, "protecttype") & vbTab & Text(r, "grantee")
                If Not actions.ContainsKey(key) Then
                    actions(key) = New List(Of String)
                    groups.Add(key)
                End If
                Select Case Int(r, "action")
                    Case 26 : actions(key).Add("REFERENCES")
                    Case 193 : actions(key).Add("SELECT")
                    Case 195 : actions(key).Add("INSERT")
                    Case 196 : actions(key).Add("DELETE")
                    Case 197 : actions(key).Add("UPDATE")
                    Case 224 : actions(key).Add("EXECUTE")
                End Select
            Next
            For Each key As String In groups
                Dim parts() As String = key.Split(vbTab(0))
                Dim verb As String = If(parts(0) = "206", "DENY", "GRANT")
                sb.Append(verb & "  " & String.Join(" ,  ", actions(key).ToArray()) & "  ON " & Named(owner, name, flags Or SQLDMO_SCRIPT_TYPE.SQLDMOScript_OwnerQualify) & "  TO " & Q(parts(1)))
                If parts(0) = "204" Then sb.Append(" WITH GRANT OPTION")
                sb.Append(EndGo)
            Next
            Return sb.ToString()
        End Function

        Friend Function ExtendedProperties(ByVal db As Database, ByVal owner As String, ByVal kind As String, ByVal name As String, ByVal flags2 As SQLDMO_SCRIPT2_TYPE) As String
            If (flags2 And SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_ExtendedProperty) = 0 Then Return String.Empty
            Dim sb As New StringBuilder()
            For Each r As DataRow In ExtendedProperties(db, owner, kind, name).Rows
                sb.Append("exec sp_addextendedproperty " & Lit(Text(r, "name")) & ", " & Lit(Text(r, "value")) & ", N'user', " & Lit(owner) & ", " & Lit(kind) & ", " & Lit(name))
                If Not r.IsNull("column_name") Then sb.Append(", N'column', " & Lit(Text(r, "column_name")))
                sb.Append(EndGo)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Indexes (CREATE INDEX) and, as asked, PRIMARY KEY and UNIQUE constraints of a table or view.</summary>
        Friend Function Indexes(ByVal db As Database, ByVal id As Integer, ByVal owner As String, ByVal name As String, ByVal flags As SQLDMO_SCRIPT_TYPE, ByVal onlyName As String) As String
            Dim sb As New StringBuilder()
            Dim rows As DataTable = IndexKeys(db, id)
            Dim done As New List(Of Integer)
            For Each r As DataRow In rows.Rows
                Dim indid As Integer = Int(r, "indid")
                If done.Contains(indid) Then Continue For
                done.Add(indid)
                Dim idxName As String = Text(r, "name")
                If onlyName IsNot Nothing AndAlso String.Compare(idxName, onlyName, True) <> 0 Then Continue For
                Dim keys As New List(Of String)
                For Each k As DataRow In rows.Select("indid = " & indid, "keyno")
                    keys.Add(Q(Text(k, "column_name")) & If(Int(k, "is_descending") = 1, " DESC", ""))
                Next
                Dim clustered As Boolean = Int(r, "is_clustered") = 1
                Dim fill As Integer = Int(r, "fill_factor")
                Dim withFill As String = If(fill > 0, " WITH  FILLFACTOR = " & fill, "")
                Dim isPk As Boolean = Int(r, "is_primary_key") = 1
                Dim isUq As Boolean = Int(r, "is_unique_constraint") = 1
                If isPk OrElse isUq Then
                    Dim wanted As Boolean = onlyName IsNot Nothing OrElse Has(flags, SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRIIndexes) OrElse
                        Has(flags, If(isPk, SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRI_PrimaryKey, SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRI_UniqueKeys))
                    If Not wanted Then Continue For
                    sb.Append("ALTER TABLE " & Named(owner, name, flags) & " ADD " & vbCrLf & vbTab & "CONSTRAINT " & Q(idxName) & " " &
                              If(isPk, "PRIMARY KEY", "UNIQUE") & " " & If(clustered, "CLUSTERED", "NONCLUSTERED") & vbCrLf & vbTab & "(" & vbCrLf & vbTab & vbTab &
                              String.Join("," & vbCrLf & vbTab & vbTab, keys.ToArray()) & vbCrLf & vbTab & ")" & withFill & "  ON [PRIMARY] " & EndGo)
                Else
                    If Not Has(flags, If(clustered, SQLDMO_SCRIPT_TYPE.SQLDMOScript_ClusteredIndexes, SQLDMO_SCRIPT_TYPE.SQLDMOScript_NonClusteredIndexes)) Then Continue For
                    sb.Append(" CREATE " & If(Int(r, "is_unique") = 1, "UNIQUE ", "") & If(clustered, "CLUSTERED ", "") & "INDEX " & Q(idxName) & " ON " &
                              Named(owner, name, flags) & "(" & String.Join(", ", keys.ToArray()) & ")" & withFill & " ON [PRIMARY]" & EndGo)
                End If
            Next
            Return sb.ToString()
        End Function

        Friend Function ForeignKeyScript(ByVal db As Database, ByVal id As Integer, ByVal owner As String, ByVal name As String, ByVal flags As SQLDMO_SCRIPT_TYPE, ByVal onlyName As String) As String
            Dim sb As New StringBuilder()
            Dim rows As DataTable = ForeignKeys(db, id)
            Dim done As New List(Of String)
            For Each r As DataRow In rows.Rows
                Dim fk As String = Text(r, "name")
                If done.Contains(fk) Then Continue For
                done.Add(fk)
                If onlyName IsNot Nothing AndAlso String.Compare(fk, onlyName, True) <> 0 Then Continue For
                Dim cols As New List(Of String), refs As New List(Of String)
                For Each k As DataRow In rows.Rows
                    If Text(k, "name") = fk Then
                        cols.Add(Q(Text(k, "column_name")))
                        refs.Add(Q(Text(k, "ref_column")))
                    End If
                Next
                sb.Append("ALTER TABLE " & Named(owner, name, flags) & If(Has(flags, SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRIWithNoCheck), " WITH NOCHECK", "") & " ADD " & vbCrLf &
                          vbTab & "CONSTRAINT " & Q(fk) & " FOREIGN KEY " & vbCrLf & vbTab & "(" & vbCrLf & vbTab & vbTab & String.Join("," & vbCrLf & vbTab & vbTab, cols.ToArray()) & vbCrLf & vbTab & ") REFERENCES " &
                          Named(Text(r, "ref_owner"), Text(r, "ref_table"), flags) & " (" & vbCrLf & vbTab & vbTab & String.Join("," & vbCrLf & vbTab & vbTab, refs.ToArray()) & vbCrLf & vbTab & ")" & EndGo)
            Next
            Return sb.ToString()
        End Function

        Friend Function CheckScript(ByVal owner As String, ByVal table As String, ByVal name As String, ByVal definition As String, ByVal flags As SQLDMO_SCRIPT_TYPE) As String
            Dim body As String = definition.Trim()
            If Not body.StartsWith("(") Then body = "(" & body & ")"
            Return "ALTER TABLE " & Named(owner, table, flags) & If(Has(flags, SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRIWithNoCheck), " WITH NOCHECK", "") & " ADD " & vbCrLf &
                vbTab & "CONSTRAINT " & Q(name) & " CHECK " & body & EndGo
        End Function

        Friend Function DefaultConstraintScript(ByVal owner As String, ByVal table As String, ByVal name As String, ByVal definition As String, ByVal column As String, ByVal flags As SQLDMO_SCRIPT_TYPE) As String
            Return "ALTER TABLE " & Named(owner, table, flags) & " ADD " & vbCrLf & vbTab & "CONSTRAINT " & Q(name) & " DEFAULT " & definition.Trim() & " FOR " & Q(column) & EndGo
        End Function

        ''' <summary>A stored text (view, procedure, function, trigger) framed as SQL-DMO frames it.</summary>
        Friend Function TextScript(ByVal text As String) As String
            Return "SET QUOTED_IDENTIFIER ON " & vbCrLf & Go & "SET ANSI_NULLS ON " & EndGo &
                text.TrimEnd() & vbCrLf & vbCrLf & Go & "SET QUOTED_IDENTIFIER OFF " & vbCrLf & Go & "SET ANSI_NULLS ON " & EndGo
        End Function

        ''' <summary>Writes the script to ScriptFilePath when one is given (Unicode or ANSI, appended
        ''' with AppendToFile), and returns it.</summary>
        Friend Function Finish(ByVal script As String, ByVal path As String, ByVal flags As SQLDMO_SCRIPT_TYPE, ByVal flags2 As SQLDMO_SCRIPT2_TYPE) As String
            If Not String.IsNullOrEmpty(path) Then
                Dim enc As Encoding = If((flags2 And SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_UnicodeFile) <> 0, New UnicodeEncoding(), Encoding.Default)
                Using w As New IO.StreamWriter(path, Has(flags, SQLDMO_SCRIPT_TYPE.SQLDMOScript_AppendToFile), enc)
                    w.Write(script)
                End Using
            End If
            Return script
        End Function

        ''' <summary>Views, procedures and functions: drop guard, stored text, permissions, properties.</summary>
        Friend Function ModuleScript(ByVal db As Database, ByVal info As ObjectInfo, ByVal test As String, ByVal kind As String,
                                     ByVal flags As SQLDMO_SCRIPT_TYPE, ByVal path As String, ByVal flags2 As SQLDMO_SCRIPT2_TYPE) As String
            Dim sb As New StringBuilder()
            If Has(flags, SQLDMO_SCRIPT_TYPE.SQLDMOScript_Drops) Then sb.Append(DropGuard(info.Owner, info.Name, flags, test, kind))
            If Has(flags, SQLDMO_SCRIPT_TYPE.SQLDMOScript_PrimaryObject) Then
                sb.Append(TextScript(ObjectText(db, info.Id)))
                If Has(flags, SQLDMO_SCRIPT_TYPE.SQLDMOScript_ObjectPermissions) Then sb.Append(Permissions(db, info.Id, info.Owner, info.Name, flags))
                sb.Append(ExtendedProperties(db, info.Owner, kind, info.Name, flags2))
                If info.XType = "V" Then
                    sb.Append(Indexes(db, info.Id, info.Owner, info.Name, flags, Nothing))
                    If Has(flags, SQLDMO_SCRIPT_TYPE.SQLDMOScript_Triggers) Then
                        For Each r As DataRow In Children(db, info.Id, "TR").Rows
                            sb.Append(TextScript(ObjectText(db, Int(r, "id"))))
                        Next
                    End If
                End If
            End If
            Return Finish(sb.ToString(), path, flags, flags2)
        End Function

        ''' <summary>Column objects (with their tables as Parent) for rows of owner, table_name, column_name.</summary>
        Friend Function ToColumnList(ByVal db As Database, ByVal rows As DataTable) As SQLObjectList
            Dim items As New ArrayList()
            Dim tables As New Dictionary(Of String, Table)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In rows.Rows
                Dim key As String = Text(r, "owner") & "." & Text(r, "table_name")
                If Not tables.ContainsKey(key) Then tables(key) = db.Tables.Item(Text(r, "table_name"), Text(r, "owner"))
                items.Add(tables(key).Columns.Item(Text(r, "column_name")))
            Next
            Return New SQLObjectList(items)
        End Function

        ''' <summary>EXEC sp_bindefault or sp_bindrule of an object (already bracketed) to a target.</summary>
        Friend Function BindScript(ByVal proc As String, ByVal obj As String, ByVal target As String) As String
            Return "EXEC " & proc & " " & Lit(obj) & ", " & Lit(target) & EndGo
        End Function

        ''' <summary>The row whose name matches (case ignored); throws as collection does when there is none.</summary>
        Friend Function RowNamed(ByVal rows As DataTable, ByVal name As String, ByVal collection As String) As DataRow
            For Each r As DataRow In rows.Rows
                If String.Compare(Text(r, "name"), name, True) = 0 Then Return r
            Next
            Throw NotFound(collection, name, Nothing)
        End Function
    End Module

#End Region

#Region "Server and database"

    ''' <summary>A connection to one server. Connect(server) uses Windows authentication when
    ''' LoginSecure is True; Connect(server, login, password) uses a SQL login.</summary>
    Public Class SQLServer
        Public Property LoginSecure As Boolean
        ''' <summary>Server name and login given to the last Connect.</summary>
        Friend ServerName As String = String.Empty
        Friend LoginName As String = String.Empty
        Friend LoginPassword As String = String.Empty
        Friend Connected As Boolean

        Public ReadOnly Property Databases As New Databases(Me)

        ''' <summary>Opens a connection to master to check the server and login, then closes it.</summary>
        Public Sub Connect(Optional ByVal ServerName As String = Nothing, Optional ByVal Login As String = Nothing, Optional ByVal Password As String = Nothing)
            Me.ServerName = If(ServerName, String.Empty)
            LoginName = If(Login, String.Empty)
            LoginPassword = If(Password, String.Empty)
            Using cn As New SqlConnection(Catalog.ConnectionString(Me, "master"))
                cn.Open()
            End Using
            Connected = True
        End Sub

        Public Sub DisConnect()
            Connected = False
        End Sub

        Public Sub Close()
            Connected = False
        End Sub
    End Class

    ''' <summary>The databases of a server. Item must hand back a Database2 (typed as Database):
    ''' the callers cast the result to Database2.</summary>
    Public Class Databases
        Private ReadOnly mServer As SQLServer

        Friend Sub New(ByVal server As SQLServer)
            mServer = server
        End Sub

        Default Public ReadOnly Property Item(ByVal Name As String) As Database
            Get
                If Not mServer.Connected Then Throw New InvalidOperationException("[SQL-DMO]This object is not connected to a server.")
                Dim found As String = Nothing
                Using cn As New SqlConnection(Catalog.ConnectionString(mServer, "master"))
                    Using cmd As New SqlCommand("SELECT d.name FROM master.dbo.sysdatabases d WHERE d.name = @name", cn)
                        cmd.Parameters.AddWithValue("@name", If(Name, String.Empty))
                        cn.Open()
                        found = TryCast(cmd.ExecuteScalar(), String)
                    End Using
                End Using
                If found Is Nothing Then Throw Catalog.NotFound("Databases", Name, Nothing)
                Return New Database2(mServer, found)
            End Get
        End Property
    End Class

    ''' <summary>One database of a server.</summary>
    Public Class Database
        Friend ReadOnly Server As SQLServer
        Friend ReadOnly Name As String

        Friend Sub New(ByVal server As SQLServer, ByVal name As String)
            Me.Server = server
            Me.Name = name
        End Sub

        ''' <summary>Runs a batch in this database; every result set it returns is kept.</summary>
        Public Function ExecuteWithResults(ByVal Command As String) As QueryResults
            Return New QueryResults(Catalog.RunBatch(Server, Name, Command))
        End Function

        Public ReadOnly Property Tables As New Tables(Me)
        Public ReadOnly Property Views As New Views(Me)
        Public ReadOnly Property StoredProcedures As New StoredProcedures(Me)
        Public ReadOnly Property Defaults As New Defaults(Me)
        Public ReadOnly Property Rules As New Rules(Me)
        Public ReadOnly Property UserDefinedDatatypes As New UserDefinedDatatypes(Me)
    End Class

    ''' <summary>The SQL Server 2000 database interface: adds UserDefinedFunctions.</summary>
    Public Class Database2
        Inherits Database

        Friend Sub New(ByVal server As SQLServer, ByVal name As String)
            MyBase.New(server, name)
        End Sub

        Public ReadOnly Property UserDefinedFunctions As New UserDefinedFunctions(Me)
    End Class

    ''' <summary>
    ''' The result sets of ExecuteWithResults. Result sets, rows and columns are numbered from 1.
    ''' Rows and GetColumnString read the set chosen by CurrentResultSet (1 at the start).
    ''' </summary>
    Public Class QueryResults
        Private ReadOnly mSets As DataSet
        Private mCurrent As Integer = 1

        ''' <summary>Each table of the DataSet is one result set, in order.</summary>
        Friend Sub New(ByVal results As DataSet)
            If results Is Nothing Then Throw New ArgumentNullException(NameOf(results))
            mSets = results
        End Sub

        Public ReadOnly Property ResultSets As Integer
            Get
                Return mSets.Tables.Count
            End Get
        End Property

        Public Property CurrentResultSet As Integer
            Get
                Return mCurrent
            End Get
            Set(value As Integer)
                If value < 1 OrElse value > mSets.Tables.Count Then
                    Throw New ArgumentOutOfRangeException(NameOf(CurrentResultSet), value, "There is no result set " & value & ".")
                End If
                mCurrent = value
            End Set
        End Property

        ''' <summary>Row count of the current result set; 0 when there is no result set.</summary>
        Public ReadOnly Property Rows As Integer
            Get
                If mSets.Tables.Count = 0 Then Return 0
                Return mSets.Tables(mCurrent - 1).Rows.Count
            End Get
        End Property

        ''' <summary>The value at (Row, Column) of the current result set as text; NULL gives an
        ''' empty string.</summary>
        Public Function GetColumnString(ByVal Row As Integer, ByVal Column As Integer) As String
            If mSets.Tables.Count = 0 Then Throw New ArgumentOutOfRangeException(NameOf(Row), Row, "There is no result set.")
            Dim t As DataTable = mSets.Tables(mCurrent - 1)
            If Row < 1 OrElse Row > t.Rows.Count Then Throw New ArgumentOutOfRangeException(NameOf(Row), Row, "There is no row " & Row & ".")
            If Column < 1 OrElse Column > t.Columns.Count Then Throw New ArgumentOutOfRangeException(NameOf(Column), Column, "There is no column " & Column & ".")
            Dim v As Object = t.Rows(Row - 1)(Column - 1)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return String.Empty
            Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>A list of objects handed back by ListBoundColumns (Column objects).</summary>
    Public Class SQLObjectList
        Implements IEnumerable

        Private ReadOnly mItems As IList

        Friend Sub New(ByVal items As IList)
            mItems = items
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    ''' <summary>Shared body of the objects found by name in sysobjects: their database and row.</summary>
    Public MustInherit Class CatalogObject
        Friend ReadOnly Db As Database
        Friend ReadOnly Info As ObjectInfo

        Friend Sub New(ByVal database As Database, ByVal info As ObjectInfo)
            Db = database
            Me.Info = info
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Info.Name
            End Get
        End Property

        Friend ReadOnly Property Owner As String
            Get
                Return Info.Owner
            End Get
        End Property
    End Class

    ''' <summary>Shared body of the collections that find objects of some types by name and owner.
    ''' Defaults and Rules also list theirs.</summary>
    Public MustInherit Class CatalogObjects(Of T As CatalogObject)
        Private ReadOnly mDatabase As Database
        Private ReadOnly mCollection As String
        Private ReadOnly mCreate As Func(Of Database, ObjectInfo, T)
        Private ReadOnly mTypes() As String

        Friend Sub New(ByVal database As Database, ByVal collection As String, ByVal create As Func(Of Database, ObjectInfo, T), ByVal ParamArray types() As String)
            mDatabase = database
            mCollection = collection
            mCreate = create
            mTypes = types
        End Sub

        ''' <summary>Only objects that stand on their own (no parent) are found.</summary>
        Default Public ReadOnly Property Item(ByVal Name As String, Optional ByVal Owner As String = Nothing) As T
            Get
                Dim info As ObjectInfo = Catalog.FindObject(mDatabase, Name, Owner, mTypes)
                If info Is Nothing OrElse info.ParentId <> 0 Then Throw Catalog.NotFound(mCollection, Name, Owner)
                Return mCreate(mDatabase, info)
            End Get
        End Property

        Friend Function ListAll() As IEnumerator
            Dim items As New ArrayList()
            For Each r As DataRow In Catalog.ListObjects(mDatabase, mTypes(0)).Rows
                items.Add(mCreate(mDatabase, Catalog.ToInfo(r)))
            Next
            Return items.GetEnumerator()
        End Function
    End Class

#End Region

#Region "Tables, columns, checks, keys"

    Public Class Tables
        Inherits CatalogObjects(Of Table)

        Friend Sub New(ByVal database As Database)
            MyBase.New(database, "Tables", Function(d, i) New Table(d, i), "U")
        End Sub
    End Class

    Public Class Table
        Inherits CatalogObject

        Friend Sub New(ByVal database As Database, ByVal info As ObjectInfo)
            MyBase.New(database, info)
        End Sub

        Public ReadOnly Property Columns As New Columns(Me)
        Public ReadOnly Property Checks As New Checks(Me)
        Public ReadOnly Property Keys As New Keys(Me)

        ''' <summary>Table.Script has NewName before Script2Type: called as Script(flags, , , flags2).</summary>
        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal NewName As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Dim f As SQLDMO_SCRIPT_TYPE = ScriptType
            Dim name As String = If(String.IsNullOrEmpty(NewName), Info.Name, NewName)
            Dim owner As String = Info.Owner
            Dim sb As New StringBuilder()
            If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_Drops) Then
                sb.Append(Catalog.DropGuard(owner, name, f, "OBJECTPROPERTY(id, N'IsUserTable') = 1", "table"))
            End If
            Dim cols As DataTable = Nothing
            If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_PrimaryObject) Then
                cols = Catalog.Columns(Db, Info.Id)
                Dim defs As New List(Of String)
                For Each r As DataRow In cols.Rows
                    Dim d As String = Catalog.Q(Catalog.Text(r, "name")) & " " &
                        Catalog.TypeText(Catalog.Text(r, "type_name"), Catalog.Text(r, "base_type"), Catalog.Int(r, "is_user_type") = 1,
                                         Catalog.Int(r, "length"), Catalog.Int(r, "xprec"), Catalog.Int(r, "xscale"))
                    If Catalog.Int(r, "is_identity") = 1 AndAlso Not Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_NoIdentity) Then d &= " IDENTITY (1, 1)"
                    d &= If(Catalog.Int(r, "isnullable") = 1, " NULL", " NOT NULL")
                    defs.Add(vbTab & d)
                Next
                sb.Append("CREATE TABLE " & Catalog.Named(owner, name, f) & " (" & vbCrLf & String.Join(" ," & vbCrLf, defs.ToArray()) & vbCrLf & ") ON [PRIMARY]" & Catalog.EndGo)
            End If
            ' Primary and unique keys, then the other indexes.
            sb.Append(Catalog.Indexes(Db, Info.Id, owner, name, f, Nothing))
            If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRI_Defaults) Then
                If cols Is Nothing Then cols = Catalog.Columns(Db, Info.Id)
                For Each r As DataRow In cols.Rows
                    If Catalog.Int(r, "default_is_constraint") = 1 Then
                        sb.Append(Catalog.DefaultConstraintScript(owner, name, Catalog.Text(r, "default_name"), Catalog.Text(r, "default_text"), Catalog.Text(r, "name"), f))
                    End If
                Next
            End If
            If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRI_Checks) Then
                For Each r As DataRow In Catalog.Children(Db, Info.Id, "C").Rows
                    sb.Append(Catalog.CheckScript(owner, name, Catalog.Text(r, "name"), Catalog.Text(r, "text"), f))
                Next
            End If
            If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_DRI_ForeignKeys) Then
                sb.Append(Catalog.ForeignKeyScript(Db, Info.Id, owner, name, f, Nothing))
            End If
            If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_Bindings) Then
                If cols Is Nothing Then cols = Catalog.Columns(Db, Info.Id)
                For Each r As DataRow In cols.Rows
                    Dim target As String = Catalog.Q(name) & "." & Catalog.Q(Catalog.Text(r, "name"))
                    If Catalog.Text(r, "default_name").Length > 0 AndAlso Catalog.Int(r, "default_is_constraint") = 0 Then
                        sb.Append(Catalog.BindScript("sp_bindefault", Catalog.Q(Catalog.Text(r, "default_owner")) & "." & Catalog.Q(Catalog.Text(r, "default_name")), target))
                    End If
                    If Catalog.Text(r, "rule_name").Length > 0 Then
                        sb.Append(Catalog.BindScript("sp_bindrule", Catalog.Q(Catalog.Text(r, "rule_owner")) & "." & Catalog.Q(Catalog.Text(r, "rule_name")), target))
                    End If
                Next
            End If
            If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_Triggers) Then
                For Each r As DataRow In Catalog.Children(Db, Info.Id, "TR").Rows
                    sb.Append(Catalog.TextScript(Catalog.ObjectText(Db, Catalog.Int(r, "id"))))
                Next
            End If
            If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_PrimaryObject) Then
                If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_ObjectPermissions) Then sb.Append(Catalog.Permissions(Db, Info.Id, owner, name, f))
                sb.Append(Catalog.ExtendedProperties(Db, owner, "table", Info.Name, Script2Type))
            End If
            Return Catalog.Finish(sb.ToString(), ScriptFilePath, f, Script2Type)
        End Function
    End Class

    Public Class Columns
        Private ReadOnly mTable As Table

        Friend Sub New(ByVal table As Table)
            mTable = table
        End Sub

        Default Public ReadOnly Property Item(ByVal Name As String) As Column
            Get
                Return New Column(mTable, Catalog.RowNamed(Catalog.Columns(mTable.Db, mTable.Info.Id), Name, "Columns"))
            End Get
        End Property
    End Class

    Public Class Column
        Friend ReadOnly Table As Table
        Friend ReadOnly Row As DataRow

        Friend Sub New(ByVal table As Table, ByVal row As DataRow)
            Me.Table = table
            Me.Row = row
            DRIDefault = New DRIDefault(Me)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Catalog.Text(Row, "name")
            End Get
        End Property

        ''' <summary>The table that holds the column.</summary>
        Public ReadOnly Property Parent As Object
            Get
                Return Table
            End Get
        End Property

        ''' <summary>The DEFAULT constraint on this column.</summary>
        Public ReadOnly Property DRIDefault As DRIDefault
    End Class

    Public Class DRIDefault
        Private ReadOnly mColumn As Column

        Friend Sub New(ByVal column As Column)
            mColumn = column
        End Sub

        ''' <summary>ALTER TABLE ... ADD CONSTRAINT ... DEFAULT ... FOR column; empty when the column
        ''' has no DEFAULT constraint.</summary>
        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Dim r As DataRow = mColumn.Row
            Dim name As String = If(Catalog.Int(r, "default_is_constraint") = 0, String.Empty, Catalog.Text(r, "default_name"))
            Dim s As String = String.Empty
            If name.Length > 0 Then s = Catalog.DefaultConstraintScript(mColumn.Table.Owner, mColumn.Table.Name, name, Catalog.Text(r, "default_text"), mColumn.Name, ScriptType)
            Return Catalog.Finish(s, ScriptFilePath, ScriptType, Script2Type)
        End Function
    End Class

    Public Class Checks
        Private ReadOnly mTable As Table

        Friend Sub New(ByVal table As Table)
            mTable = table
        End Sub

        Default Public ReadOnly Property Item(ByVal Name As String) As Check
            Get
                Return New Check(mTable, Catalog.RowNamed(Catalog.Children(mTable.Db, mTable.Info.Id, "C"), Name, "Checks"))
            End Get
        End Property
    End Class

    Public Class Check
        Private ReadOnly mTable As Table
        Private ReadOnly mRow As DataRow

        Friend Sub New(ByVal table As Table, ByVal row As DataRow)
            mTable = table
            mRow = row
        End Sub

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Return Catalog.Finish(Catalog.CheckScript(mTable.Owner, mTable.Name, Catalog.Text(mRow, "name"), Catalog.Text(mRow, "text"), ScriptType),
                                  ScriptFilePath, ScriptType, Script2Type)
        End Function
    End Class

    Public Class Keys
        Private ReadOnly mTable As Table

        Friend Sub New(ByVal table As Table)
            mTable = table
        End Sub

        Default Public ReadOnly Property Item(ByVal Name As String) As Key
            Get
                Dim info As ObjectInfo = Catalog.FindObject(mTable.Db, Name, Nothing, "PK", "UQ", "F")
                If info Is Nothing OrElse info.ParentId <> mTable.Info.Id Then Throw Catalog.NotFound("Keys", Name, Nothing)
                Return New Key(mTable, info)
            End Get
        End Property
    End Class

    ''' <summary>A PRIMARY KEY, UNIQUE or FOREIGN KEY constraint of a table.</summary>
    Public Class Key
        Private ReadOnly mTable As Table
        Private ReadOnly mInfo As ObjectInfo

        Friend Sub New(ByVal table As Table, ByVal info As ObjectInfo)
            mTable = table
            mInfo = info
        End Sub

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Dim t As Table = mTable
            Dim s As String
            If mInfo.XType = "F" Then
                s = Catalog.ForeignKeyScript(t.Db, t.Info.Id, t.Owner, t.Name, ScriptType, mInfo.Name)
            Else
                s = Catalog.Indexes(t.Db, t.Info.Id, t.Owner, t.Name, ScriptType, mInfo.Name)
            End If
            Return Catalog.Finish(s, ScriptFilePath, ScriptType, Script2Type)
        End Function
    End Class

#End Region

#Region "Views, procedures, functions"

    ''' <summary>Shared body of View, StoredProcedure and UserDefinedFunction: objects scripted from
    ''' their stored text. test is the drop guard's check of the kind.</summary>
    Public MustInherit Class ModuleObject
        Inherits CatalogObject

        Private ReadOnly mTest As String
        Private ReadOnly mKind As String

        Friend Sub New(ByVal database As Database, ByVal info As ObjectInfo, ByVal test As String, ByVal kind As String)
            MyBase.New(database, info)
            mTest = test
            mKind = kind
        End Sub

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Return Catalog.ModuleScript(Db, Info, mTest, mKind, ScriptType, ScriptFilePath, Script2Type)
        End Function
    End Class

    Public Class Views
        Inherits CatalogObjects(Of View)

        Friend Sub New(ByVal database As Database)
            MyBase.New(database, "Views", Function(d, i) New View(d, i), "V")
        End Sub
    End Class

    Public Class View
        Inherits ModuleObject

        Friend Sub New(ByVal database As Database, ByVal info As ObjectInfo)
            MyBase.New(database, info, "OBJECTPROPERTY(id, N'IsView') = 1", "view")
        End Sub
    End Class

    Public Class StoredProcedures
        Inherits CatalogObjects(Of StoredProcedure)

        Friend Sub New(ByVal database As Database)
            MyBase.New(database, "StoredProcedures", Function(d, i) New StoredProcedure(d, i), "P")
        End Sub
    End Class

    Public Class StoredProcedure
        Inherits ModuleObject

        Friend Sub New(ByVal database As Database, ByVal info As ObjectInfo)
            MyBase.New(database, info, "OBJECTPROPERTY(id, N'IsProcedure') = 1", "procedure")
        End Sub
    End Class

    Public Class UserDefinedFunctions
        Inherits CatalogObjects(Of UserDefinedFunction)

        Friend Sub New(ByVal database As Database2)
            MyBase.New(database, "UserDefinedFunctions", Function(d, i) New UserDefinedFunction(d, i), "FN", "IF", "TF")
        End Sub
    End Class

    Public Class UserDefinedFunction
        Inherits ModuleObject

        Friend Sub New(ByVal database As Database, ByVal info As ObjectInfo)
            MyBase.New(database, info, "xtype in (N'FN', N'IF', N'TF')", "function")
        End Sub
    End Class

#End Region

#Region "Defaults, rules, user-defined data types (bindable objects)"

    ''' <summary>The bound defaults (CREATE DEFAULT objects) of a database.</summary>
    Public Class Defaults
        Inherits CatalogObjects(Of [Default])
        Implements IEnumerable

        Friend Sub New(ByVal database As Database)
            MyBase.New(database, "Defaults", Function(d, i) New [Default](d, i), "D")
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return ListAll()
        End Function
    End Class

    ''' <summary>Shared body of Default and Rule: CREATE DEFAULT / CREATE RULE objects. kind is
    ''' "default" or "rule".</summary>
    Public MustInherit Class BindableObject
        Inherits CatalogObject

        Private ReadOnly mKind As String

        Friend Sub New(ByVal database As Database, ByVal info As ObjectInfo, ByVal kind As String)
            MyBase.New(database, info)
            mKind = kind
        End Sub

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Dim f As SQLDMO_SCRIPT_TYPE = ScriptType
            Dim sb As New StringBuilder()
            Dim prop As String = If(mKind = "default", "IsDefault", "IsRule")
            If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_Drops) Then sb.Append(Catalog.DropGuard(Info.Owner, Info.Name, f, "OBJECTPROPERTY(id, N'" & prop & "') = 1", mKind))
            If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_PrimaryObject) Then
                sb.Append(Catalog.ObjectText(Db, Info.Id).TrimEnd() & Catalog.EndGo)
                If Catalog.Has(f, SQLDMO_SCRIPT_TYPE.SQLDMOScript_Bindings) Then
                    For Each r As DataRow In Catalog.BoundColumns(Db, Info.Id).Rows
                        sb.Append(Catalog.BindScript(If(mKind = "default", "sp_bindefault", "sp_bindrule"), Catalog.Q(Info.Owner) & "." & Catalog.Q(Info.Name),
                                                     Catalog.Q(Catalog.Text(r, "table_name")) & "." & Catalog.Q(Catalog.Text(r, "column_name"))))
                    Next
                End If
            End If
            Return Catalog.Finish(sb.ToString(), ScriptFilePath, f, Script2Type)
        End Function

        ''' <summary>The table columns this object is bound to (Column objects).</summary>
        Public Function ListBoundColumns() As SQLObjectList
            Return Catalog.ToColumnList(Db, Catalog.BoundColumns(Db, Info.Id))
        End Function
    End Class

    Public Class [Default]
        Inherits BindableObject

        Friend Sub New(ByVal database As Database, ByVal info As ObjectInfo)
            MyBase.New(database, info, "default")
        End Sub
    End Class

    Public Class Rules
        Inherits CatalogObjects(Of Rule)
        Implements IEnumerable

        Friend Sub New(ByVal database As Database)
            MyBase.New(database, "Rules", Function(d, i) New Rule(d, i), "R")
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return ListAll()
        End Function
    End Class

    Public Class Rule
        Inherits BindableObject

        Friend Sub New(ByVal database As Database, ByVal info As ObjectInfo)
            MyBase.New(database, info, "rule")
        End Sub
    End Class

    Public Class UserDefinedDatatypes
        Implements IEnumerable

        Private ReadOnly mDatabase As Database

        Friend Sub New(ByVal database As Database)
            mDatabase = database
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim items As New ArrayList()
            For Each r As DataRow In Catalog.UserTypes(mDatabase).Rows
                items.Add(New UserDefinedDatatype(mDatabase, r))
            Next
            Return items.GetEnumerator()
        End Function
    End Class

    Public Class UserDefinedDatatype
        Private ReadOnly mDatabase As Database
        Private ReadOnly mRow As DataRow

        Friend Sub New(ByVal database As Database, ByVal row As DataRow)
            mDatabase = database
            mRow = row
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Catalog.Text(mRow, "name")
            End Get
        End Property

        ''' <summary>EXEC sp_addtype, then with Bindings the default and rule bound to the type.</summary>
        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Dim baseType As String = Catalog.TypeText(Name, Catalog.Text(mRow, "base_type"), False, Catalog.Int(mRow, "length"), Catalog.Int(mRow, "xprec"), Catalog.Int(mRow, "xscale"))
            baseType = baseType.Replace("[", "").Replace("]", "")
            Dim sb As New StringBuilder()
            sb.Append("EXEC sp_addtype " & Catalog.Lit(Name) & ", " & Catalog.Lit(baseType) & ", " & If(Catalog.Int(mRow, "allownulls") = 1, "N'null'", "N'not null'") & Catalog.EndGo)
            If Catalog.Has(ScriptType, SQLDMO_SCRIPT_TYPE.SQLDMOScript_Bindings) Then
                If Catalog.Text(mRow, "default_name").Length > 0 Then sb.Append(Catalog.BindScript("sp_bindefault", Catalog.Q(Catalog.Text(mRow, "default_name")), Catalog.Q(Name)))
                If Catalog.Text(mRow, "rule_name").Length > 0 Then sb.Append(Catalog.BindScript("sp_bindrule", Catalog.Q(Catalog.Text(mRow, "rule_name")), Catalog.Q(Name)))
            End If
            Return Catalog.Finish(sb.ToString(), ScriptFilePath, ScriptType, Script2Type)
        End Function

        ''' <summary>The table columns declared with this type (Column objects).</summary>
        Public Function ListBoundColumns() As SQLObjectList
            Return Catalog.ToColumnList(mDatabase, Catalog.TypeColumns(mDatabase, Name))
        End Function
    End Class

#End Region

End Namespace
