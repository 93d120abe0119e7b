' Renders an ArcGIS data graph of one table field into a bitmap in a temporary folder and shows
' that bitmap in a picture box that fills the user control. Callers set the title, field, table,
' chart type and image folder through the write-only properties, then call BuildChart. BuildChart
' creates and stores the graph on its first run; on later runs it builds a fresh graph from the
' remembered series settings. Right-clicking or double-clicking the picture opens a properties
' dialog seeded with the current graph and series holders, and on OK the returned objects replace
' them and the graph is exported again. Every render follows the same file sequence: show a copy
' of the previous chart.bmp, export over chart.bmp, then load it.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports System.IO

Public Class ChartControl
    Inherits System.Windows.Forms.UserControl
    Implements esriDistGenDW.IChartControl

    ''' <summary>
    ''' The file name is appended directly to m_TemporaryImagePath, so that path must end with a
    ''' directory separator.
    ''' </summary>
    Private Const __CHART_IMAGE_FILENAME As String = "chart.bmp"

    Private m_ChartBorderStyle As BorderStyle
    Private m_ChartTitle As String
    ''' <summary>
    ''' Series type string handed to AddSeries; the ChartType property converts between it and the
    ''' numeric codes 0 to 9.
    ''' </summary>
    Private m_SeriesType As String
    Private m_FieldName As String
    Private m_Table As ITable
    ''' <summary>
    ''' Holds the graph from the first BuildChart or from the properties dialog; while it is
    ''' Nothing, BuildChart takes its first-build path.
    ''' </summary>
    Private m_DataGraphT As IDataGraphT
    Private m_SeriesProps As ISeriesProperties
    ''' <summary>
    ''' Per-type holders: later BuildChart runs copy settings from the one matching the series type,
    ''' and the properties dialog reads and replaces them.
    ''' </summary>
    Private m_BarSeriesProperties As IBarSeriesProperties
    Private m_HistogramSeriesProperties As IHistogramSeriesProperties
    Private m_LineSeriesProperties As ILineSeriesProperties
    Private m_AreaSeriesProperties As IAreaSeriesProperties
    Private m_ScatterPlotMatrixSeriesProperties As ScatterPlotMatrixSeriesProperties
    Private m_BoxPlotSeriesProperties As IBoxPlotSeriesProperties
    Private m_PieSeriesProperties As IPieSeriesProperties
    ''' <summary>
    ''' GetTempPath returns a path ending in a separator, which satisfies the direct concatenation
    ''' with the image file names.
    ''' </summary>
    Private m_TemporaryImagePath As String = System.IO.Path.GetTempPath

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Releases the base control first, then drops the references to the table and the series
    ''' holders and disposes the picture box.
    ''' </summary>
    Public Overloads Sub Dispose()
        MyBase.Dispose()
        m_Table = Nothing
        m_BarSeriesProperties = Nothing
        m_HistogramSeriesProperties = Nothing
        m_LineSeriesProperties = Nothing
        m_AreaSeriesProperties = Nothing
        m_BoxPlotSeriesProperties = Nothing
        m_PieSeriesProperties = Nothing

        Call Me.pbChart.Dispose()
    End Sub


    Public WriteOnly Property ChartBorderStyle() As BorderStyle Implements IChartControl.ChartBorderStyle
        Set(ByVal Value As BorderStyle)
            m_ChartBorderStyle = Value
        End Set
    End Property

    Public WriteOnly Property ChartTitle() As String Implements IChartControl.ChartTitle
        Set(ByVal Value As String)
            m_ChartTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Each numeric code maps onto one series type string, e.g. 5 is "area:vertical". The getter
    ''' has no Case Else, so an unset or unknown type returns 0, the Short default.
    ''' </summary>
    Public Property ChartType() As Short Implements IChartControl.ChartType
        Get
            Select Case m_SeriesType
                Case "bar:horizontal"
                    Return 0
                Case "bar:vertical"
                    Return 1
                Case "bar:histogram"
                    Return 2
                Case "line:vertical"
                    Return 3
                Case "line:horizontal"
                    Return 4
                Case "area:vertical"
                    Return 5
                Case "area:horizontal"
                    Return 6
                Case "scatter_plot"
                    Return 7
                Case "box_plot"
                    Return 8
                Case "pie"
                    Return 9

            End Select
        End Get
        Set(ByVal Value As Short)
            Select Case Value
                Case 0
                    m_SeriesType = "bar:horizontal"
                Case 1
                    m_SeriesType = "bar:vertical"
                Case 2
                    m_SeriesType = "bar:histogram"
                Case 3
                    m_SeriesType = "line:vertical"
                Case 4
                    m_SeriesType = "line:horizontal"
                Case 5
                    m_SeriesType = "area:vertical"
                Case 6
                    m_SeriesType = "area:horizontal"
                Case 7
                    m_SeriesType = "scatter_plot"
                Case 8
                    m_SeriesType = "box_plot"
                Case 9
                    m_SeriesType = "pie"
                ' Any code outside 0 to 9 falls back to a horizontal bar chart, e.g. setting 12
                ' and reading back gives 0.
                Case Else
                    m_SeriesType = "bar:horizontal"
            End Select
        End Set
    End Property

    Public WriteOnly Property FieldName() As String Implements IChartControl.FieldName
        Set(ByVal Value As String)
            m_FieldName = Value
        End Set
    End Property

    Public WriteOnly Property Table() As ITable Implements IChartControl.Table
        Set(ByVal Value As ITable)
            m_Table = Value
        End Set
    End Property

    Public WriteOnly Property TemporaryImagePath() As String Implements IChartControl.TemporaryImagePath
        Set(ByVal Value As String)
            m_TemporaryImagePath = Value
        End Set
    End Property

    Private Sub SetBarSeriesProperties(ByVal seriesProps As ESRI.ArcGIS.Carto.ISeriesProperties)
        ' Creating the bar series properties from the general series properties
        ' ensuring that all other series properties objects are reset
        m_BarSeriesProperties = Nothing
        m_HistogramSeriesProperties = Nothing
        m_LineSeriesProperties = Nothing
        m_AreaSeriesProperties = Nothing
        m_BoxPlotSeriesProperties = Nothing
        m_PieSeriesProperties = Nothing

        ' Populating the default variables of the bar series properties
        m_BarSeriesProperties = CType(seriesProps, ESRI.ArcGIS.Carto.IBarSeriesProperties)
        ' Because every other holder is now Nothing, later rebuilds of histogram, line, area and
        ' pie series skip their property copying until the properties dialog supplies holders.
        m_BarSeriesProperties.MultipleBarType = esriMultiBarType.esriMultiBarSeparate
        m_BarSeriesProperties.BarStyle = esriBarStyle.esriLeftSquared

        m_BarSeriesProperties.BarSize = 90

    End Sub
    ''' <summary>
    ''' Maps a series type string to its numeric code like the ChartType getter, except that an
    ''' unknown string gives 1 (vertical bar) instead of 0.
    ''' </summary>
    Private Function GetChartTypeFromSeriesType(SeriesTyp As String) As Short
        Select Case SeriesTyp
            Case "bar:horizontal"
                Return 0
            Case "bar:vertical"
                Return 1
            Case "bar:histogram"
                Return 2
            Case "line:vertical"
                Return 3
            Case "line:horizontal"
                Return 4
            Case "area:vertical"
                Return 5
            Case "area:horizontal"
                Return 6
            Case "scatter_plot"
                Return 7
            Case "box_plot"
                Return 8
            Case "pie"
                Return 9
            Case Else
                Return 1
        End Select
    End Function
    ''' <summary>
    ''' Table, FieldName and the chart type must be set first, because AddSeries and RowCount use
    ''' them. The first call builds the graph, stores it and applies default series settings. Later
    ''' calls build a new local graph and copy the title, legend visibility, marks, palette and
    ''' type-specific settings from the stored objects, leaving m_DataGraphT unchanged.
    ''' </summary>
    Public Sub BuildChart() Implements IChartControl.BuildChart
        Dim iRow As Integer
        Dim iField As Short
        Dim dgT As IDataGraphT

        If m_DataGraphT Is Nothing Then
            m_DataGraphT = New DataGraphTClass
            m_DataGraphT.GeneralProperties.Title = m_ChartTitle
            m_DataGraphT.LegendProperties.Visible = False
            ' AddSeries takes the series type string directly, so m_SeriesType must hold one of
            ' the strings ChartType produces.
            m_SeriesProps = m_DataGraphT.AddSeries(m_SeriesType)
            m_SeriesProps.SourceData = m_Table
            iRow = m_Table.RowCount(Nothing)

            ' The first build binds the value field at index 1 for every type, histograms
            ' included; later builds choose the index by type.
            iField = 1
            If m_SeriesType <> "bar:histogram" Then
                m_SeriesProps.SetField(iField, m_FieldName)
                ' Category labels come from a column named "NameField" in the source table;
                ' histograms leave the label field empty instead.
                m_SeriesProps.LabelField = "NameField"
                m_SeriesProps.ColorType = esriGraphColorType.esriGraphColorByCategory

                m_SeriesProps.ColorPalette = "Classic"
                m_SeriesProps.Marks = False
            Else
                m_SeriesProps.SetField(iField, m_FieldName)
                m_SeriesProps.LabelField = ""
                m_SeriesProps.Marks = False
            End If

            ' Runs for every series type, so the bar defaults are stored whatever series was
            ' added.
            SetBarSeriesProperties(m_SeriesProps)
            ' Before ExportToFile overwrites chart.bmp, the picture box is switched to a copy of
            ' the previous image, so the file being rewritten is not the one on display. On the
            ' first build no earlier image exists and this step is skipped.
            If File.Exists(m_TemporaryImagePath + __CHART_IMAGE_FILENAME) Then
                File.Copy(m_TemporaryImagePath + __CHART_IMAGE_FILENAME, m_TemporaryImagePath & "ChartTemp.bmp", True)
                pbChart.Load(m_TemporaryImagePath + "ChartTemp.bmp")
            End If
            ' The graph is updated, then exported over chart.bmp, which is loaded and repainted at
            ' once by Refresh.
            m_DataGraphT.Update(Nothing)
            m_DataGraphT.ExportToFile(m_TemporaryImagePath + __CHART_IMAGE_FILENAME)
            pbChart.Load(m_TemporaryImagePath + __CHART_IMAGE_FILENAME)
            pbChart.Refresh()
        Else
            ' The stored graph is only read in this branch; the new graph dgT is what gets
            ' exported.
            dgT = New ESRI.ArcGIS.CartoUI.DataGraphTClass

            dgT.GeneralProperties.Title = m_ChartTitle
            dgT.LegendProperties.Visible = m_DataGraphT.LegendProperties.Visible
            Dim sp As ESRI.ArcGIS.Carto.ISeriesProperties
            sp = dgT.AddSeries(m_SeriesType)
            sp.SourceData = m_Table
            iRow = m_Table.RowCount(Nothing)
            ' Field index is 1 for bar, line and area types and 0 for the rest, e.g. "pie" or
            ' "bar:histogram" calls SetField(0, ...).
            Dim i As Short = 0
            If (m_SeriesType = "bar:vertical" Or m_SeriesType = "bar:horizontal" Or
                m_SeriesType = "line:vertical" Or m_SeriesType = "line:horizontal" Or
                m_SeriesType = "area:vertical" Or m_SeriesType = "area:horizontal") Then
                i = 1
            End If
            sp.SetField(i, m_FieldName)
            ' Set for every type here; the histogram branch below clears it again.
            sp.LabelField = "NameField"
            sp.Marks = m_SeriesProps.Marks

            If m_SeriesType <> "bar:histogram" Then
                sp.ColorType = esriGraphColorType.esriGraphColorByCategory
                sp.ColorPalette = m_SeriesProps.ColorPalette
            Else
                sp.LabelField = ""
            End If


            ' Scatter plot and box plot have no case, so their new series keep the default type
            ' settings.
            Select Case m_SeriesType
                ' Bar settings are copied without a Nothing check, relying on
                ' SetBarSeriesProperties or the dialog having filled m_BarSeriesProperties.
                Case "bar:vertical", "bar:horizontal"
                    Dim bsp As IBarSeriesProperties = CType(sp, IBarSeriesProperties)
                    bsp.BarSize = m_BarSeriesProperties.BarSize
                    bsp.BarStyle = m_BarSeriesProperties.BarStyle
                    bsp.MultipleBarType = m_BarSeriesProperties.MultipleBarType
                Case "bar:histogram"
                    Dim hsp As IHistogramSeriesProperties = CType(sp, IHistogramSeriesProperties)
                    ' The other types copy only when their holder exists; a Nothing holder leaves
                    ' the new series at its defaults.
                    If m_HistogramSeriesProperties IsNot Nothing Then
                    hsp.BinCount = m_HistogramSeriesProperties.BinCount
                    With hsp.LinesPenProperties
                        .Color = m_HistogramSeriesProperties.LinesPenProperties.Color
                        .Style = m_HistogramSeriesProperties.LinesPenProperties.Style
                        .Visible = m_HistogramSeriesProperties.LinesPenProperties.Visible
                        .Width = m_HistogramSeriesProperties.LinesPenProperties.Width
                    End With
                    hsp.Transparency = m_HistogramSeriesProperties.Transparency
                    End If
                Case "line:vertical", "line:horizontal"
                    Dim lsp As ILineSeriesProperties
                    lsp = CType(sp, ILineSeriesProperties)
                    If m_LineSeriesProperties IsNot Nothing Then
                    lsp.Stairs = m_LineSeriesProperties.Stairs
                    lsp.StairsInvert = m_LineSeriesProperties.StairsInvert

                    With lsp.SymbolProperties
                        With .BorderProperties
                            .Color = m_LineSeriesProperties.SymbolProperties.BorderProperties.Color
                            .Style = m_LineSeriesProperties.SymbolProperties.BorderProperties.Style
                            .Visible = m_LineSeriesProperties.SymbolProperties.BorderProperties.Visible
                            .Width = m_LineSeriesProperties.SymbolProperties.BorderProperties.Width
                        End With
                        .Color = m_LineSeriesProperties.SymbolProperties.Color
                        .Height = m_LineSeriesProperties.SymbolProperties.Height
                        .Style = m_LineSeriesProperties.SymbolProperties.Style
                        .Visible = m_LineSeriesProperties.SymbolProperties.Visible
                        .Width = m_LineSeriesProperties.SymbolProperties.Width
                    End With
                    End If
                Case "area:vertical", "area:horizontal"
                    Dim asp As IAreaSeriesProperties
                    asp = CType(sp, IAreaSeriesProperties)
                    If m_AreaSeriesProperties IsNot Nothing Then
                    asp.MultipleAreaType = m_AreaSeriesProperties.MultipleAreaType
                    asp.Stairs = m_AreaSeriesProperties.Stairs
                    asp.StairsInvert = m_AreaSeriesProperties.StairsInvert
                    asp.Transparency = m_AreaSeriesProperties.Transparency
                    End If
                Case "pie"
                    Dim ped As IPieSeriesProperties
                    ped = CType(sp, IPieSeriesProperties)
                    If m_PieSeriesProperties IsNot Nothing Then
                    ped.ExplodeBiggestSlice = m_PieSeriesProperties.ExplodeBiggestSlice
                    ped.RotatePie = m_PieSeriesProperties.RotatePie
                    ped.TotalPieAngle = m_PieSeriesProperties.TotalPieAngle
                    End If
            End Select

            If File.Exists(m_TemporaryImagePath + __CHART_IMAGE_FILENAME) Then
                File.Copy(m_TemporaryImagePath + __CHART_IMAGE_FILENAME, m_TemporaryImagePath & "ChartTemp.bmp", True)
                pbChart.Load(m_TemporaryImagePath + "ChartTemp.bmp")
            End If
            dgT.Update(Nothing)
            dgT.ExportToFile(m_TemporaryImagePath + __CHART_IMAGE_FILENAME)
            pbChart.Load(m_TemporaryImagePath + __CHART_IMAGE_FILENAME)
            pbChart.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Makes the picture box fill the whole control; called on load and on every resize.
    ''' </summary>
    Private Sub DoResize()
        pbChart.Location = New System.Drawing.Point(0, 0)
        pbChart.Size = New System.Drawing.Size(Me.Width, Me.Height)
    End Sub

    Private Sub ChartControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        DoResize()
    End Sub

    Private Sub ChartControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DoResize()
    End Sub

    ''' <summary>
    ''' Exports the stored graph as it is, without rebuilding its series; used after the properties
    ''' dialog returns new objects.
    ''' </summary>
    Private Sub BuildChart2()
        If File.Exists(m_TemporaryImagePath + __CHART_IMAGE_FILENAME) Then
            File.Copy(m_TemporaryImagePath + __CHART_IMAGE_FILENAME, m_TemporaryImagePath & "ChartTemp.bmp", True)
            pbChart.Load(m_TemporaryImagePath + "ChartTemp.bmp")
        End If
        m_DataGraphT.Update(Nothing)
        m_DataGraphT.ExportToFile(m_TemporaryImagePath + __CHART_IMAGE_FILENAME)
        pbChart.Load(m_TemporaryImagePath + __CHART_IMAGE_FILENAME)
        pbChart.Refresh()
    End Sub

    ''' <summary>
    ''' Stores a graph and its series holders supplied by the caller as the current state, then
    ''' exports that graph. ChrtType goes through the ChartType setter, so a code outside 0 to 9
    ''' stores "bar:horizontal".
    ''' </summary>
    Public Sub BuildChart2(ByVal DataGraphT As IDataGraphT, ByVal ChrtType As Short, ByVal SeriesProps As ISeriesProperties, _
                           ByVal BarSeriesProperties As IBarSeriesProperties, ByVal HistogramSeriesProperties As IHistogramSeriesProperties, _
                           ByVal LineSeriesProperties As ILineSeriesProperties, ByVal AreaSeriesProperties As IAreaSeriesProperties, _
                           ByVal PieSeriesProperties As IPieSeriesProperties)

        ChartType = ChrtType
        m_DataGraphT = DataGraphT
        m_SeriesProps = SeriesProps
        m_BarSeriesProperties = BarSeriesProperties
        m_HistogramSeriesProperties = HistogramSeriesProperties
        m_LineSeriesProperties = LineSeriesProperties
        m_AreaSeriesProperties = AreaSeriesProperties
        m_PieSeriesProperties = PieSeriesProperties
        If File.Exists(m_TemporaryImagePath + __CHART_IMAGE_FILENAME) Then
            File.Copy(m_TemporaryImagePath + __CHART_IMAGE_FILENAME, m_TemporaryImagePath + "ChartTemp.bmp", True)
            pbChart.Load(m_TemporaryImagePath + "ChartTemp.bmp")
        End If
        m_DataGraphT.Update(Nothing)
        m_DataGraphT.ExportToFile(m_TemporaryImagePath + __CHART_IMAGE_FILENAME)
        pbChart.Load(m_TemporaryImagePath + __CHART_IMAGE_FILENAME)
        pbChart.Refresh()
    End Sub


    ''' <summary>
    ''' Passes the current state and the chart image path to the dialog. Only OK copies the returned
    ''' chart type, graph and holders back and renders again; any other result leaves both the state
    ''' and the image untouched.
    ''' </summary>
    Private Sub ShowPropertiesWindow()
        Dim frm As frmChartProperties

        frm = New frmChartProperties(Me, m_SeriesType, m_ChartTitle, m_FieldName, m_Table, m_TemporaryImagePath + __CHART_IMAGE_FILENAME)

        frm.SeriesProps = m_SeriesProps
        frm.BarSeriesProperties = m_BarSeriesProperties
        frm.HistogramSeriesProperties = m_HistogramSeriesProperties
        frm.LineSeriesProperties = m_LineSeriesProperties
        frm.AreaSeriesProperties = m_AreaSeriesProperties
        frm.PieSeriesProperties = m_PieSeriesProperties

        frm.DataGraphT = m_DataGraphT
        If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ChartType = frm.ChartType
            m_DataGraphT = frm.DataGraphT

            m_SeriesProps = frm.SeriesProps
            m_BarSeriesProperties = frm.BarSeriesProperties
            m_HistogramSeriesProperties = frm.HistogramSeriesProperties
            m_LineSeriesProperties = frm.LineSeriesProperties
            m_AreaSeriesProperties = frm.AreaSeriesProperties
            m_PieSeriesProperties = frm.PieSeriesProperties

            frm.Dispose()
            frm = Nothing
            BuildChart2()
        Else
            frm.Dispose()
        End If
    End Sub

    Private Sub pbChart_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pbChart.MouseClick
        ' Only the right button opens the dialog from a single click.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ShowPropertiesWindow()
        End If
    End Sub

    Private Sub pbChart_DoubleClick(sender As Object, e As System.EventArgs) Handles pbChart.DoubleClick
        ShowPropertiesWindow()
    End Sub
End Class
