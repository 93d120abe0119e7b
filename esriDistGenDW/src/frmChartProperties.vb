' Shows a dialog where the user picks a chart type from a tree and edits that type's series
' settings, then builds an ArcGIS DataGraphT over a given table from those choices. The
' constructor stores its inputs and turns the series type string into a numeric chart type. On
' load, lookup tables are built and bound to the combo boxes, the controls are filled from the
' property objects the caller assigned, and the tree node for the chart type is selected. Clicking
' a node changes which settings panel is shown. OK and Apply both run SetChartProperties, which
' makes a new graph and series and fills one type-specific property object; Apply also passes
' everything to the chart control's BuildChart2.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto

''' <summary>
''' Callers must set DataGraphT and SeriesProps before the form loads, because loading reads
''' LegendProperties, Marks and ColorPalette from them. The five type-specific properties may be
''' left Nothing, in which case their panels show fixed defaults.
''' </summary>
Public Class frmChartProperties
    Private m_ChartControl As ChartControl
    ''' <summary>
    ''' Starts as the caller's series type string. SetChartProperties overwrites it with the
    ''' selected node's tag, and SetSeriesProperties switches on it.
    ''' </summary>
    Private m_SeriesType As String
    ''' <summary>
    ''' Numeric code 0 to 9 for the chart type, kept in step with the series type string through
    ''' GetChartTypeFromSeriesType. It picks the tree node at load and is passed to BuildChart2.
    ''' </summary>
    Private m_ChartType As Short
    ''' <summary>
    ''' Becomes the graph title each time SetChartProperties builds a new graph.
    ''' </summary>
    Private m_ChartTitle As String
    ''' <summary>
    ''' Name of the field bound as the series value field.
    ''' </summary>
    Private m_FieldName As String
    ''' <summary>
    ''' Source table for the series; its row count also sets the histogram bin count.
    ''' </summary>
    Private m_Table As ITable
    Private m_DataGraphT As IDataGraphT
    Private m_SeriesProps As ISeriesProperties
    Private m_BarSeriesProperties As IBarSeriesProperties
    Private m_HistogramSeriesProperties As IHistogramSeriesProperties
    Private m_LineSeriesProperties As ILineSeriesProperties
    Private m_AreaSeriesProperties As IAreaSeriesProperties
    Private m_PieSeriesProperties As IPieSeriesProperties
    ''' <summary>
    ''' Holds the six lookup tables behind the drop-down lists; it is created in CreateDataTables.
    ''' </summary>
    Private m_DataSet As DataSet
    Private m_TemporaryImageFileFullPath As String

    ''' <summary>
    ''' Read-only, so after OK or Apply callers see the type derived from the last selected node.
    ''' </summary>
    Public ReadOnly Property ChartType() As Short
        Get
            Return m_ChartType
        End Get
    End Property

    ''' <summary>
    ''' Read at load only for legend visibility. SetChartProperties replaces it with a newly created
    ''' graph, so after OK or Apply this returns that new graph, not the object passed in.
    ''' </summary>
    Public Property DataGraphT() As IDataGraphT
        Get
            Return m_DataGraphT
        End Get
        Set(ByVal Value As IDataGraphT)
            m_DataGraphT = Value
        End Set
    End Property
    ''' <summary>
    ''' Read at load for Marks and ColorPalette. After SetChartProperties it holds the series just
    ''' added to the new graph.
    ''' </summary>
    Public Property SeriesProps() As ISeriesProperties
        Get
            Return m_SeriesProps
        End Get
        Set(ByVal Value As ISeriesProperties)
            m_SeriesProps = Value
        End Set
    End Property
    ''' <summary>
    ''' These five seed the panels at load, and Nothing means defaults. After SetChartProperties,
    ''' only the one that matches the chosen series type is non-Nothing.
    ''' </summary>
    Public Property BarSeriesProperties() As IBarSeriesProperties
        Get
            Return m_BarSeriesProperties
        End Get
        Set(ByVal Value As IBarSeriesProperties)
            m_BarSeriesProperties = Value
        End Set
    End Property
    Public Property HistogramSeriesProperties() As IHistogramSeriesProperties
        Get
            Return m_HistogramSeriesProperties
        End Get
        Set(ByVal Value As IHistogramSeriesProperties)
            m_HistogramSeriesProperties = Value
        End Set
    End Property
    Public Property LineSeriesProperties() As ILineSeriesProperties
        Get
            Return m_LineSeriesProperties
        End Get
        Set(ByVal Value As ILineSeriesProperties)
            m_LineSeriesProperties = Value
        End Set
    End Property
    Public Property AreaSeriesProperties() As IAreaSeriesProperties
        Get
            Return m_AreaSeriesProperties
        End Get
        Set(ByVal Value As IAreaSeriesProperties)
            m_AreaSeriesProperties = Value
        End Set
    End Property
    Public Property PieSeriesProperties() As IPieSeriesProperties
        Get
            Return m_PieSeriesProperties
        End Get
        Set(ByVal Value As IPieSeriesProperties)
            m_PieSeriesProperties = Value
        End Set
    End Property

    Public Sub New(ByVal ChartControl As ChartControl, ByVal SeriesType As String, ByVal ChartTitle As String, ByVal FieldName As String, ByVal Table As ITable, _
                   ByVal TemporaryImageFileFullPath As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        pnlArea.Visible = False
        ' The other panels are moved onto pnlBar's position, so whichever one ShowCustomProperties
        ' makes visible appears in the same place. All of them start hidden until load picks a
        ' type.
        pnlArea.Top = pnlBar.Top
        pnlArea.Left = pnlBar.Left

        pnlBar.Visible = False

        pnlHistogram.Visible = False
        pnlHistogram.Top = pnlBar.Top
        pnlHistogram.Left = pnlBar.Left

        pnlLine.Visible = False
        pnlLine.Top = pnlBar.Top
        pnlLine.Left = pnlBar.Left

        pnlPie.Visible = False
        pnlPie.Top = pnlBar.Top
        pnlPie.Left = pnlBar.Left

        m_ChartControl = ChartControl
        m_SeriesType = SeriesType
        ' A series string that matches no case falls back to 1, which is bar:vertical.
        m_ChartType = GetChartTypeFromSeriesType(SeriesType)
        m_ChartTitle = ChartTitle
        m_FieldName = FieldName
        m_Table = Table
        m_TemporaryImageFileFullPath = TemporaryImageFileFullPath
    End Sub

    ''' <summary>
    ''' Maps the ten series type strings to codes 0 to 9 in a fixed order, and any other string
    ''' gives 1. For example, "line:horizontal" gives 4 and "column" gives 1.
    ''' </summary>
    Private Function GetChartTypeFromSeriesType(ByVal SeriesTyp As String) As Short
        Select Case SeriesTyp
            Case "bar:horizontal"
                GetChartTypeFromSeriesType = 0
            Case "bar:vertical"
                GetChartTypeFromSeriesType = 1
            Case "bar:histogram"
                GetChartTypeFromSeriesType = 2
            Case "line:vertical"
                GetChartTypeFromSeriesType = 3
            Case "line:horizontal"
                GetChartTypeFromSeriesType = 4
            Case "area:vertical"
                GetChartTypeFromSeriesType = 5
            Case "area:horizontal"
                GetChartTypeFromSeriesType = 6
            Case "scatter_plot"
                GetChartTypeFromSeriesType = 7
            Case "box_plot"
                GetChartTypeFromSeriesType = 8
            Case "pie"
                GetChartTypeFromSeriesType = 9
            Case Else
                GetChartTypeFromSeriesType = 1
        End Select
    End Function
    ''' <summary>
    ''' Inverse of GetChartTypeFromSeriesType for codes 0 to 9, but its fallback differs: any other
    ''' code gives "bar:horizontal", which is code 0. So an unknown series string round-trips
    ''' through 1 to "bar:vertical", while an out-of-range code such as 12 becomes "bar:horizontal".
    ''' </summary>
    Private Function GetSeriesTypeFromChartType(ByVal ChrtTyp As Short) As String
        Select Case ChrtTyp
            Case 0
                GetSeriesTypeFromChartType = "bar:horizontal"
            Case 1
                GetSeriesTypeFromChartType = "bar:vertical"
            Case 2
                GetSeriesTypeFromChartType = "bar:histogram"
            Case 3
                GetSeriesTypeFromChartType = "line:vertical"
            Case 4
                GetSeriesTypeFromChartType = "line:horizontal"
            Case 5
                GetSeriesTypeFromChartType = "area:vertical"
            Case 6
                GetSeriesTypeFromChartType = "area:horizontal"
            Case 7
                GetSeriesTypeFromChartType = "scatter_plot"
            Case 8
                GetSeriesTypeFromChartType = "box_plot"
            Case 9
                GetSeriesTypeFromChartType = "pie"
            Case Else
                GetSeriesTypeFromChartType = "bar:horizontal"
        End Select
    End Function

    ''' <summary>
    ''' Each lookup table has an Int32 Id, used as the combo value, and a String Desc, used as the
    ''' shown text. The table name is the key that FillDataTables and SetComboBoxDataSource use to
    ''' find it, so m_DataSet must already exist.
    ''' </summary>
    Private Sub CreateDataTable(ByVal tblName As String)
        Dim dataTable As DataTable

        dataTable = New DataTable(tblName)

        Dim idColumn As DataColumn = New DataColumn("Id", Type.GetType("System.Int32"))
        Dim descColumn As DataColumn = New DataColumn("Desc", Type.GetType("System.String"))

        With dataTable.Columns
            .Add(idColumn)
            .Add(descColumn)
        End With

        m_DataSet.Tables.Add(dataTable)
    End Sub
    Private Sub CreateDataTables()
        ' A fresh DataSet on each call drops earlier tables, so no name is added twice; Tables.Add
        ' would throw on a duplicate name.
        m_DataSet = New Data.DataSet

        CreateDataTable("StairsMode")
        CreateDataTable("AreaType")
        CreateDataTable("BarStyle")
        CreateDataTable("BarType")
        CreateDataTable("ColorPalette")
        CreateDataTable("LineSymbolStyle")
    End Sub
    ''' <summary>
    ''' Rows are added in a fixed order. For StairsMode the order matters: SetSeriesProperties reads
    ''' the stairs combos by SelectedIndex, so row positions 0, 1 and 2 must keep matching the Ids
    ''' Off, On and Inverted.
    ''' </summary>
    Private Sub FillDataTables()
        Dim dTbl As DataTable
        Dim dRow As DataRow

        '---------------------------------------
        ' Fill "StairsMode" datatable
        '---------------------------------------
        dTbl = m_DataSet.Tables("StairsMode")

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 0
            .Item("Desc") = "Off"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 1
            .Item("Desc") = "On"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 2
            .Item("Desc") = "Inverted"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        '---------------------------------------
        ' Fill "AreaType" datatable
        '---------------------------------------
        dTbl = m_DataSet.Tables("AreaType")

        ' The AreaType, BarStyle, BarType and LineSymbolStyle tables store ArcGIS enum values as
        ' Ids. This lets SelectedValue be set from the matching series property and cast straight
        ' back to it.
        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriMultiAreaType.esriNoArea
            .Item("Desc") = "None"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriMultiAreaType.esriStackedArea
            .Item("Desc") = "Stacked"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriMultiAreaType.esriStacked100Area
            .Item("Desc") = "Stacked 100%"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        '---------------------------------------
        ' Fill "BarStyle" datatable
        '---------------------------------------
        dTbl = m_DataSet.Tables("BarStyle")

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleArrowBar
            .Item("Desc") = "Arrow Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleBevelBar
            .Item("Desc") = "Bevel Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleConeBar
            .Item("Desc") = "Cone Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleCylinderBar
            .Item("Desc") = "Cylinder Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleDiamondBar
            .Item("Desc") = "Diamond Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleEllipseBar
            .Item("Desc") = "Ellipse Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleInvArrowBar
            .Item("Desc") = "Inv. Arrow"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleInvConeBar
            .Item("Desc") = "Inv. Cone"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleInvPyramidBar
            .Item("Desc") = "Inv. Pyramid Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStylePyramidBar
            .Item("Desc") = "Pyramid Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleRectangleBar
            .Item("Desc") = "Rectangle Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleRectangleGradientEdgeBar
            .Item("Desc") = "Rectangle Gradient Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriBarStyle.esriBarStyleSlantCubeBar
            .Item("Desc") = "Slant Cube Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        '---------------------------------------
        ' Fill "BarType" datatable
        '---------------------------------------
        dTbl = m_DataSet.Tables("BarType")

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriMultiBarType.esriNoBar
            .Item("Desc") = "None"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriMultiBarType.esriSelfStackMultiBar
            .Item("Desc") = "Self Stack Multi Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriMultiBarType.esriSideMultiBar
            .Item("Desc") = "Side Multi Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriMultiBarType.esriSideSameMultiBar
            .Item("Desc") = "Side All Multi Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriMultiBarType.esriStacked100MultiBar
            .Item("Desc") = "Stacked 100% Multi Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = ESRI.ArcGIS.Carto.esriMultiBarType.esriStackedMultiBar
            .Item("Desc") = "Stacked Multi Bar"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        '---------------------------------------
        ' Fill "ColorPalette" datatable
        '---------------------------------------
        dTbl = m_DataSet.Tables("ColorPalette")

        ' Palette entries are matched by their text, not their Id. SetAttributeValues finds the
        ' current palette by exact Desc, and SetChartProperties passes the combo text as the
        ' palette name, so renaming an entry breaks both directions.
        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 0
            .Item("Desc") = "Classic"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 1
            .Item("Desc") = "Default"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 2
            .Item("Desc") = "Excel"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 3
            .Item("Desc") = "Modern"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 4
            .Item("Desc") = "Pastel"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 5
            .Item("Desc") = "Rainbow"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 6
            .Item("Desc") = "Solid"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 7
            .Item("Desc") = "Tee Chart"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 8
            .Item("Desc") = "Victorian"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 9
            .Item("Desc") = "Web"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = 10
            .Item("Desc") = "Windows XP"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        '---------------------------------------
        ' Fill "LineSymbolStyle" datatable
        '---------------------------------------
        dTbl = m_DataSet.Tables("LineSymbolStyle")

        ' Symbol style Ids are esriDataGraphTSymbolType values, which SetSeriesProperties writes
        ' straight into SymbolProperties.Style.
        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolCircle
            .Item("Desc") = "Circle"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolCross
            .Item("Desc") = "Cross"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolDiagCross
            .Item("Desc") = "Diagonal Cross"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolDiamond
            .Item("Desc") = "Diamond"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolDown
            .Item("Desc") = "Down Triangle"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolLeft
            .Item("Desc") = "Left Triangle"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolNone
            .Item("Desc") = "None"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolRectangle
            .Item("Desc") = "Rectangle"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolRight
            .Item("Desc") = "Right Triangle"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolSmallDot
            .Item("Desc") = "Small Dot"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolStar
            .Item("Desc") = "Star"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)

        dRow = dTbl.NewRow

        With dRow
            .BeginEdit()
            .Item("Id") = esriDataGraphTSymbolType.esriDataGraphTSymbolTriangle
            .Item("Desc") = "Triangle"
            .EndEdit()
        End With
        dTbl.Rows.Add(dRow)
    End Sub
    ''' <summary>
    ''' With ValueMember set to Id, SelectedValue reads and writes the stored Id; with DisplayMember
    ''' set to Desc, Text shows the description. The one StairsMode table backs both stairs combos.
    ''' </summary>
    Private Sub SetComboBoxDataSource(ByRef cbo As ComboBox, ByVal tblName As String)
        With cbo
            .DataSource = m_DataSet.Tables(tblName)
            .ValueMember = "Id"
            .DisplayMember = "Desc"
        End With
    End Sub

    ''' <summary>
    ''' Copies the current settings into the controls. It must run after InitializeDropDownLists,
    ''' because setting SelectedValue picks a row only once the combo is bound. Each type-specific
    ''' object that is Nothing gets fixed defaults instead. A value given to a NumericUpDown must
    ''' lie within its Minimum and Maximum, or the assignment throws.
    ''' </summary>
    Private Sub SetAttributeValues()
        'General properties
        chkShowLegend.Checked = m_DataGraphT.LegendProperties.Visible
        chkShowMarks.Checked = m_SeriesProps.Marks
        ' FindStringExact returns -1 when no entry's text matches the palette name, and the combo
        ' then keeps its current selection.
        Dim paletteIndex As Integer = cboColorPalette.FindStringExact(m_SeriesProps.ColorPalette)
        If paletteIndex > -1 Then cboColorPalette.SelectedIndex = paletteIndex
        'SeriesProperties
        If m_BarSeriesProperties Is Nothing Then
            cboBarType.SelectedValue = esriMultiBarType.esriSideSameMultiBar
            cboBarStyle.SelectedValue = esriBarStyle.esriBarStyleBevelBar
            nudBarSize.Value = 100
        Else
            cboBarType.SelectedValue = m_BarSeriesProperties.MultipleBarType
            cboBarStyle.SelectedValue = m_BarSeriesProperties.BarStyle
            nudBarSize.Value = m_BarSeriesProperties.BarSize
        End If
        If m_HistogramSeriesProperties Is Nothing Then
            nudHistogramTransparency.Value = 0
        Else
            nudHistogramTransparency.Value = m_HistogramSeriesProperties.Transparency
        End If
        If m_LineSeriesProperties Is Nothing Then
            cboLineStairsMode.SelectedValue = 0
            chkLineSymbolVisible.Checked = True
            cboLineSymbolStyle.SelectedValue = CType(0, esriDataGraphTPenType)
            nudLineSymbolHeight.Value = 5
            nudLineSymbolWeight.Value = 5
        Else
            ' The two stairs flags collapse into one combo value: Stairs gives 1, and StairsInvert
            ' then overrides it to 2 whatever Stairs was. For example, Stairs False with
            ' StairsInvert True still shows Inverted.
            If m_LineSeriesProperties.Stairs = True Then
                cboLineStairsMode.SelectedValue = 1
            Else
                cboLineStairsMode.SelectedValue = 0
            End If
            If m_LineSeriesProperties.StairsInvert = True Then
                cboLineStairsMode.SelectedValue = 2
            End If
            chkLineSymbolVisible.Checked = m_LineSeriesProperties.SymbolProperties.Visible
            cboLineSymbolStyle.SelectedValue = m_LineSeriesProperties.SymbolProperties.Style
            nudLineSymbolHeight.Value = m_LineSeriesProperties.SymbolProperties.Height
            nudLineSymbolWeight.Value = m_LineSeriesProperties.SymbolProperties.Width
        End If
        If m_AreaSeriesProperties Is Nothing Then
            cboAreaType.SelectedValue = esriMultiAreaType.esriNoArea
            cboAreaStairsMode.SelectedValue = 0
            nudAreaTransparency.Value = 0
        Else
            cboAreaType.SelectedValue = m_AreaSeriesProperties.MultipleAreaType
            ' Uses the same stairs encoding as the line panel above.
            If m_AreaSeriesProperties.Stairs = True Then
                cboAreaStairsMode.SelectedValue = 1
            Else
                cboAreaStairsMode.SelectedValue = 0
            End If
            If m_AreaSeriesProperties.StairsInvert = True Then
                cboAreaStairsMode.SelectedValue = 2
            End If
            nudAreaTransparency.Value = m_AreaSeriesProperties.Transparency
        End If
        If m_PieSeriesProperties Is Nothing Then
            nudPieExplode.Value = 5
            nudPieRotate.Value = 0
            nudPieAngle.Value = 360
        Else
            nudPieExplode.Value = m_PieSeriesProperties.ExplodeBiggestSlice
            nudPieRotate.Value = m_PieSeriesProperties.RotatePie
            nudPieAngle.Value = m_PieSeriesProperties.TotalPieAngle
        End If

    End Sub
    ''' <summary>
    ''' The order matters: the DataSet has to be created, then filled, before any table is bound to
    ''' a combo.
    ''' </summary>
    Private Sub InitializeDropDownLists()
        CreateDataTables()
        FillDataTables()
        SetComboBoxDataSource(cboAreaStairsMode, "StairsMode")
        SetComboBoxDataSource(cboAreaType, "AreaType")
        SetComboBoxDataSource(cboBarStyle, "BarStyle")
        SetComboBoxDataSource(cboBarType, "BarType")
        SetComboBoxDataSource(cboColorPalette, "ColorPalette")
        SetComboBoxDataSource(cboLineStairsMode, "StairsMode")
        SetComboBoxDataSource(cboLineSymbolStyle, "LineSymbolStyle")
    End Sub

    ''' <summary>
    ''' Lists are bound first so that SetAttributeValues can select values. The tree is then
    ''' expanded, the node for m_ChartType is selected, and that node's panel is shown.
    ''' </summary>
    Private Sub frmChartProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeDropDownLists()
        SetAttributeValues()
        tvChartTypes.ExpandAll()
        Dim tNode As TreeNode
        For Each tNode In tvChartTypes.Nodes
            ' Each top-level node is either a single type, matched by its own Tag, or a group
            ' tagged "Generic" whose children hold the types. Every top-level node needs a
            ' non-Nothing Tag for ToString here.
            If tNode.Tag.ToString = "Generic" Then
                Dim subTNode As TreeNode
                For Each subTNode In tNode.Nodes
                    If (subTNode.Tag) = GetSeriesTypeFromChartType(m_ChartType) Then
                        tvChartTypes.SelectedNode = subTNode
                        ' This Exit For leaves only the inner loop, so the outer scan goes on over
                        ' the remaining top-level nodes.
                        Exit For
                    End If
                Next
            ElseIf tNode.Tag.ToString = GetSeriesTypeFromChartType(m_ChartType) Then
                tvChartTypes.SelectedNode = tNode
                Exit For
            End If
        Next

        ' Assumes a node is selected by this point, either by the loop or already in the tree; the
        ' panel shown follows that node's tag.
        ShowCustomProperties(tvChartTypes.SelectedNode.Tag.ToString)

    End Sub

    ''' <summary>
    ''' Hides every panel, then shows the one for the tag. A "bar:" tag that contains "histogram"
    ''' gets the histogram panel, and other "bar:" tags get the bar panel. Tags with no panel, such
    ''' as "scatter_plot", "box_plot" or "Generic", disable OK and Apply, so the buttons cannot run
    ''' SetChartProperties for them.
    ''' </summary>
    Private Sub ShowCustomProperties(ByVal NodeTag As String)
        pnlArea.Visible = False
        pnlBar.Visible = False
        pnlHistogram.Visible = False
        pnlLine.Visible = False
        pnlPie.Visible = False

        btnOK.Enabled = True
        btnApply.Enabled = True

        If NodeTag.StartsWith("bar:") Then
            If Not NodeTag.Contains("histogram") Then
                pnlBar.Visible = True
            Else
                pnlHistogram.Visible = True
            End If
        ElseIf NodeTag.StartsWith("line:") Then
            pnlLine.Visible = True
        ElseIf NodeTag.StartsWith("area:") Then
            pnlArea.Visible = True
        ElseIf NodeTag = "pie" Then
            pnlPie.Visible = True
        Else
            btnOK.Enabled = False
            btnApply.Enabled = False
        End If
    End Sub
    Private Sub SetSelectedNodeType(ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        ' A mouse click shows the node's panel here; SetChartProperties takes the chart type from
        ' SelectedNode, however the node was selected.
        m_ChartType = GetChartTypeFromSeriesType(e.Node.Tag.ToString)
        ShowCustomProperties(e.Node.Tag.ToString)
    End Sub

    Private Sub tvChartTypes_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvChartTypes.NodeMouseClick
        SetSelectedNodeType(e)
    End Sub

    ''' <summary>
    ''' Unlike Apply, this does not call BuildChart2. The results stay in the public properties for
    ''' the code that showed the form.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SetChartProperties()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Nothing is rebuilt here, but changes already sent by an earlier Apply remain.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Assigning the ISeriesProperties to the IBarSeriesProperties field casts to that interface,
    ''' which throws InvalidCastException if the series object lacks it. The combo values are Ids
    ''' from the BarType and BarStyle tables, so they cast directly to the enums.
    ''' </summary>
    Private Sub SetBarSeriesProperties(ByRef seriesProps As ISeriesProperties)
        m_BarSeriesProperties = seriesProps
        m_BarSeriesProperties.MultipleBarType = CType(cboBarType.SelectedValue, ESRI.ArcGIS.Carto.esriMultiBarType)
        m_BarSeriesProperties.BarStyle = CType(cboBarStyle.SelectedValue, ESRI.ArcGIS.Carto.esriBarStyle)
        m_BarSeriesProperties.BarSize = nudBarSize.Value
    End Sub
    ''' <summary>
    ''' Clears all five type-specific fields first, so afterwards only the one for m_SeriesType is
    ''' set and BuildChart2 receives the others as Nothing. Each branch casts the series to its own
    ''' interface and copies control values into it.
    ''' </summary>
    Private Sub SetSeriesProperties(ByRef seriesProps As ISeriesProperties, ByVal NoDistricts As Integer)
        m_BarSeriesProperties = Nothing
        m_HistogramSeriesProperties = Nothing
        m_LineSeriesProperties = Nothing
        m_AreaSeriesProperties = Nothing
        m_PieSeriesProperties = Nothing
        ' Types
        Select Case m_SeriesType
            ' Bar/Column Series Object
            Case "bar:vertical", "bar:horizontal"
                SetBarSeriesProperties(seriesProps)
            Case "bar:histogram"
                m_HistogramSeriesProperties = seriesProps
                ' Gives one bin per table row; for example, a table of 12 rows gives 12 bins.
                m_HistogramSeriesProperties.BinCount = NoDistricts
                With m_HistogramSeriesProperties.LinesPenProperties
                    m_HistogramSeriesProperties.LinesPenProperties.Color = 0
                    .Style = CType(0, esriDataGraphTPenType)
                    .Visible = True
                    .Width = 2
                End With
                m_HistogramSeriesProperties.Transparency = nudHistogramTransparency.Value

            ' Line Series Object
            Case "line:vertical", "line:horizontal"
                ' Assign the line properties and others.
                m_LineSeriesProperties = seriesProps
                ' StairsInvert is reset first so that only the third entry turns it on.
                ' SelectedIndex equals the stored Id because the StairsMode rows were added as 0,
                ' 1, 2. For example, index 2 sets both Stairs and StairsInvert, which
                ' SetAttributeValues reads back as 2.
                m_LineSeriesProperties.StairsInvert = False
                If cboLineStairsMode.SelectedIndex = 0 Then
                    m_LineSeriesProperties.Stairs = False
                ElseIf cboLineStairsMode.SelectedIndex = 1 Then
                    m_LineSeriesProperties.Stairs = True
                Else
                    m_LineSeriesProperties.Stairs = True
                    m_LineSeriesProperties.StairsInvert = True
                End If
                With m_LineSeriesProperties.SymbolProperties
                    With .BorderProperties
                        .Color = 225
                        .Style = CType(9, esriDataGraphTPenType)
                        .Visible = chkLineSymbolVisible.Checked
                        .Width = 2
                    End With
                    ' Height and width come from the size controls. The symbol itself is always
                    ' made visible, while the checkbox sets only its border's visibility.
                    .Height = nudLineSymbolHeight.Value
                    .Style = cboLineSymbolStyle.SelectedValue
                    .Visible = True
                    .Width = nudLineSymbolWeight.Value
                End With
                ' Area Series Object
            Case "area:vertical", "area:horizontal"
                m_AreaSeriesProperties = seriesProps
                ' SelectedValue is an Id from the AreaType table, that is, an esriMultiAreaType
                ' value.
                m_AreaSeriesProperties.MultipleAreaType = cboAreaType.SelectedValue
                ' Follows the same stairs encoding and index rule as the line case.
                m_AreaSeriesProperties.StairsInvert = False
                If cboAreaStairsMode.SelectedIndex = 0 Then
                    m_AreaSeriesProperties.Stairs = False
                ElseIf cboAreaStairsMode.SelectedIndex = 1 Then
                    m_AreaSeriesProperties.Stairs = True
                Else
                    m_AreaSeriesProperties.Stairs = True
                    m_AreaSeriesProperties.StairsInvert = True
                End If
                m_AreaSeriesProperties.Transparency = nudAreaTransparency.Value
            Case "pie"
                m_PieSeriesProperties = seriesProps
                m_PieSeriesProperties.ExplodeBiggestSlice = nudPieExplode.Value
                m_PieSeriesProperties.RotatePie = nudPieRotate.Value
                m_PieSeriesProperties.TotalPieAngle = nudPieAngle.Value
            ' Any other type, such as scatter_plot or box_plot, goes down the bar path.
            Case Else
                SetBarSeriesProperties(seriesProps)
        End Select
    End Sub

    ''' <summary>
    ''' Public, so it can run without the buttons. Each call builds a new DataGraphT with one
    ''' series, which replaces the results of earlier calls rather than updating them. The series
    ''' type is the selected node's tag and goes straight to AddSeries, so the tree tags must be
    ''' series type names that AddSeries accepts. A node with a tag must be selected.
    ''' </summary>
    Public Sub SetChartProperties()
        m_DataGraphT = New ESRI.ArcGIS.CartoUI.DataGraphTClass()
        m_DataGraphT.GeneralProperties.Title = m_ChartTitle
        m_DataGraphT.LegendProperties.Visible = chkShowLegend.Checked

        m_SeriesType = Me.tvChartTypes.SelectedNode.Tag
        m_ChartType = GetChartTypeFromSeriesType(m_SeriesType)
        m_SeriesProps = m_DataGraphT.AddSeries(m_SeriesType)
        m_SeriesProps.SourceData = m_Table
        ' RowCount with Nothing counts every row with no filter; the count is used only as the
        ' histogram bin count.
        Dim numDistrict As Integer = m_Table.RowCount(Nothing)

        Dim fieldNo As Short = 0
        ' Bar, line and area series take the value field at index 1; histogram, pie and every
        ' other type take it at index 0.
        If m_SeriesType = "bar:vertical" Or m_SeriesType = "bar:horizontal" _
        Or m_SeriesType = "line:vertical" Or m_SeriesType = "line:horizontal" _
        Or m_SeriesType = "area:vertical" Or m_SeriesType = "area:horizontal" Then
            fieldNo = 1
        End If
        m_SeriesProps.SetField(fieldNo, m_FieldName)
        ' The table needs a field named NameField to supply labels; the histogram branch below
        ' clears it.
        m_SeriesProps.LabelField = "NameField"
        m_SeriesProps.Marks = chkShowMarks.Checked
        If m_SeriesType <> "bar:histogram" Then
            ' The palette falls back to "Classic" when nothing is selected. Histograms skip both
            ' colour settings and get no label field.
            m_SeriesProps.ColorType = CType(2, esriGraphColorType)
            m_SeriesProps.ColorPalette = IIf(cboColorPalette.SelectedIndex > -1, cboColorPalette.Text, "Classic")
        Else
            m_SeriesProps.LabelField = ""
        End If

        ' Runs last so that the type-specific settings land on the series just added.
        SetSeriesProperties(m_SeriesProps, numDistrict)
    End Sub
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' BuildChart2 receives m_ChartType, which follows the selected node, and the property
        ' objects just written. Only one of those objects is non-Nothing.
        SetChartProperties()

        'Add the bar, line and area classes not supported in Chart Design
        m_ChartControl.BuildChart2(m_DataGraphT, Me.ChartType, m_SeriesProps, m_BarSeriesProperties, m_HistogramSeriesProperties, m_LineSeriesProperties, m_AreaSeriesProperties, m_PieSeriesProperties)
    End Sub
End Class
