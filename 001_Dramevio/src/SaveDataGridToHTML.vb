' Writes the rows of a grid, a table or a data set to an HTML report file under the application's
' temp folder, and can then open that file. Each public overload removes colons from the file
' name, creates the file, asks the matching report builder for the page text, and writes it out.
' Each report builder clears the module's one shared StringBuilder, appends the page head and
' title, and lets a table builder append the rows into that same builder. It then closes the table
' and the page and returns all of the text. Because every builder writes into the same
' StringBuilder, report calls must run one at a time.
Imports System.Text
Imports System.Globalization
Imports System.IO
Imports System.Net

Module SaveDataGridToHTML
    ''' <summary>
    ''' Shared page buffer for the whole module. ClearStringBuilder empties it at the start of each
    ''' report, the report and table functions append to it, and the report function reads it out at
    ''' the end.
    ''' </summary>
    Dim sBuilder As New StringBuilder



    ''' <summary>
    ''' Empties the shared buffer so a new report does not carry text from the previous one.
    ''' Removing Length characters from index 0 leaves the buffer's capacity in place for the next
    ''' report.
    ''' </summary>
    Private Sub ClearStringBuilder()
        Try

            If sBuilder.Length > 0 Then
                sBuilder.Remove(0, sBuilder.Length)
            Else



            End If
        Catch ex As Exception
            ' In a Catch block VB fills Err from the caught exception, so the handler receives
            ' that error number, the message and this method's name.
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())

        End Try

    End Sub


    Friend Sub SaveDataGridContentsToHTMLNew(ByVal dg As DataGridView, ByVal fn As String, ByVal reportname As String, ByVal Show As Boolean)
        ' Each of these checks only shows a message box and does not leave the method, so the Try
        ' block still runs with that argument.
        If dg Is Nothing Then MsgBox("Input Param is Null " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString(), MsgBoxStyle.Exclamation, "Null Value")

        ' In VB, comparing a string to Nothing is also True for "", so an empty file name or
        ' report name shows the same message.
        If fn = Nothing Then MsgBox("Input Param is Null " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString(), MsgBoxStyle.Exclamation, "Null Value")
        If reportname = Nothing Then MsgBox("Input Param is Null " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString(), MsgBoxStyle.Exclamation, "Null Value")
        Dim fs As IO.FileStream = Nothing
        Dim sWriter As IO.StreamWriter = Nothing
        Try

            ' Removes colons so that a time in the name cannot form an invalid path. For example,
            ' "Report 10:30.html" becomes "Report 1030.html".
            fn = Replace(fn, ":", "")

            ' FileMode.Create makes a new file or overwrites an existing one with the same name,
            ' so a repeated report replaces the earlier file.
            fs = New IO.FileStream(sAppPAth & My.Settings.tempfolderpath & "\" & fn, FileMode.Create)
            sWriter = New IO.StreamWriter(fs)
            ' With AutoFlush set, each Write goes straight to the stream instead of waiting in the
            ' writer's buffer.
            sWriter.AutoFlush = True

            ' If building the report fails, the builder returns String.Empty, and the file is then
            ' created with no content.
            sWriter.Write(SavedHtmlReportNew(reportname, dg))

            ' The writer and stream are closed before the file is opened, so the whole page is on
            ' disk when it is shown. The Finally block closes them again, and closing an already
            ' closed stream or writer does nothing.
            If Not sWriter Is Nothing Then sWriter.Close()
            If Not fs Is Nothing Then fs.Close()

            If Show = True Then

                ' The URL uses the same folder and colon-free name as the file just written, so it
                ' points at that file.
                Dim str As String = "file:///" & sAppPAth & My.Settings.tempfolderpath & "\" & fn
                ProcessOpen(str)

            End If


        Catch lfexc As System.IO.FileLoadException


            ' FileLoadException derives from IOException, so its handler has to come before the
            ' IOException handler or it would never be reached.
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, lfexc.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
        Catch ioexc As IOException


            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ioexc.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
        Catch generalexc As Exception

            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, generalexc.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())

        Finally
            ' A failed write still releases the file.
            If Not sWriter Is Nothing Then sWriter.Close()
            If Not fs Is Nothing Then fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' DataTable overload. It follows the same steps as the grid overload, including colon removal,
    ''' overwrite, close before open and error routing, but builds the report from the table itself.
    ''' </summary>
    Friend Sub SaveDataGridContentsToHTMLNew(ByVal dt As DataTable, ByVal fn As String, ByVal reportname As String, ByVal Show As Boolean)
        If dt Is Nothing Then MsgBox("Input Param is Null " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString(), MsgBoxStyle.Exclamation, "Null Value")

        If fn = Nothing Then MsgBox("Input Param is Null " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString(), MsgBoxStyle.Exclamation, "Null Value")
        If reportname = Nothing Then MsgBox("Input Param is Null " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString(), MsgBoxStyle.Exclamation, "Null Value")
        Dim fs As IO.FileStream = Nothing
        Dim sWriter As IO.StreamWriter = Nothing
        Try

            fn = Replace(fn, ":", "")

            fs = New IO.FileStream(sAppPAth & My.Settings.tempfolderpath & "\" & fn, FileMode.Create)
            sWriter = New IO.StreamWriter(fs)
            sWriter.AutoFlush = True

            ' The table builder disposes the table it receives, so the caller's table should not
            ' be used after this call.
            sWriter.Write(SavedHtmlReportNew(reportname, dt))

            If Not sWriter Is Nothing Then sWriter.Close()
            If Not fs Is Nothing Then fs.Close()

            If Show = True Then

                Dim str As String = "file:///" & sAppPAth & My.Settings.tempfolderpath & "\" & fn
                ProcessOpen(str)

            End If


        Catch lfexc As System.IO.FileLoadException


            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, lfexc.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
        Catch ioexc As IOException


            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ioexc.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
        Catch generalexc As Exception

            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, generalexc.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())

        Finally
            ' A failed write still releases the file.
            If Not sWriter Is Nothing Then sWriter.Close()
            If Not fs Is Nothing Then fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' DataSet overload. It follows the same steps as the other two overloads, and only the set's
    ''' first table appears in the report.
    ''' </summary>
    Friend Sub SaveDataGridContentsToHTMLNew(ByVal ds As DataSet, ByVal fn As String, ByVal reportname As String, ByVal Show As Boolean)
        If ds Is Nothing Then MsgBox("Input Param is Null " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString(), MsgBoxStyle.Exclamation, "Null Value")

        If fn = Nothing Then MsgBox("Input Param is Null " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString(), MsgBoxStyle.Exclamation, "Null Value")
        If reportname = Nothing Then MsgBox("Input Param is Null " & System.Reflection.MethodBase.GetCurrentMethod().Name.ToString(), MsgBoxStyle.Exclamation, "Null Value")
        Dim fs As IO.FileStream = Nothing
        Dim sWriter As IO.StreamWriter = Nothing
        Try

            fn = Replace(fn, ":", "")

            fs = New IO.FileStream(sAppPAth & My.Settings.tempfolderpath & "\" & fn, FileMode.Create)
            sWriter = New IO.StreamWriter(fs)
            sWriter.AutoFlush = True

            sWriter.Write(SavedHtmlReportNew(reportname, ds))

            If Not sWriter Is Nothing Then sWriter.Close()
            If Not fs Is Nothing Then fs.Close()

            If Show = True Then

                Dim str As String = "file:///" & sAppPAth & My.Settings.tempfolderpath & "\" & fn
                ProcessOpen(str)

            End If


        Catch lfexc As System.IO.FileLoadException


            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, lfexc.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
        Catch ioexc As IOException


            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ioexc.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
        Catch generalexc As Exception

            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, generalexc.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())

        Finally
            ' A failed write still releases the file.
            If Not sWriter Is Nothing Then sWriter.Close()
            If Not fs Is Nothing Then fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the full page text for a grid. It clears the shared buffer, appends the head and a
    ''' bold title line, lets the table builder append the rows, and closes the table and page. Any
    ''' exception in these steps makes the result String.Empty.
    ''' </summary>
    Private Function SavedHtmlReportNew(ByVal rptname As String, ByVal dg As DataGridView) As String

        Try
            ' This must run first, or the new page would follow the previous report's text in the
            ' buffer.
            ClearStringBuilder()

            sBuilder.Append("<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN > ")
            sBuilder.Append("<html>")
            sBuilder.Append("<head>")
            ' The report name is HTML-encoded so that characters like < or & cannot break the
            ' markup. For example, "A&B" becomes "A&amp;B".
            sBuilder.Append("<title>" & WebUtility.HtmlEncode(rptname) & "</title>")
            sBuilder.Append("<meta http-equiv=Content-Type content=text/html> ")
            sBuilder.Append("</head>")
            sBuilder.Append("<body>")
            ' The visible title line repeats the encoded report name in a bold Arial font.
            sBuilder.Append("<p><font face=Arial, Helvetica, sans-serif><strong><font size=3>" & WebUtility.HtmlEncode(rptname) & "</font></strong><br>")
            sBuilder.Append("</font></font></p>")

            ' The table builder's return value is ignored. Its effect is what it appends to the
            ' shared buffer, starting with the opening table tag.
            SavedHtmlTableNew(dg)
            ' The closing tag is added here because the table builder opens the table but never
            ' closes it.
            sBuilder.Append("</table>")

            sBuilder.Append("</body>")
            sBuilder.Append("</html>")

            ' The result is the buffer's whole content: head, title, table and page end, in append
            ' order.
            SavedHtmlReportNew = sBuilder.ToString()

        Catch ioex As System.IO.IOException
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ioex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            ' An empty string returned here makes the caller write an empty file.
            SavedHtmlReportNew = String.Empty
        Catch ex As Exception
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            SavedHtmlReportNew = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' DataTable version of the page builder. Apart from passing the table to its own table
    ''' builder, it appends the same markup in the same order.
    ''' </summary>
    Private Function SavedHtmlReportNew(ByVal rptname As String, ByVal dt As DataTable) As String

        Try
            ClearStringBuilder()

            sBuilder.Append("<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN > ")
            sBuilder.Append("<html>")
            sBuilder.Append("<head>")
            sBuilder.Append("<title>" & WebUtility.HtmlEncode(rptname) & "</title>")
            sBuilder.Append("<meta http-equiv=Content-Type content=text/html> ")
            sBuilder.Append("</head>")
            sBuilder.Append("<body>")
            sBuilder.Append("<p><font face=Arial, Helvetica, sans-serif><strong><font size=3>" & WebUtility.HtmlEncode(rptname) & "</font></strong><br>")
            sBuilder.Append("</font></font></p>")

            SavedHtmlTableNew(dt)
            sBuilder.Append("</table>")

            sBuilder.Append("</body>")
            sBuilder.Append("</html>")

            SavedHtmlReportNew = sBuilder.ToString()

        Catch ioex As System.IO.IOException
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ioex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            SavedHtmlReportNew = String.Empty
        Catch ex As Exception
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            SavedHtmlReportNew = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' DataSet version of the page builder. It differs from the other two only in passing the set
    ''' to its own table builder.
    ''' </summary>
    Private Function SavedHtmlReportNew(ByVal rptname As String, ByVal ds As DataSet) As String

        Try
            ClearStringBuilder()

            sBuilder.Append("<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN > ")
            sBuilder.Append("<html>")
            sBuilder.Append("<head>")
            sBuilder.Append("<title>" & WebUtility.HtmlEncode(rptname) & "</title>")
            sBuilder.Append("<meta http-equiv=Content-Type content=text/html> ")
            sBuilder.Append("</head>")
            sBuilder.Append("<body>")
            sBuilder.Append("<p><font face=Arial, Helvetica, sans-serif><strong><font size=3>" & WebUtility.HtmlEncode(rptname) & "</font></strong><br>")
            sBuilder.Append("</font></font></p>")

            SavedHtmlTableNew(ds)
            sBuilder.Append("</table>")

            sBuilder.Append("</body>")
            sBuilder.Append("</html>")

            SavedHtmlReportNew = sBuilder.ToString()

        Catch ioex As System.IO.IOException
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ioex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            SavedHtmlReportNew = String.Empty
        Catch ex As Exception
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            SavedHtmlReportNew = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Appends an opening table tag, one header row and one row per data row to the shared buffer.
    ''' The cells come from the first table of the grid's data source.
    ''' </summary>
    Private Function SavedHtmlTableNew(ByVal dg As DataGridView) As String
        Dim ds As New DataSet
        ds.Locale = New CultureInfo("en-US", False)
        ' The grid's DataSource is a DataSet, or a BindingSource whose rows as shown (User
        ' Connections) are copied into the DataSet created above. Any other source makes the cast
        ' fail, the catch below returns String.Empty, and the file is written empty.
        If TypeOf dg.DataSource Is BindingSource Then ds.Tables.Add(CType(CType(dg.DataSource, BindingSource).List, DataView).ToTable()) Else ds = CType(dg.DataSource, DataSet)

        Dim myRow As DataRow = Nothing
        Dim myColumn As DataColumn = Nothing
        Try

            sBuilder.Append("<table width=100% border=1 cellspacing=0 bordercolor=#000000>")

            ' This loop runs at most once because of the Exit For below, so the header is written
            ' once, before the data rows. A table with zero rows gets no header row, only the
            ' opening table tag.
            For Each myRow In ds.Tables(0).Rows

                sBuilder.Append("<tr>")

                For Each myColumn In ds.Tables(0).Columns

                    ' Each header cell shows the column's ToString text, HTML-encoded, on a
                    ' colored background.
                    sBuilder.Append("<td vAlign=top align=left bgcolor=E1C668><strong><font size=2 face=Arial, Helvetica, sans-serif>" & WebUtility.HtmlEncode(myColumn.ToString()) & "</font></strong></td>")

                Next

                sBuilder.Append("</tr>")

                Exit For

            Next

            Dim strValue As String = String.Empty

            ' Data rows are written in the table's row order, and each row holds one cell per
            ' column in column order.
            For Each myRow In ds.Tables(0).Rows

                sBuilder.Append("<tr>")

                For Each myColumn In ds.Tables(0).Columns

                    strValue = String.Empty
                    ' A DBNull cell converts to "", so a null cell and an empty string are treated
                    ' the same.
                    strValue = myRow(myColumn).ToString()


                    ' An empty value is shown as "_" so the cell still holds text. For example, a
                    ' null cell appears as "_", while "0" stays "0".
                    If Len(strValue) = 0 Then
                        strValue = "_"

                    Else
                        strValue = strValue

                    End If

                    ' Cell text is HTML-encoded, so a value such as "a<b" appears as text and does
                    ' not become markup.
                    sBuilder.Append("<td vAlign=top bordercolor=#D6D2D2 align=left><font size=2 face=Arial, Helvetica, sans-serif>" & WebUtility.HtmlEncode(strValue) & "</font></td>")
                Next

                sBuilder.Append("</tr>")


            Next

            ' The DataSet used for the rows is disposed here, and in the Else branch above that is
            ' the grid's own data source.
            If Not ds Is Nothing Then
                ds.Dispose()
            End If

            If Not myRow Is Nothing Then
                myRow = Nothing
            End If

            If Not myColumn Is Nothing Then
                myColumn.Dispose()
            End If

            ' The return value is the whole buffer so far, including the page head appended by the
            ' caller, not just the table.
            SavedHtmlTableNew = sBuilder.ToString()

        Catch ioex As System.IO.IOException
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ioex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            SavedHtmlTableNew = String.Empty
        Catch ex As Exception
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            SavedHtmlTableNew = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' DataTable version of the table builder. It writes the header and rows from the table
    ''' directly, and takes over the table by disposing it when done.
    ''' </summary>
    Private Function SavedHtmlTableNew(ByVal dt As DataTable) As String

        ' This line is outside the Try, so a Nothing table throws to the page builder, which then
        ' returns String.Empty.
        dt.Locale = New CultureInfo("en-US", False)

        Dim myRow As DataRow = Nothing
        Dim myColumn As DataColumn = Nothing
        Try

            sBuilder.Append("<table width=100% border=1 cellspacing=0 bordercolor=#000000>")

            For Each myRow In dt.Rows

                sBuilder.Append("<tr>")

                For Each myColumn In dt.Columns

                    sBuilder.Append("<td vAlign=top align=left bgcolor=E1C668><strong><font size=2 face=Arial, Helvetica, sans-serif>" & WebUtility.HtmlEncode(myColumn.ToString()) & "</font></strong></td>")

                Next

                sBuilder.Append("</tr>")

                ' Ends the loop after the first row so the header row is written once. A table
                ' with no rows gets no header.
                Exit For

            Next

            Dim strValue As String = String.Empty

            For Each myRow In dt.Rows

                sBuilder.Append("<tr>")

                For Each myColumn In dt.Columns

                    strValue = String.Empty
                    strValue = myRow(myColumn).ToString()


                    ' Empty values, including nulls, become "_" here just as in the grid version.
                    If Len(strValue) = 0 Then
                        strValue = "_"

                    Else
                        strValue = strValue

                    End If

                    sBuilder.Append("<td vAlign=top bordercolor=#D6D2D2 align=left><font size=2 face=Arial, Helvetica, sans-serif>" & WebUtility.HtmlEncode(strValue) & "</font></td>")
                Next

                sBuilder.Append("</tr>")


            Next

            ' The caller's table is disposed here after its rows have been written.
            If Not dt Is Nothing Then
                dt.Dispose()
            End If

            If Not myRow Is Nothing Then
                myRow = Nothing
            End If

            If Not myColumn Is Nothing Then
                myColumn.Dispose()
            End If

            SavedHtmlTableNew = sBuilder.ToString()

        Catch ioex As System.IO.IOException
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ioex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            SavedHtmlTableNew = String.Empty
        Catch ex As Exception
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            SavedHtmlTableNew = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' DataSet version of the table builder. It reads only Tables(0) and disposes the set when
    ''' done.
    ''' </summary>
    Private Function SavedHtmlTableNew(ByVal ds As DataSet) As String

        ' A Nothing set throws here, outside the Try, so the page builder returns String.Empty
        ' instead.
        ds.Locale = New CultureInfo("en-US", False)

        Dim myRow As DataRow = Nothing
        Dim myColumn As DataColumn = Nothing
        Try

            sBuilder.Append("<table width=100% border=1 cellspacing=0 bordercolor=#000000>")

            ' A set with no tables throws at Tables(0) after the opening table tag has been
            ' appended. The catch returns String.Empty, and the page then contains only an empty
            ' table.
            For Each myRow In ds.Tables(0).Rows

                sBuilder.Append("<tr>")

                For Each myColumn In ds.Tables(0).Columns

                    sBuilder.Append("<td vAlign=top align=left bgcolor=E1C668><strong><font size=2 face=Arial, Helvetica, sans-serif>" & WebUtility.HtmlEncode(myColumn.ToString()) & "</font></strong></td>")

                Next

                sBuilder.Append("</tr>")

                Exit For

            Next

            Dim strValue As String = String.Empty

            ' Each row of the first table becomes one table row, with one encoded cell per column.
            For Each myRow In ds.Tables(0).Rows

                sBuilder.Append("<tr>")

                For Each myColumn In ds.Tables(0).Columns

                    strValue = String.Empty
                    strValue = myRow(myColumn).ToString()


                    ' The same "_" placeholder rule applies: a cell that converts to "" is written
                    ' as "_".
                    If Len(strValue) = 0 Then
                        strValue = "_"

                    Else
                        strValue = strValue

                    End If

                    sBuilder.Append("<td vAlign=top bordercolor=#D6D2D2 align=left><font size=2 face=Arial, Helvetica, sans-serif>" & WebUtility.HtmlEncode(strValue) & "</font></td>")
                Next

                sBuilder.Append("</tr>")


            Next

            ' The caller's DataSet is disposed here, so it belongs to this function after the
            ' call.
            If Not ds Is Nothing Then
                ds.Dispose()
            End If

            If Not myRow Is Nothing Then
                myRow = Nothing
            End If

            If Not myColumn Is Nothing Then
                myColumn.Dispose()
            End If

            ' The return value is the whole shared buffer, not just this table, and the page
            ' builder ignores it.
            SavedHtmlTableNew = sBuilder.ToString()

        Catch ioex As System.IO.IOException
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ioex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            ' Whatever had already been appended before the failure stays in the shared buffer,
            ' and the page builder still closes the table and the page after it.
            SavedHtmlTableNew = String.Empty
        Catch ex As Exception
            If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name.ToString())
            SavedHtmlTableNew = String.Empty
        End Try
    End Function

End Module
