Partial Public Class frmSQLErr
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents gbxTop As System.Windows.Forms.GroupBox
    Friend WithEvents gbxBottom As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dgErrorLog As System.Windows.Forms.DataGrid
    Friend WithEvents txtSearchCrit As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnSearchError As System.Windows.Forms.Button
    Friend WithEvents txtErrNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtResults As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnGoggleIT As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLErr))
        Me.gbxTop = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSearchCrit = New System.Windows.Forms.TextBox()
        Me.dgErrorLog = New System.Windows.Forms.DataGrid()
        Me.gbxBottom = New System.Windows.Forms.GroupBox()
        Me.btnGoggleIT = New System.Windows.Forms.Button()
        Me.txtResults = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtErrNumber = New System.Windows.Forms.TextBox()
        Me.btnSearchError = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbxTop.SuspendLayout()
        CType(Me.dgErrorLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxTop
        '
        Me.gbxTop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxTop.Controls.Add(Me.Label1)
        Me.gbxTop.Controls.Add(Me.Label2)
        Me.gbxTop.Controls.Add(Me.txtSearchCrit)
        Me.gbxTop.Controls.Add(Me.dgErrorLog)
        Me.gbxTop.Location = New System.Drawing.Point(5, 5)
        Me.gbxTop.Name = "gbxTop"
        Me.gbxTop.Size = New System.Drawing.Size(429, 0)
        Me.gbxTop.TabIndex = 0
        Me.gbxTop.TabStop = False
        Me.gbxTop.Text = "Search Error Logs"
        Me.gbxTop.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(220, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 40)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Type a word to search the SQL error logs for"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(180, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Search For:"
        '
        'txtSearchCrit
        '
        Me.txtSearchCrit.Location = New System.Drawing.Point(10, 45)
        Me.txtSearchCrit.Name = "txtSearchCrit"
        Me.txtSearchCrit.Size = New System.Drawing.Size(190, 20)
        Me.txtSearchCrit.TabIndex = 1
        '
        'dgErrorLog
        '
        Me.dgErrorLog.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgErrorLog.DataMember = ""
        Me.dgErrorLog.FlatMode = True
        Me.dgErrorLog.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgErrorLog.Location = New System.Drawing.Point(10, 80)
        Me.dgErrorLog.Name = "dgErrorLog"
        Me.dgErrorLog.Size = New System.Drawing.Size(560, 195)
        Me.dgErrorLog.TabIndex = 0
        '
        'gbxBottom
        '
        Me.gbxBottom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxBottom.Controls.Add(Me.btnGoggleIT)
        Me.gbxBottom.Controls.Add(Me.txtResults)
        Me.gbxBottom.Controls.Add(Me.Label4)
        Me.gbxBottom.Controls.Add(Me.txtErrNumber)
        Me.gbxBottom.Controls.Add(Me.btnSearchError)
        Me.gbxBottom.Controls.Add(Me.Label3)
        Me.gbxBottom.Location = New System.Drawing.Point(5, 5)
        Me.gbxBottom.Name = "gbxBottom"
        Me.gbxBottom.Size = New System.Drawing.Size(429, 225)
        Me.gbxBottom.TabIndex = 1
        Me.gbxBottom.TabStop = False
        Me.gbxBottom.Text = "Error Number Lookup"
        '
        'btnGoggleIT
        '
        Me.btnGoggleIT.Location = New System.Drawing.Point(324, 66)
        Me.btnGoggleIT.Name = "btnGoggleIT"
        Me.btnGoggleIT.Size = New System.Drawing.Size(80, 25)
        Me.btnGoggleIT.TabIndex = 14
        Me.btnGoggleIT.Text = "Google It"
        Me.ToolTip1.SetToolTip(Me.btnGoggleIT, "Send error to Google which will open the browser with results")
        '
        'txtResults
        '
        Me.txtResults.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtResults.Location = New System.Drawing.Point(10, 105)
        Me.txtResults.Multiline = True
        Me.txtResults.Name = "txtResults"
        Me.txtResults.ReadOnly = True
        Me.txtResults.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResults.Size = New System.Drawing.Size(413, 105)
        Me.txtResults.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 31)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(135, 15)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Search by Error Number"
        '
        'txtErrNumber
        '
        Me.txtErrNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtErrNumber.Location = New System.Drawing.Point(10, 71)
        Me.txtErrNumber.Name = "txtErrNumber"
        Me.txtErrNumber.Size = New System.Drawing.Size(211, 20)
        Me.txtErrNumber.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtErrNumber, "SQL Server error number")
        '
        'btnSearchError
        '
        Me.btnSearchError.Location = New System.Drawing.Point(234, 66)
        Me.btnSearchError.Name = "btnSearchError"
        Me.btnSearchError.Size = New System.Drawing.Size(80, 25)
        Me.btnSearchError.TabIndex = 1
        Me.btnSearchError.Text = "Search"
        Me.ToolTip1.SetToolTip(Me.btnSearchError, "Search SQL Server for error information")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 15)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Error"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(353, 240)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 25)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        Me.ToolTip1.SetToolTip(Me.btnClose, "Close Window")
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 15000
        Me.ToolTip1.BackColor = System.Drawing.Color.Black
        Me.ToolTip1.ForeColor = System.Drawing.Color.LawnGreen
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Error Number Lookup Info"
        '
        'frmSQLErr
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(440, 273)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.gbxBottom)
        Me.Controls.Add(Me.gbxTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSQLErr"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Error Number Lookup"
        Me.gbxTop.ResumeLayout(False)
        Me.gbxTop.PerformLayout()
        CType(Me.dgErrorLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxBottom.ResumeLayout(False)
        Me.gbxBottom.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
