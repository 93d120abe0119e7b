<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlanSymbology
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
            Static fTerminateCalled As Boolean
            If Not fTerminateCalled Then
                Form_Terminate_Renamed()
                fTerminateCalled = True
            End If
            If Not components Is Nothing Then
                components.Dispose()
            End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents picPreview As System.Windows.Forms.PictureBox
	Public WithEvents cboFillType As System.Windows.Forms.ComboBox
	Public WithEvents optSolidFill As System.Windows.Forms.RadioButton
	Public WithEvents optDropLine As System.Windows.Forms.RadioButton
	Public WithEvents optSingleColor As System.Windows.Forms.RadioButton
	Public WithEvents fraDistrictRenderer As System.Windows.Forms.GroupBox
	Public WithEvents chkLabels As System.Windows.Forms.CheckBox
	Public WithEvents fraLabels As System.Windows.Forms.GroupBox
	Public WithEvents lblRendererPreview As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPlanSymbology))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.fraDistrictRenderer = New System.Windows.Forms.GroupBox
        Me.cboFillType = New System.Windows.Forms.ComboBox
        Me.optSolidFill = New System.Windows.Forms.RadioButton
        Me.optDropLine = New System.Windows.Forms.RadioButton
        Me.optSingleColor = New System.Windows.Forms.RadioButton
        Me.fraLabels = New System.Windows.Forms.GroupBox
        Me.chkLabels = New System.Windows.Forms.CheckBox
        Me.lblRendererPreview = New System.Windows.Forms.Label
        Me.fraDistrictRenderer.SuspendLayout()
        Me.fraLabels.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmPlanSymbology
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "District Symbology"
        Me.ClientSize = New System.Drawing.Size(481, 255)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Icon = CType(resources.GetObject("frmPlanSymbology.Icon"), System.Drawing.Icon)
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
        Me.Name = "frmPlanSymbology"
        '
        'cmdOk
        '
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOk.Text = "&Ok"
        Me.AcceptButton = Me.cmdOk
        Me.cmdOk.Size = New System.Drawing.Size(74, 26)
        Me.cmdOk.Location = New System.Drawing.Point(304, 216)
        Me.cmdOk.TabIndex = 9
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.CausesValidation = True
        Me.cmdOk.Enabled = True
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.TabStop = True
        Me.cmdOk.Name = "cmdOk"
        '
        'cmdCancel
        '
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = Me.cmdCancel
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 26)
        Me.cmdCancel.Location = New System.Drawing.Point(394, 216)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = True
        Me.cmdCancel.Enabled = True
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.TabStop = True
        Me.cmdCancel.Name = "cmdCancel"
        '
        'picPreview
        '
        Me.picPreview.Size = New System.Drawing.Size(177, 170)
        Me.picPreview.Location = New System.Drawing.Point(288, 30)
        Me.picPreview.TabIndex = 4
        Me.picPreview.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPreview.Dock = System.Windows.Forms.DockStyle.None
        Me.picPreview.BackColor = System.Drawing.SystemColors.Control
        Me.picPreview.CausesValidation = True
        Me.picPreview.Enabled = True
        Me.picPreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picPreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPreview.TabStop = True
        Me.picPreview.Visible = True
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picPreview.Name = "picPreview"
        '
        'fraDistrictRenderer
        '
        Me.fraDistrictRenderer.Text = "Select District Renderer"
        Me.fraDistrictRenderer.Size = New System.Drawing.Size(257, 176)
        Me.fraDistrictRenderer.Location = New System.Drawing.Point(16, 24)
        Me.fraDistrictRenderer.TabIndex = 0
        Me.fraDistrictRenderer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDistrictRenderer.BackColor = System.Drawing.SystemColors.Control
        Me.fraDistrictRenderer.Enabled = True
        Me.fraDistrictRenderer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDistrictRenderer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDistrictRenderer.Visible = True
        Me.fraDistrictRenderer.Padding = New System.Windows.Forms.Padding(0)
        Me.fraDistrictRenderer.Name = "fraDistrictRenderer"
        '
        'cboFillType
        '
        Me.cboFillType.Enabled = False
        Me.cboFillType.Size = New System.Drawing.Size(185, 21)
        Me.cboFillType.Location = New System.Drawing.Point(48, 64)
        Me.cboFillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFillType.TabIndex = 10
        Me.cboFillType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFillType.BackColor = System.Drawing.SystemColors.Window
        Me.cboFillType.CausesValidation = True
        Me.cboFillType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFillType.IntegralHeight = True
        Me.cboFillType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFillType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFillType.Sorted = False
        Me.cboFillType.TabStop = True
        Me.cboFillType.Visible = True
        Me.cboFillType.Name = "cboFillType"
        '
        'optSolidFill
        '
        Me.optSolidFill.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optSolidFill.Text = "Multi-Color Fill"
        Me.optSolidFill.Size = New System.Drawing.Size(217, 17)
        Me.optSolidFill.Location = New System.Drawing.Point(32, 40)
        Me.optSolidFill.TabIndex = 3
        Me.optSolidFill.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSolidFill.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optSolidFill.BackColor = System.Drawing.SystemColors.Control
        Me.optSolidFill.CausesValidation = True
        Me.optSolidFill.Enabled = True
        Me.optSolidFill.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSolidFill.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSolidFill.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSolidFill.Appearance = System.Windows.Forms.Appearance.Normal
        Me.optSolidFill.TabStop = True
        Me.optSolidFill.Checked = False
        Me.optSolidFill.Visible = True
        Me.optSolidFill.Name = "optSolidFill"
        '
        'optDropLine
        '
        Me.optDropLine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optDropLine.Text = "Multi-Color Drop Lines"
        Me.optDropLine.Size = New System.Drawing.Size(217, 17)
        Me.optDropLine.Location = New System.Drawing.Point(32, 104)
        Me.optDropLine.TabIndex = 2
        Me.optDropLine.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDropLine.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optDropLine.BackColor = System.Drawing.SystemColors.Control
        Me.optDropLine.CausesValidation = True
        Me.optDropLine.Enabled = True
        Me.optDropLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDropLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDropLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDropLine.Appearance = System.Windows.Forms.Appearance.Normal
        Me.optDropLine.TabStop = True
        Me.optDropLine.Checked = False
        Me.optDropLine.Visible = True
        Me.optDropLine.Name = "optDropLine"
        '
        'optSingleColor
        '
        Me.optSingleColor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optSingleColor.Text = "Single Color Line"
        Me.optSingleColor.Size = New System.Drawing.Size(200, 17)
        Me.optSingleColor.Location = New System.Drawing.Point(32, 133)
        Me.optSingleColor.TabIndex = 1
        Me.optSingleColor.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSingleColor.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optSingleColor.BackColor = System.Drawing.SystemColors.Control
        Me.optSingleColor.CausesValidation = True
        Me.optSingleColor.Enabled = True
        Me.optSingleColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSingleColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSingleColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSingleColor.Appearance = System.Windows.Forms.Appearance.Normal
        Me.optSingleColor.TabStop = True
        Me.optSingleColor.Checked = False
        Me.optSingleColor.Visible = True
        Me.optSingleColor.Name = "optSingleColor"
        '
        'fraLabels
        '
        Me.fraLabels.Text = "Labels"
        Me.fraLabels.Size = New System.Drawing.Size(449, 65)
        Me.fraLabels.Location = New System.Drawing.Point(16, 304)
        Me.fraLabels.TabIndex = 5
        Me.fraLabels.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLabels.BackColor = System.Drawing.SystemColors.Control
        Me.fraLabels.Enabled = True
        Me.fraLabels.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLabels.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraLabels.Visible = True
        Me.fraLabels.Padding = New System.Windows.Forms.Padding(0)
        Me.fraLabels.Name = "fraLabels"
        '
        'chkLabels
        '
        Me.chkLabels.Text = "Display Labels"
        Me.chkLabels.Size = New System.Drawing.Size(105, 25)
        Me.chkLabels.Location = New System.Drawing.Point(40, 24)
        Me.chkLabels.TabIndex = 7
        Me.chkLabels.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLabels.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkLabels.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkLabels.BackColor = System.Drawing.SystemColors.Control
        Me.chkLabels.CausesValidation = True
        Me.chkLabels.Enabled = True
        Me.chkLabels.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLabels.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLabels.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLabels.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkLabels.TabStop = True
        Me.chkLabels.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkLabels.Visible = True
        Me.chkLabels.Name = "chkLabels"
        '
        'lblRendererPreview
        '
        Me.lblRendererPreview.Text = "Preview"
        Me.lblRendererPreview.Size = New System.Drawing.Size(38, 13)
        Me.lblRendererPreview.Location = New System.Drawing.Point(288, 16)
        Me.lblRendererPreview.TabIndex = 6
        Me.lblRendererPreview.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRendererPreview.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblRendererPreview.BackColor = System.Drawing.SystemColors.Control
        Me.lblRendererPreview.Enabled = True
        Me.lblRendererPreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRendererPreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRendererPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRendererPreview.UseMnemonic = True
        Me.lblRendererPreview.Visible = True
        Me.lblRendererPreview.AutoSize = True
        Me.lblRendererPreview.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblRendererPreview.Name = "lblRendererPreview"
        '
        'frmPlanSymbology
        '
        Me.Controls.Add(cmdOk)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(picPreview)
        Me.Controls.Add(fraDistrictRenderer)
        Me.Controls.Add(fraLabels)
        Me.Controls.Add(lblRendererPreview)
        Me.fraDistrictRenderer.Controls.Add(cboFillType)
        Me.fraDistrictRenderer.Controls.Add(optSolidFill)
        Me.fraDistrictRenderer.Controls.Add(optDropLine)
        Me.fraDistrictRenderer.Controls.Add(optSingleColor)
        Me.fraLabels.Controls.Add(chkLabels)
        Me.fraDistrictRenderer.ResumeLayout(False)
        Me.fraLabels.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
