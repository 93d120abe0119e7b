Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.SystemUI
Imports pelvaVan
Imports esriDistGenPlan
Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing

Imports ESRI.ArcGIS.ADF.CATIDs

''' <summary>
''' Command that zooms the map to an unassigned feature of the plan geography layer.
''' </summary>
<ProgId("DistZoomUnassign_NET.DistZoomUnassign"), Guid("2C9C2A20-129F-4C5E-839A-8BB501C7B7EB")> _
Public Class DistZoomUnassign
    Implements ICommand

    ''' <summary>
    ''' Loaded from resources by the constructor; ICommand_Bitmap turns it into a GDI handle only
    ''' when the host first asks for it.
    ''' </summary>
    Private m_pBitmap As Bitmap
    ''' <summary>
    ''' Zero means no handle has been made yet, so the getter creates one on the first request and
    ''' hands back the same handle on every later call.
    ''' </summary>
    Private m_hBitmap As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Set from the hook in ICommand_OnCreate; OnClick reads the document from it, so OnClick
    ''' depends on OnCreate having run first.
    ''' </summary>
    Private m_pApp As IApplication
    ''' <summary>
    ''' Looked up once at creation time, so if the extension was not found then, this stays Nothing
    ''' and Enabled reports False for the life of the command.
    ''' </summary>
    Private m_pDxExtension As IDxExtension


#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the class in the ArcMap commands category so it can be added from the
    ''' customize dialog.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Counterpart of Reg, removing the class from the same commands category.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister
        MxCommands.Unregister(regKey)
    End Sub

#End Region

#Region "ICommand Implementations"
    ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
        Get
            If m_hBitmap = IntPtr.Zero Then
                m_hBitmap = m_pBitmap.GetHbitmap
            End If
            ' Because the handle is cached, repeated calls return the same integer.
            ICommand_Bitmap = m_hBitmap.ToInt32

        End Get
    End Property


    ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
        Get
            ICommand_Caption = "Zoom to unassigned"
        End Get
    End Property


    ReadOnly Property ICommand_Category() As String Implements ICommand.Category
        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property


    ''' <summary>
    ''' The getter assigns nothing, so the property returns the Boolean default, False, and the
    ''' command never shows as checked.
    ''' </summary>
    ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property


    ''' <summary>
    ''' Available only when the extension is switched on and reports a valid plan.
    ''' </summary>
    ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
        Get
            Dim bHaveState As Boolean
            bHaveState = False
            If Not m_pDxExtension Is Nothing Then
                Dim pExtConfig As IExtensionConfig
                ' The same extension object is viewed through IExtensionConfig to read its on or
                ' off state.
                pExtConfig = m_pDxExtension
                ' The state is checked first, so IsValid is called only on an extension that is
                ' switched on.
                If pExtConfig.State = esriExtensionState.esriESEnabled Then
                    If m_pDxExtension.IsValid() = True Then
                        bHaveState = True
                    End If
                End If
            End If
            ICommand_Enabled = bHaveState
        End Get
    End Property


    ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            ICommand_HelpContextID = 1014

        End Get
    End Property


    ReadOnly Property ICommand_HelpFile() As String Implements ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile

        End Get
    End Property


    ReadOnly Property ICommand_Message() As String Implements ICommand.Message
        Get
            ICommand_Message = "Zoom to unassigned area."
        End Get
    End Property


    ReadOnly Property ICommand_Name() As String Implements ICommand.Name
        Get
            ICommand_Name = "ZoomToUnassigned"
        End Get
    End Property


    ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
        Get
            ICommand_Tooltip = "Zoom to Unassigned"
        End Get
    End Property


    Private Sub ICommand_OnClick() Implements ICommand.OnClick
        Dim pMxDoc As IMxDocument
        Dim pDxExtension As IDxExtension
        Dim pPlan As IPlan
        Dim pPlanProps As IPlanProperties
        Dim pFLayer As IFeatureLayer
        Dim pQFilter As IQueryFilter
        Dim pFCursor As IFeatureCursor = Nothing
        Dim pFeat As IFeature

        pMxDoc = m_pApp.Document
        ' The extension is fetched again here instead of using the cached m_pDxExtension.
        pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)
        pPlan = pDxExtension.Plan
        pPlanProps = pPlan
        ' The layer is the first top-level layer in the focus map whose dataset name matches the
        ' plan geography table, compared without regard to case.
        pFLayer = UtilityFunctions.GetPlanGeographyLayer(m_pApp, pPlanProps)
        pPlan = pPlanProps
        pPlanProps = Nothing
        pQFilter = New QueryFilterClass
        ' DIST_ID 0 marks unassigned areas, matching the "Unassigned" entry of the district
        ' list.
        pQFilter.WhereClause = "DIST_ID = 0"
        ' Every field is fetched, though only the feature's shape is used below.
        pQFilter.SubFields = "*"
        ' A non-recycling cursor is used, so the returned feature stays valid after NextFeature.
        pFCursor = pFLayer.Search(pQFilter, False)
        pFeat = pFCursor.NextFeature
        ' Only the first matching feature's extent is used. Other unassigned features may lie
        ' outside the new view.
        If Not pFeat Is Nothing Then
            ' The view takes the envelope of that one feature. For a unit-square polygon, this is
            ' a one-by-one extent.
            pMxDoc.ActiveView.Extent = pFeat.Extent
            ' Without the refresh, the new extent would not be drawn until the host next redraws.
            pMxDoc.ActiveView.Refresh()
        Else
            MsgBox("There is no unassigned area.", MsgBoxStyle.Information, "Zoom To Unassigned")
        End If

        ' The cursor is released whether or not a feature was found.
        If Not pFCursor Is Nothing Then
            ' FinalReleaseComObject drops all runtime references to the cursor at once, freeing
            ' its hold on the data source without waiting for garbage collection.
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFCursor)
        End If
        pMxDoc = Nothing
        pDxExtension = Nothing
        pPlan = Nothing
        pPlanProps = Nothing
        pFLayer = Nothing
        pQFilter = Nothing
        pFCursor = Nothing
        pFeat = Nothing


    End Sub


    ''' <summary>
    ''' The hook is the host application; the extension lookup needs it, so both are set here in
    ''' this order.
    ''' </summary>
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_pApp = hook
        m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)
    End Sub

#End Region
#Region "Class Constructor and Destructor"
    ''' <summary>
    ''' Called from the constructor, so the bitmap exists before the host can ask for
    ''' ICommand_Bitmap.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_pBitmap = My.Resources.bmp137
        ' The colour of the top-left pixel is made transparent, so that pixel must hold the
        ' background colour.
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pBitmap = Nothing
        m_pDxExtension = Nothing
    End Sub

#End Region

End Class
