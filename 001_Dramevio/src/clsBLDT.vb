' Collects SQL Server blocking records in a table of eight string columns, writes the table out as
' XML and can turn that XML into HTML through an XSLT stylesheet. The constructor builds the table
' inside a dataset. LoadTable adds or updates one row at a time, keyed on all eight values, and
' keeps DataTableRowCount current. Both WriteOutXML overloads check their input and hand off to
' WriteXmlToFile. That method names a file under the XMLHold folder beneath sAppPAth and, when
' iHTMLout is zero, passes the file to ConvertToHTML. Exceptions are caught and passed to
' ErrHandler instead of being thrown back to callers, apart from those ConvertToHTML does not
' catch.
Imports System.Data
Imports System.Data.SqlClient
Imports System
Imports System.Type
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.XPath
Imports System.IO
Imports System.Text

Public Class clsBLDT
    Implements IDisposable

    Private dt As DataTable
    Private ds As DataSet
    Private mNewFileName As String = String.Empty
    Private mTableRowCount As Integer = 0
    Private mRowNum As Integer = 0
    Private iHout As Integer = 0


#Region " Add Properties "
    ''' <summary>
    ''' Zero, the default, makes WriteXmlToFile also produce an HTML copy; any other value skips
    ''' that step.
    ''' </summary>
    Public Property iHTMLout() As Integer
        Get
            Return iHout
        End Get
        Set(ByVal Value As Integer)
            iHout = Value
        End Set
    End Property
    Public Property RowNumber() As Integer
        Get
            Return mRowNum
        End Get
        Set(ByVal Value As Integer)
            mRowNum = Value

        End Set
    End Property

    ''' <summary>
    ''' LoadTable sets this after each load, and ClearTable does not reset it, so after a clear it
    ''' keeps the last count until the next load.
    ''' </summary>
    Public Property DataTableRowCount() As Integer
        Get
            Return mTableRowCount
        End Get
        Set(ByVal Value As Integer)
            mTableRowCount = Value

        End Set
    End Property

    ''' <summary>
    ''' ConvertToHTML sets this to the path of the HTML file it writes.
    ''' </summary>
    Public Property NewHTMLfileName() As String
        Get
            Return mNewFileName
        End Get
        Set(ByVal Value As String)
            mNewFileName = Value
        End Set
    End Property
#End Region

#Region " File Names "
    ''' <summary>
    ''' Builds "TitlePath~date~time.xml" from the current culture's short date and time. Commas,
    ''' colons and lowercase d and y are removed, and slashes, backslashes and spaces become tildes.
    ''' For example, a short time of "9:05 AM" becomes "905~AM". The name changes only once a
    ''' minute, so two writes with the same title in the same minute get the same file name.
    ''' </summary>
    Private Shared Function GenerateFileDateName(ByVal TitlePath As String) As String
        Try
            Dim s1 As String = Now.ToShortDateString
            Dim s2 As String = " "
            Dim NameDate As String = Replace(s1 & s2 & Now.ToShortTimeString, ",", "")

            NameDate = Replace(NameDate, ":", "")
            NameDate = Replace(NameDate, "d", "")
            NameDate = Replace(NameDate, "y", "")
            NameDate = Replace(NameDate, "/", "~")
            NameDate = Replace(NameDate, "\", "~")
            NameDate = Replace(NameDate, " ", "~")
            Dim FileName As String = TitlePath & "~" & NameDate & ".xml"

            Return FileName
        Catch ex As System.Exception
            If Err.Number Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Return String.Empty
        End Try
    End Function

#End Region

#Region " build DT "
    Private Sub CreateNew_BLDT()
        Try
            dt = New DataTable()
            ds = New DataSet("blx")
            ' The table that is used lives inside ds, so the XML written from ds nests each row's
            ' elements under "dtx" within a "blx" root.
            dt = ds.Tables.Add("dtx")

            ' Keeps the eight-column key below enforced for every row added.
            ds.EnforceConstraints = True

            With dt
                .Columns.Add("LoadDate", Type.GetType("System.String"))
                .Columns.Add("SQLServer", Type.GetType("System.String"))
                .Columns.Add("BlockedSPID", Type.GetType("System.String"))
                .Columns.Add("BlockedSPIDSQL", Type.GetType("System.String"))

                .Columns.Add("BlockingSPID", Type.GetType("System.String"))
                .Columns.Add("BlockingSPIDSQL", Type.GetType("System.String"))

                .Columns.Add("WaitTime", Type.GetType("System.String"))
                .Columns.Add("Threshold", Type.GetType("System.String"))

            End With

            ' Every column is part of the key, so a row equal to an existing one in all eight
            ' values is not added again, and no key column may hold a null.
            Dim pk(8) As DataColumn
            pk(0) = dt.Columns("LoadDate")
            pk(1) = dt.Columns("SQLServer")
            pk(2) = dt.Columns("BlockedSPID")
            pk(3) = dt.Columns("BlockedSPIDSQL")
            pk(4) = dt.Columns("BlockingSPID")
            pk(5) = dt.Columns("BlockingSPIDSQL")
            pk(6) = dt.Columns("WaitTime")
            pk(7) = dt.Columns("Threshold")
            dt.PrimaryKey = pk

        Catch ex As System.Exception
            If Err.Number Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try

    End Sub
#End Region

#Region " Implements IDisposable "
    Private component As System.ComponentModel.Component

    ' Track whether Dispose has been called.
    Private disposed As Boolean = False

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' With disposing True it releases the component, table and dataset once; later calls skip all
    ''' of that.
    ''' </summary>
    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called.
        If Not Me.disposed Then
            ' If disposing equals true, Dispose all managed
            ' and unmanaged resources.
            If disposing Then
                ' Dispose managed resources.
                If Not (component Is Nothing) Then
                    component.Dispose()
                End If
                If Not (dt Is Nothing) Then
                    dt.Dispose()
                End If
                If Not (ds Is Nothing) Then
                    ds.Dispose()
                End If
            End If
            ' Release unmanaged resources. If disposing is false,
            ' only the following code is executed.

        End If
        ' Set on either path so a second call, including one from a finalizer, does nothing.
        Me.disposed = True
    End Sub

    ''' <summary>
    ''' Building the table here lets LoadTable and ClearTable use dt straight after construction.
    ''' </summary>
    Public Sub New()
        CreateNew_BLDT()
    End Sub

