' Collects chart settings from its caller and hands them to an object implementing IChartControl,
' which does the drawing. The caller assigns ChartControl, ChartTitle, FieldName and ChartSource
' and then calls InitChart, which forwards them and triggers BuildChart. InitChart does not
' forward the other stored values.
Option Explicit On

Imports esriDistGenPlan
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports System.IO


Friend Class ChartMgr
    Dim m_colData As ArrayList
    Dim m_oChartControl As IChartControl
    Dim m_iChartType As Short
    Dim m_tChartTitle As String
    Dim m_tXAxisName As String
    Dim m_iResources As Short
    Dim m_iTasks As Short
    Dim m_iChartStyle As Short
    Dim m_sFieldName As String

    Dim m_chartSource As ITable
    
    Public WriteOnly Property ChartControl() As Object
        Set(ByVal Value As Object)
            ' CType throws InvalidCastException when the assigned object does not implement
            ' IChartControl.
            m_oChartControl = CType(Value, IChartControl)
        End Set
    End Property

    Public WriteOnly Property ChartData() As ArrayList
        Set(ByVal Value As ArrayList)
            m_colData = Value
        End Set
    End Property


    Public WriteOnly Property ChartTitle() As String
        Set(ByVal Value As String)
            m_tChartTitle = Value
        End Set
    End Property

    Public WriteOnly Property Resources() As Short
        Set(ByVal Value As Short)
            m_iResources = Value
        End Set
    End Property

    Public WriteOnly Property Tasks() As Short
        Set(ByVal Value As Short)
            m_iTasks = Value
        End Set
    End Property

    Public WriteOnly Property ChartType() As Short
        Set(ByVal Value As Short)
            m_iChartType = Value
        End Set
    End Property

    Public WriteOnly Property ChartStyle() As Short
        Set(ByVal Value As Short)
            m_iChartStyle = Value
        End Set
    End Property

    Public WriteOnly Property ChartSource() As ITable
        Set(ByVal Value As ITable)
            m_chartSource = Value
        End Set
    End Property


    ''' <summary>
    ''' The assigned value is discarded.
    ''' </summary>
    Public WriteOnly Property Recordset() As Object
        Set(ByVal Value As Object)
        End Set
    End Property

    Public WriteOnly Property XAxisName() As String
        Set(ByVal Value As String)
            m_tXAxisName = Value
        End Set
    End Property

    Public Property FieldName() As String
        Get
            Return m_sFieldName
        End Get
        Set(ByVal Value As String)
            m_sFieldName = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning Nothing to the Short fields sets them to 0; FieldName and ChartSource keep their
    ''' values.
    ''' </summary>
    Public Sub ClearProperties()
        m_iChartStyle = Nothing
        m_iChartType = Nothing
        m_iTasks = Nothing
        m_iResources = Nothing
        m_tChartTitle = ""
        m_tXAxisName = ""
        m_colData = Nothing
        m_oChartControl = Nothing
    End Sub

    Private Sub SaveGraph(ByRef tGraphName As String)
    End Sub

    Private Sub RestoreGraph(ByRef tGraphName As String)

    End Sub

    ''' <summary>
    ''' ChartControl must be assigned before this call. The image folder is always the system temp
    ''' folder, so repeated calls rewrite the same chart.bmp there.
    ''' </summary>
    Public Sub InitChart()

        With m_oChartControl
            .ChartBorderStyle = BorderStyle.FixedSingle
            .ChartTitle = m_tChartTitle
            .FieldName = m_sFieldName
            .Table = m_chartSource
            .TemporaryImagePath = System.IO.Path.GetTempPath
            .BuildChart()
        End With
    End Sub

    Private Sub BuildGantt()

    End Sub

    ''' <summary>
    ''' Each component is Rnd() times 255 rounded by CInt, so it lies from 0 to 255.
    ''' </summary>
    Private Function RandomColors() As Integer
        RandomColors = RGB(CInt(Rnd() * 255), CInt(Rnd() * 255), CInt(Rnd() * 255))
    End Function

    Private Sub Class_Terminate_Renamed()
        Call ClearProperties()
    End Sub
End Class
