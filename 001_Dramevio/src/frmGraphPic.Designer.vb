Partial Class frmGraphPic
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
                System.GC.SuppressFinalize(Me)
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents picGraph As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents tmrClose As System.Windows.Forms.Timer
    Friend WithEvents lblStatusBar As System.Windows.Forms.Label
    Friend WithEvents picHelp As System.Windows.Forms.PictureBox
    Friend WithEvents cnn As System.Data.SqlClient.SqlConnection
    Friend WithEvents tmrGarbageCollector As System.Windows.Forms.Timer
    Friend WithEvents FlatComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents tmrGraph As System.Windows.Forms.Timer
    Friend WithEvents mContextMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents muBackColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents muGridColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents muLineColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents muGraphStyle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents muStandardLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents muVertFill As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnHideTimeLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbThreshold As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbCopy As System.Windows.Forms.ToolStripButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGraphPic))
        Me.picGraph = New System.Windows.Forms.PictureBox
        Me.lblValue = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FlatComboBox1 = New System.Windows.Forms.ComboBox
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.tmrClose = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatusBar = New System.Windows.Forms.Label
        Me.picHelp = New System.Windows.Forms.PictureBox
        Me.cnn = New System.Data.SqlClient.SqlConnection
        Me.tmrGarbageCollector = New System.Windows.Forms.Timer(Me.components)
        Me.tmrGraph = New System.Windows.Forms.Timer(Me.components)
        Me.mContextMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.muBackColor = New System.Windows.Forms.ToolStripMenuItem
        Me.muGridColor = New System.Windows.Forms.ToolStripMenuItem
        Me.muLineColor = New System.Windows.Forms.ToolStripMenuItem
        Me.muGraphStyle = New System.Windows.Forms.ToolStripMenuItem
        Me.muStandardLine = New System.Windows.Forms.ToolStripMenuItem
        Me.muVertFill = New System.Windows.Forms.ToolStripMenuItem
        Me.mnHideTimeLine = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tbPause = New System.Windows.Forms.ToolStripButton
        Me.tbThreshold = New System.Windows.Forms.ToolStripButton
        Me.tbCopy = New System.Windows.Forms.ToolStripButton
        CType(Me.picGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mContextMnu.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'picGraph
        '
        Me.picGraph.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picGraph.BackColor = System.Drawing.Color.Black
        Me.picGraph.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picGraph.Location = New System.Drawing.Point(27, 6)
        Me.picGraph.Name = "picGraph"
        Me.picGraph.Size = New System.Drawing.Size(567, 255)
        Me.picGraph.TabIndex = 2
        Me.picGraph.TabStop = False
        '
        'lblValue
        '
        Me.lblValue.BackColor = System.Drawing.Color.Black
        Me.lblValue.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValue.ForeColor = System.Drawing.Color.White
        Me.lblValue.Location = New System.Drawing.Point(8, -18)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(24, 18)
        Me.lblValue.TabIndex = 4
        Me.lblValue.Text = "100"
        Me.lblValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        'FlatComboBox1
        '
        Me.FlatComboBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlatComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FlatComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FlatComboBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FlatComboBox1.Items.AddRange(New Object() {"2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "25", "30", "35", "40", "45", "50", "55", "60", "90", "120"})
        Me.FlatComboBox1.Location = New System.Drawing.Point(534, 273)
        Me.FlatComboBox1.MaxDropDownItems = 10
        Me.FlatComboBox1.Name = "FlatComboBox1"
        Me.FlatComboBox1.Size = New System.Drawing.Size(60, 23)
        Me.FlatComboBox1.TabIndex = 28
        Me.ToolTip1.SetToolTip(Me.FlatComboBox1, "Select a Refresh Rate")
        '
        'ColorDialog1
        '
        Me.ColorDialog1.Color = System.Drawing.Color.Blue
        Me.ColorDialog1.FullOpen = True
        '
        'tmrClose
        '
        Me.tmrClose.Interval = 1000
        '
        'lblStatusBar
        '
        Me.lblStatusBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatusBar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblStatusBar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusBar.Location = New System.Drawing.Point(27, 269)
        Me.lblStatusBar.Name = "lblStatusBar"
        Me.lblStatusBar.Size = New System.Drawing.Size(569, 30)
        Me.lblStatusBar.TabIndex = 26
        Me.lblStatusBar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picHelp
        '
        Me.picHelp.Image = CType(resources.GetObject("picHelp.Image"), System.Drawing.Image)
        Me.picHelp.Location = New System.Drawing.Point(450, 275)
        Me.picHelp.Name = "picHelp"
        Me.picHelp.Size = New System.Drawing.Size(16, 16)
        Me.picHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picHelp.TabIndex = 27
        Me.picHelp.TabStop = False
        '
        'cnn
        '
        Me.cnn.FireInfoMessageEventOnUserErrors = False
        '
        'tmrGarbageCollector
        '
        Me.tmrGarbageCollector.Enabled = True
        Me.tmrGarbageCollector.Interval = 45000
        '
        'tmrGraph
        '
        Me.tmrGraph.Interval = 3000
        '
        'mContextMnu
        '
        Me.mContextMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.muBackColor, Me.muGridColor, Me.muLineColor, Me.muGraphStyle, Me.mnHideTimeLine})
        Me.mContextMnu.Name = "mContextMnu"
        Me.mContextMnu.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.mContextMnu.Size = New System.Drawing.Size(168, 114)
        '
        'muBackColor
        '
        Me.muBackColor.Image = CType(resources.GetObject("muBackColor.Image"), System.Drawing.Image)
        Me.muBackColor.Name = "muBackColor"
        Me.muBackColor.Size = New System.Drawing.Size(167, 22)
        Me.muBackColor.Text = "Graph Back Color"
        '
        'muGridColor
        '
        Me.muGridColor.Image = CType(resources.GetObject("muGridColor.Image"), System.Drawing.Image)
        Me.muGridColor.Name = "muGridColor"
        Me.muGridColor.Size = New System.Drawing.Size(167, 22)
        Me.muGridColor.Text = "Grid Color"
        '
        'muLineColor
        '
        Me.muLineColor.Image = CType(resources.GetObject("muLineColor.Image"), System.Drawing.Image)
        Me.muLineColor.Name = "muLineColor"
        Me.muLineColor.Size = New System.Drawing.Size(167, 22)
        Me.muLineColor.Text = "Graph Line Color"
        '
        'muGraphStyle
        '
        Me.muGraphStyle.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.muStandardLine, Me.muVertFill})
        Me.muGraphStyle.Image = CType(resources.GetObject("muGraphStyle.Image"), System.Drawing.Image)
        Me.muGraphStyle.Name = "muGraphStyle"
        Me.muGraphStyle.Size = New System.Drawing.Size(167, 22)
        Me.muGraphStyle.Text = "Graph Style"
        '
        'muStandardLine
        '
        Me.muStandardLine.Image = CType(resources.GetObject("muStandardLine.Image"), System.Drawing.Image)
        Me.muStandardLine.Name = "muStandardLine"
        Me.muStandardLine.Size = New System.Drawing.Size(151, 22)
        Me.muStandardLine.Text = "Standard Line"
        '
        'muVertFill
        '
        Me.muVertFill.Image = CType(resources.GetObject("muVertFill.Image"), System.Drawing.Image)
        Me.muVertFill.Name = "muVertFill"
        Me.muVertFill.Size = New System.Drawing.Size(151, 22)
        Me.muVertFill.Text = "Vertical Fill"
        '
        'mnHideTimeLine
        '
        Me.mnHideTimeLine.CheckOnClick = True
        Me.mnHideTimeLine.Name = "mnHideTimeLine"
        Me.mnHideTimeLine.Size = New System.Drawing.Size(167, 22)
        Me.mnHideTimeLine.Text = "Hide Timeline"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbPause, Me.tbThreshold, Me.tbCopy})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(24, 306)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 30
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbPause
        '
        Me.tbPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbPause.Image = CType(resources.GetObject("tbPause.Image"), System.Drawing.Image)
        Me.tbPause.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbPause.Name = "tbPause"
        Me.tbPause.Size = New System.Drawing.Size(21, 20)
        Me.tbPause.ToolTipText = "Start and Stop"
        '
        'tbThreshold
        '
        Me.tbThreshold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbThreshold.Image = CType(resources.GetObject("tbThreshold.Image"), System.Drawing.Image)
        Me.tbThreshold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbThreshold.Name = "tbThreshold"
        Me.tbThreshold.Size = New System.Drawing.Size(21, 20)
        Me.tbThreshold.Tag = "0"
        Me.tbThreshold.ToolTipText = "Enable Threshold Monitoring"
        '
        'tbCopy
        '
        Me.tbCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbCopy.Image = CType(resources.GetObject("tbCopy.Image"), System.Drawing.Image)
        Me.tbCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbCopy.Name = "tbCopy"
        Me.tbCopy.Size = New System.Drawing.Size(21, 20)
        Me.tbCopy.ToolTipText = "Copy Graph to Clipboard"
        '
        'frmGraphPic
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(600, 306)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.picGraph)
        Me.Controls.Add(Me.FlatComboBox1)
        Me.Controls.Add(Me.picHelp)
        Me.Controls.Add(Me.lblStatusBar)
        Me.Controls.Add(Me.lblValue)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmGraphPic"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = ""
        CType(Me.picGraph, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mContextMnu.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
