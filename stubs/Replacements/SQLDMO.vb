' Small replacement for the outside library SQL-DMO (SQL Distributed Management Objects, the
' Windows COM library "SQLDMO"), written for this project because no package registry serves it.
' It holds only the types, members and constants the project calls (mScriptObj.vb), in the call
' forms used there.
'
' State of this file: the shapes only. Every member that would have to talk to the server or build
' a script throws NotImplementedException; nothing returns an invented value. Plain storage
' (LoginSecure, names, owners, parents) and QueryResults, which only reads a DataSet it is given,
' are working. The later bodies are meant to go through System.Data.SqlClient: SQLServer keeps the
' connection details, every Database keeps its name and its SQLServer, every object keeps its
' name, owner and Database (or parent table).
'
' Constant values are the documented SQL-DMO values (SQLDMO_SCRIPT_TYPE, SQLDMO_SCRIPT2_TYPE).
Imports System.Data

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
        SQLDMOScript_DatabasePermissions = 32
        SQLDMOScript_Permissions = 34
        SQLDMOScript_ToFileOnly = 64
        SQLDMOScript_Bindings = 128
        SQLDMOScript_AppendToFile = 256
        SQLDMOScript_NoDRI = 512
        SQLDMOScript_UDDTsToBaseType = 1024
        SQLDMOScript_IncludeIfNotExists = 4096
        SQLDMOScript_NonClusteredIndexes = 8192
        SQLDMOScript_Aliases = 16384
        SQLDMOScript_NoCommandTerm = 32768
        SQLDMOScript_DRIIndexes = 65536
        SQLDMOScript_Indexes = 73736
        SQLDMOScript_IncludeHeaders = 131072
        SQLDMOScript_OwnerQualify = 262144
        SQLDMOScript_TimestampToBinary = 524288
        SQLDMOScript_SortedData = 1048576
        SQLDMOScript_SortedDataReorg = 2097152
        SQLDMOScript_DRI_NonClustered = 4194304
        SQLDMOScript_DRI_Clustered = 8388608
        SQLDMOScript_DRI_Checks = 16777216
        SQLDMOScript_DRI_Defaults = 33554432
        SQLDMOScript_DRI_UniqueKeys = 67108864
        SQLDMOScript_DRI_ForeignKeys = 134217728
        SQLDMOScript_DRI_PrimaryKey = 268435456
        SQLDMOScript_DRI_AllKeys = 469762048
        SQLDMOScript_DRI_AllConstraints = 520093696
        SQLDMOScript_DRI_All = 532676608
        SQLDMOScript_DRIWithNoCheck = 536870912
        SQLDMOScript_NoIdentity = 1073741824
    End Enum

    ''' <summary>Further scripting options (Script2Type argument of Script); combine with Or.</summary>
    <Flags()>
    Public Enum SQLDMO_SCRIPT2_TYPE As Integer
        SQLDMOScript2_Default = 0
        SQLDMOScript2_AnsiPadding = 1
        SQLDMOScript2_AnsiFile = 2
        SQLDMOScript2_UnicodeFile = 4
        SQLDMOScript2_NonStop = 8
        SQLDMOScript2_NoFG = 16
        SQLDMOScript2_MarkTriggers = 32
        SQLDMOScript2_OnlyUserTriggers = 64
        SQLDMOScript2_EncryptPWD = 128
        SQLDMOScript2_SeparateXPs = 256
        SQLDMOScript2_ExtendedProperty = 4194304
        SQLDMOScript2_NoCollation = 8388608
    End Enum

#End Region

#Region "Server and database"

    ''' <summary>A connection to one server. Connect(server) uses Windows authentication when
    ''' LoginSecure is True; Connect(server, login, password) uses a SQL login.</summary>
    Public Class SQLServer
        Private mLoginSecure As Boolean
        Private mServerName As String = String.Empty
        Private mLogin As String = String.Empty
        Private mPassword As String = String.Empty
        Private mDatabases As Databases

        Public Property LoginSecure As Boolean
            Get
                Return mLoginSecure
            End Get
            Set(value As Boolean)
                mLoginSecure = value
            End Set
        End Property

        ''' <summary>Server name given to the last Connect.</summary>
        Friend ReadOnly Property ServerName As String
            Get
                Return mServerName
            End Get
        End Property

        Friend ReadOnly Property LoginName As String
            Get
                Return mLogin
            End Get
        End Property

        Friend ReadOnly Property LoginPassword As String
            Get
                Return mPassword
            End Get
        End Property

        Public Sub Connect(Optional ByVal ServerName As String = Nothing, Optional ByVal Login As String = Nothing, Optional ByVal Password As String = Nothing)
            mServerName = If(ServerName, String.Empty)
            mLogin = If(Login, String.Empty)
            mPassword = If(Password, String.Empty)
            Throw New NotImplementedException()
        End Sub

        Public ReadOnly Property Databases As Databases
            Get
                If mDatabases Is Nothing Then mDatabases = New Databases(Me)
                Return mDatabases
            End Get
        End Property

        Public Sub DisConnect()
            Throw New NotImplementedException()
        End Sub

        Public Sub Close()
            Throw New NotImplementedException()
        End Sub
    End Class

    ''' <summary>The databases of a server. Item must hand back a Database2 (typed as Database):
    ''' the callers cast the result to Database2.</summary>
    Public Class Databases
        Private ReadOnly mServer As SQLServer

        Friend Sub New(ByVal server As SQLServer)
            mServer = server
        End Sub

        Friend ReadOnly Property Server As SQLServer
            Get
                Return mServer
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String) As Database
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    ''' <summary>One database of a server.</summary>
    Public Class Database
        Private ReadOnly mServer As SQLServer
        Private ReadOnly mName As String
        Private mTables As Tables
        Private mViews As Views
        Private mStoredProcedures As StoredProcedures
        Private mDefaults As Defaults
        Private mRules As Rules
        Private mUserDefinedDatatypes As UserDefinedDatatypes

        Friend Sub New(ByVal server As SQLServer, ByVal name As String)
            mServer = server
            mName = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Friend ReadOnly Property Server As SQLServer
            Get
                Return mServer
            End Get
        End Property

        ''' <summary>Runs a batch in this database; every result set it returns is kept.</summary>
        Public Function ExecuteWithResults(ByVal Command As String) As QueryResults
            Throw New NotImplementedException()
        End Function

        Public ReadOnly Property Tables As Tables
            Get
                If mTables Is Nothing Then mTables = New Tables(Me)
                Return mTables
            End Get
        End Property

        Public ReadOnly Property Views As Views
            Get
                If mViews Is Nothing Then mViews = New Views(Me)
                Return mViews
            End Get
        End Property

        Public ReadOnly Property StoredProcedures As StoredProcedures
            Get
                If mStoredProcedures Is Nothing Then mStoredProcedures = New StoredProcedures(Me)
                Return mStoredProcedures
            End Get
        End Property

        Public ReadOnly Property Defaults As Defaults
            Get
                If mDefaults Is Nothing Then mDefaults = New Defaults(Me)
                Return mDefaults
            End Get
        End Property

        Public ReadOnly Property Rules As Rules
            Get
                If mRules Is Nothing Then mRules = New Rules(Me)
                Return mRules
            End Get
        End Property

        Public ReadOnly Property UserDefinedDatatypes As UserDefinedDatatypes
            Get
                If mUserDefinedDatatypes Is Nothing Then mUserDefinedDatatypes = New UserDefinedDatatypes(Me)
                Return mUserDefinedDatatypes
            End Get
        End Property
    End Class

    ''' <summary>The SQL Server 2000 database interface: adds UserDefinedFunctions.</summary>
    Public Class Database2
        Inherits Database

        Private mUserDefinedFunctions As UserDefinedFunctions

        Friend Sub New(ByVal server As SQLServer, ByVal name As String)
            MyBase.New(server, name)
        End Sub

        Public ReadOnly Property UserDefinedFunctions As UserDefinedFunctions
            Get
                If mUserDefinedFunctions Is Nothing Then mUserDefinedFunctions = New UserDefinedFunctions(Me)
                Return mUserDefinedFunctions
            End Get
        End Property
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

    ''' <summary>A list of objects handed back by ListBoundColumns (Column objects), numbered from 1.</summary>
    Public Class SQLObjectList
        Implements IEnumerable

        Private ReadOnly mItems As IList

        Friend Sub New(ByVal items As IList)
            mItems = If(items, New ArrayList())
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                Return mItems(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

#End Region

#Region "Tables, columns, checks, keys"

    Public Class Tables
        Private ReadOnly mDatabase As Database

        Friend Sub New(ByVal database As Database)
            mDatabase = database
        End Sub

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String, Optional ByVal Owner As String = Nothing) As Table
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class Table
        Private ReadOnly mDatabase As Database
        Private ReadOnly mName As String
        Private ReadOnly mOwner As String
        Private mColumns As Columns
        Private mChecks As Checks
        Private mKeys As Keys

        Friend Sub New(ByVal database As Database, ByVal name As String, ByVal owner As String)
            mDatabase = database
            mName = name
            mOwner = owner
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Owner As String
            Get
                Return mOwner
            End Get
        End Property

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        ''' <summary>Table.Script has NewName before Script2Type: called as Script(flags, , , flags2).</summary>
        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal NewName As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Throw New NotImplementedException()
        End Function

        Public ReadOnly Property Columns As Columns
            Get
                If mColumns Is Nothing Then mColumns = New Columns(Me)
                Return mColumns
            End Get
        End Property

        Public ReadOnly Property Checks As Checks
            Get
                If mChecks Is Nothing Then mChecks = New Checks(Me)
                Return mChecks
            End Get
        End Property

        Public ReadOnly Property Keys As Keys
            Get
                If mKeys Is Nothing Then mKeys = New Keys(Me)
                Return mKeys
            End Get
        End Property
    End Class

    Public Class Columns
        Private ReadOnly mTable As Table

        Friend Sub New(ByVal table As Table)
            mTable = table
        End Sub

        Friend ReadOnly Property Table As Table
            Get
                Return mTable
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String) As Column
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class Column
        Private ReadOnly mTable As Table
        Private ReadOnly mName As String
        Private mDRIDefault As DRIDefault

        Friend Sub New(ByVal table As Table, ByVal name As String)
            mTable = table
            mName = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        ''' <summary>The table that holds the column.</summary>
        Public ReadOnly Property Parent As Object
            Get
                Return mTable
            End Get
        End Property

        ''' <summary>The DEFAULT constraint on this column.</summary>
        Public ReadOnly Property DRIDefault As DRIDefault
            Get
                If mDRIDefault Is Nothing Then mDRIDefault = New DRIDefault(Me)
                Return mDRIDefault
            End Get
        End Property
    End Class

    Public Class DRIDefault
        Private ReadOnly mColumn As Column

        Friend Sub New(ByVal column As Column)
            mColumn = column
        End Sub

        Friend ReadOnly Property Column As Column
            Get
                Return mColumn
            End Get
        End Property

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class Checks
        Private ReadOnly mTable As Table

        Friend Sub New(ByVal table As Table)
            mTable = table
        End Sub

        Friend ReadOnly Property Table As Table
            Get
                Return mTable
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String) As Check
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class Check
        Private ReadOnly mTable As Table
        Private ReadOnly mName As String

        Friend Sub New(ByVal table As Table, ByVal name As String)
            mTable = table
            mName = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Friend ReadOnly Property Table As Table
            Get
                Return mTable
            End Get
        End Property

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class Keys
        Private ReadOnly mTable As Table

        Friend Sub New(ByVal table As Table)
            mTable = table
        End Sub

        Friend ReadOnly Property Table As Table
            Get
                Return mTable
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String) As Key
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    ''' <summary>A PRIMARY KEY, UNIQUE or FOREIGN KEY constraint of a table.</summary>
    Public Class Key
        Private ReadOnly mTable As Table
        Private ReadOnly mName As String

        Friend Sub New(ByVal table As Table, ByVal name As String)
            mTable = table
            mName = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Friend ReadOnly Property Table As Table
            Get
                Return mTable
            End Get
        End Property

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Throw New NotImplementedException()
        End Function
    End Class

