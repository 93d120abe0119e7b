' Provides the ArcMap command, in the "Districting Tools" category, that shows and hides the chart
' dockable window. OnCreate takes the application hook, looks up the plan extension through
' Utilities.GetPlanProperties, and finds the dockable window registered under DockWinChart's class
' GUID. Enabled depends on that extension's state. OnClick brings the DockWinChart singleton up to
' date on the "Current Statistics" tab before showing the window. The toolbar bitmap handle is
' created once and then reused.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

<Guid("EAAE5B8E-3A2D-4048-8374-B07DE676D6FB"), ProgId("cmdChart_NET.cmdChart")> _
Public Class cmdChart
  Implements ICommand

#Region "Member Variables"
  Private m_pApp As IApplication
  Private m_pDockWinMgr As IDockableWindowManager
  ''' <summary>
  ''' Set only in OnCreate; it stays Nothing if the window lookup fails, which is why Checked tests
  ''' it before reading IsVisible.
  ''' </summary>
  Private m_pDockWin As IDockableWindow
  Private m_pBitmap As System.Drawing.Bitmap
  ''' <summary>
  ''' Cached GDI handle for the toolbar image; IntPtr.Zero means it has not been created yet.
  ''' </summary>
  Private m_hBitmap As IntPtr = IntPtr.Zero
  Private m_pDxExtension As pelvaVan.IDxExtension
  Private m_pExtConfig As IExtensionConfig
#End Region

#Region "Component Category Registration"
  <ComRegisterFunction()> _
  Public Shared Sub Reg(ByVal regKey As String)
    MxCommands.Register(regKey)
  End Sub

  <ComUnregisterFunction()> _
  Public Shared Sub Unreg(ByVal regKey As String)
    MxCommands.Unregister(regKey)
  End Sub

#End Region

#Region "Class Events"
  Private Sub Class_Initialize_Renamed()
    ' Runs at construction, before ArcMap calls OnCreate with the hook.
    Utilities.SetAppHome()
    m_pBitmap = My.Resources.bmp101
  End Sub

  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub

  Private Sub Class_Terminate_Renamed()
    m_pApp = Nothing
    m_pDockWinMgr = Nothing
    m_pDockWin = Nothing
    m_pBitmap = Nothing
    m_pDxExtension = Nothing
    m_pExtConfig = Nothing
  End Sub
#End Region

#Region "Command Properties"
  Private ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
    Get
      ' The first read creates the handle from bmp101, and every later read returns the same
      ' integer, so there is at most one handle per command instance.
      If m_hBitmap = IntPtr.Zero Then m_hBitmap = m_pBitmap.GetHbitmap()
      Return m_hBitmap.ToInt32
    End Get
  End Property

  Private ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
    Get
      Return "Chart Window"
    End Get
  End Property

  Private ReadOnly Property ICommand_Category() As String Implements ICommand.Category
    Get
      Return "Districting Tools"
    End Get
  End Property

  Private ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
    Get
      ' AndAlso short-circuits, so Checked is False while no window was found, instead of calling
      ' IsVisible on Nothing.
      Return m_pDockWin IsNot Nothing AndAlso m_pDockWin.IsVisible
    End Get
  End Property

  Private ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
    Get
      Dim bEnabled As Boolean = False
      ' The extension obtained in OnCreate is queried for IExtensionConfig. The command is enabled
      ' only when that state is esriESEnabled; if no extension was found, it stays disabled.
      If Not m_pDxExtension Is Nothing Then
        m_pExtConfig = m_pDxExtension
        If m_pExtConfig.State = esriExtensionState.esriESEnabled Then bEnabled = True
      End If
      Return bEnabled
    End Get
  End Property

  Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
    Get
      ' The statistics command returns the same help context id.
      Return 1007
    End Get
  End Property

  Private ReadOnly Property ICommand_HelpFile() As String Implements ICommand.HelpFile
    Get
      Return Utilities.g_sHelpFile
    End Get
  End Property

  Private ReadOnly Property ICommand_Message() As String Implements ICommand.Message
    Get
      Return "Chart Window"
    End Get
  End Property

  Private ReadOnly Property ICommand_Name() As String Implements ICommand.Name
    Get
      ' The internal command name, which differs from the visible caption.
      Return "DockWinChart"
    End Get
  End Property

  Private ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
    Get
      Return "Chart Window"
    End Get
  End Property
#End Region

#Region "Command Methods"
  Private Sub ICommand_OnClick() Implements ICommand.OnClick
    ' Showing first calls DockWinChart.GetInstance. On the first call this constructs the chart
    ' object, whose constructor already draws the chart. ForceUpdateChart then redraws it for the
    ' "Current Statistics" tab, so the window never appears with stale content. Hiding skips any
    ' refresh.
    If Not m_pDockWin.IsVisible Then
      'bring the chart up to date before showing it
      Dim oDockWinChart As DockWinChart = DockWinChart.GetInstance
      oDockWinChart.ForceUpdateChart("Current Statistics")
      m_pDockWin.Show(True)
    Else
      m_pDockWin.Show(False)
    End If
  End Sub

  Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
    ' On error the command is left disabled, and any member not reached yet stays Nothing.
    On Error GoTo OnCreate_Error

    Dim pUID As UID = New UIDClass
    m_pApp = hook
    m_pDockWinMgr = hook
    ' This is the same lookup DockWinChart.UpdateChart uses; the result is kept as IDxExtension
    ' for the Enabled check.
    m_pDxExtension = Utilities.GetPlanProperties(m_pApp)

    'find the chart dockable window
    pUID.Value = GetType(DockWinChart).GUID.ToString("b")
    m_pDockWin = m_pDockWinMgr.GetDockableWindow(pUID)
    pUID = Nothing
    Exit Sub

OnCreate_Error:
    m_pDxExtension = Nothing
  End Sub
#End Region

End Class
