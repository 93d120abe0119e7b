' A map tool that, on a left click, finds the source-geography feature under the cursor and passes
' that feature's SG_ID to PlanGeography.InsertParentFeature. It then clears the map and plan
' statistics selections and saves edits. OnCreate stores the application, document and extension.
' OnClick runs when the tool is picked and stores the plan's source geography layer and census
' geography table name, which Explode needs. Because of that, OnClick must come before any mouse
' click. The constructor loads the toolbar bitmap and cursor from resources, and the tool is
' enabled only while the extension is valid and editing.
Imports System.Drawing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports pelvaVan
Imports esriDistGenPlan
Imports elneVo
Imports esriDistGenUm
Imports esriDistGenPF
Imports evraRen
Imports esriDistGenDW
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' The ProgId is the COM name under which ArcMap creates this tool.
''' </summary>
<System.Runtime.InteropServices.ProgId("UnExplodeSelection_NET.UnExplodeSelection")>
Public Class UnExplodeSelection
    Implements ITool, ICommand
    '
    '  Class:      UnExplodeSelection
    '
    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    Private m_pDxExtension As IDxExtension
    ''' <summary>
    ''' Toolbar image loaded from resources. Its GDI handle is created lazily in the Bitmap
    ''' property.
    ''' </summary>
    Private m_pBitmap As Bitmap
    ''' <summary>
    ''' Cached GDI handle, so GetHbitmap runs only on the first Bitmap request.
    ''' </summary>
    Private m_hBitmap As IntPtr
    Private m_pCursor As Icon
    ''' <summary>
    ''' Set in OnClick and read by Explode as the layer to search under the click.
    ''' </summary>
    Private m_pSourceGeography As IFeatureLayer
    ''' <summary>
    ''' Set in OnClick. Explode prefixes it to "SG_ID" to find the ID field.
    ''' </summary>
    Private m_sCensusGeogTable As String
    ''' <summary>
    ''' Switches the mouse cursor around the work done in OnMouseDown.
    ''' </summary>
    Private m_pMouseCursor As IMouseCursor

    Private Sub Class_Initialize()
        m_pBitmap = My.Resources.bmp121
        m_pCursor = My.Resources.cur103
        m_pMouseCursor = New MouseCursor
        ' The colour of the top-left pixel becomes transparent, so the icon's background colour
        ' does not show on the toolbar.
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    Private Sub Class_Terminate()
        m_pMouseCursor = Nothing
        m_pBitmap = Nothing
        m_pCursor = Nothing
        m_pSourceGeography = Nothing
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ICommand.Bitmap
        Get
            If m_hBitmap = IntPtr.Zero Then m_hBitmap = m_pBitmap.GetHbitmap
            ICommand_Bitmap = m_hBitmap.ToInt32
        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ICommand.Caption
        Get
            ICommand_Caption = "UnExplode Selection"
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ICommand.Category
        Get
            ICommand_Category = "Districting Tools"
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ICommand.Checked
        Get
        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ICommand.Enabled
        Get
            Dim pDxEdit As IDxEdit

            ICommand_Enabled = False

            ' The result stays False unless the extension exists, reports itself valid and is in
            ' the editing state.
            If Not m_pDxExtension Is Nothing Then
                If m_pDxExtension.IsValid Then
                    pDxEdit = m_pDxExtension
                    If pDxEdit.EditState = esriDxEditState.esriDxStateEditing Then
                        ICommand_Enabled = True
                    Else
                        ICommand_Enabled = False
                    End If
                End If
            End If

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            ICommand_HelpContextID = 1033
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ICommand.HelpFile
        Get
            ICommand_HelpFile = g_sHelpFile
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ICommand.Message
        Get
            ICommand_Message = "UnExplode Selection to Parent Level"
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ICommand.Name
        Get
            ICommand_Name = "UnExplode Selection"
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ICommand.Tooltip
        Get
            ICommand_Tooltip = "UnExplode"
        End Get
    End Property

    Private ReadOnly Property ITool_Cursor() As Integer Implements ITool.Cursor
        Get
            ' Handle of the cursor icon loaded in the constructor. ArcMap shows this cursor while
            ' the tool is active.
            ITool_Cursor = m_pCursor.Handle.ToInt32
        End Get
    End Property

    ''' <summary>
    ''' For an ArcMap tool, OnClick runs when the tool is selected. It captures the plan's source
    ''' geography and table name once, for later clicks. pPlanProperties is the same plan object,
    ''' seen through a second interface.
    ''' </summary>
    Private Sub ICommand_OnClick() Implements ICommand.OnClick
        Dim pPlan As IPlan
        Dim pPlanProperties As IPlanProperties

        pPlan = m_pDxExtension.Plan
        m_pSourceGeography = pPlan.SourceGeography
        pPlanProperties = pPlan
        m_sCensusGeogTable = pPlanProperties.CensusGeogTable
        pPlan = Nothing
        pPlanProperties = Nothing
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_pApp = hook
        m_pMxDoc = m_pApp.Document
        m_pDxExtension = GetPlanProperties(m_pApp)
    End Sub

    Private Function ITool_Deactivate() As Boolean Implements ITool.Deactivate
        ' Returning True lets ArcMap switch to another tool.
        ITool_Deactivate = True
    End Function

    Private Function ITool_OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ITool.OnContextMenu
    End Function

    Private Sub ITool_OnDblClick() Implements ITool.OnDblClick

    End Sub

    Private Sub ITool_OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyDown

    End Sub

    Private Sub ITool_OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyUp

    End Sub

    ''' <summary>
    ''' Only the left button (1) does anything. Any error inside the block jumps to Failed, which
    ''' reports it in a message box.
    ''' </summary>
    Private Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseDown
        '
        '  Actions taken when the user clicks the left mouse button.
        '
        Dim pPoint As IPoint = Nothing
        Dim pMxApp As IMxApplication

        On Error GoTo Failed

        If Button = 1 Then
            m_pMouseCursor.SetCursor(2)
            pMxApp = m_pApp
            ' The screen position is shifted 16 pixels up and left before it becomes a map point.
            ' For example, a click at (100, 80) is converted from (84, 64).
            pPoint = pMxApp.Display.DisplayTransformation.ToMapPoint(x - 16, y - 16)
            Explode(pPoint)

            ' After the insert, the map and plan statistics selections are cleared and the edits
            ' are saved.
            m_pMxDoc.FocusMap.ClearSelection()
            m_pDxExtension.PlanStatistics.ClearSelection()
            CType(m_pDxExtension, IDxEdit).SaveEdits(True)

            m_pMouseCursor.SetCursor(0)
        End If

        GoTo Cleanup
