<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCensusLabels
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
	Public WithEvents chkDisplayLabels As System.Windows.Forms.CheckBox
	Public WithEvents cmdUp As System.Windows.Forms.Button
	Public WithEvents cmdDown As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdRemove As System.Windows.Forms.Button
	Public WithEvents chkDisplayFields As System.Windows.Forms.CheckBox
	Public WithEvents lstSelected As System.Windows.Forms.ListBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents lstFields As System.Windows.Forms.ListBox
	Public WithEvents cboLayers As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCensusLabels))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.chkDisplayLabels = New System.Windows.Forms.CheckBox
		Me.cmdUp = New System.Windows.Forms.Button
		Me.cmdDown = New System.Windows.Forms.Button
		Me.cmdAdd = New System.Windows.Forms.Button
		Me.cmdRemove = New System.Windows.Forms.Button
		Me.chkDisplayFields = New System.Windows.Forms.CheckBox
		Me.lstSelected = New System.Windows.Forms.ListBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.lstFields = New System.Windows.Forms.ListBox
		Me.cboLayers = New System.Windows.Forms.ComboBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Label Census Attributes"
		Me.ClientSize = New System.Drawing.Size(475, 361)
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
		Me.Name = "frmCensusLabels"
		Me.chkDisplayLabels.Text = "Label Census Attributes       (Only one thematic layer can be labelled at a time)"
		Me.chkDisplayLabels.Size = New System.Drawing.Size(417, 21)
		Me.chkDisplayLabels.Location = New System.Drawing.Point(8, 16)
		Me.chkDisplayLabels.TabIndex = 13
		Me.chkDisplayLabels.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkDisplayLabels.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDisplayLabels.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkDisplayLabels.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkDisplayLabels.BackColor = System.Drawing.SystemColors.Control
		Me.chkDisplayLabels.CausesValidation = True
		Me.chkDisplayLabels.Enabled = True
		Me.chkDisplayLabels.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDisplayLabels.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDisplayLabels.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDisplayLabels.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkDisplayLabels.TabStop = True
		Me.chkDisplayLabels.Visible = True
		Me.chkDisplayLabels.Name = "chkDisplayLabels"
		Me.cmdUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdUp.Size = New System.Drawing.Size(33, 25)
		Me.cmdUp.Location = New System.Drawing.Point(432, 184)
		Me.cmdUp.Image = CType(resources.GetObject("cmdUp.Image"), System.Drawing.Image)
		Me.cmdUp.TabIndex = 11
		Me.cmdUp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdUp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdUp.CausesValidation = True
		Me.cmdUp.Enabled = True
		Me.cmdUp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdUp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUp.TabStop = True
		Me.cmdUp.Name = "cmdUp"
		Me.cmdDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdDown.Size = New System.Drawing.Size(33, 25)
		Me.cmdDown.Location = New System.Drawing.Point(432, 216)
		Me.cmdDown.Image = CType(resources.GetObject("cmdDown.Image"), System.Drawing.Image)
		Me.cmdDown.TabIndex = 10
		Me.cmdDown.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDown.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDown.CausesValidation = True
		Me.cmdDown.Enabled = True
		Me.cmdDown.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDown.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDown.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDown.TabStop = True
		Me.cmdDown.Name = "cmdDown"
		Me.cmdAdd.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdAdd.Size = New System.Drawing.Size(33, 25)
		Me.cmdAdd.Location = New System.Drawing.Point(200, 184)
		Me.cmdAdd.Image = CType(resources.GetObject("cmdAdd.Image"), System.Drawing.Image)
		Me.cmdAdd.TabIndex = 9
		Me.cmdAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAdd.CausesValidation = True
		Me.cmdAdd.Enabled = True
		Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdd.TabStop = True
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdRemove.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdRemove.Size = New System.Drawing.Size(33, 25)
		Me.cmdRemove.Location = New System.Drawing.Point(200, 216)
		Me.cmdRemove.Image = CType(resources.GetObject("cmdRemove.Image"), System.Drawing.Image)
		Me.cmdRemove.TabIndex = 8
		Me.cmdRemove.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRemove.CausesValidation = True
		Me.cmdRemove.Enabled = True
		Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRemove.TabStop = True
		Me.cmdRemove.Name = "cmdRemove"
		Me.chkDisplayFields.Text = "Display Attribute Names"
		Me.chkDisplayFields.Size = New System.Drawing.Size(185, 21)
		Me.chkDisplayFields.Location = New System.Drawing.Point(240, 64)
		Me.chkDisplayFields.TabIndex = 7
		Me.chkDisplayFields.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDisplayFields.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkDisplayFields.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkDisplayFields.BackColor = System.Drawing.SystemColors.Control
		Me.chkDisplayFields.CausesValidation = True
		Me.chkDisplayFields.Enabled = True
		Me.chkDisplayFields.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDisplayFields.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDisplayFields.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDisplayFields.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkDisplayFields.TabStop = True
		Me.chkDisplayFields.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkDisplayFields.Visible = True
		Me.chkDisplayFields.Name = "chkDisplayFields"
		Me.lstSelected.Size = New System.Drawing.Size(185, 189)
		Me.lstSelected.Location = New System.Drawing.Point(240, 120)
		Me.lstSelected.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstSelected.TabIndex = 6
		Me.lstSelected.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstSelected.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstSelected.BackColor = System.Drawing.SystemColors.Window
		Me.lstSelected.CausesValidation = True
		Me.lstSelected.Enabled = True
		Me.lstSelected.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstSelected.IntegralHeight = True
		Me.lstSelected.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstSelected.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstSelected.Sorted = False
		Me.lstSelected.TabStop = True
		Me.lstSelected.Visible = True
		Me.lstSelected.MultiColumn = False
		Me.lstSelected.Name = "lstSelected"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(74, 24)
		Me.cmdCancel.Location = New System.Drawing.Point(392, 328)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOk.Text = "&OK"
		Me.cmdOk.Size = New System.Drawing.Size(74, 24)
		Me.cmdOk.Location = New System.Drawing.Point(304, 328)
		Me.cmdOk.TabIndex = 4
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.CausesValidation = True
		Me.cmdOk.Enabled = True
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.TabStop = True
		Me.cmdOk.Name = "cmdOk"
		Me.lstFields.Size = New System.Drawing.Size(185, 189)
		Me.lstFields.Location = New System.Drawing.Point(8, 120)
		Me.lstFields.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstFields.Sorted = True
		Me.lstFields.TabIndex = 2
		Me.lstFields.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstFields.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstFields.BackColor = System.Drawing.SystemColors.Window
		Me.lstFields.CausesValidation = True
		Me.lstFields.Enabled = True
		Me.lstFields.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstFields.IntegralHeight = True
		Me.lstFields.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstFields.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstFields.TabStop = True
		Me.lstFields.Visible = True
		Me.lstFields.MultiColumn = False
		Me.lstFields.Name = "lstFields"
		Me.cboLayers.Size = New System.Drawing.Size(185, 21)
		Me.cboLayers.Location = New System.Drawing.Point(8, 64)
		Me.cboLayers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboLayers.TabIndex = 1
		Me.cboLayers.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboLayers.BackColor = System.Drawing.SystemColors.Window
		Me.cboLayers.CausesValidation = True
		Me.cboLayers.Enabled = True
		Me.cboLayers.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboLayers.IntegralHeight = True
		Me.cboLayers.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboLayers.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboLayers.Sorted = False
		Me.cboLayers.TabStop = True
		Me.cboLayers.Visible = True
		Me.cboLayers.Name = "cboLayers"
		Me.Label3.Text = "Selected attributes:"
		Me.Label3.Size = New System.Drawing.Size(185, 17)
		Me.Label3.Location = New System.Drawing.Point(240, 104)
		Me.Label3.TabIndex = 12
		Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Enabled = True
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.UseMnemonic = True
		Me.Label3.Visible = True
		Me.Label3.AutoSize = False
		Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label3.Name = "Label3"
		Me.Label2.Text = "Available attributes:"
		Me.Label2.Size = New System.Drawing.Size(185, 17)
		Me.Label2.Location = New System.Drawing.Point(8, 104)
		Me.Label2.TabIndex = 3
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Enabled = True
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.UseMnemonic = True
		Me.Label2.Visible = True
		Me.Label2.AutoSize = False
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label2.Name = "Label2"
		Me.Label1.Text = "Specify the layer to label:"
		Me.Label1.Size = New System.Drawing.Size(118, 13)
		Me.Label1.Location = New System.Drawing.Point(8, 48)
		Me.Label1.TabIndex = 0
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
		Me.Controls.Add(chkDisplayLabels)
		Me.Controls.Add(cmdUp)
		Me.Controls.Add(cmdDown)
		Me.Controls.Add(cmdAdd)
		Me.Controls.Add(cmdRemove)
		Me.Controls.Add(chkDisplayFields)
		Me.Controls.Add(lstSelected)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOk)
		Me.Controls.Add(lstFields)
		Me.Controls.Add(cboLayers)
		Me.Controls.Add(Label3)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label1)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
