<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSpatQuery
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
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
	Public WithEvents cboEDLayers As System.Windows.Forms.ComboBox
	Public WithEvents cboSpatialFilter As System.Windows.Forms.ComboBox
	Public WithEvents cmdApply As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cboMethod As System.Windows.Forms.ComboBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblInstructions As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSpatQuery))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cboEDLayers = New System.Windows.Forms.ComboBox
		Me.cboSpatialFilter = New System.Windows.Forms.ComboBox
		Me.cmdApply = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cboMethod = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.lblInstructions = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Select Source Geography by Location"
		Me.ClientSize = New System.Drawing.Size(317, 257)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmSpatQuery"
		Me.cboEDLayers.Size = New System.Drawing.Size(300, 21)
		Me.cboEDLayers.Location = New System.Drawing.Point(8, 144)
		Me.cboEDLayers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboEDLayers.TabIndex = 7
		Me.cboEDLayers.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboEDLayers.BackColor = System.Drawing.SystemColors.Window
		Me.cboEDLayers.CausesValidation = True
		Me.cboEDLayers.Enabled = True
		Me.cboEDLayers.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboEDLayers.IntegralHeight = True
		Me.cboEDLayers.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboEDLayers.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboEDLayers.Sorted = False
		Me.cboEDLayers.TabStop = True
		Me.cboEDLayers.Visible = True
		Me.cboEDLayers.Name = "cboEDLayers"
		Me.cboSpatialFilter.Size = New System.Drawing.Size(300, 21)
		Me.cboSpatialFilter.Location = New System.Drawing.Point(8, 88)
		Me.cboSpatialFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboSpatialFilter.TabIndex = 5
		Me.cboSpatialFilter.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboSpatialFilter.BackColor = System.Drawing.SystemColors.Window
		Me.cboSpatialFilter.CausesValidation = True
		Me.cboSpatialFilter.Enabled = True
		Me.cboSpatialFilter.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboSpatialFilter.IntegralHeight = True
		Me.cboSpatialFilter.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboSpatialFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboSpatialFilter.Sorted = False
		Me.cboSpatialFilter.TabStop = True
		Me.cboSpatialFilter.Visible = True
		Me.cboSpatialFilter.Name = "cboSpatialFilter"
		Me.cmdApply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdApply.Text = "&Apply"
		Me.cmdApply.Size = New System.Drawing.Size(80, 26)
		Me.cmdApply.Location = New System.Drawing.Point(128, 216)
		Me.cmdApply.TabIndex = 3
		Me.cmdApply.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
		Me.cmdApply.CausesValidation = True
		Me.cmdApply.Enabled = True
		Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdApply.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdApply.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdApply.TabStop = True
		Me.cmdApply.Name = "cmdApply"
		Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdClose.Text = "&Close"
		Me.cmdClose.Size = New System.Drawing.Size(80, 26)
		Me.cmdClose.Location = New System.Drawing.Point(224, 216)
		Me.cmdClose.TabIndex = 2
		Me.cmdClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.CausesValidation = True
		Me.cmdClose.Enabled = True
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.TabStop = True
		Me.cmdClose.Name = "cmdClose"
		Me.cboMethod.Size = New System.Drawing.Size(300, 21)
		Me.cboMethod.Location = New System.Drawing.Point(8, 32)
		Me.cboMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboMethod.TabIndex = 0
		Me.cboMethod.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboMethod.BackColor = System.Drawing.SystemColors.Window
		Me.cboMethod.CausesValidation = True
		Me.cboMethod.Enabled = True
		Me.cboMethod.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboMethod.IntegralHeight = True
		Me.cboMethod.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboMethod.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboMethod.Sorted = False
		Me.cboMethod.TabStop = True
		Me.cboMethod.Visible = True
		Me.cboMethod.Name = "cboMethod"
		Me.Label2.Text = "the selected features in this layer"
		Me.Label2.Size = New System.Drawing.Size(154, 13)
		Me.Label2.Location = New System.Drawing.Point(8, 128)
		Me.Label2.TabIndex = 6
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Enabled = True
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.UseMnemonic = True
		Me.Label2.Visible = True
		Me.Label2.AutoSize = True
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label2.Name = "Label2"
		Me.Label1.Text = "of Source Geography features that"
		Me.Label1.Size = New System.Drawing.Size(163, 13)
		Me.Label1.Location = New System.Drawing.Point(8, 72)
		Me.Label1.TabIndex = 4
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Enabled = True
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.UseMnemonic = True
		Me.Label1.Visible = True
		Me.Label1.AutoSize = True
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label1.Name = "Label1"
		Me.lblInstructions.Text = "Selection Method:"
		Me.lblInstructions.Size = New System.Drawing.Size(86, 13)
		Me.lblInstructions.Location = New System.Drawing.Point(8, 16)
		Me.lblInstructions.TabIndex = 1
		Me.lblInstructions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblInstructions.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblInstructions.BackColor = System.Drawing.SystemColors.Control
		Me.lblInstructions.Enabled = True
		Me.lblInstructions.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInstructions.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInstructions.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInstructions.UseMnemonic = True
		Me.lblInstructions.Visible = True
		Me.lblInstructions.AutoSize = True
		Me.lblInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblInstructions.Name = "lblInstructions"
		Me.Controls.Add(cboEDLayers)
		Me.Controls.Add(cboSpatialFilter)
		Me.Controls.Add(cmdApply)
		Me.Controls.Add(cmdClose)
		Me.Controls.Add(cboMethod)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label1)
		Me.Controls.Add(lblInstructions)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
