' Small replacement for the outside library SMO (SQL Server Management Objects: the namespaces
' Microsoft.SqlServer.Management.Common and Microsoft.SqlServer.Management.Smo), written for this
' project because the package the registry serves fails under Mono (its Microsoft.Data.SqlClient
' calls kernel32 in a type initialiser as soon as a ServerConnection is made). It holds only the
' members the project calls (common.vb ConnectToSQLServer / getLoginInfo; frmGauge.vb only imports
' the namespaces).
'
' It works through System.Data.SqlClient: ServerConnection opens one connection to master, Server
' keeps its ServerConnection, and the logins, their server roles and their database mappings are
' read with T-SQL that runs on SQL Server 2000 and 2005 alike (master.dbo.syslogins,
' master.dbo.syslanguages, master.dbo.sysdatabases and each database's sysusers). A failed
' connection or statement is raised as SmoException with the SqlClient error inside; a property
' the server gives as NULL raises PropertyCannotBeRetrievedException when it is read.
Imports System.Collections.Specialized
Imports System.Data
Imports System.Data.SqlClient

Namespace Microsoft.SqlServer.Management.Common

    ''' <summary>Connection details of one server, and the connection itself once Connect ran.</summary>
    Public Class ServerConnection
        Private mSqlConnection As SqlConnection

        ''' <summary>Server name (host, host\instance or host,port).</summary>
        Public Property ServerInstance As String = String.Empty
        ''' <summary>Seconds to wait for the connection.</summary>
        Public Property ConnectTimeout As Integer = 15
        ''' <summary>True: the connection is not taken from or returned to a pool.</summary>
        Public Property NonPooledConnection As Boolean
        ''' <summary>True: Windows authentication; False: SQL login with Login and Password.</summary>
        Public Property LoginSecure As Boolean = True
        Public Property Login As String = String.Empty
        Public Property Password As String = String.Empty

        ''' <summary>Opens the connection to master; a failure is raised as SmoException.</summary>
        Public Sub Connect()
            If mSqlConnection IsNot Nothing AndAlso mSqlConnection.State = ConnectionState.Open Then Exit Sub
            Dim csb As New SqlConnectionStringBuilder()
            csb.DataSource = ServerInstance
            csb.InitialCatalog = "master"
            If LoginSecure Then
                csb.IntegratedSecurity = True
            Else
                csb.UserID = Login
                csb.Password = Password
            End If
            csb.ConnectTimeout = ConnectTimeout
            csb.Pooling = Not NonPooledConnection
            Dim conn As New SqlConnection(csb.ConnectionString)
            Try
                conn.Open()
            Catch ex As Exception
                conn.Dispose()
                Throw New Microsoft.SqlServer.Management.Smo.SmoException("Failed to connect to server " & ServerInstance & ". " & ex.Message, ex)
            End Try
            mSqlConnection = conn
        End Sub

        ''' <summary>Closes the connection (nothing happens when it is not open).</summary>
        Public Sub Disconnect()
            If mSqlConnection Is Nothing Then Exit Sub
            mSqlConnection.Close()
            mSqlConnection.Dispose()
            mSqlConnection = Nothing
        End Sub

        ''' <summary>
        ''' Runs one statement on the connection (opened first when needed) and returns its rows.
        ''' The login name, when given, goes as the parameter @name (sysname). Errors are raised as
        ''' SmoException.
        ''' </summary>
        Friend Function ExecuteWithResults(ByVal sql As String, Optional ByVal loginName As String = Nothing) As DataTable
            Connect()
            Dim dt As New DataTable()
            Try
                Using cmd As New SqlCommand(sql, mSqlConnection)
                    If loginName IsNot Nothing Then cmd.Parameters.Add("@name", SqlDbType.NVarChar, 128).Value = loginName
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                End Using
            Catch ex As SqlException
                Throw New Microsoft.SqlServer.Management.Smo.SmoException("An exception occurred while executing a Transact-SQL statement. " & ex.Message, ex)
            End Try
            Return dt
        End Function
    End Class

End Namespace

