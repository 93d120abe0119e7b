Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmRadius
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
	Public WithEvents txtRadius As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRadius))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtRadius = New System.Windows.Forms.TextBox
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Radius"
		Me.ClientSize = New System.Drawing.Size(122, 24)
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
		Me.Name = "frmRadius"
		Me.txtRadius.AutoSize = False
		Me.txtRadius.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.txtRadius.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtRadius.Size = New System.Drawing.Size(121, 25)
		Me.txtRadius.Location = New System.Drawing.Point(0, 0)
		Me.txtRadius.TabIndex = 0
		Me.txtRadius.Text = "0.0000"
		Me.txtRadius.AcceptsReturn = True
		Me.txtRadius.BackColor = System.Drawing.SystemColors.Window
		Me.txtRadius.CausesValidation = True
		Me.txtRadius.Enabled = True
		Me.txtRadius.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtRadius.HideSelection = True
		Me.txtRadius.ReadOnly = False
		Me.txtRadius.Maxlength = 0
		Me.txtRadius.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRadius.MultiLine = False
		Me.txtRadius.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRadius.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtRadius.TabStop = True
		Me.txtRadius.Visible = True
		Me.txtRadius.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtRadius.Name = "txtRadius"
		Me.Controls.Add(txtRadius)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
