' Small replacement for the outside library SMO (SQL Server Management Objects: the namespaces
' Microsoft.SqlServer.Management.Common and Microsoft.SqlServer.Management.Smo), written for this
' project because the package the registry serves fails under Mono (its Microsoft.Data.SqlClient
' calls kernel32 in a type initialiser as soon as a ServerConnection is made). It holds only the
' members the project calls (common.vb ConnectToSQLServer / getLoginInfo; frmGauge.vb only imports
' the namespaces).
'
' State of this file: the shapes only. Every member that would have to talk to the server throws
' NotImplementedException; nothing returns an invented value. The later bodies are meant to go
' through System.Data.SqlClient: ServerConnection keeps the connection details, Server keeps its
' ServerConnection, every Login keeps its Server and is filled by the code that lists the logins.
Imports System.Collections.Specialized
Imports System.Runtime.Serialization

Namespace Microsoft.SqlServer.Management.Common

    ''' <summary>Connection details of one server, and the connection itself once Connect ran.</summary>
    Public Class ServerConnection
        Private mServerInstance As String = String.Empty
        Private mConnectTimeout As Integer = 15
        Private mNonPooledConnection As Boolean
        Private mLoginSecure As Boolean = True
        Private mLogin As String = String.Empty
        Private mPassword As String = String.Empty

        Public Sub New()
        End Sub

        ''' <summary>Server name (host, host\instance or host,port).</summary>
        Public Property ServerInstance As String
            Get
                Return mServerInstance
            End Get
            Set(value As String)
                mServerInstance = value
            End Set
        End Property

        ''' <summary>Seconds to wait for the connection.</summary>
        Public Property ConnectTimeout As Integer
            Get
                Return mConnectTimeout
            End Get
            Set(value As Integer)
                mConnectTimeout = value
            End Set
        End Property

        ''' <summary>True: the connection is not taken from or returned to a pool.</summary>
        Public Property NonPooledConnection As Boolean
            Get
                Return mNonPooledConnection
            End Get
            Set(value As Boolean)
                mNonPooledConnection = value
            End Set
        End Property

        ''' <summary>True: Windows authentication; False: SQL login with Login and Password.</summary>
        Public Property LoginSecure As Boolean
            Get
                Return mLoginSecure
            End Get
            Set(value As Boolean)
                mLoginSecure = value
            End Set
        End Property

        Public Property Login As String
            Get
                Return mLogin
            End Get
            Set(value As String)
                mLogin = value
            End Set
        End Property

        Public Property Password As String
            Get
                Return mPassword
            End Get
            Set(value As String)
                mPassword = value
            End Set
        End Property

        Public Sub Connect()
            Throw New NotImplementedException()
        End Sub

        Public Sub Disconnect()
            Throw New NotImplementedException()
        End Sub
    End Class

End Namespace

Namespace Microsoft.SqlServer.Management.Smo

    ''' <summary>A server reached through a ServerConnection.</summary>
    Public Class Server
        Private ReadOnly mConnection As Microsoft.SqlServer.Management.Common.ServerConnection
        Private mLogins As LoginCollection

        Public Sub New(ByVal serverConnection As Microsoft.SqlServer.Management.Common.ServerConnection)
            If serverConnection Is Nothing Then Throw New ArgumentNullException(NameOf(serverConnection))
            mConnection = serverConnection
        End Sub

        Friend ReadOnly Property Connection As Microsoft.SqlServer.Management.Common.ServerConnection
            Get
                Return mConnection
            End Get
        End Property

        ''' <summary>The server's logins.</summary>
        Public ReadOnly Property Logins As LoginCollection
            Get
                If mLogins Is Nothing Then mLogins = New LoginCollection(Me)
                Return mLogins
            End Get
        End Property
    End Class

    ''' <summary>The logins of a server, numbered from 0.</summary>
    Public Class LoginCollection
        Implements IEnumerable

        Private ReadOnly mServer As Server

        Friend Sub New(ByVal server As Server)
            mServer = server
        End Sub

        Friend ReadOnly Property Server As Server
            Get
                Return mServer
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Login
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
    End Class

    ''' <summary>How a login authenticates.</summary>
    Public Enum LoginType As Integer
        WindowsUser = 0
        WindowsGroup = 1
        SqlLogin = 2
        Certificate = 3
        AsymmetricKey = 4
    End Enum

    ''' <summary>One server login. The plain properties are filled by the code that lists the
    ''' logins; ListMembers and EnumDatabaseMappings ask the server.</summary>
    Public Class Login
        Private ReadOnly mServer As Server
        Private ReadOnly mName As String
        Private mCreateDate As DateTime
        Private mDateLastModified As DateTime
        Private mLoginType As LoginType
        Private mLanguageAlias As String = String.Empty
        Private mDefaultDatabase As String = String.Empty

        Friend Sub New(ByVal server As Server, ByVal name As String)
            mServer = server
            mName = name
        End Sub

        Friend ReadOnly Property Server As Server
            Get
                Return mServer
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public Property CreateDate As DateTime
            Get
                Return mCreateDate
            End Get
            Friend Set(value As DateTime)
                mCreateDate = value
            End Set
        End Property

        Public Property DateLastModified As DateTime
            Get
                Return mDateLastModified
            End Get
            Friend Set(value As DateTime)
                mDateLastModified = value
            End Set
        End Property

        Public Property LoginType As LoginType
            Get
                Return mLoginType
            End Get
            Friend Set(value As LoginType)
                mLoginType = value
            End Set
        End Property

        Public Property LanguageAlias As String
            Get
                Return mLanguageAlias
            End Get
            Friend Set(value As String)
                mLanguageAlias = value
            End Set
        End Property

        Public Property DefaultDatabase As String
            Get
                Return mDefaultDatabase
            End Get
            Friend Set(value As String)
                mDefaultDatabase = value
            End Set
        End Property

        ''' <summary>The fixed server roles this login is a member of.</summary>
        Public Function ListMembers() As StringCollection
            Throw New NotImplementedException()
        End Function

        ''' <summary>One entry per database where this login has a user.</summary>
        Public Function EnumDatabaseMappings() As DatabaseMapping()
            Throw New NotImplementedException()
        End Function
    End Class

    ''' <summary>A login mapped to a user in one database. ToString gives
    ''' "Login=[login];Database=[database];User=[user]", the text common.vb picks apart.</summary>
    Public Class DatabaseMapping
        Private ReadOnly mLoginName As String
        Private ReadOnly mDBName As String
        Private ReadOnly mUserName As String

        Public Sub New(ByVal loginName As String, ByVal dbName As String, ByVal userName As String)
            mLoginName = loginName
            mDBName = dbName
            mUserName = userName
        End Sub

        Public ReadOnly Property LoginName As String
            Get
                Return mLoginName
            End Get
        End Property

        Public ReadOnly Property DBName As String
            Get
                Return mDBName
            End Get
        End Property

        Public ReadOnly Property UserName As String
            Get
                Return mUserName
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "Login=[" & mLoginName & "];Database=[" & mDBName & "];User=[" & mUserName & "]"
        End Function
    End Class

    ''' <summary>Base of the errors this library raises.</summary>
    <Serializable()>
    Public Class SmoException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>A property of an object could not be read from the server.</summary>
    <Serializable()>
    Public Class PropertyCannotBeRetrievedException
        Inherits SmoException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>An operation is not valid for the object in its present state.</summary>
    <Serializable()>
    Public Class InvalidSmoOperationException
        Inherits SmoException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

End Namespace
