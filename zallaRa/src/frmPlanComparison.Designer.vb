<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPlanComparison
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
    Public WithEvents cboToDistrict As System.Windows.Forms.ComboBox
    Public WithEvents cboFromDistrict As System.Windows.Forms.ComboBox
    Public WithEvents chkDisplayStats As System.Windows.Forms.CheckBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents lstCandidates As System.Windows.Forms.ListBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblTitle As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPlanComparison))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cboToDistrict = New System.Windows.Forms.ComboBox()
        Me.cboFromDistrict = New System.Windows.Forms.ComboBox()
        Me.chkDisplayStats = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.lstCandidates = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmPlanComparison
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Plan Comparison"
        Me.ClientSize = New System.Drawing.Size(258, 368)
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
        Me.Name = "frmPlanComparison"
        '
        'cboToDistrict
        '
        Me.cboToDistrict.Size = New System.Drawing.Size(121, 21)
        Me.cboToDistrict.Location = New System.Drawing.Point(8, 264)
        Me.cboToDistrict.Sorted = True
        Me.cboToDistrict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboToDistrict.TabIndex = 7
        Me.cboToDistrict.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboToDistrict.BackColor = System.Drawing.SystemColors.Window
        Me.cboToDistrict.CausesValidation = True
        Me.cboToDistrict.Enabled = True
        Me.cboToDistrict.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboToDistrict.IntegralHeight = True
        Me.cboToDistrict.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboToDistrict.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboToDistrict.TabStop = True
        Me.cboToDistrict.Visible = True
        Me.cboToDistrict.Name = "cboToDistrict"
        '
        'cboFromDistrict
        '
        Me.cboFromDistrict.Size = New System.Drawing.Size(113, 21)
        Me.cboFromDistrict.Location = New System.Drawing.Point(8, 32)
        Me.cboFromDistrict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFromDistrict.TabIndex = 5
        Me.cboFromDistrict.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFromDistrict.BackColor = System.Drawing.SystemColors.Window
        Me.cboFromDistrict.CausesValidation = True
        Me.cboFromDistrict.Enabled = True
        Me.cboFromDistrict.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFromDistrict.IntegralHeight = True
        Me.cboFromDistrict.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFromDistrict.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFromDistrict.Sorted = False
        Me.cboFromDistrict.TabStop = True
        Me.cboFromDistrict.Visible = True
        Me.cboFromDistrict.Name = "cboFromDistrict"
        '
        'chkDisplayStats
        '
        Me.chkDisplayStats.Text = "Display Comparison Statistics"
        Me.chkDisplayStats.Size = New System.Drawing.Size(161, 13)
        Me.chkDisplayStats.Location = New System.Drawing.Point(8, 304)
        Me.chkDisplayStats.TabIndex = 4
        Me.chkDisplayStats.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDisplayStats.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisplayStats.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkDisplayStats.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkDisplayStats.BackColor = System.Drawing.SystemColors.Control
        Me.chkDisplayStats.CausesValidation = True
        Me.chkDisplayStats.Enabled = True
        Me.chkDisplayStats.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDisplayStats.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDisplayStats.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDisplayStats.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkDisplayStats.TabStop = True
        Me.chkDisplayStats.Visible = True
        Me.chkDisplayStats.Name = "chkDisplayStats"
        '
        'cmdCancel
        '
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 24)
        Me.cmdCancel.Location = New System.Drawing.Point(168, 336)
        Me.cmdCancel.TabIndex = 3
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
        'cmdOk
        '
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.Size = New System.Drawing.Size(74, 24)
        Me.cmdOk.Location = New System.Drawing.Point(88, 336)
        Me.cmdOk.TabIndex = 2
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
        'lstCandidates
        '
        Me.lstCandidates.Size = New System.Drawing.Size(241, 150)
        Me.lstCandidates.Location = New System.Drawing.Point(8, 88)
        Me.lstCandidates.Sorted = True
        Me.lstCandidates.TabIndex = 0
        Me.lstCandidates.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCandidates.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lstCandidates.BackColor = System.Drawing.SystemColors.Window
        Me.lstCandidates.CausesValidation = True
        Me.lstCandidates.Enabled = True
        Me.lstCandidates.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCandidates.IntegralHeight = True
        Me.lstCandidates.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCandidates.SelectionMode = System.Windows.Forms.SelectionMode.One
        Me.lstCandidates.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCandidates.TabStop = True
        Me.lstCandidates.Visible = True
        Me.lstCandidates.MultiColumn = False
        Me.lstCandidates.Name = "lstCandidates"
        '
        'Label2
        '
        Me.Label2.Text = "Select the plan to compare with:"
        Me.Label2.Size = New System.Drawing.Size(152, 13)
        Me.Label2.Location = New System.Drawing.Point(8, 69)
        Me.Label2.TabIndex = 8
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
        '
        'Label1
        '
        Me.Label1.Text = "Select the district in the target plan to compare to:"
        Me.Label1.Size = New System.Drawing.Size(234, 13)
        Me.Label1.Location = New System.Drawing.Point(8, 248)
        Me.Label1.TabIndex = 6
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
        '
        'lblTitle
        '
        Me.lblTitle.Text = "Select the district in the current plan to compare:"
        Me.lblTitle.Size = New System.Drawing.Size(228, 13)
        Me.lblTitle.Location = New System.Drawing.Point(8, 16)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblTitle.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitle.Enabled = True
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitle.UseMnemonic = True
        Me.lblTitle.Visible = True
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTitle.Name = "lblTitle"
        Me.Controls.Add(cboToDistrict)
        Me.Controls.Add(cboFromDistrict)
        Me.Controls.Add(chkDisplayStats)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(cmdOk)
        Me.Controls.Add(lstCandidates)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(lblTitle)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