Failed:
        MsgBox(Err.Description & " ITool_OnMouseDown")
Cleanup:
        pPoint = Nothing
        pMxApp = Nothing
    End Sub

    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseMove

    End Sub

    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ITool.OnMouseUp

    End Sub

    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ITool.Refresh

    End Sub

    ''' <summary>
    ''' Builds a spatial filter from the click point and searches the source layer's display table.
    ''' It reads the table-qualified SG_ID of the first matching feature and hands that ID to
    ''' PlanGeography.InsertParentFeature. If no feature is found, nothing is inserted and nothing
    ''' is redrawn. Errors go to a message box, and the cursor is released in every case.
    ''' </summary>
    Private Sub Explode(ByRef pPoint As IPoint)
        '
        '  Routine to actually explode the data.
        '
        Dim pSpatialFilter As ISpatialFilter
        Dim pDisplayFeatureLayer As IDisplayTable
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim sBuffer As String

        Dim pPlan As PlanGeography

        On Error GoTo Failed

        pSpatialFilter = New SpatialFilter
        With pSpatialFilter
            .Geometry = pPoint
            .GeometryField = "SHAPE"
            ' With Within, the query geometry (the point) must lie inside the feature, which picks
            ' the polygon that holds the click.
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelWithin
            .SubFields = "*"
        End With

        pDisplayFeatureLayer = m_pSourceGeography

        With pSpatialFilter
            .SubFields = "*"
        End With

        ' Searching the display table rather than the feature class includes any fields the layer
        ' shows through joins. Passing False for recycling gives each returned feature its own
        ' object.
        pFeatureCursor = pDisplayFeatureLayer.SearchDisplayTable(pSpatialFilter, False)

        ' Only the first matching feature is used, even if several contain the point.
        pFeature = pFeatureCursor.NextFeature

        pPlan = New PlanGeography

        If Not pFeature Is Nothing Then
            ' The field name is built as the table name plus ".SG_ID". For example, a table
            ' "CensusGeog" gives "CensusGeog.SG_ID".
            sBuffer = pFeature.Value(pFeature.Fields.FindField(m_sCensusGeogTable & ".SG_ID"))
            ' An empty ID skips the insert, but the layer is still redrawn.
            If sBuffer <> "" Then
                pPlan.InsertParentFeature(CInt(sBuffer))
                pPlan = Nothing
            End If

            ' The redraw is limited to the source geography layer.
            m_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, m_pSourceGeography, Nothing)
        End If

        GoTo Cleanup

Failed:
        MsgBox(Err.Description, , "Explode")
Cleanup:

        If Not pFeatureCursor Is Nothing Then
            ' FinalReleaseComObject frees the COM cursor right away instead of waiting for garbage
            ' collection, so the database cursor it holds is closed now.
            Call System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
        End If

        pFeatureCursor = Nothing
        pSpatialFilter = Nothing
        pDisplayFeatureLayer = Nothing
        pFeature = Nothing
    End Sub
End Class
