<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmWait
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
	Public WithEvents picAni As System.Windows.Forms.PictureBox
	Public WithEvents lblTextDisplay As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWait))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.picAni = New System.Windows.Forms.PictureBox()
        Me.lblTextDisplay = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmWait
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.ClientSize = New System.Drawing.Size(312, 98)
        Me.Location = New System.Drawing.Point(3, 19)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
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
        Me.Name = "frmWait"
        '
        'picAni
        '
        Me.picAni.Size = New System.Drawing.Size(303, 64)
        Me.picAni.Location = New System.Drawing.Point(1, 0)
        Me.picAni.TabIndex = 0
        Me.picAni.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picAni.Dock = System.Windows.Forms.DockStyle.None
        Me.picAni.BackColor = System.Drawing.SystemColors.Control
        Me.picAni.CausesValidation = True
        Me.picAni.Enabled = True
        Me.picAni.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAni.Cursor = System.Windows.Forms.Cursors.Default
        Me.picAni.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picAni.TabStop = True
        Me.picAni.Visible = True
        Me.picAni.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.picAni.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.picAni.Name = "picAni"
        '
        'lblTextDisplay
        '
        Me.lblTextDisplay.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTextDisplay.Size = New System.Drawing.Size(291, 32)
        Me.lblTextDisplay.Location = New System.Drawing.Point(13, 67)
        Me.lblTextDisplay.TabIndex = 1
        Me.lblTextDisplay.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblTextDisplay.BackColor = System.Drawing.SystemColors.Control
        Me.lblTextDisplay.Enabled = True
        Me.lblTextDisplay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTextDisplay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTextDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTextDisplay.UseMnemonic = True
        Me.lblTextDisplay.Visible = True
        Me.lblTextDisplay.AutoSize = False
        Me.lblTextDisplay.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTextDisplay.Name = "lblTextDisplay"
        Me.Controls.Add(picAni)
        Me.Controls.Add(lblTextDisplay)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
