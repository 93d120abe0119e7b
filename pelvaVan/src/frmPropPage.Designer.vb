<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPropPage
  Inherits System.Windows.Forms.Form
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
  Public WithEvents cmdFillPattern As System.Windows.Forms.Button
  Public WithEvents cmdReset As System.Windows.Forms.Button
  Public WithEvents picPreview As System.Windows.Forms.PictureBox
  Public WithEvents msGrid As System.Windows.Forms.DataGridView
  Public WithEvents cmdUp As System.Windows.Forms.Button
  Public WithEvents cmdDown As System.Windows.Forms.Button
  Public WithEvents lblInstructions As System.Windows.Forms.Label
  Public WithEvents picPropPage As System.Windows.Forms.Panel
  Public WithEvents lblChangePattern As System.Windows.Forms.Label
  Public WithEvents lblReset As System.Windows.Forms.Label
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPropPage))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.cmdFillPattern = New System.Windows.Forms.Button()
    Me.cmdReset = New System.Windows.Forms.Button()
    Me.picPreview = New System.Windows.Forms.PictureBox()
    Me.picPropPage = New System.Windows.Forms.Panel()
    Me.msGrid = New System.Windows.Forms.DataGridView()
    Me.cmdUp = New System.Windows.Forms.Button()
    Me.cmdDown = New System.Windows.Forms.Button()
    Me.lblInstructions = New System.Windows.Forms.Label()
    Me.lblChangePattern = New System.Windows.Forms.Label()
    Me.lblReset = New System.Windows.Forms.Label()
    CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.picPropPage.SuspendLayout()
    CType(Me.msGrid, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'cmdFillPattern
    '
    Me.cmdFillPattern.BackColor = System.Drawing.SystemColors.Control
    Me.cmdFillPattern.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdFillPattern.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdFillPattern.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdFillPattern.Location = New System.Drawing.Point(448, 320)
    Me.cmdFillPattern.Name = "cmdFillPattern"
    Me.cmdFillPattern.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdFillPattern.Size = New System.Drawing.Size(74, 20)
    Me.cmdFillPattern.TabIndex = 8
    Me.cmdFillPattern.Text = "Symbol..."
    Me.cmdFillPattern.UseVisualStyleBackColor = False
    '
    'cmdReset
    '
    Me.cmdReset.BackColor = System.Drawing.SystemColors.Control
    Me.cmdReset.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdReset.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdReset.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdReset.Location = New System.Drawing.Point(256, 344)
    Me.cmdReset.Name = "cmdReset"
    Me.cmdReset.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdReset.Size = New System.Drawing.Size(73, 25)
    Me.cmdReset.TabIndex = 5
    Me.cmdReset.Text = "Reset"
    Me.cmdReset.UseVisualStyleBackColor = False
    '
    'picPreview
    '
    Me.picPreview.BackColor = System.Drawing.SystemColors.Control
    Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.picPreview.Cursor = System.Windows.Forms.Cursors.Default
    Me.picPreview.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.picPreview.ForeColor = System.Drawing.SystemColors.ControlText
    Me.picPreview.Image = CType(resources.GetObject("picPreview.Image"), System.Drawing.Image)
    Me.picPreview.Location = New System.Drawing.Point(392, 96)
    Me.picPreview.Name = "picPreview"
    Me.picPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.picPreview.Size = New System.Drawing.Size(129, 113)
    Me.picPreview.TabIndex = 1
    Me.picPreview.TabStop = False
    '
    'picPropPage
    '
    Me.picPropPage.BackColor = System.Drawing.SystemColors.Menu
    Me.picPropPage.Controls.Add(Me.msGrid)
    Me.picPropPage.Controls.Add(Me.cmdUp)
    Me.picPropPage.Controls.Add(Me.cmdDown)
    Me.picPropPage.Controls.Add(Me.lblInstructions)
    Me.picPropPage.Cursor = System.Windows.Forms.Cursors.Default
    Me.picPropPage.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.picPropPage.ForeColor = System.Drawing.SystemColors.WindowText
    Me.picPropPage.Location = New System.Drawing.Point(0, 0)
    Me.picPropPage.Name = "picPropPage"
    Me.picPropPage.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.picPropPage.Size = New System.Drawing.Size(377, 289)
    Me.picPropPage.TabIndex = 0
    Me.picPropPage.TabStop = True
    '
    'msGrid
    '
    Me.msGrid.AllowUserToAddRows = False
    Me.msGrid.ReadOnly = True
    Me.msGrid.Location = New System.Drawing.Point(12, 74)
    Me.msGrid.Name = "msGrid"
    Me.msGrid.Size = New System.Drawing.Size(281, 185)
    Me.msGrid.TabIndex = 7
    '
    'cmdUp
    '
    Me.cmdUp.BackColor = System.Drawing.SystemColors.Control
    Me.cmdUp.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdUp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdUp.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdUp.Image = CType(resources.GetObject("cmdUp.Image"), System.Drawing.Image)
    Me.cmdUp.Location = New System.Drawing.Point(306, 137)
    Me.cmdUp.Name = "cmdUp"
    Me.cmdUp.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdUp.Size = New System.Drawing.Size(25, 25)
    Me.cmdUp.TabIndex = 4
    Me.cmdUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdUp.UseVisualStyleBackColor = False
    Me.cmdUp.Visible = False
    '
    'cmdDown
    '
    Me.cmdDown.BackColor = System.Drawing.SystemColors.Control
    Me.cmdDown.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdDown.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdDown.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdDown.Image = CType(resources.GetObject("cmdDown.Image"), System.Drawing.Image)
    Me.cmdDown.Location = New System.Drawing.Point(306, 168)
    Me.cmdDown.Name = "cmdDown"
    Me.cmdDown.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdDown.Size = New System.Drawing.Size(25, 25)
    Me.cmdDown.TabIndex = 3
    Me.cmdDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdDown.UseVisualStyleBackColor = False
    Me.cmdDown.Visible = False
    '
    'lblInstructions
    '
    Me.lblInstructions.BackColor = System.Drawing.SystemColors.Control
    Me.lblInstructions.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblInstructions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblInstructions.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblInstructions.Location = New System.Drawing.Point(16, 8)
    Me.lblInstructions.Name = "lblInstructions"
    Me.lblInstructions.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblInstructions.Size = New System.Drawing.Size(345, 51)
    Me.lblInstructions.TabIndex = 2
    Me.lblInstructions.Text = "This property page can only be used to modify the colors being used for the distr" & _
        "icts.  The symbology (drop line or solid fill) will not be changed."
    '
    'lblChangePattern
    '
    Me.lblChangePattern.AutoSize = True
    Me.lblChangePattern.BackColor = System.Drawing.SystemColors.Control
    Me.lblChangePattern.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblChangePattern.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblChangePattern.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblChangePattern.Location = New System.Drawing.Point(344, 324)
    Me.lblChangePattern.Name = "lblChangePattern"
    Me.lblChangePattern.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblChangePattern.Size = New System.Drawing.Size(99, 14)
    Me.lblChangePattern.TabIndex = 9
    Me.lblChangePattern.Text = "Change Fill Pattern:"
    '
    'lblReset
    '
    Me.lblReset.BackColor = System.Drawing.SystemColors.Control
    Me.lblReset.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblReset.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblReset.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblReset.Location = New System.Drawing.Point(32, 352)
    Me.lblReset.Name = "lblReset"
    Me.lblReset.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblReset.Size = New System.Drawing.Size(217, 17)
    Me.lblReset.TabIndex = 6
    Me.lblReset.Text = "Click to reset the districts to the default colors."
    '
    'frmPropPage
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(543, 386)
    Me.Controls.Add(Me.cmdFillPattern)
    Me.Controls.Add(Me.picPreview)
    Me.Controls.Add(Me.picPropPage)
    Me.Controls.Add(Me.cmdReset)
    Me.Controls.Add(Me.lblChangePattern)
    Me.Controls.Add(Me.lblReset)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Location = New System.Drawing.Point(3, 22)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmPropPage"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowInTaskbar = False
    Me.Text = "Districting"
    CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
    Me.picPropPage.ResumeLayout(False)
    CType(Me.msGrid, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
#End Region
End Class
