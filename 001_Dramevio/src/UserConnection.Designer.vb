Partial Class UserConn
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
                GC.SuppressFinalize(Me)
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ucGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbSaveAs As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbEmail As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbThreshold As System.Windows.Forms.ToolStripButton
    Friend WithEvents tmrScan As System.Windows.Forms.Timer
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents Panel0 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tmrClose As System.Windows.Forms.Timer
    Friend WithEvents tmrGarbageCollector As System.Windows.Forms.Timer
    Friend WithEvents PicBoxHelp As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserConn))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.tmrScan = New System.Windows.Forms.Timer(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Panel0 = New System.Windows.Forms.StatusBarPanel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrClose = New System.Windows.Forms.Timer(Me.components)
        Me.tmrGarbageCollector = New System.Windows.Forms.Timer(Me.components)
        Me.PicBoxHelp = New System.Windows.Forms.PictureBox
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.ucGrid = New System.Windows.Forms.DataGridView
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tbSaveAs = New System.Windows.Forms.ToolStripButton
        Me.tbEmail = New System.Windows.Forms.ToolStripButton
        Me.tbPause = New System.Windows.Forms.ToolStripButton
        Me.tbThreshold = New System.Windows.Forms.ToolStripButton
        CType(Me.Panel0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBoxHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.LeftToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        CType(Me.ucGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrScan
        '
        Me.tmrScan.Interval = 2300
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 352)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Panel0})
        Me.StatusBar1.Size = New System.Drawing.Size(700, 23)
        Me.StatusBar1.TabIndex = 1
        '
        'Panel0
        '
        Me.Panel0.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.Panel0.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.None
        Me.Panel0.MinWidth = 50
        Me.Panel0.Name = "Panel0"
        Me.Panel0.Width = 50
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 15000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "User Connection Information"
        '
        'tmrClose
        '
        Me.tmrClose.Interval = 1000
        '
        'tmrGarbageCollector
        '
        Me.tmrGarbageCollector.Enabled = True
        Me.tmrGarbageCollector.Interval = 25000
        '
        'PicBoxHelp
        '
        Me.PicBoxHelp.Image = CType(resources.GetObject("PicBoxHelp.Image"), System.Drawing.Image)
        Me.PicBoxHelp.Location = New System.Drawing.Point(20, 10)
        Me.PicBoxHelp.Name = "PicBoxHelp"
        Me.PicBoxHelp.Size = New System.Drawing.Size(16, 16)
        Me.PicBoxHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicBoxHelp.TabIndex = 3
        Me.PicBoxHelp.TabStop = False
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.ucGrid)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(676, 352)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'ToolStripContainer1.LeftToolStripPanel
        '
        Me.ToolStripContainer1.LeftToolStripPanel.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripContainer1.LeftToolStripPanel.Controls.Add(Me.ToolStrip1)
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.RightToolStripPanelVisible = False
        Me.ToolStripContainer1.Size = New System.Drawing.Size(700, 352)
        Me.ToolStripContainer1.TabIndex = 5
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        Me.ToolStripContainer1.TopToolStripPanelVisible = False
        '
        'ucGrid
        '
        Me.ucGrid.AllowUserToAddRows = False
        Me.ucGrid.AllowUserToDeleteRows = False
        Me.ucGrid.AllowUserToOrderColumns = True
        Me.ucGrid.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.DarkGray
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.ucGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ucGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucGrid.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.ucGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ucGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.ucGrid.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ucGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ucGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.ucGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ucGrid.GridColor = System.Drawing.Color.LightGray
        Me.ucGrid.Location = New System.Drawing.Point(3, 3)
        Me.ucGrid.Name = "ucGrid"
        Me.ucGrid.ReadOnly = True
        Me.ucGrid.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.DarkGray
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ucGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.ucGrid.RowHeadersWidth = 25
        Me.ucGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.ucGrid.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.ucGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ucGrid.ShowEditingIcon = False
        Me.ucGrid.Size = New System.Drawing.Size(668, 342)
        Me.ucGrid.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbSaveAs, Me.tbEmail, Me.tbPause, Me.tbThreshold})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 3)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(24, 94)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbSaveAs
        '
        Me.tbSaveAs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbSaveAs.Image = CType(resources.GetObject("tbSaveAs.Image"), System.Drawing.Image)
        Me.tbSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbSaveAs.Name = "tbSaveAs"
        Me.tbSaveAs.Size = New System.Drawing.Size(22, 20)
        Me.tbSaveAs.ToolTipText = "Create Report"
        '
        'tbEmail
        '
        Me.tbEmail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEmail.Image = CType(resources.GetObject("tbEmail.Image"), System.Drawing.Image)
        Me.tbEmail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEmail.Name = "tbEmail"
        Me.tbEmail.Size = New System.Drawing.Size(22, 20)
        Me.tbEmail.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.tbEmail.ToolTipText = "Email Results"
        '
        'tbPause
        '
        Me.tbPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbPause.Image = CType(resources.GetObject("tbPause.Image"), System.Drawing.Image)
        Me.tbPause.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbPause.Name = "tbPause"
        Me.tbPause.Size = New System.Drawing.Size(22, 20)
        Me.tbPause.ToolTipText = "Pause"
        '
        'tbThreshold
        '
        Me.tbThreshold.CheckOnClick = True
        Me.tbThreshold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbThreshold.Image = CType(resources.GetObject("tbThreshold.Image"), System.Drawing.Image)
        Me.tbThreshold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbThreshold.Name = "tbThreshold"
        Me.tbThreshold.Size = New System.Drawing.Size(22, 20)
        Me.tbThreshold.ToolTipText = "Enable Blocking\Waittime Monitoring"
        '
        'UserConn
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(700, 375)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.PicBoxHelp)
        Me.Controls.Add(Me.StatusBar1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "UserConn"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = ""
        Me.Text = "Live Connection Statistics"
        CType(Me.Panel0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBoxHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.LeftToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.LeftToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        CType(Me.ucGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