#End Region

#Region "Views, procedures, functions"

    Public Class Views
        Private ReadOnly mDatabase As Database

        Friend Sub New(ByVal database As Database)
            mDatabase = database
        End Sub

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String, Optional ByVal Owner As String = Nothing) As View
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class View
        Private ReadOnly mDatabase As Database
        Private ReadOnly mName As String
        Private ReadOnly mOwner As String

        Friend Sub New(ByVal database As Database, ByVal name As String, ByVal owner As String)
            mDatabase = database
            mName = name
            mOwner = owner
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Owner As String
            Get
                Return mOwner
            End Get
        End Property

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class StoredProcedures
        Private ReadOnly mDatabase As Database

        Friend Sub New(ByVal database As Database)
            mDatabase = database
        End Sub

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String, Optional ByVal Owner As String = Nothing) As StoredProcedure
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class StoredProcedure
        Private ReadOnly mDatabase As Database
        Private ReadOnly mName As String
        Private ReadOnly mOwner As String

        Friend Sub New(ByVal database As Database, ByVal name As String, ByVal owner As String)
            mDatabase = database
            mName = name
            mOwner = owner
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Owner As String
            Get
                Return mOwner
            End Get
        End Property

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class UserDefinedFunctions
        Private ReadOnly mDatabase As Database2

        Friend Sub New(ByVal database As Database2)
            mDatabase = database
        End Sub

        Friend ReadOnly Property Database As Database2
            Get
                Return mDatabase
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String, Optional ByVal Owner As String = Nothing) As UserDefinedFunction
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class UserDefinedFunction
        Private ReadOnly mDatabase As Database2
        Private ReadOnly mName As String
        Private ReadOnly mOwner As String

        Friend Sub New(ByVal database As Database2, ByVal name As String, ByVal owner As String)
            mDatabase = database
            mName = name
            mOwner = owner
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Owner As String
            Get
                Return mOwner
            End Get
        End Property

        Friend ReadOnly Property Database As Database2
            Get
                Return mDatabase
            End Get
        End Property

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Throw New NotImplementedException()
        End Function
    End Class

