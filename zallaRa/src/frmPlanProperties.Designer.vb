<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlanProperties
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
	Public WithEvents ImageList1 As System.Windows.Forms.ImageList
	Public cdlCommonOpen As System.Windows.Forms.OpenFileDialog
	Public cdlCommonSave As System.Windows.Forms.SaveFileDialog
	Public cdlCommonFont As System.Windows.Forms.FontDialog
	Public cdlCommonColor As System.Windows.Forms.ColorDialog
	Public cdlCommonPrint As System.Windows.Forms.PrintDialog
	' NOTE: The following procedure is required by the Windows Form Designer
	' It can be modified using the Windows Form Designer.
	' Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPlanProperties))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ImageList1 = New System.Windows.Forms.ImageList(components)
		Me.cdlCommonOpen = New System.Windows.Forms.OpenFileDialog()
		Me.cdlCommonSave = New System.Windows.Forms.SaveFileDialog()
		Me.cdlCommonFont = New System.Windows.Forms.FontDialog()
		Me.cdlCommonColor = New System.Windows.Forms.ColorDialog()
		Me.cdlCommonPrint = New System.Windows.Forms.PrintDialog()
		Me.SSTab1 = New System.Windows.Forms.TabControl()
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.txtComments = New System.Windows.Forms.TextBox()
		Me.Frame5 = New System.Windows.Forms.GroupBox()
		Me.lblCurDistrict = New System.Windows.Forms.Label()
		Me.lblDistrictCaption = New System.Windows.Forms.Label()
		Me.lblNumDistricts = New System.Windows.Forms.Label()
		Me.Frame4 = New System.Windows.Forms.GroupBox()
		Me.lblPlanGeogTable = New System.Windows.Forms.Label()
		Me.lblPlanTable = New System.Windows.Forms.Label()
		Me.lblPlanID = New System.Windows.Forms.Label()
		Me.lblPlanName = New System.Windows.Forms.Label()
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
		Me.Frame3 = New System.Windows.Forms.GroupBox()
		Me.txtIdealPop = New System.Windows.Forms.TextBox()
		Me.lblIdealPop = New System.Windows.Forms.Label()
		Me.lblTotalPop = New System.Windows.Forms.Label()
		Me.Frame8 = New System.Windows.Forms.GroupBox()
		Me.lsCurrFlds = New System.Windows.Forms.CheckedListBox()
		Me.cmdCheckAll = New System.Windows.Forms.Button()
		Me.cmdUncheckAll = New System.Windows.Forms.Button()
		Me.Frame9 = New System.Windows.Forms.GroupBox()
		Me.lblOptiFld = New System.Windows.Forms.Label()
		Me.lblDevFld = New System.Windows.Forms.Label()
		Me.lblUnivFld = New System.Windows.Forms.Label()
		Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.txtSADesc = New System.Windows.Forms.TextBox()
		Me.txtSGDesc = New System.Windows.Forms.TextBox()
		Me.lblSADesc = New System.Windows.Forms.Label()
		Me.lblSGDesc = New System.Windows.Forms.Label()
		Me.lblPlanWS = New System.Windows.Forms.Label()
		Me.lblCensusAttributeTable = New System.Windows.Forms.Label()
		Me.lblCensusAttributeName = New System.Windows.Forms.Label()
		Me.lblCensusAttributeID = New System.Windows.Forms.Label()
		Me.lblCensusGeogTable = New System.Windows.Forms.Label()
		Me.lblCensusGeogName = New System.Windows.Forms.Label()
		Me.lblCensusGeogID = New System.Windows.Forms.Label()
		Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
		Me.Frame10 = New System.Windows.Forms.GroupBox()
		Me.FgrdHistory = New System.Windows.Forms.DataGridView()
		Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage()
		Me.Frame7 = New System.Windows.Forms.GroupBox()
		Me.txtCreateDate = New System.Windows.Forms.TextBox()
		Me.txtUserFax = New System.Windows.Forms.TextBox()
		Me.txtUserPhone = New System.Windows.Forms.TextBox()
		Me.txtUserEmail = New System.Windows.Forms.TextBox()
		Me.txtUserOrg = New System.Windows.Forms.TextBox()
		Me.txtUserAddress = New System.Windows.Forms.TextBox()
		Me.txtUserName = New System.Windows.Forms.TextBox()
		Me.Label27 = New System.Windows.Forms.Label()
		Me.Label33 = New System.Windows.Forms.Label()
		Me.Label32 = New System.Windows.Forms.Label()
		Me.Label31 = New System.Windows.Forms.Label()
		Me.Label30 = New System.Windows.Forms.Label()
		Me.Label29 = New System.Windows.Forms.Label()
		Me.Label28 = New System.Windows.Forms.Label()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdApply = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.SSTab1.SuspendLayout()
		Me._SSTab1_TabPage0.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.Frame5.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me._SSTab1_TabPage1.SuspendLayout()
		Me.Frame3.SuspendLayout()
		Me.Frame8.SuspendLayout()
		Me.Frame9.SuspendLayout()
		Me._SSTab1_TabPage2.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me._SSTab1_TabPage3.SuspendLayout()
		Me.Frame10.SuspendLayout()
		CType(Me.FgrdHistory, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab1_TabPage4.SuspendLayout()
		Me.Frame7.SuspendLayout()
		Me.SuspendLayout()
		'
		'ImageList1
		'
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ImageList1.Images.SetKeyName(0, "Close")
		Me.ImageList1.Images.SetKeyName(1, "Table")
		'
		'SSTab1
		'
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
		Me.SSTab1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab1.Location = New System.Drawing.Point(8, 8)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(496, 305)
		Me.SSTab1.TabIndex = 0
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Controls.Add(Me.Frame1)
		Me._SSTab1_TabPage0.Controls.Add(Me.Frame5)
		Me._SSTab1_TabPage0.Controls.Add(Me.Frame4)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(488, 279)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Text = "General"
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.txtComments)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(24, 177)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(457, 89)
		Me.Frame1.TabIndex = 28
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Comments"
		'
		'txtComments
		'
		Me.txtComments.AcceptsReturn = True
		Me.txtComments.BackColor = System.Drawing.SystemColors.Window
		Me.txtComments.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtComments.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtComments.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtComments.Location = New System.Drawing.Point(16, 16)
		Me.txtComments.MaxLength = 0
		Me.txtComments.Multiline = True
		Me.txtComments.Name = "txtComments"
		Me.txtComments.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtComments.Size = New System.Drawing.Size(425, 65)
		Me.txtComments.TabIndex = 29
		Me.txtComments.WordWrap = False
		'
		'Frame5
		'
		Me.Frame5.BackColor = System.Drawing.SystemColors.Control
		Me.Frame5.Controls.Add(Me.lblCurDistrict)
		Me.Frame5.Controls.Add(Me.lblDistrictCaption)
		Me.Frame5.Controls.Add(Me.lblNumDistricts)
		Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame5.Location = New System.Drawing.Point(24, 106)
		Me.Frame5.Name = "Frame5"
		Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame5.Size = New System.Drawing.Size(457, 65)
		Me.Frame5.TabIndex = 9
		Me.Frame5.TabStop = False
		Me.Frame5.Text = "District"
		'
		'lblCurDistrict
		'
		Me.lblCurDistrict.BackColor = System.Drawing.SystemColors.Control
		Me.lblCurDistrict.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCurDistrict.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCurDistrict.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCurDistrict.Location = New System.Drawing.Point(16, 40)
		Me.lblCurDistrict.Name = "lblCurDistrict"
		Me.lblCurDistrict.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCurDistrict.Size = New System.Drawing.Size(153, 17)
		Me.lblCurDistrict.TabIndex = 12
		Me.lblCurDistrict.Text = "Current District:"
		'
		'lblDistrictCaption
		'
		Me.lblDistrictCaption.BackColor = System.Drawing.SystemColors.Control
		Me.lblDistrictCaption.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDistrictCaption.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDistrictCaption.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDistrictCaption.Location = New System.Drawing.Point(248, 24)
		Me.lblDistrictCaption.Name = "lblDistrictCaption"
		Me.lblDistrictCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDistrictCaption.Size = New System.Drawing.Size(153, 17)
		Me.lblDistrictCaption.TabIndex = 11
		Me.lblDistrictCaption.Text = "District Caption:"
		'
		'lblNumDistricts
		'
		Me.lblNumDistricts.BackColor = System.Drawing.SystemColors.Control
		Me.lblNumDistricts.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNumDistricts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNumDistricts.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNumDistricts.Location = New System.Drawing.Point(16, 24)
		Me.lblNumDistricts.Name = "lblNumDistricts"
		Me.lblNumDistricts.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNumDistricts.Size = New System.Drawing.Size(169, 17)
		Me.lblNumDistricts.TabIndex = 10
		Me.lblNumDistricts.Text = "Number of Districts:"
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.lblPlanGeogTable)
		Me.Frame4.Controls.Add(Me.lblPlanTable)
		Me.Frame4.Controls.Add(Me.lblPlanID)
		Me.Frame4.Controls.Add(Me.lblPlanName)
		Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(24, 3)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(457, 97)
		Me.Frame4.TabIndex = 1
		Me.Frame4.TabStop = False
		Me.Frame4.Text = "Plan"
		'
		'lblPlanGeogTable
		'
		Me.lblPlanGeogTable.BackColor = System.Drawing.SystemColors.Control
		Me.lblPlanGeogTable.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPlanGeogTable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPlanGeogTable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPlanGeogTable.Location = New System.Drawing.Point(16, 72)
		Me.lblPlanGeogTable.Name = "lblPlanGeogTable"
		Me.lblPlanGeogTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPlanGeogTable.Size = New System.Drawing.Size(401, 17)
		Me.lblPlanGeogTable.TabIndex = 19
		Me.lblPlanGeogTable.Text = "Plan Geography Table:"
		'
		'lblPlanTable
		'
		Me.lblPlanTable.BackColor = System.Drawing.SystemColors.Control
		Me.lblPlanTable.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPlanTable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPlanTable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPlanTable.Location = New System.Drawing.Point(16, 56)
		Me.lblPlanTable.Name = "lblPlanTable"
		Me.lblPlanTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPlanTable.Size = New System.Drawing.Size(401, 17)
		Me.lblPlanTable.TabIndex = 18
		Me.lblPlanTable.Text = "Plan Table:"
		'
		'lblPlanID
		'
		Me.lblPlanID.BackColor = System.Drawing.SystemColors.Control
		Me.lblPlanID.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPlanID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPlanID.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPlanID.Location = New System.Drawing.Point(16, 40)
		Me.lblPlanID.Name = "lblPlanID"
		Me.lblPlanID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPlanID.Size = New System.Drawing.Size(153, 17)
		Me.lblPlanID.TabIndex = 17
		Me.lblPlanID.Text = "Plan ID:"
		'
		'lblPlanName
		'
		Me.lblPlanName.BackColor = System.Drawing.SystemColors.Control
		Me.lblPlanName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPlanName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPlanName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPlanName.Location = New System.Drawing.Point(16, 24)
		Me.lblPlanName.Name = "lblPlanName"
		Me.lblPlanName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPlanName.Size = New System.Drawing.Size(169, 17)
		Me.lblPlanName.TabIndex = 2
		Me.lblPlanName.Text = "Plan Name:"
		'
		'_SSTab1_TabPage1
		'
		Me._SSTab1_TabPage1.Controls.Add(Me.Frame3)
		Me._SSTab1_TabPage1.Controls.Add(Me.Frame8)
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdCheckAll)
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdUncheckAll)
		Me._SSTab1_TabPage1.Controls.Add(Me.Frame9)
		Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Size = New System.Drawing.Size(488, 279)
		Me._SSTab1_TabPage1.TabIndex = 1
		Me._SSTab1_TabPage1.Text = "Statistics"
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.txtIdealPop)
		Me.Frame3.Controls.Add(Me.lblIdealPop)
		Me.Frame3.Controls.Add(Me.lblTotalPop)
		Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(232, 102)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(249, 83)
		Me.Frame3.TabIndex = 3
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "Attribute Data"
		'
		'txtIdealPop
		'
		Me.txtIdealPop.AcceptsReturn = True
		Me.txtIdealPop.BackColor = System.Drawing.SystemColors.Window
		Me.txtIdealPop.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtIdealPop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtIdealPop.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtIdealPop.Location = New System.Drawing.Point(112, 48)
		Me.txtIdealPop.MaxLength = 10
		Me.txtIdealPop.Name = "txtIdealPop"
		Me.txtIdealPop.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtIdealPop.Size = New System.Drawing.Size(121, 20)
		Me.txtIdealPop.TabIndex = 25
		'
		'lblIdealPop
		'
		Me.lblIdealPop.BackColor = System.Drawing.SystemColors.Control
		Me.lblIdealPop.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIdealPop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIdealPop.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIdealPop.Location = New System.Drawing.Point(16, 48)
		Me.lblIdealPop.Name = "lblIdealPop"
		Me.lblIdealPop.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIdealPop.Size = New System.Drawing.Size(89, 17)
		Me.lblIdealPop.TabIndex = 5
		Me.lblIdealPop.Text = "Optimal Value:"
		'
		'lblTotalPop
		'
		Me.lblTotalPop.BackColor = System.Drawing.SystemColors.Control
		Me.lblTotalPop.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTotalPop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTotalPop.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTotalPop.Location = New System.Drawing.Point(16, 24)
		Me.lblTotalPop.Name = "lblTotalPop"
		Me.lblTotalPop.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTotalPop.Size = New System.Drawing.Size(161, 17)
		Me.lblTotalPop.TabIndex = 4
		Me.lblTotalPop.Text = "Total: 5500"
		'
		'Frame8
		'
		Me.Frame8.BackColor = System.Drawing.SystemColors.Control
		Me.Frame8.Controls.Add(Me.lsCurrFlds)
		Me.Frame8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame8.Location = New System.Drawing.Point(24, 15)
		Me.Frame8.Name = "Frame8"
		Me.Frame8.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame8.Size = New System.Drawing.Size(193, 217)
		Me.Frame8.TabIndex = 20
		Me.Frame8.TabStop = False
		Me.Frame8.Text = "Optional Statistics Fields"
		'
		'lsCurrFlds
		'
		Me.lsCurrFlds.BackColor = System.Drawing.SystemColors.Window
		Me.lsCurrFlds.Cursor = System.Windows.Forms.Cursors.Default
		Me.lsCurrFlds.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lsCurrFlds.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lsCurrFlds.Location = New System.Drawing.Point(8, 16)
		Me.lsCurrFlds.Name = "lsCurrFlds"
		Me.lsCurrFlds.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lsCurrFlds.Size = New System.Drawing.Size(177, 184)
		Me.lsCurrFlds.TabIndex = 21
		'
		'cmdCheckAll
		'
		Me.cmdCheckAll.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCheckAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCheckAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCheckAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCheckAll.Location = New System.Drawing.Point(32, 238)
		Me.cmdCheckAll.Name = "cmdCheckAll"
		Me.cmdCheckAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCheckAll.Size = New System.Drawing.Size(73, 25)
		Me.cmdCheckAll.TabIndex = 22
		Me.cmdCheckAll.Text = "&Select All"
		Me.cmdCheckAll.UseVisualStyleBackColor = False
		'
		'cmdUncheckAll
		'
		Me.cmdUncheckAll.BackColor = System.Drawing.SystemColors.Control
		Me.cmdUncheckAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUncheckAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdUncheckAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdUncheckAll.Location = New System.Drawing.Point(121, 238)
		Me.cmdUncheckAll.Name = "cmdUncheckAll"
		Me.cmdUncheckAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUncheckAll.Size = New System.Drawing.Size(73, 25)
		Me.cmdUncheckAll.TabIndex = 23
		Me.cmdUncheckAll.Text = "&Unselect All"
		Me.cmdUncheckAll.UseVisualStyleBackColor = False
		'
		'Frame9
		'
		Me.Frame9.BackColor = System.Drawing.SystemColors.Control
		Me.Frame9.Controls.Add(Me.lblOptiFld)
		Me.Frame9.Controls.Add(Me.lblDevFld)
		Me.Frame9.Controls.Add(Me.lblUnivFld)
		Me.Frame9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame9.Location = New System.Drawing.Point(232, 15)
		Me.Frame9.Name = "Frame9"
		Me.Frame9.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame9.Size = New System.Drawing.Size(249, 81)
		Me.Frame9.TabIndex = 24
		Me.Frame9.TabStop = False
		Me.Frame9.Text = "Required Statistics Fields"
		'
		'lblOptiFld
		'
		Me.lblOptiFld.BackColor = System.Drawing.SystemColors.Control
		Me.lblOptiFld.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblOptiFld.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblOptiFld.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblOptiFld.Location = New System.Drawing.Point(16, 56)
		Me.lblOptiFld.Name = "lblOptiFld"
		Me.lblOptiFld.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblOptiFld.Size = New System.Drawing.Size(225, 17)
		Me.lblOptiFld.TabIndex = 30
		Me.lblOptiFld.Text = "Optimal Value Field:"
		'
		'lblDevFld
		'
		Me.lblDevFld.BackColor = System.Drawing.SystemColors.Control
		Me.lblDevFld.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDevFld.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDevFld.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDevFld.Location = New System.Drawing.Point(16, 36)
		Me.lblDevFld.Name = "lblDevFld"
		Me.lblDevFld.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDevFld.Size = New System.Drawing.Size(209, 17)
		Me.lblDevFld.TabIndex = 27
		Me.lblDevFld.Text = "Deviation Field:"
		'
		'lblUnivFld
		'
		Me.lblUnivFld.BackColor = System.Drawing.SystemColors.Control
		Me.lblUnivFld.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUnivFld.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUnivFld.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUnivFld.Location = New System.Drawing.Point(16, 16)
		Me.lblUnivFld.Name = "lblUnivFld"
		Me.lblUnivFld.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUnivFld.Size = New System.Drawing.Size(217, 17)
		Me.lblUnivFld.TabIndex = 26
		Me.lblUnivFld.Text = "Universe Field:"
		'
		'_SSTab1_TabPage2
		'
		Me._SSTab1_TabPage2.Controls.Add(Me.Frame2)
		Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
		Me._SSTab1_TabPage2.Size = New System.Drawing.Size(488, 279)
		Me._SSTab1_TabPage2.TabIndex = 2
		Me._SSTab1_TabPage2.Text = "Data Source"
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.txtSADesc)
		Me.Frame2.Controls.Add(Me.txtSGDesc)
		Me.Frame2.Controls.Add(Me.lblSADesc)
		Me.Frame2.Controls.Add(Me.lblSGDesc)
		Me.Frame2.Controls.Add(Me.lblPlanWS)
		Me.Frame2.Controls.Add(Me.lblCensusAttributeTable)
		Me.Frame2.Controls.Add(Me.lblCensusAttributeName)
		Me.Frame2.Controls.Add(Me.lblCensusAttributeID)
		Me.Frame2.Controls.Add(Me.lblCensusGeogTable)
		Me.Frame2.Controls.Add(Me.lblCensusGeogName)
		Me.Frame2.Controls.Add(Me.lblCensusGeogID)
		Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(18, 3)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(457, 257)
		Me.Frame2.TabIndex = 6
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Data Source"
		'
		'txtSADesc
		'
		Me.txtSADesc.AcceptsReturn = True
		Me.txtSADesc.BackColor = System.Drawing.SystemColors.Window
		Me.txtSADesc.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSADesc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSADesc.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSADesc.Location = New System.Drawing.Point(24, 216)
		Me.txtSADesc.MaxLength = 0
		Me.txtSADesc.Multiline = True
		Me.txtSADesc.Name = "txtSADesc"
		Me.txtSADesc.ReadOnly = True
		Me.txtSADesc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSADesc.Size = New System.Drawing.Size(409, 33)
		Me.txtSADesc.TabIndex = 35
		'
		'txtSGDesc
		'
		Me.txtSGDesc.AcceptsReturn = True
		Me.txtSGDesc.BackColor = System.Drawing.SystemColors.Window
		Me.txtSGDesc.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSGDesc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSGDesc.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSGDesc.Location = New System.Drawing.Point(24, 104)
		Me.txtSGDesc.MaxLength = 0
		Me.txtSGDesc.Multiline = True
		Me.txtSGDesc.Name = "txtSGDesc"
		Me.txtSGDesc.ReadOnly = True
		Me.txtSGDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSGDesc.Size = New System.Drawing.Size(409, 33)
		Me.txtSGDesc.TabIndex = 34
		'
		'lblSADesc
		'
		Me.lblSADesc.BackColor = System.Drawing.SystemColors.Control
		Me.lblSADesc.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSADesc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSADesc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSADesc.Location = New System.Drawing.Point(24, 200)
		Me.lblSADesc.Name = "lblSADesc"
		Me.lblSADesc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSADesc.Size = New System.Drawing.Size(145, 17)
		Me.lblSADesc.TabIndex = 33
		Me.lblSADesc.Text = "Source Attribute Description:"
		'
		'lblSGDesc
		'
		Me.lblSGDesc.BackColor = System.Drawing.SystemColors.Control
		Me.lblSGDesc.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSGDesc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSGDesc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSGDesc.Location = New System.Drawing.Point(24, 88)
		Me.lblSGDesc.Name = "lblSGDesc"
		Me.lblSGDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSGDesc.Size = New System.Drawing.Size(161, 17)
		Me.lblSGDesc.TabIndex = 32
		Me.lblSGDesc.Text = "Source Geography Description: "
		'
		'lblPlanWS
		'
		Me.lblPlanWS.BackColor = System.Drawing.SystemColors.Control
		Me.lblPlanWS.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPlanWS.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPlanWS.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPlanWS.Location = New System.Drawing.Point(24, 16)
		Me.lblPlanWS.Name = "lblPlanWS"
		Me.lblPlanWS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPlanWS.Size = New System.Drawing.Size(417, 17)
		Me.lblPlanWS.TabIndex = 31
		Me.lblPlanWS.Text = "Plan Workspace: "
		'
		'lblCensusAttributeTable
		'
		Me.lblCensusAttributeTable.BackColor = System.Drawing.SystemColors.Control
		Me.lblCensusAttributeTable.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCensusAttributeTable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCensusAttributeTable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCensusAttributeTable.Location = New System.Drawing.Point(24, 184)
		Me.lblCensusAttributeTable.Name = "lblCensusAttributeTable"
		Me.lblCensusAttributeTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCensusAttributeTable.Size = New System.Drawing.Size(249, 17)
		Me.lblCensusAttributeTable.TabIndex = 16
		Me.lblCensusAttributeTable.Text = "Source Attribute Table:"
		'
		'lblCensusAttributeName
		'
		Me.lblCensusAttributeName.BackColor = System.Drawing.SystemColors.Control
		Me.lblCensusAttributeName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCensusAttributeName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCensusAttributeName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCensusAttributeName.Location = New System.Drawing.Point(24, 168)
		Me.lblCensusAttributeName.Name = "lblCensusAttributeName"
		Me.lblCensusAttributeName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCensusAttributeName.Size = New System.Drawing.Size(249, 17)
		Me.lblCensusAttributeName.TabIndex = 15
		Me.lblCensusAttributeName.Text = "Source Attribute Name:"
		'
		'lblCensusAttributeID
		'
		Me.lblCensusAttributeID.BackColor = System.Drawing.SystemColors.Control
		Me.lblCensusAttributeID.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCensusAttributeID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCensusAttributeID.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCensusAttributeID.Location = New System.Drawing.Point(24, 152)
		Me.lblCensusAttributeID.Name = "lblCensusAttributeID"
		Me.lblCensusAttributeID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCensusAttributeID.Size = New System.Drawing.Size(249, 17)
		Me.lblCensusAttributeID.TabIndex = 14
		Me.lblCensusAttributeID.Text = "Source Attribute ID:"
		'
		'lblCensusGeogTable
		'
		Me.lblCensusGeogTable.BackColor = System.Drawing.SystemColors.Control
		Me.lblCensusGeogTable.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCensusGeogTable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCensusGeogTable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCensusGeogTable.Location = New System.Drawing.Point(24, 72)
		Me.lblCensusGeogTable.Name = "lblCensusGeogTable"
		Me.lblCensusGeogTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCensusGeogTable.Size = New System.Drawing.Size(257, 17)
		Me.lblCensusGeogTable.TabIndex = 13
		Me.lblCensusGeogTable.Text = "Source Geography Table:"
		'
		'lblCensusGeogName
		'
		Me.lblCensusGeogName.BackColor = System.Drawing.SystemColors.Control
		Me.lblCensusGeogName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCensusGeogName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCensusGeogName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCensusGeogName.Location = New System.Drawing.Point(24, 56)
		Me.lblCensusGeogName.Name = "lblCensusGeogName"
		Me.lblCensusGeogName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCensusGeogName.Size = New System.Drawing.Size(257, 17)
		Me.lblCensusGeogName.TabIndex = 8
		Me.lblCensusGeogName.Text = "Source Geography Name:"
		'
		'lblCensusGeogID
		'
		Me.lblCensusGeogID.BackColor = System.Drawing.SystemColors.Control
		Me.lblCensusGeogID.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCensusGeogID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCensusGeogID.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCensusGeogID.Location = New System.Drawing.Point(24, 40)
		Me.lblCensusGeogID.Name = "lblCensusGeogID"
		Me.lblCensusGeogID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCensusGeogID.Size = New System.Drawing.Size(257, 17)
		Me.lblCensusGeogID.TabIndex = 7
		Me.lblCensusGeogID.Text = "Source Geography ID:"
		'
		'_SSTab1_TabPage3
		'
		Me._SSTab1_TabPage3.Controls.Add(Me.Frame10)
		Me._SSTab1_TabPage3.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
		Me._SSTab1_TabPage3.Size = New System.Drawing.Size(488, 279)
		Me._SSTab1_TabPage3.TabIndex = 3
		Me._SSTab1_TabPage3.Text = "History"
		'
		'Frame10
		'
		Me.Frame10.BackColor = System.Drawing.SystemColors.Control
		Me.Frame10.Controls.Add(Me.FgrdHistory)
		Me.Frame10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame10.Location = New System.Drawing.Point(30, 17)
		Me.Frame10.Name = "Frame10"
		Me.Frame10.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame10.Size = New System.Drawing.Size(441, 241)
		Me.Frame10.TabIndex = 50
		Me.Frame10.TabStop = False
		Me.Frame10.Text = "History"
		'
		'FgrdHistory
		'
		Me.FgrdHistory.Location = New System.Drawing.Point(8, 16)
		Me.FgrdHistory.Name = "FgrdHistory"
		Me.FgrdHistory.Size = New System.Drawing.Size(425, 217)
		Me.FgrdHistory.TabIndex = 51
		'
		'_SSTab1_TabPage4
		'
		Me._SSTab1_TabPage4.Controls.Add(Me.Frame7)
		Me._SSTab1_TabPage4.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
		Me._SSTab1_TabPage4.Size = New System.Drawing.Size(488, 279)
		Me._SSTab1_TabPage4.TabIndex = 4
		Me._SSTab1_TabPage4.Text = "Created By"
		'
		'Frame7
		'
		Me.Frame7.BackColor = System.Drawing.SystemColors.Control
		Me.Frame7.Controls.Add(Me.txtCreateDate)
		Me.Frame7.Controls.Add(Me.txtUserFax)
		Me.Frame7.Controls.Add(Me.txtUserPhone)
		Me.Frame7.Controls.Add(Me.txtUserEmail)
		Me.Frame7.Controls.Add(Me.txtUserOrg)
		Me.Frame7.Controls.Add(Me.txtUserAddress)
		Me.Frame7.Controls.Add(Me.txtUserName)
		Me.Frame7.Controls.Add(Me.Label27)
		Me.Frame7.Controls.Add(Me.Label33)
		Me.Frame7.Controls.Add(Me.Label32)
		Me.Frame7.Controls.Add(Me.Label31)
		Me.Frame7.Controls.Add(Me.Label30)
		Me.Frame7.Controls.Add(Me.Label29)
		Me.Frame7.Controls.Add(Me.Label28)
		Me.Frame7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame7.Location = New System.Drawing.Point(24, 32)
		Me.Frame7.Name = "Frame7"
		Me.Frame7.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame7.Size = New System.Drawing.Size(457, 177)
		Me.Frame7.TabIndex = 36
		Me.Frame7.TabStop = False
		'
		'txtCreateDate
		'
		Me.txtCreateDate.AcceptsReturn = True
		Me.txtCreateDate.BackColor = System.Drawing.SystemColors.Window
		Me.txtCreateDate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCreateDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCreateDate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCreateDate.Location = New System.Drawing.Point(88, 144)
		Me.txtCreateDate.MaxLength = 0
		Me.txtCreateDate.Name = "txtCreateDate"
		Me.txtCreateDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCreateDate.Size = New System.Drawing.Size(177, 20)
		Me.txtCreateDate.TabIndex = 43
		'
		'txtUserFax
		'
		Me.txtUserFax.AcceptsReturn = True
		Me.txtUserFax.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserFax.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUserFax.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserFax.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserFax.Location = New System.Drawing.Point(88, 124)
		Me.txtUserFax.MaxLength = 0
		Me.txtUserFax.Name = "txtUserFax"
		Me.txtUserFax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserFax.Size = New System.Drawing.Size(153, 20)
		Me.txtUserFax.TabIndex = 42
		'
		'txtUserPhone
		'
		Me.txtUserPhone.AcceptsReturn = True
		Me.txtUserPhone.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserPhone.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUserPhone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserPhone.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserPhone.Location = New System.Drawing.Point(88, 104)
		Me.txtUserPhone.MaxLength = 0
		Me.txtUserPhone.Name = "txtUserPhone"
		Me.txtUserPhone.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserPhone.Size = New System.Drawing.Size(153, 20)
		Me.txtUserPhone.TabIndex = 41
		'
		'txtUserEmail
		'
		Me.txtUserEmail.AcceptsReturn = True
		Me.txtUserEmail.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserEmail.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUserEmail.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserEmail.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserEmail.Location = New System.Drawing.Point(88, 84)
		Me.txtUserEmail.MaxLength = 0
		Me.txtUserEmail.Name = "txtUserEmail"
		Me.txtUserEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserEmail.Size = New System.Drawing.Size(249, 20)
		Me.txtUserEmail.TabIndex = 40
		'
		'txtUserOrg
		'
		Me.txtUserOrg.AcceptsReturn = True
		Me.txtUserOrg.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserOrg.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUserOrg.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserOrg.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserOrg.Location = New System.Drawing.Point(88, 64)
		Me.txtUserOrg.MaxLength = 0
		Me.txtUserOrg.Name = "txtUserOrg"
		Me.txtUserOrg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserOrg.Size = New System.Drawing.Size(289, 20)
		Me.txtUserOrg.TabIndex = 39
		'
		'txtUserAddress
		'
		Me.txtUserAddress.AcceptsReturn = True
		Me.txtUserAddress.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserAddress.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUserAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserAddress.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserAddress.Location = New System.Drawing.Point(88, 44)
		Me.txtUserAddress.MaxLength = 0
		Me.txtUserAddress.Name = "txtUserAddress"
		Me.txtUserAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserAddress.Size = New System.Drawing.Size(289, 20)
		Me.txtUserAddress.TabIndex = 38
		'
		'txtUserName
		'
		Me.txtUserName.AcceptsReturn = True
		Me.txtUserName.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUserName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserName.Location = New System.Drawing.Point(88, 24)
		Me.txtUserName.MaxLength = 0
		Me.txtUserName.Name = "txtUserName"
		Me.txtUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserName.Size = New System.Drawing.Size(153, 20)
		Me.txtUserName.TabIndex = 37
		'
		'Label27
		'
		Me.Label27.BackColor = System.Drawing.SystemColors.Control
		Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label27.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label27.Location = New System.Drawing.Point(16, 144)
		Me.Label27.Name = "Label27"
		Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label27.Size = New System.Drawing.Size(62, 17)
		Me.Label27.TabIndex = 52
		Me.Label27.Text = "Date:"
		Me.Label27.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label33
		'
		Me.Label33.BackColor = System.Drawing.SystemColors.Control
		Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label33.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label33.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label33.Location = New System.Drawing.Point(16, 124)
		Me.Label33.Name = "Label33"
		Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label33.Size = New System.Drawing.Size(62, 17)
		Me.Label33.TabIndex = 49
		Me.Label33.Text = "Fax:"
		Me.Label33.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label32
		'
		Me.Label32.BackColor = System.Drawing.SystemColors.Control
		Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label32.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label32.Location = New System.Drawing.Point(16, 84)
		Me.Label32.Name = "Label32"
		Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label32.Size = New System.Drawing.Size(62, 17)
		Me.Label32.TabIndex = 48
		Me.Label32.Text = "Email:"
		Me.Label32.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label31
		'
		Me.Label31.BackColor = System.Drawing.SystemColors.Control
		Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label31.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label31.Location = New System.Drawing.Point(16, 104)
		Me.Label31.Name = "Label31"
		Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label31.Size = New System.Drawing.Size(62, 17)
		Me.Label31.TabIndex = 47
		Me.Label31.Text = "Phone:"
		Me.Label31.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label30
		'
		Me.Label30.BackColor = System.Drawing.SystemColors.Control
		Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label30.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label30.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label30.Location = New System.Drawing.Point(16, 44)
		Me.Label30.Name = "Label30"
		Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label30.Size = New System.Drawing.Size(62, 17)
		Me.Label30.TabIndex = 46
		Me.Label30.Text = "Address:"
		Me.Label30.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label29
		'
		Me.Label29.BackColor = System.Drawing.SystemColors.Control
		Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label29.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label29.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label29.Location = New System.Drawing.Point(3, 64)
		Me.Label29.Name = "Label29"
		Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label29.Size = New System.Drawing.Size(75, 17)
		Me.Label29.TabIndex = 45
		Me.Label29.Text = "Organization:"
		Me.Label29.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label28
		'
		Me.Label28.BackColor = System.Drawing.SystemColors.Control
		Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label28.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label28.Location = New System.Drawing.Point(16, 24)
		Me.Label28.Name = "Label28"
		Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label28.Size = New System.Drawing.Size(62, 17)
		Me.Label28.TabIndex = 44
		Me.Label28.Text = "Name:"
		Me.Label28.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(248, 319)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(73, 24)
		Me.cmdOK.TabIndex = 53
		Me.cmdOK.Text = "&OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'cmdApply
		'
		Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
		Me.cmdApply.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdApply.Location = New System.Drawing.Point(431, 319)
		Me.cmdApply.Name = "cmdApply"
		Me.cmdApply.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdApply.Size = New System.Drawing.Size(73, 24)
		Me.cmdApply.TabIndex = 55
		Me.cmdApply.Text = "&Apply"
		Me.cmdApply.UseVisualStyleBackColor = False
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(340, 319)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(73, 24)
		Me.cmdCancel.TabIndex = 54
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'frmPlanProperties
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(516, 353)
		Me.Controls.Add(Me.SSTab1)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdApply)
		Me.Controls.Add(Me.cmdCancel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(274, 170)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmPlanProperties"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Plan Properties"
		Me.SSTab1.ResumeLayout(False)
		Me._SSTab1_TabPage0.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.Frame5.ResumeLayout(False)
		Me.Frame4.ResumeLayout(False)
		Me._SSTab1_TabPage1.ResumeLayout(False)
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me.Frame8.ResumeLayout(False)
		Me.Frame9.ResumeLayout(False)
		Me._SSTab1_TabPage2.ResumeLayout(False)
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me._SSTab1_TabPage3.ResumeLayout(False)
		Me.Frame10.ResumeLayout(False)
		CType(Me.FgrdHistory, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab1_TabPage4.ResumeLayout(False)
		Me.Frame7.ResumeLayout(False)
		Me.Frame7.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents txtComments As System.Windows.Forms.TextBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents lblCurDistrict As System.Windows.Forms.Label
	Public WithEvents lblDistrictCaption As System.Windows.Forms.Label
	Public WithEvents lblNumDistricts As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Public WithEvents lblPlanGeogTable As System.Windows.Forms.Label
	Public WithEvents lblPlanTable As System.Windows.Forms.Label
	Public WithEvents lblPlanID As System.Windows.Forms.Label
	Public WithEvents lblPlanName As System.Windows.Forms.Label
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents txtIdealPop As System.Windows.Forms.TextBox
	Public WithEvents lblIdealPop As System.Windows.Forms.Label
	Public WithEvents lblTotalPop As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents lsCurrFlds As System.Windows.Forms.CheckedListBox
	Public WithEvents Frame8 As System.Windows.Forms.GroupBox
	Public WithEvents cmdCheckAll As System.Windows.Forms.Button
	Public WithEvents cmdUncheckAll As System.Windows.Forms.Button
	Public WithEvents lblOptiFld As System.Windows.Forms.Label
	Public WithEvents lblDevFld As System.Windows.Forms.Label
	Public WithEvents lblUnivFld As System.Windows.Forms.Label
	Public WithEvents Frame9 As System.Windows.Forms.GroupBox
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents txtSADesc As System.Windows.Forms.TextBox
	Public WithEvents txtSGDesc As System.Windows.Forms.TextBox
	Public WithEvents lblSADesc As System.Windows.Forms.Label
	Public WithEvents lblSGDesc As System.Windows.Forms.Label
	Public WithEvents lblPlanWS As System.Windows.Forms.Label
	Public WithEvents lblCensusAttributeTable As System.Windows.Forms.Label
	Public WithEvents lblCensusAttributeName As System.Windows.Forms.Label
	Public WithEvents lblCensusAttributeID As System.Windows.Forms.Label
	Public WithEvents lblCensusGeogTable As System.Windows.Forms.Label
	Public WithEvents lblCensusGeogName As System.Windows.Forms.Label
	Public WithEvents lblCensusGeogID As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents FgrdHistory As System.Windows.Forms.DataGridView
	Public WithEvents Frame10 As System.Windows.Forms.GroupBox
	Public WithEvents _SSTab1_TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents txtCreateDate As System.Windows.Forms.TextBox
	Public WithEvents txtUserFax As System.Windows.Forms.TextBox
	Public WithEvents txtUserPhone As System.Windows.Forms.TextBox
	Public WithEvents txtUserEmail As System.Windows.Forms.TextBox
	Public WithEvents txtUserOrg As System.Windows.Forms.TextBox
	Public WithEvents txtUserAddress As System.Windows.Forms.TextBox
	Public WithEvents txtUserName As System.Windows.Forms.TextBox
	Public WithEvents Label27 As System.Windows.Forms.Label
	Public WithEvents Label33 As System.Windows.Forms.Label
	Public WithEvents Label32 As System.Windows.Forms.Label
	Public WithEvents Label31 As System.Windows.Forms.Label
	Public WithEvents Label30 As System.Windows.Forms.Label
	Public WithEvents Label29 As System.Windows.Forms.Label
	Public WithEvents Label28 As System.Windows.Forms.Label
	Public WithEvents Frame7 As System.Windows.Forms.GroupBox
	Public WithEvents _SSTab1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdApply As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
#End Region
End Class
