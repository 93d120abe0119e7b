<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProperties
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Form_Initialize_Renamed()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents chckUseWisard As System.Windows.Forms.CheckBox
	Public WithEvents optDisableUndoRedo As System.Windows.Forms.RadioButton
	Public WithEvents optEnableUndoRedo As System.Windows.Forms.RadioButton
	Public WithEvents fraUndoRedo As System.Windows.Forms.GroupBox
	Public WithEvents optCommitTrue As System.Windows.Forms.RadioButton
	Public WithEvents optCommitFalse As System.Windows.Forms.RadioButton
	Public WithEvents fraStatistics As System.Windows.Forms.GroupBox
	Public WithEvents optAssignFalse As System.Windows.Forms.RadioButton
	Public WithEvents optAssignTrue As System.Windows.Forms.RadioButton
	Public WithEvents fraAssign As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProperties))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.chckUseWisard = New System.Windows.Forms.CheckBox()
		Me.fraUndoRedo = New System.Windows.Forms.GroupBox()
		Me.optDisableUndoRedo = New System.Windows.Forms.RadioButton()
		Me.optEnableUndoRedo = New System.Windows.Forms.RadioButton()
		Me.fraStatistics = New System.Windows.Forms.GroupBox()
		Me.optCommitTrue = New System.Windows.Forms.RadioButton()
		Me.optCommitFalse = New System.Windows.Forms.RadioButton()
		Me.fraAssign = New System.Windows.Forms.GroupBox()
		Me.optAssignFalse = New System.Windows.Forms.RadioButton()
		Me.optAssignTrue = New System.Windows.Forms.RadioButton()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.fraUndoRedo.SuspendLayout()
		Me.fraStatistics.SuspendLayout()
		Me.fraAssign.SuspendLayout()
		Me.SuspendLayout()
		'
		'chckUseWisard
		'
		Me.chckUseWisard.BackColor = System.Drawing.SystemColors.Control
		Me.chckUseWisard.Cursor = System.Windows.Forms.Cursors.Default
		Me.chckUseWisard.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chckUseWisard.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chckUseWisard.Location = New System.Drawing.Point(40, 224)
		Me.chckUseWisard.Name = "chckUseWisard"
		Me.chckUseWisard.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chckUseWisard.Size = New System.Drawing.Size(173, 17)
		Me.chckUseWisard.TabIndex = 11
		Me.chckUseWisard.Text = "Use Districting Wizard"
		Me.chckUseWisard.UseVisualStyleBackColor = False
		'
		'fraUndoRedo
		'
		Me.fraUndoRedo.BackColor = System.Drawing.SystemColors.Control
		Me.fraUndoRedo.Controls.Add(Me.optDisableUndoRedo)
		Me.fraUndoRedo.Controls.Add(Me.optEnableUndoRedo)
		Me.fraUndoRedo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraUndoRedo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraUndoRedo.Location = New System.Drawing.Point(32, 416)
		Me.fraUndoRedo.Name = "fraUndoRedo"
		Me.fraUndoRedo.Padding = New System.Windows.Forms.Padding(0)
		Me.fraUndoRedo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraUndoRedo.Size = New System.Drawing.Size(329, 89)
		Me.fraUndoRedo.TabIndex = 8
		Me.fraUndoRedo.TabStop = False
		Me.fraUndoRedo.Text = "Undo / Redo"
		Me.fraUndoRedo.Visible = False
		'
		'optDisableUndoRedo
		'
		Me.optDisableUndoRedo.BackColor = System.Drawing.SystemColors.Control
		Me.optDisableUndoRedo.Cursor = System.Windows.Forms.Cursors.Default
		Me.optDisableUndoRedo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optDisableUndoRedo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optDisableUndoRedo.Location = New System.Drawing.Point(24, 48)
		Me.optDisableUndoRedo.Name = "optDisableUndoRedo"
		Me.optDisableUndoRedo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optDisableUndoRedo.Size = New System.Drawing.Size(297, 24)
		Me.optDisableUndoRedo.TabIndex = 10
		Me.optDisableUndoRedo.TabStop = True
		Me.optDisableUndoRedo.Text = "Disable Undo / Redo on District Assignments"
		Me.optDisableUndoRedo.UseVisualStyleBackColor = False
		'
		'optEnableUndoRedo
		'
		Me.optEnableUndoRedo.BackColor = System.Drawing.SystemColors.Control
		Me.optEnableUndoRedo.Checked = True
		Me.optEnableUndoRedo.Cursor = System.Windows.Forms.Cursors.Default
		Me.optEnableUndoRedo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optEnableUndoRedo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optEnableUndoRedo.Location = New System.Drawing.Point(24, 24)
		Me.optEnableUndoRedo.Name = "optEnableUndoRedo"
		Me.optEnableUndoRedo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optEnableUndoRedo.Size = New System.Drawing.Size(284, 24)
		Me.optEnableUndoRedo.TabIndex = 9
		Me.optEnableUndoRedo.TabStop = True
		Me.optEnableUndoRedo.Text = "Enable Undo / Redo on District Assignments"
		Me.optEnableUndoRedo.UseVisualStyleBackColor = False
		'
		'fraStatistics
		'
		Me.fraStatistics.BackColor = System.Drawing.SystemColors.Control
		Me.fraStatistics.Controls.Add(Me.optCommitTrue)
		Me.fraStatistics.Controls.Add(Me.optCommitFalse)
		Me.fraStatistics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraStatistics.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraStatistics.Location = New System.Drawing.Point(16, 120)
		Me.fraStatistics.Name = "fraStatistics"
		Me.fraStatistics.Padding = New System.Windows.Forms.Padding(0)
		Me.fraStatistics.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraStatistics.Size = New System.Drawing.Size(361, 89)
		Me.fraStatistics.TabIndex = 5
		Me.fraStatistics.TabStop = False
		Me.fraStatistics.Text = "Preview Statistics"
		'
		'optCommitTrue
		'
		Me.optCommitTrue.BackColor = System.Drawing.SystemColors.Control
		Me.optCommitTrue.Checked = True
		Me.optCommitTrue.Cursor = System.Windows.Forms.Cursors.Default
		Me.optCommitTrue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optCommitTrue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optCommitTrue.Location = New System.Drawing.Point(24, 24)
		Me.optCommitTrue.Name = "optCommitTrue"
		Me.optCommitTrue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optCommitTrue.Size = New System.Drawing.Size(284, 24)
		Me.optCommitTrue.TabIndex = 7
		Me.optCommitTrue.TabStop = True
		Me.optCommitTrue.Text = "Display changes in statistics immediately after selection"
		Me.optCommitTrue.UseVisualStyleBackColor = False
		'
		'optCommitFalse
		'
		Me.optCommitFalse.BackColor = System.Drawing.SystemColors.Control
		Me.optCommitFalse.Cursor = System.Windows.Forms.Cursors.Default
		Me.optCommitFalse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optCommitFalse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optCommitFalse.Location = New System.Drawing.Point(24, 48)
		Me.optCommitFalse.Name = "optCommitFalse"
		Me.optCommitFalse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optCommitFalse.Size = New System.Drawing.Size(329, 24)
		Me.optCommitFalse.TabIndex = 6
		Me.optCommitFalse.TabStop = True
		Me.optCommitFalse.Text = "Use Preview Statistics menu item to view changes in statistics"
		Me.optCommitFalse.UseVisualStyleBackColor = False
		'
		'fraAssign
		'
		Me.fraAssign.BackColor = System.Drawing.SystemColors.Control
		Me.fraAssign.Controls.Add(Me.optAssignFalse)
		Me.fraAssign.Controls.Add(Me.optAssignTrue)
		Me.fraAssign.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAssign.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAssign.Location = New System.Drawing.Point(16, 16)
		Me.fraAssign.Name = "fraAssign"
		Me.fraAssign.Padding = New System.Windows.Forms.Padding(0)
		Me.fraAssign.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraAssign.Size = New System.Drawing.Size(361, 89)
		Me.fraAssign.TabIndex = 2
		Me.fraAssign.TabStop = False
		Me.fraAssign.Text = "Assign District Selection"
		'
		'optAssignFalse
		'
		Me.optAssignFalse.BackColor = System.Drawing.SystemColors.Control
		Me.optAssignFalse.Checked = True
		Me.optAssignFalse.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAssignFalse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optAssignFalse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAssignFalse.Location = New System.Drawing.Point(24, 24)
		Me.optAssignFalse.Name = "optAssignFalse"
		Me.optAssignFalse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAssignFalse.Size = New System.Drawing.Size(225, 24)
		Me.optAssignFalse.TabIndex = 4
		Me.optAssignFalse.TabStop = True
		Me.optAssignFalse.Text = "Use Assign menu item to make changes"
		Me.optAssignFalse.UseVisualStyleBackColor = False
		'
		'optAssignTrue
		'
		Me.optAssignTrue.BackColor = System.Drawing.SystemColors.Control
		Me.optAssignTrue.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAssignTrue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optAssignTrue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAssignTrue.Location = New System.Drawing.Point(24, 48)
		Me.optAssignTrue.Name = "optAssignTrue"
		Me.optAssignTrue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAssignTrue.Size = New System.Drawing.Size(233, 24)
		Me.optAssignTrue.TabIndex = 3
		Me.optAssignTrue.TabStop = True
		Me.optAssignTrue.Text = "Assign changes immediately after selection"
		Me.optAssignTrue.UseVisualStyleBackColor = False
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(296, 272)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 26)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOk
		'
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(200, 272)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(80, 26)
		Me.cmdOk.TabIndex = 0
		Me.cmdOk.Text = "&OK"
		Me.cmdOk.UseVisualStyleBackColor = False
		'
		'frmProperties
		'
		Me.AcceptButton = Me.cmdOk
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(401, 316)
		Me.Controls.Add(Me.chckUseWisard)
		Me.Controls.Add(Me.fraUndoRedo)
		Me.Controls.Add(Me.fraStatistics)
		Me.Controls.Add(Me.fraAssign)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOk)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmProperties"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Preferences"
		Me.fraUndoRedo.ResumeLayout(False)
		Me.fraStatistics.ResumeLayout(False)
		Me.fraAssign.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