#End Region

#Region " Methods "
    ''' <summary>
    ''' Removes all rows but keeps the columns and key.
    ''' </summary>
    Public Sub ClearTable()

        dt.Clear()

    End Sub

    Public Sub ConvertToHTML(ByVal path2XMLfile As String)
        Try
            ' The message box stops the run before any output name is set.
            If File.Exists(path2XMLfile) = False Then MsgBox("File not found", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString) : Exit Sub
            ' Replace is case-sensitive and swaps every ".xml", so "Report~905~AM.xml" becomes
            ' "Report~905~AM.html".
            mNewFileName = Replace(path2XMLfile, ".xml", ".html")

            Dim xlstTransform As New System.Xml.Xsl.XslCompiledTransform

            ' The stylesheet is read from the includes folder beneath sAppPAth on every call.
            xlstTransform.Load(sAppPAth & "\includes\wtbl.xslt")
            xlstTransform.Transform(path2XMLfile, mNewFileName)

        Catch ex As System.Xml.XmlException
            If Err.Number Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' mFilename is a title, not a full path; the file goes in XMLHold with a time-stamped name,
    ''' and FileMode.Create overwrites a file of the same name.
    ''' </summary>
    Public Sub WriteXmlToFile(ByVal dsx As DataSet, ByVal mFilename As String)
        Dim fs As FileStream = Nothing
        Dim xWriter As XmlTextWriter = Nothing
        Try
            If dsx Is Nothing OrElse mFilename Is Nothing OrElse mFilename.Length = 0 Then
                MsgBox("Object is empty", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                Exit Sub
            End If

            Dim fileWrite As String = sAppPAth & "\XMLHold\" & GenerateFileDateName(mFilename)
            fs = New FileStream(fileWrite, FileMode.Create)

            ' The XML is written as UTF-16.
            xWriter = New XmlTextWriter(fs, Encoding.Unicode)

            ' Without the schema, only the row data is written.
            dsx.WriteXml(xWriter, XmlWriteMode.IgnoreSchema)
            ' Closing the writer also closes fs, so the file is complete and released before the
            ' transform reads it.
            xWriter.Close()
            If Not xWriter Is Nothing Then
                xWriter = Nothing
            End If
            If iHout = 0 Then ConvertToHTML(fileWrite)
        Catch ex As Exception
            If Err.Number Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            ' A failed write still releases the file.
            If Not xWriter Is Nothing Then xWriter.Close()
            If Not fs Is Nothing Then fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the dataset passed in, not this instance's own.
    ''' </summary>
    Public Sub WriteOutXML(ByVal ds As DataSet, ByVal path As String)
        Try

            If ds Is Nothing OrElse path Is Nothing OrElse path.Length = 0 Then
                MsgBox("Object is empty", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                Exit Sub
            End If
            WriteXmlToFile(ds, path)
        Catch ex As Exception
            If Err.Number Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Writes this instance's dataset, and only when path names a file that exists; path is then
    ''' passed on as the title for the new file name.
    ''' </summary>
    Public Sub WriteOutXML(ByVal path As String)
        Try
            If File.Exists(path) = False Then MsgBox("File not found", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString) : Exit Sub
            WriteXmlToFile(ds, path)
        Catch ex As Exception
            If Err.Number Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try

    End Sub

    Public Sub LoadTable(ByVal dtx As String, ByVal srv As String, ByVal blocked As String, ByVal blockedsql As String, ByVal blocker As String, ByVal blockersql As String, ByVal wt As String, ByVal t As String)

        Try
            If dtx Is Nothing OrElse dtx.Length = 0 Then
                ' Only an empty or missing LoadDate is turned away, with code 38; the other seven
                ' values are not checked.
                ErrHandler(38, "clsBLDT.LoadTable.dtx=null", System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
                Exit Sub
            End If

            Dim dtRow As DataRow
            ' The new row is only a holder for the values; its ItemArray is loaded and the row
            ' itself is never added.
            dtRow = dt.NewRow()

            'declare begin load
            dt.BeginLoadData()

            dtRow("LoadDate") = dtx

            dtRow("SQLServer") = srv
            dtRow("BlockedSPID") = blocked
            dtRow("BlockedSPIDSQL") = blockedsql

            dtRow("BlockingSPID") = blocker
            dtRow("BlockingSPIDSQL") = blockersql

            dtRow("WaitTime") = wt
            dtRow("Threshold") = t

            ' A row with the same key is updated in place rather than added a second time.
            dt.LoadDataRow(dtRow.ItemArray, True)
            dt.EndLoadData()
            ' Loading the same eight values twice leaves a count of 1, because the second load
            ' finds the existing key.
            mTableRowCount = dt.Rows.Count

        Catch ex As Exception
            If Err.Number Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
        End Try

    End Sub
#End Region

End Class
