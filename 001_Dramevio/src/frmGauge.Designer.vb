<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGauge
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
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGauge))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.tmrClose = New System.Windows.Forms.Timer(Me.components)
        Me.cnn = New System.Data.SqlClient.SqlConnection
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tbCopy = New System.Windows.Forms.ToolStripButton
        Me.tbEnable = New System.Windows.Forms.ToolStripButton
        Me.speedMem = New speed.SpeedControl
        Me.speedIO = New speed.SpeedControl
        Me.speedCPU = New speed.SpeedControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 2000
        '
        'tmrClose
        '
        Me.tmrClose.Interval = 1000
        '
        'cnn
        '
        Me.cnn.FireInfoMessageEventOnUserErrors = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbCopy, Me.tbEnable})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(25, 149)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbCopy
        '
        Me.tbCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbCopy.Image = CType(resources.GetObject("tbCopy.Image"), System.Drawing.Image)
        Me.tbCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbCopy.Name = "tbCopy"
        Me.tbCopy.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.tbCopy.Size = New System.Drawing.Size(22, 20)
        Me.tbCopy.ToolTipText = "Copy Image to Clipboard"
        '
        'tbEnable
        '
        Me.tbEnable.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEnable.Enabled = False
        Me.tbEnable.Image = CType(resources.GetObject("tbEnable.Image"), System.Drawing.Image)
        Me.tbEnable.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEnable.Name = "tbEnable"
        Me.tbEnable.Size = New System.Drawing.Size(22, 20)
        Me.tbEnable.Tag = "s"
        Me.tbEnable.ToolTipText = "Enable Threshold Monitoring"
        '
        'speedMem
        '
        Me.speedMem.BackColor = System.Drawing.Color.Black
        Me.speedMem.Location = New System.Drawing.Point(362, 3)
        Me.speedMem.Name = "speedMem"
        Me.speedMem.Size = New System.Drawing.Size(171, 161)
        Me.speedMem.Speed = 0
        Me.speedMem.TabIndex = 7
        '
        'speedIO
        '
        Me.speedIO.AutoSize = True
        Me.speedIO.BackColor = System.Drawing.Color.Black
        Me.speedIO.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.speedIO.Location = New System.Drawing.Point(28, 3)
        Me.speedIO.Name = "speedIO"
        Me.speedIO.Size = New System.Drawing.Size(171, 161)
        Me.speedIO.Speed = 0
        Me.speedIO.TabIndex = 8
        '
        'speedCPU
        '
        Me.speedCPU.AutoSize = True
        Me.speedCPU.BackColor = System.Drawing.Color.Black
        Me.speedCPU.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.speedCPU.Location = New System.Drawing.Point(195, 3)
        Me.speedCPU.Name = "speedCPU"
        Me.speedCPU.Size = New System.Drawing.Size(171, 161)
        Me.speedCPU.Speed = 0
        Me.speedCPU.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label1.ForeColor = System.Drawing.Color.LightSkyBlue
        Me.Label1.Location = New System.Drawing.Point(25, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(510, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Ratio of CPU, I/O and Memory for all user connections. The combined values should" & _
            " always = 100"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'frmGauge
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(535, 149)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.speedCPU)
        Me.Controls.Add(Me.speedMem)
        Me.Controls.Add(Me.speedIO)
        Me.Controls.Add(Me.ToolStrip1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmGauge"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tmrClose As System.Windows.Forms.Timer
    Friend WithEvents cnn As System.Data.SqlClient.SqlConnection
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents speedMem As speed.SpeedControl
    Friend WithEvents speedIO As speed.SpeedControl
    Friend WithEvents speedCPU As speed.SpeedControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbEnable As System.Windows.Forms.ToolStripButton
End Class
