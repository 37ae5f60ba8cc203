Module mJobOverlap

    ' The start and end times are stored as text in this format and parsed back with it.
    Private Const TimeFormat As String = "MM/dd/yyyy HH:mm:ss"

    Friend Function LoadRawDS(ByVal mDate As String) As DataSet
        Try

            'first create a datatable then import it
            Dim datTable As New DataTable("jobdetail")
            Dim objcol As DataColumn
            objcol = New DataColumn("ID")
            objcol.AllowDBNull = False
            objcol.AutoIncrementStep = 1
            objcol.AutoIncrement = True
            objcol.AutoIncrementSeed = 1
            objcol.DataType = System.Type.GetType("System.Int32")
            datTable.Columns.Add(objcol)

            'Add a column for each filed of the query
            objcol = New DataColumn("Job")
            objcol.AllowDBNull = False
            objcol.DataType = System.Type.GetType("System.String")
            datTable.Columns.Add(objcol)

            objcol = New DataColumn("StartTime")
            objcol.AllowDBNull = False
            objcol.DataType = System.Type.GetType("System.String")
            datTable.Columns.Add(objcol)

            objcol = New DataColumn("EndTime")
            objcol.AllowDBNull = False
            objcol.DataType = System.Type.GetType("System.String")
            datTable.Columns.Add(objcol)

            objcol = New DataColumn("Overlapped Job Number")
            objcol.AllowDBNull = False
            objcol.DataType = System.Type.GetType("System.String")
            datTable.Columns.Add(objcol)

            Dim myDS As DataSet = Common.QueryString("jobdetail", mScripts.OverlappingJobs(Replace(mDate, "\", "/")), "msdb", 30)

            'solving run date,run duration and run time problems
            'convert the runduration to second then add it to runtime
            Dim myStartDate As Date
            Dim MyStarttime As String
            Dim startDateTime As Date
            Dim endDateTime As Date
            Dim newRow As DataRow
            For Each objRow As DataRow In myDS.Tables(0).Rows
                ' Keeps only the date part so the run time can be appended to it.
                myStartDate = CDate(objRow("Run Date")).Date
                MyStarttime = CStr(objRow("Run Time"))
                'Now we have startdate and starttime and we can calculate start and end time using run duration.


                startDateTime = CDate(CStr(myStartDate) & " " & MyStarttime)
                endDateTime = startDateTime
                Dim arrDuration As Array
                ' Run Duration must have three colon-separated parts, hours:minutes:seconds;
                ' "01:30:15" adds 1h 30m 15s to the start.
                arrDuration = Split(objRow("Run Duration").ToString, ":")
                Dim lsec As Double = arrDuration.GetValue(2)
                Dim lmin As Double = arrDuration.GetValue(1)
                Dim lHour As Double = arrDuration.GetValue(0)

                endDateTime = endDateTime.AddSeconds(lsec)
                endDateTime = endDateTime.AddMinutes(lmin)
                endDateTime = endDateTime.AddHours(lHour)

                ' Only rows whose sixth column is "1" are added, so the auto-numbered IDs stay
                ' contiguous over the kept rows.
                If String.Compare(objRow(5).ToString, "1", True) = 0 Then
                    newRow = datTable.NewRow
                    ' Times are stored as text and parsed back with the same format when
                    ' checking overlaps.
                    newRow("StartTime") = Format(startDateTime, TimeFormat)
                    newRow("Job") = objRow("job")
                    newRow("EndTime") = Format(endDateTime, TimeFormat)
                    ' The column rejects nulls, and FindOverLaps builds its marks onto this
                    ' empty string.
                    newRow("Overlapped Job Number") = ""
                    datTable.Rows.Add(newRow)
                End If

            Next


            Dim myDS_Finallist As New DataSet("jobdetail")

            myDS_Finallist.Tables.Add(FindOverLaps(datTable))
            If myDS IsNot Nothing Then
                myDS.Dispose()
                myDS = Nothing
            End If

            Return myDS_Finallist
        Catch ex As Exception
            ' Errors numbered 5 return Nothing without going to ErrHandler.
            If Err.Number <> 0 AndAlso Err.Number <> 5 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Return Nothing
        End Try
    End Function


    Private Function FindOverLaps(ByVal dt As DataTable) As DataTable
        Try
            Dim dv As DataView = dt.DefaultView
            Dim CurrentRowid As Integer = 0

            dv.AllowEdit = True
            dv.Sort = "ID"
            Dim i As Integer = 0
            For Each row As DataRow In dv.Table.Rows
                ' IDs start at 1 and step by 1, so ID minus 1 is the row's zero-based position
                ' in the view sorted by ID.
                CurrentRowid = CInt(row(0)) - 1 'Id
                ' The last row has no following run to compare against.
                If CurrentRowid + 1 >= dv.Table.Rows.Count Then Exit For
                'Check if current job endtime insert into nextjob's starttime else nothing to do 
                If Date.ParseExact(CStr(dv(CurrentRowid)(3)), TimeFormat, Nothing) >= Date.ParseExact(CStr(dv(CurrentRowid + 1)(2)), TimeFormat, Nothing) Then  'row(3)EndTime
                    i = CurrentRowid + 1
                    ' Marks every following run that starts at or before this run's end,
                    ' stopping at the first that starts later.
                    While CurrentRowid + 1 < dv.Table.Rows.Count AndAlso i < dv.Table.Rows.Count AndAlso Date.ParseExact(CStr(dv(CurrentRowid)(3)), TimeFormat, Nothing) >= Date.ParseExact(CStr(dv(i)(2)), TimeFormat, Nothing) 'row(2) Starttime
                        ' Prepends the overlapped row's ID, so entries read newest first: if
                        ' ID 1 overlaps IDs 2 and 3, it ends up as "#3 #2".
                        dv(CurrentRowid)(4) = "#" & Trim(CStr(i + 1) & " " & dv(CurrentRowid)(4).ToString)
                        i = i + 1
                    End While
                End If
            Next
            Return dv.Table
        Catch ex As Exception
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
            Return Nothing
        End Try

    End Function

End Module
