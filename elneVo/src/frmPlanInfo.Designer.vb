<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlanInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents tbPlanName As System.Windows.Forms.TextBox
    Public WithEvents tbUserName As System.Windows.Forms.TextBox
    Public WithEvents tbPlanId As System.Windows.Forms.TextBox
    Public WithEvents lblUserName As System.Windows.Forms.Label
    Public WithEvents lblPlanId As System.Windows.Forms.Label
    Public WithEvents lblPlanName As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPlanInfo))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.tbPlanName = New System.Windows.Forms.TextBox
        Me.tbUserName = New System.Windows.Forms.TextBox
        Me.tbPlanId = New System.Windows.Forms.TextBox
        Me.lblUserName = New System.Windows.Forms.Label
        Me.lblPlanId = New System.Windows.Forms.Label
        Me.lblPlanName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmPlanInfo
        '
        Me.Text = "Plan Information"
        Me.ClientSize = New System.Drawing.Size(312, 144)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmPlanInfo"
        Me.tbPlanName.AutoSize = False
        Me.tbPlanName.Size = New System.Drawing.Size(161, 25)
        Me.tbPlanName.Location = New System.Drawing.Point(120, 56)
        Me.tbPlanName.ReadOnly = True
        Me.tbPlanName.TabIndex = 5
        Me.tbPlanName.Text = "Text1"
        Me.tbPlanName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPlanName.AcceptsReturn = True
        Me.tbPlanName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.tbPlanName.BackColor = System.Drawing.SystemColors.Window
        Me.tbPlanName.CausesValidation = True
        Me.tbPlanName.Enabled = True
        Me.tbPlanName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbPlanName.HideSelection = True
        Me.tbPlanName.MaxLength = 0
        Me.tbPlanName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbPlanName.Multiline = False
        Me.tbPlanName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbPlanName.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.tbPlanName.TabStop = True
        Me.tbPlanName.Visible = True
        Me.tbPlanName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbPlanName.Name = "tbPlanName"
        Me.tbUserName.AutoSize = False
        Me.tbUserName.Size = New System.Drawing.Size(161, 25)
        Me.tbUserName.Location = New System.Drawing.Point(120, 96)
        Me.tbUserName.ReadOnly = True
        Me.tbUserName.TabIndex = 4
        Me.tbUserName.Text = "Text1"
        Me.tbUserName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbUserName.AcceptsReturn = True
        Me.tbUserName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.tbUserName.BackColor = System.Drawing.SystemColors.Window
        Me.tbUserName.CausesValidation = True
        Me.tbUserName.Enabled = True
        Me.tbUserName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbUserName.HideSelection = True
        Me.tbUserName.MaxLength = 0
        Me.tbUserName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbUserName.Multiline = False
        Me.tbUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbUserName.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.tbUserName.TabStop = True
        Me.tbUserName.Visible = True
        Me.tbUserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbUserName.Name = "tbUserName"
        Me.tbPlanId.AutoSize = False
        Me.tbPlanId.Size = New System.Drawing.Size(161, 25)
        Me.tbPlanId.Location = New System.Drawing.Point(120, 16)
        Me.tbPlanId.ReadOnly = True
        Me.tbPlanId.TabIndex = 3
        Me.tbPlanId.Text = "Text1"
        Me.tbPlanId.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPlanId.AcceptsReturn = True
        Me.tbPlanId.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.tbPlanId.BackColor = System.Drawing.SystemColors.Window
        Me.tbPlanId.CausesValidation = True
        Me.tbPlanId.Enabled = True
        Me.tbPlanId.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbPlanId.HideSelection = True
        Me.tbPlanId.MaxLength = 0
        Me.tbPlanId.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbPlanId.Multiline = False
        Me.tbPlanId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbPlanId.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.tbPlanId.TabStop = True
        Me.tbPlanId.Visible = True
        Me.tbPlanId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbPlanId.Name = "tbPlanId"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblUserName.Text = "User Name:"
        Me.lblUserName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.Size = New System.Drawing.Size(81, 17)
        Me.lblUserName.Location = New System.Drawing.Point(16, 96)
        Me.lblUserName.TabIndex = 2
        Me.lblUserName.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserName.Enabled = True
        Me.lblUserName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserName.UseMnemonic = True
        Me.lblUserName.Visible = True
        Me.lblUserName.AutoSize = False
        Me.lblUserName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblUserName.Name = "lblUserName"
        Me.lblPlanId.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblPlanId.Text = "Plan ID:"
        Me.lblPlanId.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlanId.Size = New System.Drawing.Size(81, 17)
        Me.lblPlanId.Location = New System.Drawing.Point(16, 16)
        Me.lblPlanId.TabIndex = 1
        Me.lblPlanId.BackColor = System.Drawing.SystemColors.Control
        Me.lblPlanId.Enabled = True
        Me.lblPlanId.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPlanId.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPlanId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPlanId.UseMnemonic = True
        Me.lblPlanId.Visible = True
        Me.lblPlanId.AutoSize = False
        Me.lblPlanId.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPlanId.Name = "lblPlanId"
        Me.lblPlanName.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblPlanName.Text = "Plan Name:"
        Me.lblPlanName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlanName.Size = New System.Drawing.Size(81, 17)
        Me.lblPlanName.Location = New System.Drawing.Point(16, 56)
        Me.lblPlanName.TabIndex = 0
        Me.lblPlanName.BackColor = System.Drawing.SystemColors.Control
        Me.lblPlanName.Enabled = True
        Me.lblPlanName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPlanName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPlanName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPlanName.UseMnemonic = True
        Me.lblPlanName.Visible = True
        Me.lblPlanName.AutoSize = False
        Me.lblPlanName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPlanName.Name = "lblPlanName"
        Me.Controls.Add(tbPlanName)
        Me.Controls.Add(tbUserName)
        Me.Controls.Add(tbPlanId)
        Me.Controls.Add(lblUserName)
        Me.Controls.Add(lblPlanId)
        Me.Controls.Add(lblPlanName)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