#End Region

#Region "Defaults, rules, user-defined data types (bindable objects)"

    ''' <summary>The bound defaults (CREATE DEFAULT objects) of a database.</summary>
    Public Class Defaults
        Implements IEnumerable

        Private ReadOnly mDatabase As Database

        Friend Sub New(ByVal database As Database)
            mDatabase = database
        End Sub

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String, Optional ByVal Owner As String = Nothing) As [Default]
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class [Default]
        Private ReadOnly mDatabase As Database
        Private ReadOnly mName As String
        Private ReadOnly mOwner As String

        Friend Sub New(ByVal database As Database, ByVal name As String, ByVal owner As String)
            mDatabase = database
            mName = name
            mOwner = owner
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Owner As String
            Get
                Return mOwner
            End Get
        End Property

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>The table columns this default is bound to (Column objects).</summary>
        Public Function ListBoundColumns() As SQLObjectList
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class Rules
        Implements IEnumerable

        Private ReadOnly mDatabase As Database

        Friend Sub New(ByVal database As Database)
            mDatabase = database
        End Sub

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String, Optional ByVal Owner As String = Nothing) As Rule
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class Rule
        Private ReadOnly mDatabase As Database
        Private ReadOnly mName As String
        Private ReadOnly mOwner As String

        Friend Sub New(ByVal database As Database, ByVal name As String, ByVal owner As String)
            mDatabase = database
            mName = name
            mOwner = owner
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Owner As String
            Get
                Return mOwner
            End Get
        End Property

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>The table columns this rule is bound to (Column objects).</summary>
        Public Function ListBoundColumns() As SQLObjectList
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class UserDefinedDatatypes
        Implements IEnumerable

        Private ReadOnly mDatabase As Database

        Friend Sub New(ByVal database As Database)
            mDatabase = database
        End Sub

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class UserDefinedDatatype
        Private ReadOnly mDatabase As Database
        Private ReadOnly mName As String
        Private ReadOnly mOwner As String

        Friend Sub New(ByVal database As Database, ByVal name As String, ByVal owner As String)
            mDatabase = database
            mName = name
            mOwner = owner
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Owner As String
            Get
                Return mOwner
            End Get
        End Property

        Friend ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        Public Function Script(Optional ByVal ScriptType As SQLDMO_SCRIPT_TYPE = SQLDMO_SCRIPT_TYPE.SQLDMOScript_Default,
                               Optional ByVal ScriptFilePath As String = Nothing,
                               Optional ByVal Script2Type As SQLDMO_SCRIPT2_TYPE = SQLDMO_SCRIPT2_TYPE.SQLDMOScript2_Default) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>The table columns declared with this type (Column objects).</summary>
        Public Function ListBoundColumns() As SQLObjectList
            Throw New NotImplementedException()
        End Function
    End Class

#End Region

End Namespace
