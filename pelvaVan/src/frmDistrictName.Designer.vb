<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDistrictName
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
	Public WithEvents txtNewName As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDistrictName))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtNewName = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmDistrictName
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Change District Name"
        Me.ClientSize = New System.Drawing.Size(201, 27)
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
        Me.Name = "frmDistrictName"
        '
        'txtNewName
        '
        Me.txtNewName.AutoSize = False
        Me.txtNewName.Size = New System.Drawing.Size(201, 25)
        Me.txtNewName.Location = New System.Drawing.Point(0, 0)
        Me.txtNewName.MaxLength = 25
        Me.txtNewName.TabIndex = 0
        Me.txtNewName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewName.AcceptsReturn = True
        Me.txtNewName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtNewName.BackColor = System.Drawing.SystemColors.Window
        Me.txtNewName.CausesValidation = True
        Me.txtNewName.Enabled = True
        Me.txtNewName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNewName.HideSelection = True
        Me.txtNewName.ReadOnly = False
        Me.txtNewName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewName.Multiline = False
        Me.txtNewName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNewName.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtNewName.TabStop = True
        Me.txtNewName.Visible = True
        Me.txtNewName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtNewName.Name = "txtNewName"
        Me.Controls.Add(txtNewName)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