Namespace Microsoft.SqlServer.Management.Smo

    ''' <summary>A server reached through a ServerConnection.</summary>
    Public Class Server
        Friend ReadOnly Connection As Microsoft.SqlServer.Management.Common.ServerConnection
        Private mDatabases As List(Of String)

        ' The databases the connected login can use, by name (SQL Server 2000 and 2005).
        Private Const DatabasesSql As String = "SELECT name FROM master.dbo.sysdatabases WHERE HAS_DBACCESS(name) = 1 ORDER BY name"

        Public Sub New(ByVal serverConnection As Microsoft.SqlServer.Management.Common.ServerConnection)
            If serverConnection Is Nothing Then Throw New ArgumentNullException(NameOf(serverConnection))
            Connection = serverConnection
        End Sub

        ''' <summary>The server's logins.</summary>
        Public ReadOnly Property Logins As New LoginCollection(Me)

        ''' <summary>Names of the databases the connected login can use, read once.</summary>
        Friend Function AccessibleDatabases() As List(Of String)
            If mDatabases Is Nothing Then
                Dim names As New List(Of String)
                For Each dr As DataRow In Connection.ExecuteWithResults(DatabasesSql).Rows
                    names.Add(CStr(dr(0)))
                Next
                mDatabases = names
            End If
            Return mDatabases
        End Function
    End Class

    ''' <summary>The logins of a server, numbered from 0 in the order of their names. Read from the
    ''' server the first time they are asked for.</summary>
    Public Class LoginCollection
        Private ReadOnly mServer As Server
        Private mItems As List(Of Login)

        ' One row a login: name, dates, kind, default database and the alias of its language.
        Private Const LoginsSql As String = "SELECT l.name, l.createdate, l.updatedate, l.isntname, l.isntgroup, l.dbname, la.alias FROM master.dbo.syslogins l LEFT JOIN master.dbo.syslanguages la ON la.name = l.language ORDER BY l.name"

        Friend Sub New(ByVal server As Server)
            mServer = server
        End Sub

        Private Function Items() As List(Of Login)
            If mItems Is Nothing Then
                Dim list As New List(Of Login)
                For Each dr As DataRow In mServer.Connection.ExecuteWithResults(LoginsSql).Rows
                    list.Add(New Login(mServer, dr))
                Next
                mItems = list
            End If
            Return mItems
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Login
            Get
                Return Items()(index)
            End Get
        End Property
    End Class

    ''' <summary>How a login authenticates.</summary>
    Public Enum LoginType As Integer
        WindowsUser = 0
        WindowsGroup = 1
        SqlLogin = 2
    End Enum

    ''' <summary>One server login. The plain properties are filled by the code that lists the
    ''' logins (a value the server gave as NULL raises PropertyCannotBeRetrievedException when it is
    ''' read); ListMembers and EnumDatabaseMappings ask the server.</summary>
    Public Class Login
        Private ReadOnly mServer As Server
        Private ReadOnly mName As String
        Private mCreateDate As DateTime?
        Private mDateLastModified As DateTime?
        Private mLoginType As LoginType
        Private mLanguageAlias As String
        Private mDefaultDatabase As String

        ' The fixed server roles: one 0/1 column each, named as the role (SQL Server 2000 and 2005).
        Private Const RolesSql As String = "SELECT sysadmin, securityadmin, serveradmin, setupadmin, processadmin, diskadmin, dbcreator, bulkadmin FROM master.dbo.syslogins WHERE name = @name"
        ' The user a login has in one database ({0}: the database name, bracketed).
        Private Const UserSql As String = "SELECT u.name FROM {0}.dbo.sysusers u JOIN master.dbo.syslogins l ON l.sid = u.sid WHERE l.name = @name"

        ''' <summary>A login from its row of the login list (see LoginCollection).</summary>
        Friend Sub New(ByVal server As Server, ByVal dr As DataRow)
            mServer = server
            mName = CStr(dr("name"))
            mCreateDate = Value(Of DateTime?)(dr("createdate"))
            mDateLastModified = Value(Of DateTime?)(dr("updatedate"))
            If Not Convert.ToBoolean(dr("isntname")) Then
                mLoginType = LoginType.SqlLogin
            ElseIf Convert.ToBoolean(dr("isntgroup")) Then
                mLoginType = LoginType.WindowsGroup
            Else
                mLoginType = LoginType.WindowsUser
            End If
            mDefaultDatabase = Value(Of String)(dr("dbname"))
            mLanguageAlias = Value(Of String)(dr("alias"))
        End Sub

        ''' <summary>A column's value, Nothing for NULL.</summary>
        Private Shared Function Value(Of T)(ByVal v As Object) As T
            If TypeOf v Is DBNull Then Return Nothing
            Return CType(v, T)
        End Function

        Private Function Known(Of T)(ByVal v As T, ByVal propertyName As String) As T
            If v Is Nothing Then Throw New PropertyCannotBeRetrievedException("Property " & propertyName & " of login '" & mName & "' cannot be retrieved: the server gives no value.")
            Return v
        End Function

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property CreateDate As DateTime
            Get
                Return Known(mCreateDate, "CreateDate").Value
            End Get
        End Property

        Public ReadOnly Property DateLastModified As DateTime
            Get
                Return Known(mDateLastModified, "DateLastModified").Value
            End Get
        End Property

        Public ReadOnly Property LoginType As LoginType
            Get
                Return mLoginType
            End Get
        End Property

        Public ReadOnly Property LanguageAlias As String
            Get
                Return Known(mLanguageAlias, "LanguageAlias")
            End Get
        End Property

        Public ReadOnly Property DefaultDatabase As String
            Get
                Return Known(mDefaultDatabase, "DefaultDatabase")
            End Get
        End Property

        ''' <summary>The fixed server roles this login is a member of (empty when none).</summary>
        Public Function ListMembers() As StringCollection
            Dim roles As New StringCollection()
            Dim dt As DataTable = mServer.Connection.ExecuteWithResults(RolesSql, mName)
            If dt.Rows.Count > 0 Then
                For Each col As DataColumn In dt.Columns
                    Dim v As Object = dt.Rows(0)(col)
                    If Not TypeOf v Is DBNull AndAlso Convert.ToInt32(v) = 1 Then roles.Add(col.ColumnName)
                Next
            End If
            Return roles
        End Function

        ''' <summary>One entry per database where this login has a user, in the order of the
        ''' databases' names; Nothing when it has none.</summary>
        Public Function EnumDatabaseMappings() As DatabaseMapping()
            Dim maps As New List(Of DatabaseMapping)
            For Each db As String In mServer.AccessibleDatabases()
                Dim sql As String = String.Format(UserSql, "[" & db.Replace("]", "]]") & "]")
                For Each dr As DataRow In mServer.Connection.ExecuteWithResults(sql, mName).Rows
                    maps.Add(New DatabaseMapping(mName, db, CStr(dr(0))))
                Next
            Next
            If maps.Count = 0 Then Return Nothing
            Return maps.ToArray()
        End Function
    End Class

    ''' <summary>A login mapped to a user in one database. ToString gives
    ''' "Login=[login];Database=[database];User=[user]", the text common.vb picks apart.</summary>
    Public Class DatabaseMapping
        Private ReadOnly mText As String

        Friend Sub New(ByVal loginName As String, ByVal dbName As String, ByVal userName As String)
            mText = "Login=[" & loginName & "];Database=[" & dbName & "];User=[" & userName & "]"
        End Sub

        Public Overrides Function ToString() As String
            Return mText
        End Function
    End Class

    ''' <summary>Base of the errors this library raises.</summary>
    Public Class SmoException
        Inherits Exception

        Public Sub New(ByVal message As String, Optional ByVal innerException As Exception = Nothing)
            MyBase.New(message, innerException)
        End Sub
    End Class

    ''' <summary>A property of an object could not be read from the server.</summary>
    Public Class PropertyCannotBeRetrievedException
        Inherits SmoException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>An operation is not valid for the object in its present state (common.vb catches
    ''' it; this replacement never raises it).</summary>
    Public Class InvalidSmoOperationException
        Inherits SmoException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
