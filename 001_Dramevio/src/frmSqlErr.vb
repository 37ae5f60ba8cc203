' Looks up a SQL Server error number and shows its message, or searches the web for it. Pressing
' Search runs a stored lookup script, fills dsErrorNums and writes the returned rows into
' txtResults. The Google It button can then reuse that text as extra search terms. The caption is
' built from the server name and copied into Tag, and Tag is the key that registers this window in
' the shared child-window list and removes it on closing.
Partial Public Class frmSQLErr

    Public Sub New(ByVal servername As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Text = servername & "\Error Lookup"
        ' Tag is set only here, so changing Text later would not change the key that
        ' CleanWindowTag removes at close.
        Me.Tag = Text

    End Sub

    ''' <summary>
    ''' Holds the result set of the most recent lookup; the first column of its first table supplies
    ''' the message text.
    ''' </summary>
    Private dsErrorNums As DataSet

    Private Sub frmSQLErr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The grid style takes effect only for a bound table whose name is "errLog".
            DataGridStyle("errLog")

            txtErrNumber.SelectionStart = 0

            ToolTip1.ToolTipTitle = "Filter Help"
            ToolTip1.ToolTipIcon = Common.ToolTipIcon
            ToolTip1.UseAnimation = True
            ToolTip1.UseFading = True
            ToolTip1.BackColor = ToolTipBackColor
            ToolTip1.ForeColor = ToolTipForeColor

        Catch ex As Exception
            ' ErrHandler is called only when Err.Number is nonzero.
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub frmSQLErr_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        CleanWindowTag()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSearchError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                    Handles btnSearchError.Click
        Call GetErrDecription()
    End Sub

    Private Sub btnGoggleIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                  Handles btnGoggleIT.Click
        Try

            Dim sCmd As String = String.Empty
            Dim sResult As String

            ' With no number typed there is nothing to search for, so the click does nothing.
            If (txtErrNumber.Text.Length = 0) Then Exit Sub

            sResult = Trim(txtResults.Text)

            ' String.Compare returns zero when the texts match ignoring case, so the message joins
            ' the query only when it differs from the not-found notice. For example, number 208
            ' with an empty results box searches for just "sql error 208".
            If sResult.Length > 0 _
              AndAlso String.Compare("No Error Information Found for this number", sResult, True) Then
                sCmd = "http://www.google.com/search?GGLD:en&q=sql+error+" & _
                       txtErrNumber.Text & "+" & sResult
            Else
                sCmd = "http://www.google.com/search?GGLD:en&q=sql+error+" & _
                        txtErrNumber.Text
            End If

            ProcessOpen(sCmd)

        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub CleanWindowTag()
        ' Removes this window's key from the list. When no child windows remain under frmMain, the
        ' tree selection returns to the root and the children list is emptied.
        ManageChildTag(Me.Tag.ToString, ChildAction.RemoveFromChildrenArray)
        If Not (Common.CountChildWindows(frmMain) > 0) Then
            Common.SetActiveNodeToRoot()
            arrChildren.Clear()
        End If
    End Sub

    Private Sub DataGridStyle(ByVal sName As String)
        Try
            Dim ts1 As New DataGridTableStyle
            ts1.MappingName = sName

            Dim tc As New DataGridTextBoxColumn
            tc = New DataGridTextBoxColumn
            tc.MappingName = "LogResults"
            tc.HeaderText = "Results"
            tc.Width = 100
            ts1.GridColumnStyles.Add(tc)

            ts1.HeaderBackColor = Color.Gainsboro
            ts1.SelectionBackColor = Color.SteelBlue
            ts1.AlternatingBackColor = Color.WhiteSmoke
            ts1.HeaderFont = fb
            ts1.GridLineColor = Color.LightSteelBlue
            dgErrorLog.BackgroundColor = Color.White

            ts1.RowHeadersVisible = True
            dgErrorLog.TableStyles.Add(ts1)

        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

    Private Sub GetErrDecription()
        Try

            ' Blank or non-numeric input stops here with a message before the results box is
            ' cleared, so any earlier result stays visible.
            If (txtErrNumber.Text.Length = 0) _
                  OrElse IsNothing(txtErrNumber.Text) _
                  OrElse Not IsNumeric(txtErrNumber.Text) Then

                MsgBox("Error Number value invalid for SQL lookup. " & _
                       "For error message use the 'Google It' button", MsgBoxStyle.Exclamation, _
                       mInfoMessageTitle)
                Exit Sub

            End If

            Dim sSql As String
            txtResults.Clear()

            If Not IsNumeric(txtErrNumber.Text) Then
                MsgBox("Input must be numeric")
                Exit Sub
            End If

            ' Each "?" in the script text is replaced by the typed number, so the script must mark
            ' the number's place with question marks only.
            sSql = Replace(ReadSQLScript("GetErrorMessageByErrNum.sql", "srv"), _
                           "?", txtErrNumber.Text)

            dsErrorNums = QueryString("errNum", sSql, "master", 30)

            If dsErrorNums.Tables(0).Rows.Count = 0 Then
                ' The Google It button recognises this exact text and leaves it out of its search.
                txtResults.Text = "No Error Information Found for this number"
                Exit Sub
            End If

            Dim dr As DataRow

            ' Rows are appended with no separator, so several matching rows run together in one
            ' string.
            For Each dr In dsErrorNums.Tables(0).Rows
                txtResults.Text &= dr(0).ToString
            Next

        Catch ex As Exception
            If Err.Number Then
                ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End If
        End Try
    End Sub

End Class
