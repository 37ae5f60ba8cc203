<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJobCalX
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJobCalX))
        Me.gbxControls = New System.Windows.Forms.GroupBox()
        Me.JobCal = New System.Windows.Forms.MonthCalendar()
        Me.dgJobs = New System.Windows.Forms.DataGridView()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tbSaveAs = New System.Windows.Forms.ToolStripButton()
        Me.tbEmail = New System.Windows.Forms.ToolStripButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbxControls.SuspendLayout()
        CType(Me.dgJobs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxControls
        '
        Me.gbxControls.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxControls.Controls.Add(Me.JobCal)
        Me.gbxControls.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gbxControls.Location = New System.Drawing.Point(27, 0)
        Me.gbxControls.Name = "gbxControls"
        Me.gbxControls.Size = New System.Drawing.Size(678, 218)
        Me.gbxControls.TabIndex = 15
        Me.gbxControls.TabStop = False
        '
        'JobCal
        '
        Me.JobCal.BackColor = System.Drawing.Color.WhiteSmoke
        Me.JobCal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.JobCal.Location = New System.Drawing.Point(6, 11)
        Me.JobCal.Name = "JobCal"
        Me.JobCal.TabIndex = 12
        Me.JobCal.TitleBackColor = System.Drawing.Color.Gainsboro
        Me.JobCal.TitleForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.JobCal.TrailingForeColor = System.Drawing.Color.Gray
        '
        'dgJobs
        '
        Me.dgJobs.AllowUserToAddRows = False
        Me.dgJobs.AllowUserToDeleteRows = False
        Me.dgJobs.AllowUserToOrderColumns = True
        Me.dgJobs.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.dgJobs.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgJobs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgJobs.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.dgJobs.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.dgJobs.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgJobs.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgJobs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgJobs.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgJobs.GridColor = System.Drawing.Color.LightGray
        Me.dgJobs.Location = New System.Drawing.Point(27, 224)
        Me.dgJobs.Name = "dgJobs"
        Me.dgJobs.ReadOnly = True
        Me.dgJobs.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgJobs.RowHeadersVisible = False
        Me.dgJobs.RowHeadersWidth = 4
        Me.dgJobs.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        Me.dgJobs.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.dgJobs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgJobs.ShowEditingIcon = False
        Me.dgJobs.Size = New System.Drawing.Size(678, 220)
        Me.dgJobs.TabIndex = 14
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbSaveAs, Me.tbEmail})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(5, 2, 1, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(33, 456)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 16
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbSaveAs
        '
        Me.tbSaveAs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbSaveAs.Image = CType(resources.GetObject("tbSaveAs.Image"), System.Drawing.Image)
        Me.tbSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbSaveAs.Name = "tbSaveAs"
        Me.tbSaveAs.Padding = New System.Windows.Forms.Padding(7, 1, 0, 0)
        Me.tbSaveAs.Size = New System.Drawing.Size(20, 21)
        Me.tbSaveAs.ToolTipText = "Create Report"
        '
        'tbEmail
        '
        Me.tbEmail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEmail.Image = CType(resources.GetObject("tbEmail.Image"), System.Drawing.Image)
        Me.tbEmail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEmail.Name = "tbEmail"
        Me.tbEmail.Padding = New System.Windows.Forms.Padding(7, 1, 0, 0)
        Me.tbEmail.Size = New System.Drawing.Size(20, 21)
        Me.tbEmail.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.tbEmail.ToolTipText = "Email Results"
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
        Me.ToolTip1.ToolTipTitle = "Job Calendar Information"
        '
        'frmJobCalX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(707, 456)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.gbxControls)
        Me.Controls.Add(Me.dgJobs)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmJobCalX"
        Me.Text = "Job Calendar"
        Me.gbxControls.ResumeLayout(False)
        CType(Me.dgJobs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbxControls As System.Windows.Forms.GroupBox
    Friend WithEvents JobCal As System.Windows.Forms.MonthCalendar
    Friend WithEvents dgJobs As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbSaveAs As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbEmail As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
