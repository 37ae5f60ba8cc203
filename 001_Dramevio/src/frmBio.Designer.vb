<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBio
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBio))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbBC = New System.Windows.Forms.RadioButton
        Me.rbAll = New System.Windows.Forms.RadioButton
        Me.rbFunctions = New System.Windows.Forms.RadioButton
        Me.rbProcs = New System.Windows.Forms.RadioButton
        Me.rbViews = New System.Windows.Forms.RadioButton
        Me.rbTables = New System.Windows.Forms.RadioButton
        Me.lblSelect = New System.Windows.Forms.Label
        Me.chkBoxRpt = New System.Windows.Forms.CheckedListBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tbGenerateRpt = New System.Windows.Forms.ToolStripButton
        Me.tbSQL = New System.Windows.Forms.ToolStripButton
        Me.tbDep = New System.Windows.Forms.ToolStripButton
        Me.GroupBox1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.rbBC)
        Me.GroupBox1.Controls.Add(Me.rbAll)
        Me.GroupBox1.Controls.Add(Me.rbFunctions)
        Me.GroupBox1.Controls.Add(Me.rbProcs)
        Me.GroupBox1.Controls.Add(Me.rbViews)
        Me.GroupBox1.Controls.Add(Me.rbTables)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(36, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(718, 66)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Data Objects to Report on:"
        '
        'rbBC
        '
        Me.rbBC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbBC.Location = New System.Drawing.Point(335, 32)
        Me.rbBC.Name = "rbBC"
        Me.rbBC.Size = New System.Drawing.Size(105, 18)
        Me.rbBC.TabIndex = 4
        Me.rbBC.Text = "Bound Columns"
        '
        'rbAll
        '
        Me.rbAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbAll.Location = New System.Drawing.Point(445, 32)
        Me.rbAll.Name = "rbAll"
        Me.rbAll.Size = New System.Drawing.Size(65, 18)
        Me.rbAll.TabIndex = 5
        Me.rbAll.Text = "List All"
        '
        'rbFunctions
        '
        Me.rbFunctions.BackColor = System.Drawing.Color.Transparent
        Me.rbFunctions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbFunctions.Location = New System.Drawing.Point(254, 32)
        Me.rbFunctions.Name = "rbFunctions"
        Me.rbFunctions.Size = New System.Drawing.Size(72, 18)
        Me.rbFunctions.TabIndex = 3
        Me.rbFunctions.Text = "Functions"
        Me.rbFunctions.UseVisualStyleBackColor = False
        '
        'rbProcs
        '
        Me.rbProcs.BackColor = System.Drawing.Color.Transparent
        Me.rbProcs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbProcs.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbProcs.Location = New System.Drawing.Point(136, 32)
        Me.rbProcs.Name = "rbProcs"
        Me.rbProcs.Size = New System.Drawing.Size(112, 18)
        Me.rbProcs.TabIndex = 2
        Me.rbProcs.Text = "Stored Procedures"
        Me.rbProcs.UseVisualStyleBackColor = False
        '
        'rbViews
        '
        Me.rbViews.BackColor = System.Drawing.Color.Transparent
        Me.rbViews.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbViews.Location = New System.Drawing.Point(78, 32)
        Me.rbViews.Name = "rbViews"
        Me.rbViews.Size = New System.Drawing.Size(52, 18)
        Me.rbViews.TabIndex = 1
        Me.rbViews.Text = "Views"
        Me.rbViews.UseVisualStyleBackColor = False
        '
        'rbTables
        '
        Me.rbTables.BackColor = System.Drawing.Color.Transparent
        Me.rbTables.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbTables.Location = New System.Drawing.Point(14, 32)
        Me.rbTables.Name = "rbTables"
        Me.rbTables.Size = New System.Drawing.Size(58, 18)
        Me.rbTables.TabIndex = 0
        Me.rbTables.Text = "Tables"
        Me.rbTables.UseVisualStyleBackColor = False
        '
        'lblSelect
        '
        Me.lblSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSelect.BackColor = System.Drawing.Color.White
        Me.lblSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblSelect.Image = CType(resources.GetObject("lblSelect.Image"), System.Drawing.Image)
        Me.lblSelect.Location = New System.Drawing.Point(641, 330)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(102, 30)
        Me.lblSelect.TabIndex = 5
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkBoxRpt
        '
        Me.chkBoxRpt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBoxRpt.BackColor = System.Drawing.Color.White
        Me.chkBoxRpt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.chkBoxRpt.CheckOnClick = True
        Me.chkBoxRpt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBoxRpt.Location = New System.Drawing.Point(36, 79)
        Me.chkBoxRpt.Name = "chkBoxRpt"
        Me.chkBoxRpt.Size = New System.Drawing.Size(718, 287)
        Me.chkBoxRpt.Sorted = True
        Me.chkBoxRpt.TabIndex = 4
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
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbGenerateRpt, Me.tbSQL, Me.tbDep})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(32, 369)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbGenerateRpt
        '
        Me.tbGenerateRpt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbGenerateRpt.Image = CType(resources.GetObject("tbGenerateRpt.Image"), System.Drawing.Image)
        Me.tbGenerateRpt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbGenerateRpt.Margin = New System.Windows.Forms.Padding(2, 1, 0, 2)
        Me.tbGenerateRpt.Name = "tbGenerateRpt"
        Me.tbGenerateRpt.Padding = New System.Windows.Forms.Padding(5, 3, 0, 0)
        Me.tbGenerateRpt.Size = New System.Drawing.Size(27, 27)
        Me.tbGenerateRpt.ToolTipText = "Create Biography Report of Selected Objects"
        '
        'tbSQL
        '
        Me.tbSQL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbSQL.Image = CType(resources.GetObject("tbSQL.Image"), System.Drawing.Image)
        Me.tbSQL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbSQL.Margin = New System.Windows.Forms.Padding(2, 1, 0, 2)
        Me.tbSQL.Name = "tbSQL"
        Me.tbSQL.Padding = New System.Windows.Forms.Padding(4, 3, 0, 0)
        Me.tbSQL.Size = New System.Drawing.Size(27, 27)
        Me.tbSQL.ToolTipText = "Generate SQL Scripts of Selected Objects"
        '
        'tbDep
        '
        Me.tbDep.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDep.Image = CType(resources.GetObject("tbDep.Image"), System.Drawing.Image)
        Me.tbDep.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDep.Margin = New System.Windows.Forms.Padding(2, 1, 0, 2)
        Me.tbDep.Name = "tbDep"
        Me.tbDep.Padding = New System.Windows.Forms.Padding(4, 3, 0, 0)
        Me.tbDep.Size = New System.Drawing.Size(27, 27)
        Me.tbDep.ToolTipText = "Generate Dependencies Report of Selected Objects"
        '
        'frmBio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(766, 369)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.chkBoxRpt)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Biographies"
        Me.GroupBox1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbBC As System.Windows.Forms.RadioButton
    Friend WithEvents rbAll As System.Windows.Forms.RadioButton
    Friend WithEvents rbFunctions As System.Windows.Forms.RadioButton
    Friend WithEvents rbProcs As System.Windows.Forms.RadioButton
    Friend WithEvents rbViews As System.Windows.Forms.RadioButton
    Friend WithEvents rbTables As System.Windows.Forms.RadioButton
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents chkBoxRpt As System.Windows.Forms.CheckedListBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbGenerateRpt As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbSQL As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDep As System.Windows.Forms.ToolStripButton
End Class
