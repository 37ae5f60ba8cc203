<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScriptOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkUnicode As System.Windows.Forms.CheckBox
    Friend WithEvents chkDrops As System.Windows.Forms.CheckBox
    Friend WithEvents chkPerm As System.Windows.Forms.CheckBox
    Friend WithEvents txtSavePath As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveTo As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkDefault As System.Windows.Forms.CheckBox
    Friend WithEvents chkBios As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkSepDrop As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkOneFileDrops As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkOneFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkUDDT As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkSeperateFolders As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScriptOptions))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkUDDT = New System.Windows.Forms.CheckBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkSeperateFolders = New System.Windows.Forms.CheckBox
        Me.chkOneFile = New System.Windows.Forms.CheckBox
        Me.chkOneFileDrops = New System.Windows.Forms.CheckBox
        Me.chkDrops = New System.Windows.Forms.CheckBox
        Me.chkSepDrop = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkBios = New System.Windows.Forms.CheckBox
        Me.chkDefault = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSaveTo = New System.Windows.Forms.Button
        Me.txtSavePath = New System.Windows.Forms.TextBox
        Me.chkPerm = New System.Windows.Forms.CheckBox
        Me.chkUnicode = New System.Windows.Forms.CheckBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkUDDT)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.chkSepDrop)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Controls.Add(Me.chkBios)
        Me.GroupBox1.Controls.Add(Me.chkDefault)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnSaveTo)
        Me.GroupBox1.Controls.Add(Me.txtSavePath)
        Me.GroupBox1.Controls.Add(Me.chkPerm)
        Me.GroupBox1.Controls.Add(Me.chkUnicode)
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Controls.Add(Me.btnOK)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(5, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(517, 321)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Options"
        '
        'chkUDDT
        '
        Me.chkUDDT.AutoSize = True
        Me.chkUDDT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkUDDT.Location = New System.Drawing.Point(330, 35)
        Me.chkUDDT.Name = "chkUDDT"
        Me.chkUDDT.Size = New System.Drawing.Size(143, 17)
        Me.chkUDDT.TabIndex = 20
        Me.chkUDDT.Text = "User Defined Data Types"
        Me.chkUDDT.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(470, 62)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkSeperateFolders)
        Me.GroupBox2.Controls.Add(Me.chkOneFile)
        Me.GroupBox2.Controls.Add(Me.chkOneFileDrops)
        Me.GroupBox2.Controls.Add(Me.chkDrops)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 115)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(495, 90)
        Me.GroupBox2.TabIndex = 18
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Output Type"
        '
        'chkSeperateFolders
        '
        Me.chkSeperateFolders.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSeperateFolders.Location = New System.Drawing.Point(20, 25)
        Me.chkSeperateFolders.Name = "chkSeperateFolders"
        Me.chkSeperateFolders.Size = New System.Drawing.Size(260, 20)
        Me.chkSeperateFolders.TabIndex = 6
        Me.chkSeperateFolders.Text = "Place Files in Seperate Folders based on Type"
        '
        'chkOneFile
        '
        Me.chkOneFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkOneFile.Location = New System.Drawing.Point(20, 55)
        Me.chkOneFile.Name = "chkOneFile"
        Me.chkOneFile.Size = New System.Drawing.Size(120, 20)
        Me.chkOneFile.TabIndex = 5
        Me.chkOneFile.Text = "Script as One File"
        '
        'chkOneFileDrops
        '
        Me.chkOneFileDrops.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkOneFileDrops.Location = New System.Drawing.Point(295, 55)
        Me.chkOneFileDrops.Name = "chkOneFileDrops"
        Me.chkOneFileDrops.Size = New System.Drawing.Size(145, 20)
        Me.chkOneFileDrops.TabIndex = 4
        Me.chkOneFileDrops.Text = "Include Drop Statement"
        '
        'chkDrops
        '
        Me.chkDrops.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDrops.Location = New System.Drawing.Point(295, 25)
        Me.chkDrops.Name = "chkDrops"
        Me.chkDrops.Size = New System.Drawing.Size(145, 20)
        Me.chkDrops.TabIndex = 3
        Me.chkDrops.Text = "Include Drop Statement"
        '
        'chkSepDrop
        '
        Me.chkSepDrop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSepDrop.Location = New System.Drawing.Point(189, 65)
        Me.chkSepDrop.Name = "chkSepDrop"
        Me.chkSepDrop.Size = New System.Drawing.Size(180, 20)
        Me.chkSepDrop.TabIndex = 16
        Me.chkSepDrop.Text = "Create Seperate Drop File"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(11, 100)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(495, 3)
        Me.Panel1.TabIndex = 15
        '
        'chkBios
        '
        Me.chkBios.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkBios.Location = New System.Drawing.Point(189, 35)
        Me.chkBios.Name = "chkBios"
        Me.chkBios.Size = New System.Drawing.Size(155, 20)
        Me.chkBios.TabIndex = 14
        Me.chkBios.Text = "Include Biographies"
        '
        'chkDefault
        '
        Me.chkDefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDefault.Location = New System.Drawing.Point(30, 280)
        Me.chkDefault.Name = "chkDefault"
        Me.chkDefault.Size = New System.Drawing.Size(110, 20)
        Me.chkDefault.TabIndex = 13
        Me.chkDefault.Text = "Save Settings"
        Me.ToolTip1.SetToolTip(Me.chkDefault, "Save these setting")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(25, 225)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(225, 15)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Save Path"
        '
        'btnSaveTo
        '
        Me.btnSaveTo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveTo.Location = New System.Drawing.Point(470, 240)
        Me.btnSaveTo.Name = "btnSaveTo"
        Me.btnSaveTo.Size = New System.Drawing.Size(30, 20)
        Me.btnSaveTo.TabIndex = 11
        Me.btnSaveTo.Text = "..."
        '
        'txtSavePath
        '
        Me.txtSavePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSavePath.Location = New System.Drawing.Point(25, 240)
        Me.txtSavePath.Name = "txtSavePath"
        Me.txtSavePath.Size = New System.Drawing.Size(435, 20)
        Me.txtSavePath.TabIndex = 10
        '
        'chkPerm
        '
        Me.chkPerm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkPerm.Location = New System.Drawing.Point(30, 65)
        Me.chkPerm.Name = "chkPerm"
        Me.chkPerm.Size = New System.Drawing.Size(175, 20)
        Me.chkPerm.TabIndex = 7
        Me.chkPerm.Text = "Include Object Permissions"
        '
        'chkUnicode
        '
        Me.chkUnicode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkUnicode.Location = New System.Drawing.Point(30, 35)
        Me.chkUnicode.Name = "chkUnicode"
        Me.chkUnicode.Size = New System.Drawing.Size(155, 20)
        Me.chkUnicode.TabIndex = 2
        Me.chkUnicode.Text = "Unicode (Default is ANSI)"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Location = New System.Drawing.Point(345, 280)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.btnCancel, "Cancel and Close")
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Location = New System.Drawing.Point(425, 280)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.btnOK, "Generate Script")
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
        Me.ToolTip1.ToolTipTitle = "Scription Option Info"
        '
        'frmScriptOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(529, 339)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmScriptOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Scripting Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
