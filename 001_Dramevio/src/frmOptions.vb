' Edits the application's stored options in a dialog: the biography save folder and browser, email
' alert settings with three thresholds, the blocking wait threshold, and a keyword list kept in
' words.txt under the application folder. Loading copies My.Settings values into the controls,
' styles the keyword grid, and binds it to a DataTable named "words". That table is read from the
' file, or built with one empty row when there is no file. Saving runs the checks in btnSave_Click
' and then SaveOptions, which stores each setting, calls My.Settings.Save as it goes and rewrites
' the keyword file from the grid. Check-box handlers enable or disable dependent controls, and
' closing warns when the blocking threshold text differs from its value at load.
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Mail
Imports System.Data.SqlTypes
Imports System.ComponentModel
Imports System.Threading

Imports System.Data.OleDb

Public Class frmOptions
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Folder used when no biography path is stored and when the path box is empty on save; the
	''' Defaults button also puts it back in the box.
	''' </summary>
	Private defaultBioPath As String = Common.sAppPAth & "\rpt_temp"
	''' <summary>
	''' Blocking threshold text as shown at load; frmOptions_Closing compares the box with it to
	''' decide whether to warn that an open User Connections window needs a restart.
	''' </summary>
	Private TempBV As String = String.Empty

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		'SET DECIMAL SEPARATOR. SET IT TO DOT IF IT'S COMMA
		Dim mynfo As New Globalization.NumberFormatInfo
		' Under a culture whose decimal separator is a comma, the thread culture switches to
		' en-US, so threshold text whose commas are replaced by dots elsewhere in this form passes
		' IsNumeric and converts; for example "2,5" becomes "2.5" and reads as two and a half.
		If Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator.Equals(",") Then
			System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US", True)
			mynfo.NumberDecimalSeparator = "."
		End If
	End Sub

	Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			' The compare ignores case, so only an empty Firefox path disables the Firefox option.
			If String.Compare(Common.FireFoxBrowserPath, String.Empty, True) = 0 Then
				Me.rbFireFox.Enabled = False
			End If
			'biography options
			Me.txtBioPath.Text = My.Settings.biosavepath
			If Me.txtBioPath.Text.Length = 0 Then
				Me.txtBioPath.Text = defaultBioPath
			End If
			' Enabling follows the box's designer state first; setting CheckState from the setting
			' just below raises chkUseSavePath_CheckedChanged when the state changes, which brings
			' the path controls in line with the stored choice.
			If Me.chkUseSavePath.CheckState = CheckState.Checked Then
				Me.txtBioPath.Enabled = True
				Me.btnBioPath.Enabled = True
			Else
				Me.txtBioPath.Enabled = False
				Me.btnBioPath.Enabled = False
			End If
			If My.Settings.biosave Then
				Me.chkUseSavePath.CheckState = CheckState.Checked
			Else
				Me.chkUseSavePath.CheckState = CheckState.Unchecked
			End If

			' email options
			If My.Settings.useemail Then
				Me.chkActivateEmail.CheckState = CheckState.Checked
			Else
				Me.chkActivateEmail.CheckState = CheckState.Unchecked
			End If

			Me.txtSMTP.Text = My.Settings.smtp
			Me.txtPort.Text = My.Settings.smtpport.ToString
			Me.txtFrom.Text = My.Settings.eFrom
			Me.txtUserActivity.Text = My.Settings.thUserActivity.ToString
			Me.txtWorkLoad.Text = My.Settings.thWorkload.ToString
			Me.txtDriveSpace.Text = My.Settings.thDriveSpace.ToString
			Me.txtSendTo.Text = My.Settings.thSendTo
			If My.Settings.chkDS Then
				Me.chkDriveSpace.CheckState = CheckState.Checked
			Else
				Me.chkDriveSpace.CheckState = CheckState.Unchecked
			End If
			If My.Settings.chkWL Then
				Me.chkOverAll.CheckState = CheckState.Checked
			Else
				Me.chkOverAll.CheckState = CheckState.Unchecked
			End If

			If My.Settings.chkUA Then
				Me.chkUserActivity.CheckState = CheckState.Checked
			Else
				Me.chkUserActivity.CheckState = CheckState.Unchecked
			End If
			If My.Settings.CHKiSQL Then
				Me.chkISQL.CheckState = CheckState.Checked
			Else
				Me.chkISQL.CheckState = CheckState.Unchecked
			End If
			' The table style must exist before the grid is bound and before the EndEdit below,
			' which looks the style up by the name "words".
			DataGridStyle()

			' A saved keyword file wins; without it the grid gets one empty, non-exact row, so the
			' grid is always bound to a table.
			If System.IO.File.Exists(Common.sAppPAth & "\words.txt") Then
				ReadWords()
			Else
				AddDefaultWord()
			End If
			' Ends the check-box column's edit of row 0, which Mono starts unset, so that the
			' row shows its own value.
			DataGrid1.EndEdit(DataGrid1.TableStyles("words").GridColumnStyles(1), 0, True)

			SetBrowserBioButtons()
			' This repeats the enabling done by chkActivateEmail_CheckedChanged, because that
			' handler runs only when the loaded setting actually changes the box's state.
			If Me.chkActivateEmail.CheckState = CheckState.Checked Then
				Me.txtPort.Enabled = True
				Me.txtSMTP.Enabled = True
				FixThresholds(True)
			Else
				Me.txtPort.Enabled = False
				Me.txtSMTP.Enabled = False
				FixThresholds(False)
			End If
			' The From box is usable only once a real SMTP host is entered: an empty host, or the
			' placeholder name compared without case, disables it.
			If String.Compare(Me.txtSMTP.Text, "my.smtpserver.com", True) = 0 OrElse Me.txtSMTP.Text.Length = 0 Then
				Me.txtFrom.Enabled = False
			Else
				Me.txtFrom.Enabled = True
			End If
			Me.txtBlockThreshold.Text = My.Settings.blockthres.ToString
			' The snapshot is taken after the box is filled, so only edits made while the dialog
			' is open count as a change on close.
			Me.TempBV = Me.txtBlockThreshold.Text
			Me.Label4.Text = "Define a wait time in seconds. Recommended value is 2.0 or higher, Hint: A wait time doesn’t always mean a block."
			Me.ToolTip1.ToolTipTitle = "Filter Help"
			Me.ToolTip1.ToolTipIcon = Common.ToolTipIcon
			Me.ToolTip1.UseAnimation = True
			Me.ToolTip1.UseFading = True
			Me.ToolTip1.BackColor = Common.ToolTipBackColor
			Me.ToolTip1.ForeColor = Common.ToolTipForeColor
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	Private Sub frmOptions_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Try
			' This compares raw text without case, not numbers, so changing "2" to "2.0" still
			' counts as a change.
			If String.Compare(TempBV, Me.txtBlockThreshold.Text, True) <> 0 Then
				For Each cForm As System.Windows.Forms.Form In frmMain.MdiChildren
					' Only MDI children of frmMain whose Tag text ends in "\User Connections"
					' match, and the loop exits on the first match, so at most one message is
					' shown.
					If cForm.Tag.ToString Like "*\User Connections" Then
						MsgBox("Changes to Blocking Threshold will take affect after you stop and start User Connections", MsgBoxStyle.Information, "Value Change")
						Exit For
					End If
				Next
			End If
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' Returns the row count of the grid's bound DataView, reached through the binding context's
	''' CurrencyManager. On any error it logs and falls through, so the function returns 0, which
	''' SaveOptions treats as an empty list.
	''' </summary>
	Private Function CountRows(ByVal dg As System.Windows.Forms.DataGrid) As Integer
		Try
			Dim maxRow As Integer
			Dim pDataView As DataView
			Dim cm As CurrencyManager

			cm = CType(BindingContext.Item(DataGrid1.DataSource, dg.DataMember), CurrencyManager)
			pDataView = CType(cm.List, DataView)
			maxRow = pDataView.Count
			Return maxRow
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Function

	Private Sub DataGridStyle()
		'Defines the TableStyle and GridColumnStyles for the DataGrid control.
		'The table model contains two DataColumns: "Word"(String) and "Exact Match" (Boolean). 
		Try
			Dim myGridTableStyle As DataGridTableStyle = New DataGridTableStyle
			Dim HeaderFont As New Font("Verdana", 7.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
			Dim TextFont As New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

			' The mapping name must equal the DataTable name "words" used by ReadWords and
			' AddDefaultWord. Otherwise the grid does not apply this style, and index 1 used by
			' DataGrid1_MouseUp and the EndEdit calls would not refer to this Exact Match column.
			myGridTableStyle.MappingName = "words"
			Dim ColStyleWord As DataGridTextBoxColumn = New DataGridTextBoxColumn()
			ColStyleWord.MappingName = "Word"
			ColStyleWord.HeaderText = "Word"
			ColStyleWord.ReadOnly = False
			ColStyleWord.Width = 75
			myGridTableStyle.GridColumnStyles.Add(ColStyleWord)


			myGridTableStyle.HeaderForeColor = Color.Black

			Dim ColStyleExactMatch As DataGridBoolColumn = New DataGridBoolColumn
			ColStyleExactMatch.MappingName = "Exact Match"
			ColStyleExactMatch.HeaderText = "Exact Match"
			ColStyleExactMatch.Alignment = HorizontalAlignment.Center
			ColStyleExactMatch.AllowNull = False
			ColStyleExactMatch.ReadOnly = False
			' The column allows no nulls. A NullValue equal to TrueValue made every tick be
			' written as a null, which the table refuses, so only a null maps to null.
			ColStyleExactMatch.NullValue = DBNull.Value
			ColStyleExactMatch.TrueValue = True
			ColStyleExactMatch.FalseValue = False
			ColStyleExactMatch.Width = 30
			myGridTableStyle.GridColumnStyles.Add(ColStyleExactMatch)

			myGridTableStyle.HeaderFont = TextFont
			myGridTableStyle.ReadOnly = False
			DataGrid1.CaptionFont = HeaderFont
			myGridTableStyle.AlternatingBackColor = Color.GhostWhite
			myGridTableStyle.GridLineStyle = DataGridLineStyle.Solid
			DataGrid1.FlatMode = True
			DataGrid1.CaptionText = "Add a word to watch for:"
			DataGrid1.TableStyles.Add(myGridTableStyle)


			DataGrid1.RowHeaderWidth = 0

			' The grid keeps using the table style and its columns, so they are not disposed here.
			ColStyleWord = Nothing

			myGridTableStyle = Nothing
		Catch ex As System.ApplicationException
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try

	End Sub

	Private Sub SetBrowserBioButtons()
		Dim tybrowser As String
		Try
			' The stored name is lower-cased before comparing, so "IExplore.exe" as written by
			' GetWhichBrowser matches "iexplore.exe"; an empty or unknown name selects the default
			' browser option.
			tybrowser = LCase(My.Settings.biobrowser)
			If tybrowser = "" Then
				rbDefault.Checked = True
			ElseIf tybrowser = "iexplore.exe" Then
				rbIE.Checked = True
			ElseIf tybrowser = "firefox.exe" Then
				rbFireFox.Checked = True
			Else
				rbDefault.Checked = True
			End If
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' Also stores the choice in the shared Common.BioBrowserName. If no option is checked, the
	''' shared value is left as it was and returned; an error returns an empty string, the same as
	''' the default browser.
	''' </summary>
	Private Function GetWhichBrowser() As String
		Try
			If rbDefault.Checked = True Then
				Common.BioBrowserName = String.Empty
			ElseIf rbIE.Checked = True Then
				Common.BioBrowserName = "IExplore.exe"
			ElseIf rbFireFox.Checked = True Then
				Common.BioBrowserName = "firefox.exe"
			End If
			Return Common.BioBrowserName
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
			Return ""
		End Try
	End Function

	''' <summary>
	''' Writes the options to My.Settings, calling Save after each change, and returns True only
	''' after every check passes. A failed check returns False at that point, so settings saved
	''' before it stay saved; an unexpected exception is logged and the function returns False by
	''' default.
	''' </summary>
	Private Function SaveOptions() As Boolean
		Dim bUAction As Boolean = False
		Try
			Dim bwait_time, MyPattern As String
			Dim Myresult As Boolean
			' An emptied path box stores the default folder rather than an empty path.
			If Me.txtBioPath.Text.Length > 0 Then
				My.Settings.biosavepath = Me.txtBioPath.Text
				My.Settings.Save()
			Else
				My.Settings.biosavepath = defaultBioPath
				My.Settings.Save()
			End If
			If Me.chkUseSavePath.CheckState = CheckState.Checked Then
				My.Settings.biosave = True
				My.Settings.Save()
			Else
				My.Settings.biosave = False
				My.Settings.Save()
			End If

			' Commas become dots so the en-US culture set in the constructor can read the value.
			' CInt then rounds to a whole number, with halves going to the even neighbour: "2.7"
			' stores 3 and "2.5" stores 2.
			bwait_time = Replace(Me.txtBlockThreshold.Text, ",", ".")
			If IsNumeric(bwait_time) Then
				My.Settings.blockthres = CInt(bwait_time)
				My.Settings.Save()
			Else
				MsgBox("Wait Time Threshold value is incorrect!", MsgBoxStyle.Critical, "Wait Time Threshold value must be greater than 1 second.")
				Return False
			End If

			My.Settings.smtp = Me.txtSMTP.Text
			' A non-numeric port is skipped silently here; btnSave_Click has already refused one
			' before SaveOptions runs.
			If IsNumeric(Me.txtPort.Text) Then
				My.Settings.smtpport = CInt(Me.txtPort.Text)
				My.Settings.Save()
			End If
			My.Settings.eFrom = Me.txtFrom.Text
			My.Settings.Save()
			If Me.chkActivateEmail.CheckState = CheckState.Checked Then
				My.Settings.useemail = True
				My.Settings.Save()
			Else
				My.Settings.useemail = False
				My.Settings.Save()
			End If

			My.Settings.biobrowser = GetWhichBrowser.ToString
			My.Settings.Save()

			' Threshold values are read and checked only while email alerts are on; with alerts
			' off the stored thresholds, their flags and the send-to address keep their old
			' values.
			If Me.chkActivateEmail.CheckState = CheckState.Checked Then
				' With this box unchecked the block is skipped, so chkUA is only ever set to True
				' here and otherwise keeps its old value. The value must lie in 1 to 100 after
				' rounding, so "0.4" fails as 0 and "100.4" passes as 100.
				If Me.chkUserActivity.CheckState = CheckState.Checked Then
					If IsNumeric(Replace(Me.txtUserActivity.Text, ",", ".")) Then
						If CInt(Replace(Me.txtUserActivity.Text, ",", ".")) > 100 OrElse CInt(Replace(Me.txtUserActivity.Text, ",", ".")) <= 0 Then
							MsgBox("User Activity Threshold value needs to be between 1 and 100", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Common.mInfoMessageTitle)
							Return False
						End If
						My.Settings.thUserActivity = CInt(Replace(Me.txtUserActivity.Text, ",", "."))
						My.Settings.Save()
						If Me.chkUserActivity.CheckState = CheckState.Checked Then
							My.Settings.chkUA = True
							My.Settings.Save()
						Else
							My.Settings.chkUA = False
							My.Settings.Save()
						End If
						bUAction = True
					Else
						MsgBox("User Activity Threshold value is incorrect!", MsgBoxStyle.Critical, "Wait Time Threshold value must be greater than 1 second.")
						bUAction = False
						Return False
					End If
				End If

				' Drive space has no range check; any numeric text is rounded to a whole number
				' and stored, and chkDS, like chkUA, is only ever set to True here.
				If Me.chkDriveSpace.CheckState = CheckState.Checked Then
					If IsNumeric(Replace(Me.txtDriveSpace.Text, ",", ".")) Then
						My.Settings.thDriveSpace = CInt(Replace(Me.txtDriveSpace.Text, ",", "."))
						My.Settings.Save()
						If Me.chkDriveSpace.CheckState = CheckState.Checked Then
							My.Settings.chkDS = True
							My.Settings.Save()
						Else
							My.Settings.chkDS = False
							My.Settings.Save()
						End If
						bUAction = True
					Else
						MsgBox("Drive Space Threshold value is incorrect!", MsgBoxStyle.Critical, "Wait Time Threshold value must be greater than 1 second.")
						bUAction = False
						Return False
					End If
				End If

				' The same 1 to 100 rule as user activity applies here to the overall workload
				' value and its chkWL flag.
				If Me.chkOverAll.CheckState = CheckState.Checked Then
					If IsNumeric(Replace(Me.txtWorkLoad.Text, ",", ".")) Then
						If CInt(Replace(Me.txtWorkLoad.Text, ",", ".")) > 100 OrElse CInt(Replace(Me.txtWorkLoad.Text, ",", ".")) <= 0 Then
							MsgBox("WorkLoad Threshold value needs to be between 1 and 100", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Common.mInfoMessageTitle)
							Return False
						End If

						My.Settings.thWorkload = CInt(Replace(Me.txtWorkLoad.Text, ",", "."))
						My.Settings.Save()

						If Me.chkOverAll.CheckState = CheckState.Checked Then
							My.Settings.chkWL = True
							My.Settings.Save()
						Else
							My.Settings.chkWL = False
							My.Settings.Save()
						End If
						bUAction = True
					Else
						MsgBox("Overall WorkLoad Threshold value is incorrect!", MsgBoxStyle.Critical, "Wait Time Threshold value must be greater than 1 second.")
						bUAction = False
						Return False
					End If
				End If

				' bUAction is True once at least one threshold was stored. Only then must the
				' send-to address match the ValidPattern setting with the Like operator before it
				' is saved.
				If bUAction Then
					MyPattern = My.Settings.ValidPattern
					Myresult = txtSendTo.Text Like MyPattern
					If Not Myresult Then
						MsgBox("Invalid format for Threshold Send To, enter Email address with this Format: myEmail@myServer.com, Please Try again")
						Return False
					Else
						My.Settings.thSendTo = Me.txtSendTo.Text
						My.Settings.Save()
					End If
				End If
			End If

			' A checked keyword scan needs at least one row; an unchecked scan still saves a
			' non-empty list so the words are kept.
			If Me.chkISQL.CheckState = CheckState.Checked Then
				If CountRows(DataGrid1) <= 0 Then
					MsgBox("Scan for keywords is checked but no keywords have been defined!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Common.mInfoMessageTitle)
					Return False
				Else
					WriteWords()
				End If
			Else ' if the list is not empty, save it and if checkbox is not checked, save the isql = false
				If CountRows(DataGrid1) > 0 Then
					WriteWords()
				End If
			End If
			'Save the checkbox state
			If Me.chkISQL.CheckState = CheckState.Checked Then
				' The flag is stored after the list check, so a refused empty list leaves the old
				' flag in place.
				My.Settings.CHKiSQL = True
				My.Settings.Save()
			Else
				My.Settings.CHKiSQL = False
				My.Settings.Save()
			End If

			Return True
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Function

	''' <summary>
	''' Replaces whatever the grid shows with a new "words" table holding one row whose word is
	''' empty and whose Exact Match takes its column default of False. Its columns match those
	''' ReadWords builds, so the table style applies either way.
	''' </summary>
	Private Sub AddDefaultWord()
		Try
			Dim DefVal As String = String.Empty

			Dim wordsTable As DataTable = New DataTable("words")
			Dim wordRow As DataRow = wordsTable.NewRow()

			Dim DCWord As DataColumn = New DataColumn()
			With DCWord
				.DataType = System.Type.GetType("System.String")
				.AllowDBNull = False
				.Caption = "Word"
				.ColumnName = "Word"
				.MaxLength = 25
			End With

			wordsTable.Columns.Add(DCWord)

			Dim DCBool As DataColumn = New DataColumn()

			With DCBool
				.DataType = System.Type.GetType("System.Boolean")
				.AllowDBNull = False
				.Caption = "Exact Match"
				.ColumnName = "Exact Match"
				.DefaultValue = False
			End With

			wordsTable.Columns.Add(DCBool)

			DefVal = String.Empty
			wordRow(0) = DefVal
			wordsTable.Rows.Add(wordRow)
			Me.DataGrid1.DataSource = wordsTable
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try

	End Sub

	''' <summary>
	''' Rewrites words.txt from the rows in the grid's bound view, one line per row: the word, a
	''' tilde, then True or False. The file is deleted first, so opening the writer in append mode
	''' starts from an empty file.
	''' </summary>
	Private Sub WriteWords()
		Try
			Dim cm As CurrencyManager
			Dim dv As DataView
			cm = CType(BindingContext.Item(DataGrid1.DataSource, DataGrid1.DataMember), CurrencyManager)
			dv = CType(cm.List, DataView)
			If System.IO.File.Exists(Common.sAppPAth & "\words.txt") = True Then
				Kill(Common.sAppPAth & "\words.txt")
			End If
			Dim out As New StreamWriter(Common.sAppPAth & "\words.txt", True)
			Dim ctr As Integer = 0
			Dim maxRow As Integer = dv.Count - 1

			Do Until ctr = maxRow + 1
				' Cells are read through the grid by row and column index, column 0 being Word and
				' column 1 Exact Match; a row with the word "lock" and a ticked box becomes the
				' line "lock~True".
				out.WriteLine(DirectCast(DataGrid1(ctr, 0), String) & "~" & DirectCast(DataGrid1(ctr, 1), Boolean))
				ctr = ctr + 1
			Loop
			out.Close()
			out = Nothing
		Catch ex As System.IO.FileNotFoundException
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(1961, "WriteWords: File Not Found", System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' Builds a new "words" table with the same two columns as AddDefaultWord and fills it from
	''' words.txt, one row per line; the grid is rebound only after the whole file reads without
	''' error.
	''' </summary>
	Private Sub ReadWords()
		Try
			Dim bExactMatch As Boolean
			If System.IO.File.Exists(Common.sAppPAth & "\words.txt") Then
				Dim wordsTable As DataTable = New DataTable("words")
				Dim wordRow As DataRow

				Dim DCWord As DataColumn = New DataColumn()
				With DCWord
					.DataType = System.Type.GetType("System.String")
					.AllowDBNull = False
					.Caption = "Word"
					.ColumnName = "Word"
					.MaxLength = 25
				End With

				wordsTable.Columns.Add(DCWord)

				Dim DCBool As DataColumn = New DataColumn()

				With DCBool
					.DataType = System.Type.GetType("System.Boolean")
					.AllowDBNull = False
					.Caption = "Exact Match"
					.ColumnName = "Exact Match"
					.DefaultValue = False
				End With

				wordsTable.Columns.Add(DCBool)

				Dim sr As New StreamReader(Common.sAppPAth & "\words.txt")
				Dim WordList() As String
				bExactMatch = False
				' Peek returns -1 at end of file, which ends the loop.
				Do While sr.Peek() > -1
					' Each line is split at every tilde and only the first two pieces are used. A
					' line with no tilde has no second piece, so reading it raises an exception
					' that the handler logs, and the grid is not rebound.
					WordList = Split(sr.ReadLine, "~")
					wordRow = wordsTable.NewRow
					wordRow("Word") = WordList(0)
					' Only the text "False", in any case, reads as not exact; any other second
					' field, such as "True" or "yes", gives True.
					If String.Compare(WordList(1), "False", True) = 0 Then
						bExactMatch = False
					Else
						bExactMatch = True
					End If
					wordRow("Exact Match") = bExactMatch
					wordsTable.Rows.Add(wordRow)

				Loop
				sr.Close()
				sr = Nothing
				Me.DataGrid1.DataSource = wordsTable
			End If

		Catch ex As FileNotFoundException
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(1961, "ReadWords: File Not Found", System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' Enables or disables all threshold check boxes and text boxes, plus the send-to box, together
	''' with the email switch.
	''' </summary>
	Private Sub FixThresholds(ByVal action As Boolean)
		If action Then
			chkDriveSpace.Enabled = True
			chkOverAll.Enabled = True
			chkUserActivity.Enabled = True
			txtDriveSpace.Enabled = True
			txtWorkLoad.Enabled = True
			txtUserActivity.Enabled = True
			txtSendTo.Enabled = True
		Else
			chkDriveSpace.Enabled = False
			chkOverAll.Enabled = False
			chkUserActivity.Enabled = False
			txtDriveSpace.Enabled = False
			txtWorkLoad.Enabled = False
			txtUserActivity.Enabled = False
			txtSendTo.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Resets the visible fields only; nothing is stored until Save, and the check boxes keep their
	''' states.
	''' </summary>
	Private Sub btnDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaults.Click
		Try

			Me.rbDefault.Checked = True
			Me.txtBioPath.Text = defaultBioPath
			Me.txtSMTP.Text = String.Empty
			Me.txtFrom.Text = String.Empty
			Me.txtFrom.Enabled = False
			Me.txtPort.Text = "25"
			Me.txtBlockThreshold.Text = "2.0"
			Me.txtUserActivity.Text = "100"
			Me.txtWorkLoad.Text = "100"
			Me.txtDriveSpace.Text = "500"
			' The keyword list in the form is replaced by one empty row; words.txt itself changes
			' only when SaveOptions writes the list.
			AddDefaultWord()

		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
		Try
			Me.Close()
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' Checks run in order, and the first failure shows a message and stops: the sender address
	''' when email is on, an existing biography folder, a numeric non-negative port, then the
	''' blocking threshold format. SaveOptions runs only after all of them pass and applies its own
	''' checks.
	''' </summary>
	Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
		Try
			If Me.chkActivateEmail.CheckState = CheckState.Checked Then
				Dim EmailPattern As String = My.Settings.ValidPattern
				Dim EmailResult As Boolean = txtFrom.Text Like EmailPattern
				If Not EmailResult Then
					MsgBox("Invalid format, enter Email address with this Format: myEmail@myServer.com ! Please Try again")
					Return
				End If
			End If

			' The folder must exist however the save-path box is set, so an empty path box already
			' fails here.
			If Not System.IO.Directory.Exists(Me.txtBioPath.Text) Then
				MsgBox("Path not valid", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Common.mInfoMessageTitle)
				Return
			End If
			If (Me.txtBioPath.Text.Length = 0 And Me.chkUseSavePath.CheckState = CheckState.Checked) Then
				MsgBox("You must either, Define a folder where to save Biographies OR Uncheck the 'Save Path for Biographies' checkbox", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Common.mInfoMessageTitle)
				Return
			End If
			' OrElse stops at the first failing test, so CInt is never reached for empty or
			' non-numeric text; "25" passes and "-1" fails.
			If Me.txtPort.Text.Length = 0 OrElse Not IsNumeric(Me.txtPort.Text) OrElse CInt(Me.txtPort.Text) < 0 Then
				MsgBox("SMTP Port is invalid", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Port Validation Error")
				Return
			End If
			Dim MyNewVal, MyPattern As String
			Dim Myresult As Boolean
			MyNewVal = Replace(Me.txtBlockThreshold.Text, ",", ".")
			MyPattern = My.Settings.ValidThreshold
			Myresult = MyNewVal Like MyPattern
			' A value under 1.0 only warns and the save goes on; for example "0.5" shows the
			' warning and is still saved if it matches the ValidThreshold pattern.
			If IsNumeric(MyNewVal) AndAlso CType(MyNewVal, Decimal) < 1.0 Then
				MsgBox("A value less than 1.0 second can affect performance", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Performance Warning!")
			End If
			If Not Myresult Then
				MsgBox("Invalid format, enter Threshold value with numbers only. Decimal can be used! Please Try again")
				Return
			End If

			' Save All the Information to the Settings if Validation was a Success
			If SaveOptions() Then
				' The Err object is checked as well, so the confirmation appears only when no
				' error was recorded during the save.
				If Err.Number = 0 Then
					MsgBox("Options Saved", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Common.mInfoMessageTitle)
				End If
			Else
				Return
			End If

		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	Private Sub btnBioPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBioPath.Click
		Try
			Dim fold As New FolderBrowserDialog()
			fold.ShowNewFolderButton = True
			fold.Description = "Select a folder to save this report. Remember files are overwritten if they have the same name."
			' The chosen path is trimmed at both ends; cancelling leaves the box unchanged.
			If fold.ShowDialog() = DialogResult.OK Then
				Me.txtBioPath.Text = LTrim(RTrim(fold.SelectedPath))
				fold.Dispose()
			End If
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' This applies the same enabling rule as frmOptions_Load, so the path box and browse button
	''' follow the check box whether it changes by hand or when settings load.
	''' </summary>
	Private Sub chkUseSavePath_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseSavePath.CheckedChanged
		Try
			If Me.chkUseSavePath.CheckState = CheckState.Checked Then
				Me.txtBioPath.Enabled = True
				Me.btnBioPath.Enabled = True
			Else
				Me.txtBioPath.Enabled = False
				Me.btnBioPath.Enabled = False
			End If
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' Keeps the From box rule from load in force while the host is typed.
	''' </summary>
	Private Sub txtSMTP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSMTP.TextChanged
		Try
			If String.Compare(Me.txtSMTP.Text, "my.smtpserver.com", True) = 0 OrElse Me.txtSMTP.Text.Length = 0 Then
				Me.txtFrom.Enabled = False
			Else
				Me.txtFrom.Enabled = True
			End If
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' Turning email off disables the From box outright; turning it on applies the host rule again,
	''' so the From box stays disabled until a real host is entered.
	''' </summary>
	Private Sub chkActivateEmail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkActivateEmail.CheckedChanged
		Try
			If Me.chkActivateEmail.CheckState = CheckState.Checked Then
				Me.txtPort.Enabled = True
				Me.txtSMTP.Enabled = True
				FixThresholds(True)
				If String.Compare(Me.txtSMTP.Text, "my.smtpserver.com", True) = 0 OrElse Me.txtSMTP.Text.Length = 0 Then
					Me.txtFrom.Enabled = False
				Else
					Me.txtFrom.Enabled = True
				End If
			Else
				Me.txtPort.Enabled = False
				Me.txtSMTP.Enabled = False
				Me.txtFrom.Enabled = False
				FixThresholds(False)
			End If
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' A hit test on the mouse-up position drives the toggle, so the value flips when the button is
	''' released over the cell.
	''' </summary>
	Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
		Dim hti As DataGrid.HitTestInfo
		Try
			hti = DataGrid1.HitTest(e.X, e.Y)

			If hti.Column = 1 Then
				' One click anywhere in column 1 flips the value. Index 1 is Exact Match because
				' of the order the column styles are added in DataGridStyle. The grid's own edit of
				' the cell is ended first, so that it neither flips the value again nor writes its
				' older value back over this one.
				DataGrid1.EndEdit(DataGrid1.TableStyles("words").GridColumnStyles(hti.Column), hti.Row, False)
				DataGrid1(hti.Row, hti.Column) = Not Convert.ToBoolean(DataGrid1(hti.Row, hti.Column))

			End If
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	Private Sub btnBackupOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackupOpt.Click
		Try
			' Exports the options registry key by running regedit /e with a hidden window; if the
			' key cannot be opened under the local machine hive, only a message is shown and
			' nothing runs.
			Dim regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\FensaRel\SQL SPY\options")

			If regKey Is Nothing Then
				MessageBox.Show("Key not found")
			Else
				Dim command As String
				Dim key As String
				Dim fullCommand As String
				Dim fileName As String
				' The doubled quote characters wrap the output file path and the key path in
				' quotes, so spaces in either stay within one argument.
				command = "regedit /e """
				key = """HKEY_LOCAL_MACHINE\SOFTWARE\FensaRel\SQL SPY\options"
				fileName = "\ssOptionsBackup.reg"
				fullCommand = String.Concat(command, Common.sAppPAth, fileName, """ ", key, """ ")
				' Wait is False, so Shell returns at once and the timeout is not used; the message
				' below can appear before regedit has finished writing the file.
				Shell(fullCommand, AppWinStyle.Hide, False, 15)
				If Err.Number = 0 Then
					MsgBox("Options have been exported as a registry file to " & Common.sAppPAth & fileName & " If you need to restore SQL SPY's option, just double click on this file.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Options Backup")
				End If
			End If
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' This only warns: focus moves on and the text is kept, while btnSave_Click runs its own
	''' pattern check on the From address.
	''' </summary>
	Private Sub txtFrom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFrom.LostFocus
		Try
			If Me.txtFrom.Text.Length > 0 Then
				If Common.IsValidEmail(Me.txtFrom.Text) = False Then
					MsgBox("Invalid Email Address", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Process Error")
					Return
				End If
			End If
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

	''' <summary>
	''' The same warning is shown for the send-to address; SaveOptions checks it against
	''' ValidPattern when thresholds are saved.
	''' </summary>
	Private Sub txtSendTo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSendTo.LostFocus
		Try
			If Me.txtSendTo.Text.Length > 0 Then
				If Common.IsValidEmail(Me.txtSendTo.Text) = False Then
					MsgBox("Invalid Email Address", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Process Error")
					Return
				End If
			End If
		Catch ex As Exception
			If Err.Number <> 0 Then mxErrorHandler.ErrHandler(Err.Number, ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name.ToString)
		End Try
	End Sub

End Class
