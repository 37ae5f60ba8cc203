''' <summary>
''' A dialog collects script output options and copies them onto the shared mScriptObj. On load,
''' Readreg restores the save path and checkbox states from My.Settings, but only when scDefault is
''' set; otherwise the controls keep their initial states. OK checks that a path and at least one
''' output type (one file or separate folders) are chosen, copies each checkbox into its x-prefixed
''' flag, then either stores everything through SaveOptions or clears scDefault. Cancel sets
''' xCancel, which Load resets to False, so the two exits can be told apart. Each drops checkbox is
''' tied to its parent output type, both by the CheckedChanged handlers and by the last step of
''' Readreg.
''' </summary>
Public Class frmScriptOptions

    ''' <summary>
    ''' Opens a folder picker and puts the chosen path into txtSavePath; if the dialog is cancelled,
    ''' the text is left unchanged.
    ''' </summary>
    Private Sub btnSaveTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveTo.Click
        Try
            Dim myFolderDialog As New FolderBrowserDialog
            With myFolderDialog
                .Description = "Script File(s) Save Path"
                .ShowNewFolderButton = True
                If .ShowDialog = DialogResult.OK Then
                    txtSavePath.Text = .SelectedPath
                End If
            End With

            ' Disposes the dialog once the chosen path has been copied out.
            If Not myFolderDialog Is Nothing Then
                myFolderDialog.Dispose()
                myFolderDialog = Nothing
            End If

        Catch ex As Exception
            ' Err.Number is filled in by the Visual Basic runtime when the exception is caught;
            ' only a non-zero number is passed on, together with the current method's name.
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Validates first; on any failed check the form stays open and no mScriptObj flag is changed.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If txtSavePath.Text.Length = 0 Then
            MsgBox("Path is Null", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, mInfoMessageTitle)
            txtSavePath.Focus()
        ElseIf chkOneFile.CheckState = CheckState.Unchecked And chkSeperateFolders.CheckState = CheckState.Unchecked Then
            MsgBox("Output Type Not Defined", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, mInfoMessageTitle)
        Else
            ' Each checkbox maps to one flag; any state other than Checked, including
            ' Indeterminate, ends up False.
            If chkUnicode.CheckState = CheckState.Checked Then
                mScriptObj.xUNICODE = True
            Else
                mScriptObj.xUNICODE = False
            End If
            If chkPerm.CheckState = CheckState.Checked Then
                mScriptObj.xPERMISSIONS = True
            Else
                mScriptObj.xPERMISSIONS = False
            End If
            If chkSeperateFolders.CheckState = CheckState.Checked Then
                mScriptObj.xSepFolders = True
            Else
                mScriptObj.xSepFolders = False
            End If
            If chkOneFile.CheckState = CheckState.Checked Then
                mScriptObj.xOneFile = True
            Else
                mScriptObj.xOneFile = False
            End If

            ' The first check has already made the length non-zero here, so the path is always
            ' copied.
            If txtSavePath.Text.Length > 0 Then
                mScriptObj.xSavePath = txtSavePath.Text
            End If

            If chkBios.CheckState = CheckState.Checked Then
                mScriptObj.xBios = True
            Else
                mScriptObj.xBios = False
            End If
            If chkSepDrop.CheckState = CheckState.Checked Then
                mScriptObj.xSepDrops = True
            Else
                mScriptObj.xSepDrops = False
            End If
            If chkUDDT.CheckState = CheckState.Checked Then
                mScriptObj.xUDDT = True
            Else
                mScriptObj.xUDDT = False
            End If
            If chkDrops.CheckState = CheckState.Checked Then
                mScriptObj.xDROPS = True
            Else
                mScriptObj.xDROPS = False
            End If
            If chkOneFileDrops.CheckState = CheckState.Checked Then
                mScriptObj.xOneDrops = True
            Else
                mScriptObj.xOneDrops = False
            End If
            ' Settings are written only when "Save Settings" is checked. Otherwise the choices
            ' apply to this run only, and saved ones no longer load.
            If chkDefault.CheckState = CheckState.Checked Then
                ' SaveOptions also writes scDefault as True, because chkDefault is checked on this
                ' path, so the next Load restores these choices.
                SaveOptions()
            Else
                ' Only the flag is cleared; the other stored values remain, but Readreg ignores
                ' them while scDefault is False.
                My.Settings.scDefault = False
                My.Settings.Save()
            End If
            Me.Close()
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Marks the run as cancelled; frmScriptOptions_Load sets this back to False each time the
        ' form opens.
        mScriptObj.xCancel = True
        Me.Close()
    End Sub
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        MsgBox("Thanks to Robin Example for this Feature!")
    End Sub
    ''' <summary>
    ''' Unchecking separate folders forces chkDrops off and disables it, so that option cannot stay
    ''' on without its parent.
    ''' </summary>
    Private Sub chkSeperateFolders_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSeperateFolders.CheckedChanged
        If chkSeperateFolders.CheckState = CheckState.Unchecked Then
            chkDrops.CheckState = CheckState.Unchecked
            chkDrops.Enabled = False
        Else
            chkDrops.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Same rule for one-file output: chkOneFileDrops is cleared and disabled whenever chkOneFile
    ''' is off.
    ''' </summary>
    Private Sub chkOneFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOneFile.CheckedChanged
        If chkOneFile.CheckState = CheckState.Unchecked Then
            chkOneFileDrops.CheckState = CheckState.Unchecked
            chkOneFileDrops.Enabled = False
        Else
            chkOneFileDrops.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Styles the tooltip from shared values, restores any saved options, then clears xCancel so an
    ''' earlier cancel does not carry over.
    ''' </summary>
    Private Sub frmScriptOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolTip1.ToolTipTitle = "Filter Help"
        ToolTip1.ToolTipIcon = ToolTipIcon
        ToolTip1.UseAnimation = True
        ToolTip1.UseFading = True
        ToolTip1.BackColor = ToolTipBackColor
        ToolTip1.ForeColor = ToolTipForeColor
        Readreg()
        mScriptObj.xCancel = False
    End Sub
    ''' <summary>
    ''' Assigning CheckState here also raises the CheckedChanged handlers, so dependent controls may
    ''' already change while values are being loaded.
    ''' </summary>
    Private Sub Readreg()
        Try
            ' check setting for startup defaults
            If My.Settings.scDefault Then
                chkDefault.CheckState = CheckState.Checked
            Else
                ' Leaves every control, including txtSavePath, at its initial state.
                Exit Sub
            End If

            ' An empty stored path is loaded as-is; btnOK will then reject it until a folder is
            ' chosen.
            txtSavePath.Text = My.Settings.scriptpath
            If My.Settings.scUnicode Then
                chkUnicode.CheckState = CheckState.Checked
            Else
                chkUnicode.CheckState = CheckState.Unchecked
            End If
            If My.Settings.drops Then
                chkDrops.CheckState = CheckState.Checked
            Else
                chkDrops.CheckState = CheckState.Unchecked
            End If
            If My.Settings.perm Then
                chkPerm.CheckState = CheckState.Checked
            Else
                chkPerm.CheckState = CheckState.Unchecked
            End If
            If My.Settings.sepDrop Then
                chkSepDrop.CheckState = CheckState.Checked
            Else
                chkSepDrop.CheckState = CheckState.Unchecked
            End If
            If My.Settings.sepOneDrop Then
                chkOneFileDrops.CheckState = CheckState.Checked
            Else
                chkOneFileDrops.CheckState = CheckState.Unchecked
            End If
            If My.Settings.sepfolders Then
                chkSeperateFolders.CheckState = CheckState.Checked
            Else
                chkSeperateFolders.CheckState = CheckState.Unchecked
            End If
            If My.Settings.onefile Then
                chkOneFile.CheckState = CheckState.Checked
            Else
                chkOneFile.CheckState = CheckState.Unchecked
            End If
            If My.Settings.bio Then
                chkBios.CheckState = CheckState.Checked
            Else
                chkBios.CheckState = CheckState.Unchecked
            End If
            If My.Settings.uddt Then
                chkUDDT.CheckState = CheckState.Checked
            Else
                chkUDDT.CheckState = CheckState.Unchecked
            End If
            ' This step is needed because the handlers fire only on a change. Example: if
            ' chkSeperateFolders was already unchecked and the stored value is also False, no
            ' event fires, yet chkDrops was just set from the stored drops value, so it must be
            ' cleared and disabled here.
            If chkSeperateFolders.CheckState = CheckState.Unchecked Then
                chkDrops.CheckState = CheckState.Unchecked
                chkDrops.Enabled = False
            Else
                chkDrops.Enabled = True
            End If
            If chkOneFile.CheckState = CheckState.Unchecked Then
                chkOneFileDrops.CheckState = CheckState.Unchecked
                chkOneFileDrops.Enabled = False
            Else
                chkOneFileDrops.Enabled = True
            End If
        Catch ex As System.Security.SecurityException
            If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes each checkbox into its matching setting; note that chkBios maps to bio and
    ''' chkOneFileDrops maps to sepOneDrop.
    ''' </summary>
    Private Sub SaveOptions()
        Try
            Try
                ' An empty path keeps the previously stored scriptpath rather than blanking it.
                If txtSavePath.Text.Length > 0 Then
                    My.Settings.scriptpath = txtSavePath.Text
                    My.Settings.Save()
                End If
                ' On its call from btnOK this branch always takes Checked, which is what makes the
                ' next load restore these values.
                If chkDefault.CheckState = CheckState.Checked Then
                    My.Settings.scDefault = True
                Else
                    My.Settings.scDefault = False
                End If
                If chkUnicode.CheckState = CheckState.Checked Then
                    My.Settings.scUnicode = True
                Else
                    My.Settings.scUnicode = False
                End If
                If chkDrops.CheckState = CheckState.Checked Then
                    My.Settings.drops = True
                Else
                    My.Settings.drops = False
                End If
                If chkPerm.CheckState = CheckState.Checked Then
                    My.Settings.perm = True
                Else
                    My.Settings.perm = False
                End If
                If chkSepDrop.CheckState = CheckState.Checked Then
                    My.Settings.sepDrop = True
                Else
                    My.Settings.sepDrop = False
                End If
                If chkOneFileDrops.CheckState = CheckState.Checked Then
                    My.Settings.sepOneDrop = True
                Else
                    My.Settings.sepOneDrop = False
                End If
                If chkSeperateFolders.CheckState = CheckState.Checked Then
                    My.Settings.sepfolders = True
                Else
                    My.Settings.sepfolders = False
                End If
                If chkOneFile.CheckState = CheckState.Checked Then
                    My.Settings.onefile = True
                Else
                    My.Settings.onefile = False
                End If
                If chkBios.CheckState = CheckState.Checked Then
                    My.Settings.bio = True
                Else
                    My.Settings.bio = False
                End If
                If chkUDDT.CheckState = CheckState.Checked Then
                    My.Settings.uddt = True
                Else
                    My.Settings.uddt = False
                End If
                ' Writes all the setting values assigned above in one save.
                My.Settings.Save()
            Catch ex As System.Security.SecurityException
                If Err.Number <> 0 Then ErrHandler(Err.Number, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name.ToString)
            End Try
        Finally
            ' The Finally block saves even when a SecurityException stops the assignments partway,
            ' so any values set before the failure are still kept.
            My.Settings.Save()
        End Try


    End Sub
End Class
