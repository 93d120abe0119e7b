<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAttQuery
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
	Public WithEvents txtSQL As System.Windows.Forms.TextBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdApply As System.Windows.Forms.Button
	Public WithEvents cmdClear As System.Windows.Forms.Button
	Public WithEvents cmdRightParen As System.Windows.Forms.Button
	Public WithEvents cmdNot As System.Windows.Forms.Button
	Public WithEvents cmdLeftParen As System.Windows.Forms.Button
	Public WithEvents cmdPercent As System.Windows.Forms.Button
	Public WithEvents cmdUnderScore As System.Windows.Forms.Button
	Public WithEvents cmdOr As System.Windows.Forms.Button
	Public WithEvents cmdLessEqual As System.Windows.Forms.Button
	Public WithEvents cmdLess As System.Windows.Forms.Button
	Public WithEvents cmdAnd As System.Windows.Forms.Button
	Public WithEvents cmdGreaterEqual As System.Windows.Forms.Button
	Public WithEvents cmdGreater As System.Windows.Forms.Button
	Public WithEvents cmdLike As System.Windows.Forms.Button
	Public WithEvents cmdNotEqual As System.Windows.Forms.Button
	Public WithEvents cmdEqual As System.Windows.Forms.Button
	Public WithEvents fraKeyboard As System.Windows.Forms.GroupBox
	Public WithEvents lstValues As System.Windows.Forms.ListBox
	Public WithEvents lstFields As System.Windows.Forms.ListBox
	Public WithEvents cboMethod As System.Windows.Forms.ComboBox
	Public WithEvents lblSQL As System.Windows.Forms.Label
	Public WithEvents lblValues As System.Windows.Forms.Label
	Public WithEvents lblFields As System.Windows.Forms.Label
	Public WithEvents lblMethod As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAttQuery))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.txtSQL = New System.Windows.Forms.TextBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.fraKeyboard = New System.Windows.Forms.GroupBox()
        Me.cmdRightParen = New System.Windows.Forms.Button()
        Me.cmdNot = New System.Windows.Forms.Button()
        Me.cmdLeftParen = New System.Windows.Forms.Button()
        Me.cmdPercent = New System.Windows.Forms.Button()
        Me.cmdUnderScore = New System.Windows.Forms.Button()
        Me.cmdOr = New System.Windows.Forms.Button()
        Me.cmdLessEqual = New System.Windows.Forms.Button()
        Me.cmdLess = New System.Windows.Forms.Button()
        Me.cmdAnd = New System.Windows.Forms.Button()
        Me.cmdGreaterEqual = New System.Windows.Forms.Button()
        Me.cmdGreater = New System.Windows.Forms.Button()
        Me.cmdLike = New System.Windows.Forms.Button()
        Me.cmdNotEqual = New System.Windows.Forms.Button()
        Me.cmdEqual = New System.Windows.Forms.Button()
        Me.lstValues = New System.Windows.Forms.ListBox()
        Me.lstFields = New System.Windows.Forms.ListBox()
        Me.cboMethod = New System.Windows.Forms.ComboBox()
        Me.lblSQL = New System.Windows.Forms.Label()
        Me.lblValues = New System.Windows.Forms.Label()
        Me.lblFields = New System.Windows.Forms.Label()
        Me.lblMethod = New System.Windows.Forms.Label()
        Me.fraKeyboard.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmAttQuery
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Select Source Geography by Attribute"
        Me.ClientSize = New System.Drawing.Size(463, 475)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Icon = CType(resources.GetObject("frmAttQuery.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmAttQuery"
        '
        'txtSQL
        '
        Me.txtSQL.AutoSize = False
        Me.txtSQL.Size = New System.Drawing.Size(449, 81)
        Me.txtSQL.Location = New System.Drawing.Point(8, 352)
        Me.txtSQL.Multiline = True
        Me.txtSQL.TabIndex = 21
        Me.txtSQL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSQL.AcceptsReturn = True
        Me.txtSQL.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtSQL.BackColor = System.Drawing.SystemColors.Window
        Me.txtSQL.CausesValidation = True
        Me.txtSQL.Enabled = True
        Me.txtSQL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSQL.HideSelection = True
        Me.txtSQL.ReadOnly = False
        Me.txtSQL.MaxLength = 0
        Me.txtSQL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSQL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtSQL.TabStop = True
        Me.txtSQL.Visible = True
        Me.txtSQL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtSQL.Name = "txtSQL"
        '
        'cmdClose
        '
        Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = Me.cmdClose
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.Size = New System.Drawing.Size(74, 24)
        Me.cmdClose.Location = New System.Drawing.Point(384, 440)
        Me.cmdClose.TabIndex = 24
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.CausesValidation = True
        Me.cmdClose.Enabled = True
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.TabStop = True
        Me.cmdClose.Name = "cmdClose"
        '
        'cmdApply
        '
        Me.cmdApply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdApply.Text = "&Apply"
        Me.cmdApply.Size = New System.Drawing.Size(74, 24)
        Me.cmdApply.Location = New System.Drawing.Point(304, 440)
        Me.cmdApply.TabIndex = 23
        Me.cmdApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApply.CausesValidation = True
        Me.cmdApply.Enabled = True
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdApply.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdApply.TabStop = True
        Me.cmdApply.Name = "cmdApply"
        '
        'cmdClear
        '
        Me.cmdClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdClear.Text = "Clea&r"
        Me.cmdClear.Size = New System.Drawing.Size(74, 24)
        Me.cmdClear.Location = New System.Drawing.Point(16, 440)
        Me.cmdClear.TabIndex = 22
        Me.cmdClear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClear.CausesValidation = True
        Me.cmdClear.Enabled = True
        Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClear.TabStop = True
        Me.cmdClear.Name = "cmdClear"
        '
        'fraKeyboard
        '
        Me.fraKeyboard.Size = New System.Drawing.Size(89, 257)
        Me.fraKeyboard.Location = New System.Drawing.Point(184, 65)
        Me.fraKeyboard.TabIndex = 19
        Me.fraKeyboard.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraKeyboard.BackColor = System.Drawing.SystemColors.Control
        Me.fraKeyboard.Enabled = True
        Me.fraKeyboard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraKeyboard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraKeyboard.Visible = True
        Me.fraKeyboard.Padding = New System.Windows.Forms.Padding(0)
        Me.fraKeyboard.Name = "fraKeyboard"
        '
        'cmdRightParen
        '
        Me.cmdRightParen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdRightParen.Text = ")"
        Me.cmdRightParen.Size = New System.Drawing.Size(17, 33)
        Me.cmdRightParen.Location = New System.Drawing.Point(64, 136)
        Me.cmdRightParen.TabIndex = 12
        Me.cmdRightParen.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRightParen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRightParen.CausesValidation = True
        Me.cmdRightParen.Enabled = True
        Me.cmdRightParen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRightParen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRightParen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRightParen.TabStop = True
        Me.cmdRightParen.Name = "cmdRightParen"
        '
        'cmdNot
        '
        Me.cmdNot.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdNot.Text = "Not"
        Me.cmdNot.Size = New System.Drawing.Size(33, 33)
        Me.cmdNot.Location = New System.Drawing.Point(48, 216)
        Me.cmdNot.TabIndex = 18
        Me.cmdNot.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNot.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNot.CausesValidation = True
        Me.cmdNot.Enabled = True
        Me.cmdNot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNot.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNot.TabStop = True
        Me.cmdNot.Name = "cmdNot"
        '
        'cmdLeftParen
        '
        Me.cmdLeftParen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdLeftParen.Text = "( "
        Me.cmdLeftParen.Size = New System.Drawing.Size(17, 33)
        Me.cmdLeftParen.Location = New System.Drawing.Point(48, 136)
        Me.cmdLeftParen.TabIndex = 11
        Me.cmdLeftParen.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLeftParen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLeftParen.CausesValidation = True
        Me.cmdLeftParen.Enabled = True
        Me.cmdLeftParen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLeftParen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLeftParen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLeftParen.TabStop = True
        Me.cmdLeftParen.Name = "cmdLeftParen"
        '
        'cmdPercent
        '
        Me.cmdPercent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdPercent.Text = "%"
        Me.cmdPercent.Size = New System.Drawing.Size(17, 33)
        Me.cmdPercent.Location = New System.Drawing.Point(24, 136)
        Me.cmdPercent.TabIndex = 10
        Me.cmdPercent.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPercent.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPercent.CausesValidation = True
        Me.cmdPercent.Enabled = True
        Me.cmdPercent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPercent.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPercent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPercent.TabStop = True
        Me.cmdPercent.Name = "cmdPercent"
        '
        'cmdUnderScore
        '
        Me.cmdUnderScore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdUnderScore.Text = "_"
        Me.cmdUnderScore.Size = New System.Drawing.Size(17, 33)
        Me.cmdUnderScore.Location = New System.Drawing.Point(8, 136)
        Me.cmdUnderScore.TabIndex = 9
        Me.cmdUnderScore.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUnderScore.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUnderScore.CausesValidation = True
        Me.cmdUnderScore.Enabled = True
        Me.cmdUnderScore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUnderScore.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUnderScore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUnderScore.TabStop = True
        Me.cmdUnderScore.Name = "cmdUnderScore"
        '
        'cmdOr
        '
        Me.cmdOr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOr.Text = "Or"
        Me.cmdOr.Size = New System.Drawing.Size(33, 33)
        Me.cmdOr.Location = New System.Drawing.Point(8, 216)
        Me.cmdOr.TabIndex = 15
        Me.cmdOr.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOr.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOr.CausesValidation = True
        Me.cmdOr.Enabled = True
        Me.cmdOr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOr.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOr.TabStop = True
        Me.cmdOr.Name = "cmdOr"
        '
        'cmdLessEqual
        '
        Me.cmdLessEqual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdLessEqual.Text = "< ="
        Me.cmdLessEqual.Size = New System.Drawing.Size(33, 33)
        Me.cmdLessEqual.Location = New System.Drawing.Point(48, 96)
        Me.cmdLessEqual.TabIndex = 8
        Me.cmdLessEqual.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLessEqual.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLessEqual.CausesValidation = True
        Me.cmdLessEqual.Enabled = True
        Me.cmdLessEqual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLessEqual.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLessEqual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLessEqual.TabStop = True
        Me.cmdLessEqual.Name = "cmdLessEqual"
        '
        'cmdLess
        '
        Me.cmdLess.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdLess.Text = "<"
        Me.cmdLess.Size = New System.Drawing.Size(33, 33)
        Me.cmdLess.Location = New System.Drawing.Point(8, 96)
        Me.cmdLess.TabIndex = 7
        Me.cmdLess.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLess.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLess.CausesValidation = True
        Me.cmdLess.Enabled = True
        Me.cmdLess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLess.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLess.TabStop = True
        Me.cmdLess.Name = "cmdLess"
        '
        'cmdAnd
        '
        Me.cmdAnd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdAnd.Text = "And"
        Me.cmdAnd.Size = New System.Drawing.Size(33, 33)
        Me.cmdAnd.Location = New System.Drawing.Point(48, 176)
        Me.cmdAnd.TabIndex = 14
        Me.cmdAnd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAnd.CausesValidation = True
        Me.cmdAnd.Enabled = True
        Me.cmdAnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAnd.TabStop = True
        Me.cmdAnd.Name = "cmdAnd"
        '
        'cmdGreaterEqual
        '
        Me.cmdGreaterEqual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdGreaterEqual.Text = "> ="
        Me.cmdGreaterEqual.Size = New System.Drawing.Size(33, 33)
        Me.cmdGreaterEqual.Location = New System.Drawing.Point(48, 56)
        Me.cmdGreaterEqual.TabIndex = 6
        Me.cmdGreaterEqual.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGreaterEqual.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGreaterEqual.CausesValidation = True
        Me.cmdGreaterEqual.Enabled = True
        Me.cmdGreaterEqual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGreaterEqual.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdGreaterEqual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdGreaterEqual.TabStop = True
        Me.cmdGreaterEqual.Name = "cmdGreaterEqual"
        '
        'cmdGreater
        '
        Me.cmdGreater.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdGreater.Text = ">"
        Me.cmdGreater.Size = New System.Drawing.Size(33, 33)
        Me.cmdGreater.Location = New System.Drawing.Point(8, 56)
        Me.cmdGreater.TabIndex = 5
        Me.cmdGreater.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGreater.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGreater.CausesValidation = True
        Me.cmdGreater.Enabled = True
        Me.cmdGreater.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGreater.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdGreater.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdGreater.TabStop = True
        Me.cmdGreater.Name = "cmdGreater"
        '
        'cmdLike
        '
        Me.cmdLike.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdLike.Text = "Like"
        Me.cmdLike.Size = New System.Drawing.Size(33, 33)
        Me.cmdLike.Location = New System.Drawing.Point(8, 176)
        Me.cmdLike.TabIndex = 13
        Me.cmdLike.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLike.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLike.CausesValidation = True
        Me.cmdLike.Enabled = True
        Me.cmdLike.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLike.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLike.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLike.TabStop = True
        Me.cmdLike.Name = "cmdLike"
        '
        'cmdNotEqual
        '
        Me.cmdNotEqual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdNotEqual.Text = "< >"
        Me.cmdNotEqual.Size = New System.Drawing.Size(33, 33)
        Me.cmdNotEqual.Location = New System.Drawing.Point(48, 16)
        Me.cmdNotEqual.TabIndex = 4
        Me.cmdNotEqual.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNotEqual.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNotEqual.CausesValidation = True
        Me.cmdNotEqual.Enabled = True
        Me.cmdNotEqual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNotEqual.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNotEqual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNotEqual.TabStop = True
        Me.cmdNotEqual.Name = "cmdNotEqual"
        '
        'cmdEqual
        '
        Me.cmdEqual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdEqual.Text = "="
        Me.cmdEqual.Size = New System.Drawing.Size(33, 33)
        Me.cmdEqual.Location = New System.Drawing.Point(8, 16)
        Me.cmdEqual.TabIndex = 3
        Me.cmdEqual.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEqual.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEqual.CausesValidation = True
        Me.cmdEqual.Enabled = True
        Me.cmdEqual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEqual.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEqual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEqual.TabStop = True
        Me.cmdEqual.Name = "cmdEqual"
        '
        'lstValues
        '
        Me.lstValues.Size = New System.Drawing.Size(167, 241)
        Me.lstValues.Location = New System.Drawing.Point(288, 72)
        Me.lstValues.Sorted = True
        Me.lstValues.TabIndex = 20
        Me.lstValues.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstValues.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lstValues.BackColor = System.Drawing.SystemColors.Window
        Me.lstValues.CausesValidation = True
        Me.lstValues.Enabled = True
        Me.lstValues.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstValues.IntegralHeight = True
        Me.lstValues.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstValues.SelectionMode = System.Windows.Forms.SelectionMode.One
        Me.lstValues.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstValues.TabStop = True
        Me.lstValues.Visible = True
        Me.lstValues.MultiColumn = False
        Me.lstValues.Name = "lstValues"
        '
        'lstFields
        '
        Me.lstFields.Size = New System.Drawing.Size(167, 241)
        Me.lstFields.Location = New System.Drawing.Point(8, 72)
        Me.lstFields.Sorted = True
        Me.lstFields.TabIndex = 2
        Me.lstFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFields.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lstFields.BackColor = System.Drawing.SystemColors.Window
        Me.lstFields.CausesValidation = True
        Me.lstFields.Enabled = True
        Me.lstFields.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFields.IntegralHeight = True
        Me.lstFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstFields.SelectionMode = System.Windows.Forms.SelectionMode.One
        Me.lstFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstFields.TabStop = True
        Me.lstFields.Visible = True
        Me.lstFields.MultiColumn = False
        Me.lstFields.Name = "lstFields"
        '
        'cboMethod
        '
        Me.cboMethod.Size = New System.Drawing.Size(237, 20)
        Me.cboMethod.Location = New System.Drawing.Point(128, 16)
        Me.cboMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMethod.TabIndex = 0
        Me.cboMethod.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        '
        'lblSQL
        '
        Me.lblSQL.Text = "Select all records where:"
        Me.lblSQL.Size = New System.Drawing.Size(116, 13)
        Me.lblSQL.Location = New System.Drawing.Point(8, 336)
        Me.lblSQL.TabIndex = 25
        Me.lblSQL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSQL.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSQL.BackColor = System.Drawing.SystemColors.Control
        Me.lblSQL.Enabled = True
        Me.lblSQL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSQL.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSQL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSQL.UseMnemonic = True
        Me.lblSQL.Visible = True
        Me.lblSQL.AutoSize = True
        Me.lblSQL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSQL.Name = "lblSQL"
        '
        'lblValues
        '
        Me.lblValues.Text = "Unique Values:"
        Me.lblValues.Size = New System.Drawing.Size(133, 13)
        Me.lblValues.Location = New System.Drawing.Point(288, 56)
        Me.lblValues.TabIndex = 17
        Me.lblValues.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValues.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblValues.BackColor = System.Drawing.SystemColors.Control
        Me.lblValues.Enabled = True
        Me.lblValues.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValues.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValues.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValues.UseMnemonic = True
        Me.lblValues.Visible = True
        Me.lblValues.AutoSize = False
        Me.lblValues.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblValues.Name = "lblValues"
        '
        'lblFields
        '
        Me.lblFields.Text = "Fields:"
        Me.lblFields.Size = New System.Drawing.Size(30, 13)
        Me.lblFields.Location = New System.Drawing.Point(8, 56)
        Me.lblFields.TabIndex = 16
        Me.lblFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFields.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblFields.BackColor = System.Drawing.SystemColors.Control
        Me.lblFields.Enabled = True
        Me.lblFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFields.UseMnemonic = True
        Me.lblFields.Visible = True
        Me.lblFields.AutoSize = True
        Me.lblFields.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblFields.Name = "lblFields"
        '
        'lblMethod
        '
        Me.lblMethod.Text = "Selection Method:"
        Me.lblMethod.Size = New System.Drawing.Size(86, 13)
        Me.lblMethod.Location = New System.Drawing.Point(32, 20)
        Me.lblMethod.TabIndex = 1
        Me.lblMethod.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMethod.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblMethod.BackColor = System.Drawing.SystemColors.Control
        Me.lblMethod.Enabled = True
        Me.lblMethod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMethod.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMethod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMethod.UseMnemonic = True
        Me.lblMethod.Visible = True
        Me.lblMethod.AutoSize = True
        Me.lblMethod.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMethod.Name = "lblMethod"
        Me.Controls.Add(txtSQL)
        Me.Controls.Add(cmdClose)
        Me.Controls.Add(cmdApply)
        Me.Controls.Add(cmdClear)
        Me.Controls.Add(fraKeyboard)
        Me.Controls.Add(lstValues)
        Me.Controls.Add(lstFields)
        Me.Controls.Add(cboMethod)
        Me.Controls.Add(lblSQL)
        Me.Controls.Add(lblValues)
        Me.Controls.Add(lblFields)
        Me.Controls.Add(lblMethod)
        Me.fraKeyboard.Controls.Add(cmdRightParen)
        Me.fraKeyboard.Controls.Add(cmdNot)
        Me.fraKeyboard.Controls.Add(cmdLeftParen)
        Me.fraKeyboard.Controls.Add(cmdPercent)
        Me.fraKeyboard.Controls.Add(cmdUnderScore)
        Me.fraKeyboard.Controls.Add(cmdOr)
        Me.fraKeyboard.Controls.Add(cmdLessEqual)
        Me.fraKeyboard.Controls.Add(cmdLess)
        Me.fraKeyboard.Controls.Add(cmdAnd)
        Me.fraKeyboard.Controls.Add(cmdGreaterEqual)
        Me.fraKeyboard.Controls.Add(cmdGreater)
        Me.fraKeyboard.Controls.Add(cmdLike)
        Me.fraKeyboard.Controls.Add(cmdNotEqual)
        Me.fraKeyboard.Controls.Add(cmdEqual)
        Me.fraKeyboard.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
