<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlanStatistics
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
    Public WithEvents pbAssignment As System.Windows.Forms.Panel
    Public WithEvents pbProposed As System.Windows.Forms.Panel
    Public WithEvents pbCurrent As System.Windows.Forms.Panel
    Public WithEvents vsIndexTabPlanStats As System.Windows.Forms.TabControl
    Public WithEvents tabPageAssigment As System.Windows.Forms.TabPage
    Public WithEvents tabPageProposed As System.Windows.Forms.TabPage
    Public WithEvents tabPageCurrent As System.Windows.Forms.TabPage
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.vsIndexTabPlanStats = New System.Windows.Forms.TabControl()
        Me.tabPageProposed = New System.Windows.Forms.TabPage()
        Me.pbProposed = New System.Windows.Forms.Panel()
        Me.lvProposedStat = New System.Windows.Forms.ListView()
        Me.tabPageAssigment = New System.Windows.Forms.TabPage()
        Me.pbAssignment = New System.Windows.Forms.Panel()
        Me.lvAssignmentStat = New System.Windows.Forms.ListView()
        Me.tabPageCurrent = New System.Windows.Forms.TabPage()
        Me.pbCurrent = New System.Windows.Forms.Panel()
        Me.lvCurrentStat = New System.Windows.Forms.ListView()
        Me.vsIndexTabPlanStats.SuspendLayout()
        Me.tabPageProposed.SuspendLayout()
        Me.pbProposed.SuspendLayout()
        Me.tabPageAssigment.SuspendLayout()
        Me.pbAssignment.SuspendLayout()
        Me.tabPageCurrent.SuspendLayout()
        Me.pbCurrent.SuspendLayout()
        Me.SuspendLayout()
        '
        'vsIndexTabPlanStats
        '
        Me.vsIndexTabPlanStats.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.vsIndexTabPlanStats.Controls.Add(Me.tabPageCurrent)
        Me.vsIndexTabPlanStats.Controls.Add(Me.tabPageProposed)
        Me.vsIndexTabPlanStats.Controls.Add(Me.tabPageAssigment)
        Me.vsIndexTabPlanStats.Location = New System.Drawing.Point(0, 0)
        Me.vsIndexTabPlanStats.Name = "vsIndexTabPlanStats"
        Me.vsIndexTabPlanStats.SelectedIndex = 0
        Me.vsIndexTabPlanStats.Size = New System.Drawing.Size(608, 116)
        Me.vsIndexTabPlanStats.TabIndex = 0
        '
        'tabPageProposed
        '
        Me.tabPageProposed.Controls.Add(Me.pbProposed)
        Me.tabPageProposed.Location = New System.Drawing.Point(4, 23)
        Me.tabPageProposed.Name = "tabPageProposed"
        Me.tabPageProposed.Size = New System.Drawing.Size(600, 89)
        Me.tabPageProposed.TabIndex = 1
        Me.tabPageProposed.Text = "Proposed Statistics"
        Me.tabPageProposed.UseVisualStyleBackColor = True
        '
        'pbProposed
        '
        Me.pbProposed.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.pbProposed.Controls.Add(Me.lvProposedStat)
        Me.pbProposed.Cursor = System.Windows.Forms.Cursors.Default
        Me.pbProposed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbProposed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbProposed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pbProposed.Location = New System.Drawing.Point(0, 0)
        Me.pbProposed.Name = "pbProposed"
        Me.pbProposed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pbProposed.Size = New System.Drawing.Size(600, 89)
        Me.pbProposed.TabIndex = 2
        Me.pbProposed.TabStop = True
        '
        'lvProposedStat
        '
        Me.lvProposedStat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvProposedStat.Location = New System.Drawing.Point(0, 0)
        Me.lvProposedStat.Name = "lvProposedStat"
        Me.lvProposedStat.Size = New System.Drawing.Size(600, 89)
        Me.lvProposedStat.TabIndex = 0
        Me.lvProposedStat.UseCompatibleStateImageBehavior = False
        '
        'tabPageAssigment
        '
        Me.tabPageAssigment.Controls.Add(Me.pbAssignment)
        Me.tabPageAssigment.Location = New System.Drawing.Point(4, 23)
        Me.tabPageAssigment.Name = "tabPageAssigment"
        Me.tabPageAssigment.Size = New System.Drawing.Size(600, 89)
        Me.tabPageAssigment.TabIndex = 0
        Me.tabPageAssigment.Text = "Assign Statistics"
        Me.tabPageAssigment.UseVisualStyleBackColor = True
        '
        'pbAssignment
        '
        Me.pbAssignment.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.pbAssignment.Controls.Add(Me.lvAssignmentStat)
        Me.pbAssignment.Cursor = System.Windows.Forms.Cursors.Default
        Me.pbAssignment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbAssignment.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbAssignment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pbAssignment.Location = New System.Drawing.Point(0, 0)
        Me.pbAssignment.Name = "pbAssignment"
        Me.pbAssignment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pbAssignment.Size = New System.Drawing.Size(600, 89)
        Me.pbAssignment.TabIndex = 3
        Me.pbAssignment.TabStop = True
        '
        'lvAssignmentStat
        '
        Me.lvAssignmentStat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvAssignmentStat.Location = New System.Drawing.Point(0, 0)
        Me.lvAssignmentStat.Name = "lvAssignmentStat"
        Me.lvAssignmentStat.Size = New System.Drawing.Size(600, 89)
        Me.lvAssignmentStat.TabIndex = 0
        Me.lvAssignmentStat.UseCompatibleStateImageBehavior = False
        '
        'tabPageCurrent
        '
        Me.tabPageCurrent.Controls.Add(Me.pbCurrent)
        Me.tabPageCurrent.Location = New System.Drawing.Point(4, 23)
        Me.tabPageCurrent.Name = "tabPageCurrent"
        Me.tabPageCurrent.Size = New System.Drawing.Size(600, 89)
        Me.tabPageCurrent.TabIndex = 2
        Me.tabPageCurrent.Text = "Current Statistics"
        Me.tabPageCurrent.UseVisualStyleBackColor = True
        '
        'pbCurrent
        '
        Me.pbCurrent.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.pbCurrent.Controls.Add(Me.lvCurrentStat)
        Me.pbCurrent.Cursor = System.Windows.Forms.Cursors.Default
        Me.pbCurrent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbCurrent.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbCurrent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pbCurrent.Location = New System.Drawing.Point(0, 0)
        Me.pbCurrent.Name = "pbCurrent"
        Me.pbCurrent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pbCurrent.Size = New System.Drawing.Size(600, 89)
        Me.pbCurrent.TabIndex = 1
        Me.pbCurrent.TabStop = True
        '
        'lvCurrentStat
        '
        Me.lvCurrentStat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvCurrentStat.Location = New System.Drawing.Point(3, 0)
        Me.lvCurrentStat.Name = "lvCurrentStat"
        Me.lvCurrentStat.Size = New System.Drawing.Size(600, 96)
        Me.lvCurrentStat.TabIndex = 0
        Me.lvCurrentStat.UseCompatibleStateImageBehavior = False
        '
        'frmPlanStatistics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(608, 116)
        Me.Controls.Add(Me.vsIndexTabPlanStats)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmPlanStatistics"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Plan Statistics"
        Me.vsIndexTabPlanStats.ResumeLayout(False)
        Me.tabPageProposed.ResumeLayout(False)
        Me.pbProposed.ResumeLayout(False)
        Me.tabPageAssigment.ResumeLayout(False)
        Me.pbAssignment.ResumeLayout(False)
        Me.tabPageCurrent.ResumeLayout(False)
        Me.pbCurrent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvCurrentStat As System.Windows.Forms.ListView
    Friend WithEvents lvProposedStat As System.Windows.Forms.ListView
    Friend WithEvents lvAssignmentStat As System.Windows.Forms.ListView
#End Region
End Class
