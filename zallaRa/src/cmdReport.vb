' Implements an ArcMap toolbar command in the Districting Tools category that opens the plan
' report window. OnCreate caches the application, document and extension. Enabled checks that
' cached extension, and OnClick passes all the work to a new elneVo.ReportManager.
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports pelvaVan

<ProgId("cmdReport_NET.cmdReport"), Guid("D629AF46-77C1-425C-AF93-F8BF12549F51")> _
Public Class cmdReport
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "Global Variables"
    ''' <summary>
    ''' The icon is loaded in the constructor, and its GDI handle is created lazily in
    ''' ICommand_Bitmap and cached in m_hBitmap.
    ''' </summary>
    Private m_pBitmap As System.Drawing.Bitmap
    Private m_hBitmap As IntPtr
    Private m_pApp As IApplication
    ''' <summary>
    ''' Held as the MxDocument class rather than IMxDocument, and the cast in OnCreate converts the
    ''' application's document to that type.
    ''' </summary>
    Private m_pMxDoc As MxDocument
    Private m_pDxExtension As IDxExtension
#End Region
#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

#Region "Constructor and Terminator"
    Public Sub New()
        Call Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Initialize_Renamed()
        m_pBitmap = My.Resources.bmp136
        ' The colour of the top-left pixel becomes transparent, so the icon background blends with
        ' the toolbar.
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pBitmap = Nothing
        m_pApp = Nothing
        m_pMxDoc = Nothing
        m_pDxExtension = Nothing
    End Sub
#End Region
#Region "ICommand Implementations"
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            ' The handle is created on the first read and returned on every later one as the
            ' Integer that ICommand.Bitmap expects.
            If m_hBitmap = IntPtr.Zero Then m_hBitmap = m_pBitmap.GetHbitmap
            Return m_hBitmap.ToInt32
        End Get
    End Property
    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Plan Report"
        End Get
    End Property
    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "Districting Tools"
        End Get
    End Property
    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim pDimEdit As IDxEdit
            Dim pExtensionConfig As IExtensionConfig
            ' Uses the same rule as the layout command: True only when the cached extension
            ' exists, is in the enabled state and reports IsValid.
            ICommand_Enabled = False
            If (Not m_pDxExtension Is Nothing) Then
                pExtensionConfig = CType(m_pDxExtension, IExtensionConfig)
                If pExtensionConfig.State = esriExtensionState.esriESEnabled Then
                    pDimEdit = CType(m_pDxExtension, IDxEdit)
                    If m_pDxExtension.IsValid Then
                        ICommand_Enabled = True
                    End If
                End If
            End If
            pExtensionConfig = Nothing
            pDimEdit = Nothing
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            ' Shares help context 1004 and the same help file with the layout command.
            ICommand_HelpContextID = 1004
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return g_sHelpFile
        End Get
    End Property
    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return "Create plan report."
        End Get
    End Property
    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "DxReport"
        End Get
    End Property
    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Plan Report"
        End Get
    End Property
    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A new manager is created on every click and shows its report window. Nothing from this
        ' class is passed to it.
        Dim pReportMan As New elneVo.ReportManager
        pReportMan.ShowReportWin()
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The hook is the ArcMap application. The extension stored here is the one Enabled checks,
        ' and this command never fetches it again.
        m_pApp = CType(hook, IApplication)
        m_pMxDoc = CType(m_pApp.Document, MxDocument)
        m_pDxExtension = CType(UtilityFunctions.GetPlanProperties(m_pApp), IDxExtension)
    End Sub
#End Region
End Class
