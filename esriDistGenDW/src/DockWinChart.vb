Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem

''' <summary>
''' This dockable window hosts the shared frmChart. It is registered in the dockable windows
''' category so cmdChart can find it by GUID.
''' </summary>
<Guid("1116B442-AB3B-4f35-8F7D-A43F8C13935E"), ProgId("DockWinChart_NET.DockWinChart")> _
Public Class DockWinChart
  Implements IDockableWindowDef

#Region "Component Category Registration"
  <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
    MxDockableWindows.Register(regKey)
  End Sub

  <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
    MxDockableWindows.Unregister(regKey)
  End Sub

#End Region

#Region "Member Variables"
  Private m_oChartMgr As ChartMgr
  Private m_pApp As IApplication
  Private m_pMXDoc As IMxDocument
  Private WithEvents m_pMapEvent As Map
  Private m_pPlanProperties As esriDistGenPlan.IPlanProperties
  Private m_pDxProperties As pelvaVan.IDxProperties
  Private m_pDxExtension As pelvaVan.IDxExtension
  ''' <summary>
  ''' Assigning a new object here moves the OnContentChange and OnTabChange handlers to that object.
  ''' </summary>
  Public WithEvents m_pStatsEvents As pelvaVan.PlanStatistics
  'alias for properties
  Private m_tCurrentTabName As String
#End Region

#Region "Update Chart Method"
  ''' <summary>
  ''' This binds the chart manager to the statistics table of m_tCurrentTabName. Errors are shown in
  ''' a message box and not passed on.
  ''' </summary>
  Private Sub UpdateChart()

    'initialize variables
    Dim pTable As ESRI.ArcGIS.Geodatabase.ITable


    On Error GoTo UpdateChart_Error

    'get appref for this document
    Dim oAppRef As Object

    Dim oChartFrm As frmChart
    ' The application comes from AppRef rather than the hook, so this also works from the
    ' constructor, before OnCreate has run.
    oAppRef = CreateObject("esriFramework.AppRef")
    m_pApp = oAppRef

    If m_pApp Is Nothing Then
      Exit Sub
    End If
    m_pMXDoc = m_pApp.Document

    ' The extension is looked up on each call, so the chart listens to the statistics of the plan open now.

      'Make sure the Distric extension is available
      m_pDxProperties = Utilities.GetPlanProperties(m_pApp)
      If Not m_pDxProperties Is Nothing Then
        m_pDxExtension = m_pDxProperties

        'make sure extension (planningmgrDx) has focusmap for workspace from
        'current active view
        m_pPlanProperties = m_pDxExtension.Plan

        'Get the plan stats object
        If Not m_pDxExtension Is Nothing Then
          If Not m_pDxExtension.PlanStatistics Is Nothing Then m_pStatsEvents = m_pDxExtension.PlanStatistics
        End If
      Else
        Exit Sub
      End If

    If m_pStatsEvents Is Nothing Then
      MsgBox("statsevents is nothing and exit sub")
      Exit Sub
    End If

    ' This is the same shared form whose handle the docked window shows.
    oChartFrm = frmChart.GetInstance
    oChartFrm.Activate()
    oChartFrm.Refresh()

    'Force stats to update first and get current stat table
    pTable = m_pStatsEvents.TabStatisticsAsTable(m_tCurrentTabName)

    With m_oChartMgr
      'get the current chart sheet and apply the current stat table to it
      .ChartControl = oChartFrm.ccChartView
      .ChartTitle = m_tCurrentTabName
      .ChartSource = pTable
      .FieldName = "ValueField"

      'lets chart init do the actual activate and refresh of the chart
      .InitChart()
    End With

    Exit Sub

UpdateChart_Error:
    MsgBox("Error in UpdateChart. Error Nubmer: " & Err.Number & " " & Err.Description, MsgBoxStyle.Information, "Update Chart")

  End Sub
#End Region

#Region "Class Events"
  ''' <summary>
  ''' Order matters: the chart manager must be bound to the form's control before the first update,
  ''' because UpdateChart uses it. The chart type comes from the form's control.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
    On Error GoTo Class_Initialize_Error

    Dim oGISClassList As New ArrayList
    Dim pChartFrm As frmChart

    'get handle to the chart form
    pChartFrm = frmChart.GetInstance

    'initialize variables
    m_oChartMgr = New ChartMgr

    'here we associate the class instance with the current
    'instance on the form
    With m_oChartMgr
      .ChartControl = pChartFrm.ccChartView
      .ChartType = pChartFrm.ccChartView.ChartType
    End With
    pChartFrm.Activate()
    pChartFrm.Refresh()

    'Create the statistics events tracker
    'used to track current tab in stats and if stats have
    'been calculated or not
    m_pStatsEvents = New pelvaVan.PlanStatistics

    'if a tab is active then update the chart
    Dim tTabName As String
    tTabName = "Current Statistics"
    ' The handler is called directly to draw the first chart for the default tab.
    m_pStatsEvents_OnTabChange(tTabName)
    Exit Sub

