<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLocatorTool
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	Public WithEvents lblUnit As System.Windows.Forms.Label
	Public WithEvents txtUnit As System.Windows.Forms.TextBox
	Public WithEvents cmdLocate As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.lblUnit = New System.Windows.Forms.Label()
		Me.txtUnit = New System.Windows.Forms.TextBox()
		Me.cmdLocate = New System.Windows.Forms.Button()
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		Me.lblUnit.Text = "Unit ID:"
		Me.lblUnit.Location = New System.Drawing.Point(8, 14)
		Me.lblUnit.Size = New System.Drawing.Size(56, 17)
		Me.lblUnit.Name = "lblUnit"
		Me.txtUnit.Location = New System.Drawing.Point(64, 11)
		Me.txtUnit.Size = New System.Drawing.Size(161, 20)
		Me.txtUnit.TabIndex = 0
		Me.txtUnit.Name = "txtUnit"
		Me.cmdLocate.Text = "Locate"
		Me.cmdLocate.Location = New System.Drawing.Point(64, 44)
		Me.cmdLocate.Size = New System.Drawing.Size(77, 25)
		Me.cmdLocate.TabIndex = 1
		Me.cmdLocate.Name = "cmdLocate"
		Me.cmdClose.Text = "Close"
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdClose.Location = New System.Drawing.Point(148, 44)
		Me.cmdClose.Size = New System.Drawing.Size(77, 25)
		Me.cmdClose.TabIndex = 2
		Me.cmdClose.Name = "cmdClose"
		Me.AcceptButton = Me.cmdLocate
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(237, 80)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Locator Tool"
		Me.Name = "frmLocatorTool"
		Me.Controls.Add(lblUnit)
		Me.Controls.Add(txtUnit)
		Me.Controls.Add(cmdLocate)
		Me.Controls.Add(cmdClose)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class
