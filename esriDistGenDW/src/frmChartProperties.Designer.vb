<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChartProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChartProperties))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Horizontal Bar", 2, 2)
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vertical Bar", 1, 1)
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Histogram", 3, 3)
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Bar", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3})
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vertical Line", 4, 4)
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Horizontal Line", 5, 5)
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Line", New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode6})
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vertical Area", 6, 6)
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Horizontal Area", 7, 7)
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Area", New System.Windows.Forms.TreeNode() {TreeNode8, TreeNode9})
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Pie", 10, 10)
        Me.ilChartTypes = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tvChartTypes = New System.Windows.Forms.TreeView()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cboColorPalette = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.chkShowMarks = New System.Windows.Forms.CheckBox()
        Me.chkShowLegend = New System.Windows.Forms.CheckBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.pnlBar = New System.Windows.Forms.Panel()
        Me.nudBarSize = New System.Windows.Forms.NumericUpDown()
        Me.cboBarStyle = New System.Windows.Forms.ComboBox()
        Me.cboBarType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlHistogram = New System.Windows.Forms.Panel()
        Me.nudHistogramTransparency = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlLine = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.nudLineSymbolWeight = New System.Windows.Forms.NumericUpDown()
        Me.nudLineSymbolHeight = New System.Windows.Forms.NumericUpDown()
        Me.chkLineSymbolVisible = New System.Windows.Forms.CheckBox()
        Me.cboLineSymbolStyle = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboLineStairsMode = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnlArea = New System.Windows.Forms.Panel()
        Me.nudAreaTransparency = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboAreaType = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboAreaStairsMode = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnlPie = New System.Windows.Forms.Panel()
        Me.nudPieAngle = New System.Windows.Forms.NumericUpDown()
        Me.nudPieRotate = New System.Windows.Forms.NumericUpDown()
        Me.nudPieExplode = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pnlBar.SuspendLayout()
        CType(Me.nudBarSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHistogram.SuspendLayout()
        CType(Me.nudHistogramTransparency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLine.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudLineSymbolWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLineSymbolHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlArea.SuspendLayout()
        CType(Me.nudAreaTransparency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPie.SuspendLayout()
        CType(Me.nudPieAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPieRotate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPieExplode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ilChartTypes
        '
        Me.ilChartTypes.ImageStream = CType(resources.GetObject("ilChartTypes.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilChartTypes.TransparentColor = System.Drawing.Color.Transparent
        Me.ilChartTypes.Images.SetKeyName(0, "Folders.bmp")
        Me.ilChartTypes.Images.SetKeyName(1, "VerticalBar.bmp")
        Me.ilChartTypes.Images.SetKeyName(2, "HorizBar.bmp")
        Me.ilChartTypes.Images.SetKeyName(3, "Histogram.bmp")
        Me.ilChartTypes.Images.SetKeyName(4, "VertLine.bmp")
        Me.ilChartTypes.Images.SetKeyName(5, "HorizLine.bmp")
        Me.ilChartTypes.Images.SetKeyName(6, "VertArea.bmp")
        Me.ilChartTypes.Images.SetKeyName(7, "HorizArea.bmp")
        Me.ilChartTypes.Images.SetKeyName(8, "ScatterPlot.bmp")
        Me.ilChartTypes.Images.SetKeyName(9, "BoxPlot.bmp")
        Me.ilChartTypes.Images.SetKeyName(10, "Pie.bmp")
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.tvChartTypes)
        Me.Panel1.Location = New System.Drawing.Point(11, 107)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(163, 232)
        Me.Panel1.TabIndex = 1
        '
        'tvChartTypes
        '
        Me.tvChartTypes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvChartTypes.HideSelection = False
        Me.tvChartTypes.HotTracking = True
        Me.tvChartTypes.ImageIndex = 0
        Me.tvChartTypes.ImageList = Me.ilChartTypes
        Me.tvChartTypes.Location = New System.Drawing.Point(0, 11)
        Me.tvChartTypes.Name = "tvChartTypes"
        TreeNode1.ImageIndex = 2
        TreeNode1.Name = "Horizontal Bar"
        TreeNode1.SelectedImageIndex = 2
        TreeNode1.Tag = "bar:horizontal"
        TreeNode1.Text = "Horizontal Bar"
        TreeNode2.ImageIndex = 1
        TreeNode2.Name = "Vertical Bar"
        TreeNode2.SelectedImageIndex = 1
        TreeNode2.Tag = "bar:vertical"
        TreeNode2.Text = "Vertical Bar"
        TreeNode3.ImageIndex = 3
        TreeNode3.Name = "Histogram"
        TreeNode3.SelectedImageIndex = 3
        TreeNode3.Tag = "bar:histogram"
        TreeNode3.Text = "Histogram"
        TreeNode4.Name = "Bar"
        TreeNode4.Tag = "Generic"
        TreeNode4.Text = "Bar"
        TreeNode5.ImageIndex = 4
        TreeNode5.Name = "Vertical Line"
        TreeNode5.SelectedImageIndex = 4
        TreeNode5.Tag = "line:vertical"
        TreeNode5.Text = "Vertical Line"
        TreeNode6.ImageIndex = 5
        TreeNode6.Name = "Horizontal Line"
        TreeNode6.SelectedImageIndex = 5
        TreeNode6.Tag = "line:horizontal"
        TreeNode6.Text = "Horizontal Line"
        TreeNode7.Name = "Line"
        TreeNode7.Tag = "Generic"
        TreeNode7.Text = "Line"
        TreeNode8.ImageIndex = 6
        TreeNode8.Name = "Vertical Area"
        TreeNode8.SelectedImageIndex = 6
        TreeNode8.Tag = "area:vertical"
        TreeNode8.Text = "Vertical Area"
        TreeNode9.ImageIndex = 7
        TreeNode9.Name = "Horizontal Area"
        TreeNode9.SelectedImageIndex = 7
        TreeNode9.Tag = "area:horizontal"
        TreeNode9.Text = "Horizontal Area"
        TreeNode10.Name = "Area"
        TreeNode10.Tag = "Generic"
        TreeNode10.Text = "Area"
        TreeNode11.ImageIndex = 10
        TreeNode11.Name = "Pie"
        TreeNode11.SelectedImageIndex = 10
        TreeNode11.Tag = "pie"
        TreeNode11.Text = "Pie"
        Me.tvChartTypes.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode7, TreeNode10, TreeNode11})
        Me.tvChartTypes.SelectedImageIndex = 0
        Me.tvChartTypes.Size = New System.Drawing.Size(161, 208)
        Me.tvChartTypes.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(416, 345)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(70, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(10, 345)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(70, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboColorPalette)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.chkShowMarks)
        Me.GroupBox2.Controls.Add(Me.chkShowLegend)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(474, 89)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "General Properties"
        '
        'cboColorPalette
        '
        Me.cboColorPalette.FormattingEnabled = True
        Me.cboColorPalette.Location = New System.Drawing.Point(252, 28)
        Me.cboColorPalette.Name = "cboColorPalette"
        Me.cboColorPalette.Size = New System.Drawing.Size(170, 21)
        Me.cboColorPalette.TabIndex = 3
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(179, 31)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(67, 13)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Color Palette"
        '
        'chkShowMarks
        '
        Me.chkShowMarks.AutoSize = True
        Me.chkShowMarks.Location = New System.Drawing.Point(13, 55)
        Me.chkShowMarks.Name = "chkShowMarks"
        Me.chkShowMarks.Size = New System.Drawing.Size(125, 17)
        Me.chkShowMarks.TabIndex = 1
        Me.chkShowMarks.Text = "Show Labels (Marks)"
        Me.chkShowMarks.UseVisualStyleBackColor = True
        '
        'chkShowLegend
        '
        Me.chkShowLegend.AutoSize = True
        Me.chkShowLegend.Location = New System.Drawing.Point(13, 28)
        Me.chkShowLegend.Name = "chkShowLegend"
        Me.chkShowLegend.Size = New System.Drawing.Size(92, 17)
        Me.chkShowLegend.TabIndex = 0
        Me.chkShowLegend.Text = "Show Legend"
        Me.chkShowLegend.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Enabled = False
        Me.btnApply.Location = New System.Drawing.Point(86, 345)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(70, 23)
        Me.btnApply.TabIndex = 8
        Me.btnApply.Text = "&Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'pnlBar
        '
        Me.pnlBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBar.Controls.Add(Me.nudBarSize)
        Me.pnlBar.Controls.Add(Me.cboBarStyle)
        Me.pnlBar.Controls.Add(Me.cboBarType)
        Me.pnlBar.Controls.Add(Me.Label3)
        Me.pnlBar.Controls.Add(Me.Label2)
        Me.pnlBar.Controls.Add(Me.Label1)
        Me.pnlBar.Location = New System.Drawing.Point(173, 107)
        Me.pnlBar.Name = "pnlBar"
        Me.pnlBar.Size = New System.Drawing.Size(312, 232)
        Me.pnlBar.TabIndex = 2
        '
        'nudBarSize
        '
        Me.nudBarSize.Location = New System.Drawing.Point(118, 132)
        Me.nudBarSize.Name = "nudBarSize"
        Me.nudBarSize.Size = New System.Drawing.Size(50, 20)
        Me.nudBarSize.TabIndex = 5
        '
        'cboBarStyle
        '
        Me.cboBarStyle.FormattingEnabled = True
        Me.cboBarStyle.Location = New System.Drawing.Point(118, 105)
        Me.cboBarStyle.Name = "cboBarStyle"
        Me.cboBarStyle.Size = New System.Drawing.Size(170, 21)
        Me.cboBarStyle.TabIndex = 3
        '
        'cboBarType
        '
        Me.cboBarType.FormattingEnabled = True
        Me.cboBarType.Location = New System.Drawing.Point(118, 78)
        Me.cboBarType.Name = "cboBarType"
        Me.cboBarType.Size = New System.Drawing.Size(170, 21)
        Me.cboBarType.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(66, 134)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Bar Size"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(63, 108)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Bar Style"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Multiple Bar Type"
        '
        'pnlHistogram
        '
        Me.pnlHistogram.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHistogram.Controls.Add(Me.nudHistogramTransparency)
        Me.pnlHistogram.Controls.Add(Me.Label4)
        Me.pnlHistogram.Location = New System.Drawing.Point(506, 12)
        Me.pnlHistogram.Name = "pnlHistogram"
        Me.pnlHistogram.Size = New System.Drawing.Size(312, 232)
        Me.pnlHistogram.TabIndex = 3
        '
        'nudHistogramTransparency
        '
        Me.nudHistogramTransparency.Location = New System.Drawing.Point(169, 105)
        Me.nudHistogramTransparency.Name = "nudHistogramTransparency"
        Me.nudHistogramTransparency.Size = New System.Drawing.Size(50, 20)
        Me.nudHistogramTransparency.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(91, 107)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Transparency"
        '
        'pnlLine
        '
        Me.pnlLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLine.Controls.Add(Me.GroupBox1)
        Me.pnlLine.Controls.Add(Me.cboLineStairsMode)
        Me.pnlLine.Controls.Add(Me.Label6)
        Me.pnlLine.Location = New System.Drawing.Point(506, 143)
        Me.pnlLine.Name = "pnlLine"
        Me.pnlLine.Size = New System.Drawing.Size(312, 232)
        Me.pnlLine.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.nudLineSymbolWeight)
        Me.GroupBox1.Controls.Add(Me.nudLineSymbolHeight)
        Me.GroupBox1.Controls.Add(Me.chkLineSymbolVisible)
        Me.GroupBox1.Controls.Add(Me.cboLineSymbolStyle)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 57)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 147)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Symbol Properties"
        '
        'nudLineSymbolWeight
        '
        Me.nudLineSymbolWeight.Location = New System.Drawing.Point(63, 105)
        Me.nudLineSymbolWeight.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudLineSymbolWeight.Name = "nudLineSymbolWeight"
        Me.nudLineSymbolWeight.Size = New System.Drawing.Size(50, 20)
        Me.nudLineSymbolWeight.TabIndex = 6
        '
        'nudLineSymbolHeight
        '
        Me.nudLineSymbolHeight.Location = New System.Drawing.Point(63, 79)
        Me.nudLineSymbolHeight.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudLineSymbolHeight.Name = "nudLineSymbolHeight"
        Me.nudLineSymbolHeight.Size = New System.Drawing.Size(50, 20)
        Me.nudLineSymbolHeight.TabIndex = 4
        '
        'chkLineSymbolVisible
        '
        Me.chkLineSymbolVisible.AutoSize = True
        Me.chkLineSymbolVisible.Location = New System.Drawing.Point(63, 29)
        Me.chkLineSymbolVisible.Name = "chkLineSymbolVisible"
        Me.chkLineSymbolVisible.Size = New System.Drawing.Size(56, 17)
        Me.chkLineSymbolVisible.TabIndex = 0
        Me.chkLineSymbolVisible.Text = "Visible"
        Me.chkLineSymbolVisible.UseVisualStyleBackColor = True
        '
        'cboLineSymbolStyle
        '
        Me.cboLineSymbolStyle.FormattingEnabled = True
        Me.cboLineSymbolStyle.Location = New System.Drawing.Point(63, 52)
        Me.cboLineSymbolStyle.Name = "cboLineSymbolStyle"
        Me.cboLineSymbolStyle.Size = New System.Drawing.Size(170, 21)
        Me.cboLineSymbolStyle.TabIndex = 2
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(27, 55)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Style"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(19, 81)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Height"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 109)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Width"
        '
        'cboLineStairsMode
        '
        Me.cboLineStairsMode.FormattingEnabled = True
        Me.cboLineStairsMode.Location = New System.Drawing.Point(84, 26)
        Me.cboLineStairsMode.Name = "cboLineStairsMode"
        Me.cboLineStairsMode.Size = New System.Drawing.Size(170, 21)
        Me.cboLineStairsMode.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(62, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Stairs mode"
        '
        'pnlArea
        '
        Me.pnlArea.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlArea.Controls.Add(Me.nudAreaTransparency)
        Me.pnlArea.Controls.Add(Me.Label11)
        Me.pnlArea.Controls.Add(Me.cboAreaType)
        Me.pnlArea.Controls.Add(Me.Label10)
        Me.pnlArea.Controls.Add(Me.cboAreaStairsMode)
        Me.pnlArea.Controls.Add(Me.Label9)
        Me.pnlArea.Location = New System.Drawing.Point(506, 353)
        Me.pnlArea.Name = "pnlArea"
        Me.pnlArea.Size = New System.Drawing.Size(312, 232)
        Me.pnlArea.TabIndex = 5
        '
        'nudAreaTransparency
        '
        Me.nudAreaTransparency.Location = New System.Drawing.Point(121, 132)
        Me.nudAreaTransparency.Name = "nudAreaTransparency"
        Me.nudAreaTransparency.Size = New System.Drawing.Size(50, 20)
        Me.nudAreaTransparency.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(43, 134)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 13)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Transparency"
        '
        'cboAreaType
        '
        Me.cboAreaType.FormattingEnabled = True
        Me.cboAreaType.Location = New System.Drawing.Point(121, 78)
        Me.cboAreaType.Name = "cboAreaType"
        Me.cboAreaType.Size = New System.Drawing.Size(170, 21)
        Me.cboAreaType.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(20, 81)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(95, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Multiple Area Type"
        '
        'cboAreaStairsMode
        '
        Me.cboAreaStairsMode.FormattingEnabled = True
        Me.cboAreaStairsMode.Location = New System.Drawing.Point(121, 105)
        Me.cboAreaStairsMode.Name = "cboAreaStairsMode"
        Me.cboAreaStairsMode.Size = New System.Drawing.Size(170, 21)
        Me.cboAreaStairsMode.TabIndex = 3
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(53, 108)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(62, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Stairs mode"
        '
        'pnlPie
        '
        Me.pnlPie.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPie.Controls.Add(Me.nudPieAngle)
        Me.pnlPie.Controls.Add(Me.nudPieRotate)
        Me.pnlPie.Controls.Add(Me.nudPieExplode)
        Me.pnlPie.Controls.Add(Me.Label14)
        Me.pnlPie.Controls.Add(Me.Label13)
        Me.pnlPie.Controls.Add(Me.Label12)
        Me.pnlPie.Location = New System.Drawing.Point(175, 383)
        Me.pnlPie.Name = "pnlPie"
        Me.pnlPie.Size = New System.Drawing.Size(312, 232)
        Me.pnlPie.TabIndex = 6
        '
        'nudPieAngle
        '
        Me.nudPieAngle.Location = New System.Drawing.Point(195, 131)
        Me.nudPieAngle.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.nudPieAngle.Name = "nudPieAngle"
        Me.nudPieAngle.Size = New System.Drawing.Size(50, 20)
        Me.nudPieAngle.TabIndex = 5
        '
        'nudPieRotate
        '
        Me.nudPieRotate.Location = New System.Drawing.Point(195, 105)
        Me.nudPieRotate.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.nudPieRotate.Name = "nudPieRotate"
        Me.nudPieRotate.Size = New System.Drawing.Size(50, 20)
        Me.nudPieRotate.TabIndex = 3
        '
        'nudPieExplode
        '
        Me.nudPieExplode.Location = New System.Drawing.Point(195, 79)
        Me.nudPieExplode.Name = "nudPieExplode"
        Me.nudPieExplode.Size = New System.Drawing.Size(50, 20)
        Me.nudPieExplode.TabIndex = 1
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(70, 133)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(119, 13)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "Total pie angle (degree)"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(91, 107)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(98, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Rotate pie (degree)"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(66, 81)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(123, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Explode biggest slice (%)"
        '
        'frmChartProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(496, 374)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlArea)
        Me.Controls.Add(Me.pnlLine)
        Me.Controls.Add(Me.pnlPie)
        Me.Controls.Add(Me.pnlHistogram)
        Me.Controls.Add(Me.pnlBar)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChartProperties"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = " Chart Properties"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.pnlBar.ResumeLayout(False)
        Me.pnlBar.PerformLayout()
        CType(Me.nudBarSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHistogram.ResumeLayout(False)
        Me.pnlHistogram.PerformLayout()
        CType(Me.nudHistogramTransparency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLine.ResumeLayout(False)
        Me.pnlLine.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nudLineSymbolWeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLineSymbolHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlArea.ResumeLayout(False)
        Me.pnlArea.PerformLayout()
        CType(Me.nudAreaTransparency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPie.ResumeLayout(False)
        Me.pnlPie.PerformLayout()
        CType(Me.nudPieAngle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPieRotate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPieExplode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ilChartTypes As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tvChartTypes As System.Windows.Forms.TreeView
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowMarks As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowLegend As System.Windows.Forms.CheckBox
    Friend WithEvents cboColorPalette As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents pnlBar As System.Windows.Forms.Panel
    Friend WithEvents nudBarSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboBarStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cboBarType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlHistogram As System.Windows.Forms.Panel
    Friend WithEvents nudHistogramTransparency As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlLine As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents nudLineSymbolWeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudLineSymbolHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkLineSymbolVisible As System.Windows.Forms.CheckBox
    Friend WithEvents cboLineSymbolStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboLineStairsMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pnlArea As System.Windows.Forms.Panel
    Friend WithEvents nudAreaTransparency As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboAreaType As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboAreaStairsMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlPie As System.Windows.Forms.Panel
    Friend WithEvents nudPieAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudPieRotate As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudPieExplode As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label

End Class