Class_Initialize_Error:
    MsgBox("Error in DockWinChart Initialize. Error number: " & Err.Number & " " & Err.Description, MsgBoxStyle.Information, "Initialize Chart")

  End Sub

  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub

  Private Sub Class_Terminate_Renamed()
    m_oChartMgr = Nothing
    m_pApp = Nothing
    m_pMXDoc = Nothing
    m_pStatsEvents = Nothing
    m_pPlanProperties = Nothing
    m_pDxProperties = Nothing
    m_pDxExtension = Nothing
    m_pMapEvent = Nothing
  End Sub
#End Region

#Region "Properties and Objects"
  Private ReadOnly Property IDockableWindowDef_Caption() As String Implements ESRI.ArcGIS.Framework.IDockableWindowDef.Caption
    Get
      IDockableWindowDef_Caption = "Chart"
    End Get
  End Property

  Private ReadOnly Property IDockableWindowDef_ChildHWND() As Integer Implements ESRI.ArcGIS.Framework.IDockableWindowDef.ChildHWND
    Get
      ' Reading Handle creates the form's window if it does not exist yet.
      IDockableWindowDef_ChildHWND = frmChart.GetInstance.Handle.ToInt32
    End Get
  End Property

  Private ReadOnly Property IDockableWindowDef_Name() As String Implements ESRI.ArcGIS.Framework.IDockableWindowDef.Name
    Get
      IDockableWindowDef_Name = "Chart"
    End Get
  End Property

  Private ReadOnly Property IDockableWindowDef_UserData() As Object Implements ESRI.ArcGIS.Framework.IDockableWindowDef.UserData
    Get
      IDockableWindowDef_UserData = Nothing
    End Get
  End Property

  Private Sub IDockableWindowDef_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.Framework.IDockableWindowDef.OnCreate
    m_pApp = hook
    m_pMXDoc = m_pApp.Document
    ' The focus map is taken once, at creation.
    m_pMapEvent = m_pMXDoc.FocusMap
  End Sub

  Private Sub IDockableWindowDef_OnDestroy() Implements ESRI.ArcGIS.Framework.IDockableWindowDef.OnDestroy
    m_pMXDoc = Nothing
    m_pApp = Nothing
  End Sub

#End Region

#Region "Chart Related Events And Calls"
  Private Sub m_pStatsEvents_OnContentChange() Handles m_pStatsEvents.OnContentChange

    ' Pending window messages run first, so other events can be handled before this one finishes.
    System.Windows.Forms.Application.DoEvents()

    'Chart can track stat content because it connects the same
    'way stat window does which is through planstat class / object
    'Update chart to current content
    m_tCurrentTabName = "Current Statistics"
    UpdateChart()
  End Sub

  Private Sub m_pStatsEvents_OnTabChange(ByRef tTabName As String) Handles m_pStatsEvents.OnTabChange

    System.Windows.Forms.Application.DoEvents()

    'if tab changes then update the chart to reflect
    'selected tab values
    m_tCurrentTabName = tTabName
    UpdateChart()
  End Sub

  ''' <summary>
  ''' This instance is separate from any that the framework creates through COM. Both drive the same
  ''' shared frmChart.
  ''' </summary>
  Private Shared m_instance As DockWinChart

  Public Shared Function GetInstance() As DockWinChart
    If m_instance Is Nothing Then m_instance = New DockWinChart
    Return m_instance
  End Function

  ''' <summary>
  ''' This redraws for the given tab without waiting for a statistics event.
  ''' </summary>
  Public Sub ForceUpdateChart(ByRef tTabName As String)
    m_tCurrentTabName = tTabName
    UpdateChart()
  End Sub
#End Region

End Class
