' Registers an ArcMap command that zooms the active view to the plan's geography layer with a
' margin. OnCreate must run first: it caches the application, its document and the districting
' extension that the other members read. Enabled reports true only while that extension exists and
' is valid. OnClick asks GetAreaOfInterest for the envelope and refreshes the view.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

<System.Runtime.InteropServices.ProgId("ZoomToPlan_NET.ZoomToPlan")>
Public Class ZoomToPlan
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' Set in OnCreate from the hook; OnClick and GetAreaOfInterest assume these are already
    ''' filled.
    ''' </summary>
    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    Private m_pDxExtension As pelvaVan.IDxExtension
    Private m_pBitmap As System.Drawing.Bitmap
    Private m_hBitmap As IntPtr = IntPtr.Zero

    Private Sub Class_Initialize_Renamed()
        m_pBitmap = My.Resources.bmp114
        ' The top-left pixel's colour is made transparent in the toolbar icon.
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()

    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pBitmap = Nothing
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub
    '****************************************
    ' ICommand implementations
    '****************************************

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            ' The GDI bitmap handle is created on first request and cached, so repeated Bitmap
            ' calls reuse one handle.
            If m_hBitmap = IntPtr.Zero Then m_hBitmap = m_pBitmap.GetHbitmap()
            ICommand_Bitmap = m_hBitmap.ToInt32()
        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Zoom To Plan"
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Dim bResult As Boolean

            ' bResult is never set, so the command always reports unchecked.
            ICommand_Checked = bResult
        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim bResult As Boolean = False

            ' ArcMap polls Enabled; the command stays greyed out until the extension is found and
            ' reports IsValid.
            If m_pDxExtension Is Nothing = False Then
                If m_pDxExtension.IsValid = True Then bResult = True
            End If

            ICommand_Enabled = bResult
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Dim lResult As Integer

            ICommand_HelpContextID = lResult
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            ICommand_HelpFile = InitMain.g_sHelpFile
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Zoom to the extent of the current plan"
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "ZoomToPlan"
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Zoom to Plan"
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        'Zoom to the Plan Geography
        m_pMxDoc.ActiveView.Extent = GetAreaOfInterest()
        m_pMxDoc.ActiveView.Refresh()
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The hook is the ArcMap application; the extension lookup may return Nothing, which
        ' leaves the command disabled.
        m_pApp = hook
        m_pMxDoc = m_pApp.Document
        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub
    Private Function GetAreaOfInterest() As IEnvelope
        Dim pEnv As IEnvelope = New EnvelopeClass
        Dim pMap As IMap = m_pMxDoc.FocusMap
        Dim pPlan As esriDistGenPlan.IPlan = m_pDxExtension.Plan

        Dim pAOI As IEnvelope
        Dim pPlanGeographyLayer As IFeatureLayer
        pPlanGeographyLayer = GetPlanGeographyLayer(m_pApp, pPlan)

        Dim pGeoDataset As IGeoDataset
        ' Each side is pushed out by 5% of the extent. For an area 1000 wide and 400 high that is
        ' 50 and 20, giving an envelope 1100 by 440.
        Const iXYPercent As Double = 0.05 'five percent
        Dim iWidthExpansion, iHeightExpansion As Double
        ' This requires GetPlanGeographyLayer to have found a layer; if none matches the plan's
        ' geography table, there is no area of interest to read.
        pAOI = pPlanGeographyLayer.AreaOfInterest
        pGeoDataset = pPlanGeographyLayer

        ' The envelope takes the map's spatial reference, while its coordinates are copied
        ' unchanged from the layer's area of interest.
        pEnv.SpatialReference = pMap.SpatialReference

        iWidthExpansion = pAOI.Width * iXYPercent
        iHeightExpansion = pAOI.Height * iXYPercent

        pEnv.XMin = pAOI.XMin - iWidthExpansion
        pEnv.YMin = pAOI.YMin - iHeightExpansion
        pEnv.XMax = pAOI.XMax + iWidthExpansion
        pEnv.YMax = pAOI.YMax + iHeightExpansion

        GetAreaOfInterest = pEnv

        pPlanGeographyLayer = Nothing
        pEnv = Nothing
        pMap = Nothing
        pPlan = Nothing
        pAOI = Nothing
        pGeoDataset = Nothing

    End Function

End Class
