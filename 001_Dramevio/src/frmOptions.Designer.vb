Partial Class frmOptions

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		GC.SuppressFinalize(Me)
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents btnDefaults As System.Windows.Forms.Button
	Friend WithEvents btnSave As System.Windows.Forms.Button
	Friend WithEvents btnClose As System.Windows.Forms.Button
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents btnBioPath As System.Windows.Forms.Button
	Friend WithEvents txtBioPath As System.Windows.Forms.TextBox
	Friend WithEvents chkUseSavePath As System.Windows.Forms.CheckBox
	Friend WithEvents rbIE As System.Windows.Forms.RadioButton
	Friend WithEvents rbFireFox As System.Windows.Forms.RadioButton
	Friend WithEvents rbDefault As System.Windows.Forms.RadioButton
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
	Friend WithEvents txtSMTP As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents txtPort As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents txtFrom As System.Windows.Forms.TextBox
	Friend WithEvents chkActivateEmail As System.Windows.Forms.CheckBox
	Friend WithEvents txtBlockThreshold As System.Windows.Forms.TextBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents gbxThresholds As System.Windows.Forms.GroupBox
	Friend WithEvents chkUserActivity As System.Windows.Forms.CheckBox
	Friend WithEvents chkOverAll As System.Windows.Forms.CheckBox
	Friend WithEvents chkDriveSpace As System.Windows.Forms.CheckBox
	Friend WithEvents txtUserActivity As System.Windows.Forms.TextBox
	Friend WithEvents txtWorkLoad As System.Windows.Forms.TextBox
	Friend WithEvents txtDriveSpace As System.Windows.Forms.TextBox
	Friend WithEvents txtSendTo As System.Windows.Forms.TextBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
	Friend WithEvents chkISQL As System.Windows.Forms.CheckBox
	Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
	Friend WithEvents btnBackupOpt As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.rbDefault = New System.Windows.Forms.RadioButton
		Me.rbFireFox = New System.Windows.Forms.RadioButton
		Me.rbIE = New System.Windows.Forms.RadioButton
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.btnDefaults = New System.Windows.Forms.Button
		Me.btnSave = New System.Windows.Forms.Button
		Me.btnClose = New System.Windows.Forms.Button
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.chkUseSavePath = New System.Windows.Forms.CheckBox
		Me.txtBioPath = New System.Windows.Forms.TextBox
		Me.btnBioPath = New System.Windows.Forms.Button
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.txtSMTP = New System.Windows.Forms.TextBox
		Me.txtPort = New System.Windows.Forms.TextBox
		Me.txtBlockThreshold = New System.Windows.Forms.TextBox
		Me.btnBackupOpt = New System.Windows.Forms.Button
		Me.txtFrom = New System.Windows.Forms.TextBox
		Me.DataGrid1 = New System.Windows.Forms.DataGrid
		Me.txtSendTo = New System.Windows.Forms.TextBox
		Me.txtDriveSpace = New System.Windows.Forms.TextBox
		Me.txtWorkLoad = New System.Windows.Forms.TextBox
		Me.txtUserActivity = New System.Windows.Forms.TextBox
		Me.Button1 = New System.Windows.Forms.Button
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.GroupBox4 = New System.Windows.Forms.GroupBox
		Me.chkActivateEmail = New System.Windows.Forms.CheckBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.gbxThresholds = New System.Windows.Forms.GroupBox
		Me.GroupBox5 = New System.Windows.Forms.GroupBox
		Me.chkISQL = New System.Windows.Forms.CheckBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.chkDriveSpace = New System.Windows.Forms.CheckBox
		Me.chkOverAll = New System.Windows.Forms.CheckBox
		Me.chkUserActivity = New System.Windows.Forms.CheckBox
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox3.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		Me.gbxThresholds.SuspendLayout()
		Me.GroupBox5.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.rbDefault)
		Me.GroupBox1.Controls.Add(Me.rbFireFox)
		Me.GroupBox1.Controls.Add(Me.rbIE)
		Me.GroupBox1.Location = New System.Drawing.Point(8, 12)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(384, 76)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Select a Browser for Viewing Reports"
		'
		'rbDefault
		'
		Me.rbDefault.Checked = True
		Me.rbDefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.rbDefault.Location = New System.Drawing.Point(268, 36)
		Me.rbDefault.Name = "rbDefault"
		Me.rbDefault.Size = New System.Drawing.Size(108, 16)
		Me.rbDefault.TabIndex = 2
		Me.rbDefault.TabStop = True
		Me.rbDefault.Text = "Default"
		'
		'rbFireFox
		'
		Me.rbFireFox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.rbFireFox.Location = New System.Drawing.Point(144, 36)
		Me.rbFireFox.Name = "rbFireFox"
		Me.rbFireFox.Size = New System.Drawing.Size(108, 16)
		Me.rbFireFox.TabIndex = 1
		Me.rbFireFox.Text = "Mozilla Firefox"
		'
		'rbIE
		'
		Me.rbIE.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.rbIE.Location = New System.Drawing.Point(20, 36)
		Me.rbIE.Name = "rbIE"
		Me.rbIE.Size = New System.Drawing.Size(108, 16)
		Me.rbIE.TabIndex = 0
		Me.rbIE.Text = "Internet Explorer"
		'
		'btnDefaults
		'
		Me.btnDefaults.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.btnDefaults.Location = New System.Drawing.Point(12, 388)
		Me.btnDefaults.Name = "btnDefaults"
		Me.btnDefaults.Size = New System.Drawing.Size(100, 28)
		Me.btnDefaults.TabIndex = 22
		Me.btnDefaults.Text = "Restore Defaults"
		Me.ToolTip1.SetToolTip(Me.btnDefaults, "Restore Factory Defaults")
		'
		'btnSave
		'
		Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.btnSave.Location = New System.Drawing.Point(472, 388)
		Me.btnSave.Name = "btnSave"
		Me.btnSave.Size = New System.Drawing.Size(100, 28)
		Me.btnSave.TabIndex = 20
		Me.btnSave.Text = "Save"
		Me.ToolTip1.SetToolTip(Me.btnSave, "Save Changes")
		'
		'btnClose
		'
		Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.btnClose.Location = New System.Drawing.Point(580, 388)
		Me.btnClose.Name = "btnClose"
		Me.btnClose.Size = New System.Drawing.Size(100, 28)
		Me.btnClose.TabIndex = 21
		Me.btnClose.Text = "Close"
		Me.ToolTip1.SetToolTip(Me.btnClose, "Close, any changes made without saving will be lost")
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.chkUseSavePath)
		Me.GroupBox2.Controls.Add(Me.txtBioPath)
		Me.GroupBox2.Controls.Add(Me.btnBioPath)
		Me.GroupBox2.Location = New System.Drawing.Point(8, 92)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(384, 76)
		Me.GroupBox2.TabIndex = 4
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Default Save Path for Biographies"
		'
		'chkUseSavePath
		'
		Me.chkUseSavePath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkUseSavePath.Location = New System.Drawing.Point(16, 32)
		Me.chkUseSavePath.Name = "chkUseSavePath"
		Me.chkUseSavePath.Size = New System.Drawing.Size(20, 16)
		Me.chkUseSavePath.TabIndex = 3
		'
		'txtBioPath
		'
		Me.txtBioPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtBioPath.Location = New System.Drawing.Point(36, 30)
		Me.txtBioPath.Name = "txtBioPath"
		Me.txtBioPath.Size = New System.Drawing.Size(288, 20)
		Me.txtBioPath.TabIndex = 4
		'
		'btnBioPath
		'
		Me.btnBioPath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.btnBioPath.Location = New System.Drawing.Point(332, 30)
		Me.btnBioPath.Name = "btnBioPath"
		Me.btnBioPath.Size = New System.Drawing.Size(24, 20)
		Me.btnBioPath.TabIndex = 5
		Me.btnBioPath.Text = "..."
		Me.ToolTip1.SetToolTip(Me.btnBioPath, "Define a Folder")
		'
		'ToolTip1
		'
		Me.ToolTip1.AutoPopDelay = 15000
		Me.ToolTip1.BackColor = System.Drawing.Color.Black
		Me.ToolTip1.ForeColor = System.Drawing.Color.LawnGreen
		Me.ToolTip1.InitialDelay = 500
		Me.ToolTip1.IsBalloon = True
		Me.ToolTip1.ReshowDelay = 100
		Me.ToolTip1.ShowAlways = True
		Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
		Me.ToolTip1.ToolTipTitle = "SQL SPY Information"
		'
		'txtSMTP
		'
		Me.txtSMTP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtSMTP.Location = New System.Drawing.Point(116, 52)
		Me.txtSMTP.Name = "txtSMTP"
		Me.txtSMTP.Size = New System.Drawing.Size(152, 20)
		Me.txtSMTP.TabIndex = 8
		Me.txtSMTP.Text = "my.smtpserver.com"
		Me.ToolTip1.SetToolTip(Me.txtSMTP, "Outgoing SMTP server name")
		'
		'txtPort
		'
		Me.txtPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtPort.Location = New System.Drawing.Point(312, 52)
		Me.txtPort.Name = "txtPort"
		Me.txtPort.Size = New System.Drawing.Size(56, 20)
		Me.txtPort.TabIndex = 9
		Me.txtPort.Text = "25"
		Me.ToolTip1.SetToolTip(Me.txtPort, "SMTP Port")
		'
		'txtBlockThreshold
		'
		Me.txtBlockThreshold.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtBlockThreshold.Location = New System.Drawing.Point(316, 32)
		Me.txtBlockThreshold.Name = "txtBlockThreshold"
		Me.txtBlockThreshold.Size = New System.Drawing.Size(52, 20)
		Me.txtBlockThreshold.TabIndex = 6
		Me.txtBlockThreshold.Text = "2.0"
		Me.ToolTip1.SetToolTip(Me.txtBlockThreshold, "Recommanded Value is anything > 1.000")
		'
		'btnBackupOpt
		'
		Me.btnBackupOpt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.btnBackupOpt.Location = New System.Drawing.Point(136, 388)
		Me.btnBackupOpt.Name = "btnBackupOpt"
		Me.btnBackupOpt.Size = New System.Drawing.Size(100, 28)
		Me.btnBackupOpt.TabIndex = 23
		Me.btnBackupOpt.Text = "Backup Options"
		Me.ToolTip1.SetToolTip(Me.btnBackupOpt, "Before unistalling SQL SPY click this button")
		'
		'txtFrom
		'
		Me.txtFrom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFrom.Enabled = False
		Me.txtFrom.Location = New System.Drawing.Point(168, 88)
		Me.txtFrom.Name = "txtFrom"
		Me.txtFrom.Size = New System.Drawing.Size(200, 20)
		Me.txtFrom.TabIndex = 10
		Me.ToolTip1.SetToolTip(Me.txtFrom, "From Email address")
		'
		'DataGrid1
		'
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.WhiteSmoke
		Me.DataGrid1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.DataGrid1.CaptionBackColor = System.Drawing.SystemColors.Control
		Me.DataGrid1.CaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.DataGrid1.CaptionForeColor = System.Drawing.SystemColors.ControlDarkDark
		Me.DataGrid1.DataMember = ""
		Me.DataGrid1.FlatMode = True
		Me.DataGrid1.GridLineColor = System.Drawing.Color.LightGray
		Me.DataGrid1.HeaderBackColor = System.Drawing.Color.Gainsboro
		Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
		Me.DataGrid1.Location = New System.Drawing.Point(8, 44)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.SelectionBackColor = System.Drawing.Color.Silver
		Me.DataGrid1.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid1.Size = New System.Drawing.Size(244, 148)
		Me.DataGrid1.TabIndex = 20
		Me.ToolTip1.SetToolTip(Me.DataGrid1, "Words to watch for")
		'
		'txtSendTo
		'
		Me.txtSendTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtSendTo.Location = New System.Drawing.Point(96, 328)
		Me.txtSendTo.Name = "txtSendTo"
		Me.txtSendTo.Size = New System.Drawing.Size(168, 20)
		Me.txtSendTo.TabIndex = 19
		Me.ToolTip1.SetToolTip(Me.txtSendTo, "Valid Emaill Address to Send To")
		'
		'txtDriveSpace
		'
		Me.txtDriveSpace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtDriveSpace.Location = New System.Drawing.Point(187, 76)
		Me.txtDriveSpace.Name = "txtDriveSpace"
		Me.txtDriveSpace.Size = New System.Drawing.Size(52, 20)
		Me.txtDriveSpace.TabIndex = 16
		Me.ToolTip1.SetToolTip(Me.txtDriveSpace, "Threshold Value for least amount of space")
		'
		'txtWorkLoad
		'
		Me.txtWorkLoad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtWorkLoad.Location = New System.Drawing.Point(187, 51)
		Me.txtWorkLoad.Name = "txtWorkLoad"
		Me.txtWorkLoad.Size = New System.Drawing.Size(52, 20)
		Me.txtWorkLoad.TabIndex = 14
		Me.ToolTip1.SetToolTip(Me.txtWorkLoad, "Threshold Value for Overall Workload")
		'
		'txtUserActivity
		'
		Me.txtUserActivity.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtUserActivity.Location = New System.Drawing.Point(187, 26)
		Me.txtUserActivity.Name = "txtUserActivity"
		Me.txtUserActivity.Size = New System.Drawing.Size(52, 20)
		Me.txtUserActivity.TabIndex = 12
		Me.ToolTip1.SetToolTip(Me.txtUserActivity, "Threshold Value for User Activity")
		'
		'Button1
		'
		Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.Button1.Location = New System.Drawing.Point(255, 388)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(152, 28)
		Me.Button1.TabIndex = 24
		Me.Button1.Text = "Application Properties"
		Me.ToolTip1.SetToolTip(Me.Button1, "Manage Application Properties")
		Me.Button1.UseVisualStyleBackColor = True
		Me.Button1.Visible = False
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.txtBlockThreshold)
		Me.GroupBox3.Controls.Add(Me.Label4)
		Me.GroupBox3.Location = New System.Drawing.Point(8, 172)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(384, 76)
		Me.GroupBox3.TabIndex = 5
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "Connection Wait Time"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(12, 20)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(296, 44)
		Me.Label4.TabIndex = 2
		Me.Label4.Text = "Define a wait time in seconds. Any value greater than 1.0 is accepted. Recommende" & _
		   "d value is 2.0 or higher."
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'GroupBox4
		'
		Me.GroupBox4.Controls.Add(Me.chkActivateEmail)
		Me.GroupBox4.Controls.Add(Me.txtFrom)
		Me.GroupBox4.Controls.Add(Me.Label3)
		Me.GroupBox4.Controls.Add(Me.txtPort)
		Me.GroupBox4.Controls.Add(Me.Label2)
		Me.GroupBox4.Controls.Add(Me.txtSMTP)
		Me.GroupBox4.Controls.Add(Me.Label1)
		Me.GroupBox4.Location = New System.Drawing.Point(8, 252)
		Me.GroupBox4.Name = "GroupBox4"
		Me.GroupBox4.Size = New System.Drawing.Size(384, 128)
		Me.GroupBox4.TabIndex = 6
		Me.GroupBox4.TabStop = False
		Me.GroupBox4.Text = "Email Configuration"
		'
		'chkActivateEmail
		'
		Me.chkActivateEmail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkActivateEmail.Location = New System.Drawing.Point(24, 24)
		Me.chkActivateEmail.Name = "chkActivateEmail"
		Me.chkActivateEmail.Size = New System.Drawing.Size(148, 22)
		Me.chkActivateEmail.TabIndex = 7
		Me.chkActivateEmail.Text = "Activate Sending Email"
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(8, 92)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(168, 20)
		Me.Label3.TabIndex = 5
		Me.Label3.Text = "From: (Must be a valid address)"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(280, 56)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(32, 16)
		Me.Label2.TabIndex = 3
		Me.Label2.Text = "Port"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 56)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(88, 16)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "SMTP Server:"
		'
		'gbxThresholds
		'
		Me.gbxThresholds.Controls.Add(Me.GroupBox5)
		Me.gbxThresholds.Controls.Add(Me.txtSendTo)
		Me.gbxThresholds.Controls.Add(Me.Label5)
		Me.gbxThresholds.Controls.Add(Me.txtDriveSpace)
		Me.gbxThresholds.Controls.Add(Me.txtWorkLoad)
		Me.gbxThresholds.Controls.Add(Me.txtUserActivity)
		Me.gbxThresholds.Controls.Add(Me.chkDriveSpace)
		Me.gbxThresholds.Controls.Add(Me.chkOverAll)
		Me.gbxThresholds.Controls.Add(Me.chkUserActivity)
		Me.gbxThresholds.Location = New System.Drawing.Point(396, 12)
		Me.gbxThresholds.Name = "gbxThresholds"
		Me.gbxThresholds.Size = New System.Drawing.Size(288, 368)
		Me.gbxThresholds.TabIndex = 7
		Me.gbxThresholds.TabStop = False
		Me.gbxThresholds.Text = "Thresholds and Warnings"
		'
		'GroupBox5
		'
		Me.GroupBox5.Controls.Add(Me.DataGrid1)
		Me.GroupBox5.Controls.Add(Me.chkISQL)
		Me.GroupBox5.Location = New System.Drawing.Point(16, 116)
		Me.GroupBox5.Name = "GroupBox5"
		Me.GroupBox5.Size = New System.Drawing.Size(264, 200)
		Me.GroupBox5.TabIndex = 8
		Me.GroupBox5.TabStop = False
		Me.GroupBox5.Text = "Incoming SQL"
		'
		'chkISQL
		'
		Me.chkISQL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkISQL.Location = New System.Drawing.Point(12, 22)
		Me.chkISQL.Name = "chkISQL"
		Me.chkISQL.Size = New System.Drawing.Size(236, 16)
		Me.chkISQL.TabIndex = 17
		Me.chkISQL.Text = "Scan Incoming SQL Statements"
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(16, 332)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(88, 16)
		Me.Label5.TabIndex = 7
		Me.Label5.Text = "Send Email To:"
		'
		'chkDriveSpace
		'
		Me.chkDriveSpace.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkDriveSpace.Location = New System.Drawing.Point(20, 76)
		Me.chkDriveSpace.Name = "chkDriveSpace"
		Me.chkDriveSpace.Size = New System.Drawing.Size(156, 20)
		Me.chkDriveSpace.TabIndex = 15
		Me.chkDriveSpace.Text = "Minimum Drive Space mb"
		'
		'chkOverAll
		'
		Me.chkOverAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkOverAll.Location = New System.Drawing.Point(20, 51)
		Me.chkOverAll.Name = "chkOverAll"
		Me.chkOverAll.Size = New System.Drawing.Size(156, 20)
		Me.chkOverAll.TabIndex = 13
		Me.chkOverAll.Text = "Max WorkLoad %"
		'
		'chkUserActivity
		'
		Me.chkUserActivity.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkUserActivity.Location = New System.Drawing.Point(20, 26)
		Me.chkUserActivity.Name = "chkUserActivity"
		Me.chkUserActivity.Size = New System.Drawing.Size(156, 20)
		Me.chkUserActivity.TabIndex = 11
		Me.chkUserActivity.Text = "Max User Activity %"
		'
		'frmOptions
		'
		Me.AcceptButton = Me.btnSave
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(694, 431)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.btnBackupOpt)
		Me.Controls.Add(Me.gbxThresholds)
		Me.Controls.Add(Me.GroupBox4)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.btnClose)
		Me.Controls.Add(Me.btnSave)
		Me.Controls.Add(Me.btnDefaults)
		Me.Controls.Add(Me.GroupBox1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmOptions"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Options"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.GroupBox4.ResumeLayout(False)
		Me.GroupBox4.PerformLayout()
		Me.gbxThresholds.ResumeLayout(False)
		Me.gbxThresholds.PerformLayout()
		Me.GroupBox5.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
