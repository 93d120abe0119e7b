' Provides the ArcMap command, in the "Districting Tools" category, that shows and hides the
' statistics dockable window. It follows cmdChart: OnCreate stores the hook, looks up the plan
' extension, and finds the window registered under DockWinStatistics' class GUID. Enabled follows
' the extension state. Unlike cmdChart, OnClick only toggles visibility without refreshing
' anything, and OnCreate has no error handler. Checked and OnClick read the window directly, so
' both rely on OnCreate having found it.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

<Guid("27C0B97C-AB3B-462a-91F8-966AEFC62CFC"), ProgId("cmdStatistics_NET.cmdStatistics")> _
Public Class cmdStatistics
  Implements ICommand

#Region "Member Variables"
  Private m_pApp As IApplication
  Private m_pDockWinMgr As IDockableWindowManager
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
    Utilities.SetAppHome()
    ' Uses its own resource image, bmp102, while the chart command uses bmp101.
    m_pBitmap = My.Resources.bmp102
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
      ' Created from bmp102 on first read; later reads return the same integer handle.
      If m_hBitmap = IntPtr.Zero Then m_hBitmap = m_pBitmap.GetHbitmap()
      Return m_hBitmap.ToInt32
    End Get
  End Property

  Private ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
    Get
      Return "Statistics Window"
    End Get
  End Property

  Private ReadOnly Property ICommand_Category() As String Implements ICommand.Category
    Get
      Return "Districting Tools"
    End Get
  End Property

  Private ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
    Get
      ' Reads the window directly, so this assumes OnCreate set m_pDockWin.
      Return m_pDockWin.IsVisible
    End Get
  End Property

  Private ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
    Get
      Dim bEnabled As Boolean = False
      ' Enabled only when an extension was found in OnCreate and, viewed as IExtensionConfig, its
      ' state is esriESEnabled; otherwise it returns False.
      If Not m_pDxExtension Is Nothing Then
        m_pExtConfig = m_pDxExtension
        If m_pExtConfig.State = esriExtensionState.esriESEnabled Then bEnabled = True
      End If
      Return bEnabled
    End Get
  End Property

  Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
    Get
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
      Return "Statistics Window"
    End Get
  End Property

  Private ReadOnly Property ICommand_Name() As String Implements ICommand.Name
    Get
      ' The internal command name, which differs from the caption and from the "Statistics" window
      ' name.
      Return "DockableWinStats"
    End Get
  End Property

  Private ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
    Get
      Return "Statistics Window"
    End Get
  End Property
#End Region

#Region "Command Methods"
  Private Sub ICommand_OnClick() Implements ICommand.OnClick
    ' A single toggle: a visible window is hidden and a hidden one is shown.
    m_pDockWin.Show(Not m_pDockWin.IsVisible)
  End Sub

  ''' <summary>
  ''' With no error handler here, an exception from the hook casts or the window lookup goes back to
  ''' the caller, and the fields assigned before it stay set.
  ''' </summary>
  Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
    Dim pUID As UID = New UIDClass
    m_pApp = hook
    m_pDockWinMgr = hook
    m_pDxExtension = Utilities.GetPlanProperties(m_pApp)

    'find the statistics dockable window
    pUID.Value = GetType(DockWinStatistics).GUID.ToString("b")
    m_pDockWin = m_pDockWinMgr.GetDockableWindow(pUID)
    pUID = Nothing
  End Sub
#End Region

End Class
