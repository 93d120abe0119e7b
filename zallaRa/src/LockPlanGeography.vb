' Implements a map tool that toggles the lock status of one plan geography unit when the user
' clicks it on the map. OnCreate captures the application, its document and the districting
' extension. Enabled then makes the tool usable only while that extension is enabled, valid, in an
' editing state and not in selection mode. OnMouseDown turns the click into a map point and finds
' the intersecting feature in the plan's source geography layer. It reads the feature's key and
' joined LOCK_STATUS, then writes the flipped status to the matching row of the plan's standalone
' table in the focus map.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports pelvaVan
Imports esriDistGenPlan
Imports esriDistGenUM


''' <summary>
''' The ProgId and Guid are the COM identity under which the host registers and creates this tool.
''' </summary>
<ProgId("zallaRa.LockPlanGeography"), Guid("AA4BD0EF-BFD5-4CE8-A2A4-0466356A061C")> _
Public Class LockPlanGeography
    Implements ESRI.ArcGIS.SystemUI.ITool
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    ''' <summary>
    ''' Set in OnCreate and read by Enabled and OnMouseDown; while it is Nothing the tool stays
    ''' disabled.
    ''' </summary>
    Private m_pDxExtension As IDxExtension
    Private m_pBitmap As Bitmap
    ''' <summary>
    ''' Native handle for the toolbar image, created on first request and then reused.
    ''' </summary>
    Private m_hBitmap As IntPtr = IntPtr.Zero
    Private m_pCursor As Cursor
    Private m_pMouseCursor As IMouseCursor

    Private Sub Class_Initialize_Renamed()
        m_pMouseCursor = New MouseCursor
        m_pBitmap = My.Resources.bmp103
        ' The colour of the top-left pixel becomes transparent, so the bitmap's background does
        ' not show on the button.
        m_pBitmap.MakeTransparent(m_pBitmap.GetPixel(0, 0))

        ' Loads the cursor from a resource embedded in the assembly, looked up relative to this
        ' type's namespace.
        m_pCursor = New Cursor(Me.GetType, "Cursor_lockCursor.cur")
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pMouseCursor = Nothing
        m_pBitmap = Nothing
        m_pCursor = Nothing
        m_pDxExtension = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub

#Region "ICommand Implementations"
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            ' GetHbitmap allocates a new GDI bitmap on each call, so the handle is cached and the
            ' same one is returned on every later call.
            If m_hBitmap = IntPtr.Zero Then m_hBitmap = m_pBitmap.GetHbitmap
            Return m_hBitmap.ToInt32
        End Get
    End Property
    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get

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
            Dim bEnable As Boolean = False
            Dim pExtConfig As ESRI.ArcGIS.esriSystem.IExtensionConfig
            Dim pDxEdit As IDxEdit
            Dim pDxProp As IDxProperties
            pDxProp = CType(m_pDxExtension, IDxProperties)

            ' Each check below returns False as soon as one condition fails; all must pass for the
            ' tool to be usable.
            If m_pDxExtension Is Nothing Then Return bEnable
            pExtConfig = m_pDxExtension
            If pExtConfig.State <> ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled Then Return bEnable
            If m_pDxExtension.IsValid = False Then Return bEnable

            pDxEdit = m_pDxExtension
            ' Locks can only be toggled while the extension reports an active edit session.
            If pDxEdit.EditState <> esriDxEditState.esriDxStateEditing Then Return bEnable
            ' The tool is also disabled whenever the extension's Selection property is True.
            If pDxProp.Selection Then Return bEnable

            bEnable = True
            pExtConfig = Nothing
            pDxEdit = Nothing
            pDxProp = Nothing
            Return bEnable
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Return 1010
        End Get
    End Property
    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Return g_sHelpFile
        End Get
    End Property
    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return "Lock Districts"
        End Get
    End Property
    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "LockDistrict"
        End Get
    End Property
    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Lock/Unlock Districts"
        End Get
    End Property

    ''' <summary>
    ''' Clicking does nothing by itself; the host activates the tool and the work happens in
    ''' OnMouseDown.
    ''' </summary>
    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
    End Sub
    ''' <summary>
    ''' The hook is the host application; the extension looked up here is kept for the tool's
    ''' lifetime, so Enabled and OnMouseDown both use the one captured at creation.
    ''' </summary>
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        m_pMxDoc = m_pApp.Document
        m_pDxExtension = UtilityFunctions.GetPlanProperties(m_pApp)
    End Sub

#End Region

#Region "ITool Implementations"
    ''' <summary>
    ''' Returning True lets the host switch to another tool at any time.
    ''' </summary>
    Private Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        ITool_Deactivate = True
    End Function
    Private Function ITool_OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
    End Function
    Private Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick
    End Sub
    Private ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            Return m_pCursor.Handle.ToInt32
        End Get
    End Property

    Private Sub ITool_OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown
    End Sub

    Private Sub ITool_OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp
    End Sub
    Private Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        ' Only button codes 0 and 1 continue; a right click (2) or any higher code is ignored.
        If Button > 1 Then Exit Sub
        ' The cursor is switched for the duration of the query and update and set back to 0 before
        ' cleanup, including when no feature was hit.
        m_pMouseCursor.SetCursor(2)

        Dim pPlan As IPlan = m_pDxExtension.Plan
        Dim pFLayer As IFeatureLayer = pPlan.SourceGeography

        ' Converts the screen pixel of the click into map coordinates of the active view, so the
        ' point can serve as the spatial query geometry.
        Dim pPoint As IPoint = m_pMxDoc.ActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, y)

        ' Select the feature the user just clicked on
        Dim pSpatialFilter As ISpatialFilter
        ' An intersects filter with an empty where clause matches every source geography feature
        ' under the click point; only the first one returned is used below.
        pSpatialFilter = New SpatialFilter()
        pSpatialFilter.Geometry = pPoint
        pSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        pSpatialFilter.OutputSpatialReference("SHAPE") = pPoint.SpatialReference
        pSpatialFilter.WhereClause = ""
        pSpatialFilter.SubFields = "*"

        Dim pDispTable As IDisplayTable
        Dim pFeatCursor As IFeatureCursor

        pDispTable = pFLayer
        ' Searching through IDisplayTable includes the layer's joined fields, which is how
        ' plan-table fields can be read from the feature; False requests a non-recycling cursor.
        pFeatCursor = pDispTable.SearchDisplayTable(pSpatialFilter, False)

        Dim pPlanProp As IPlanProperties
        Dim pLayer As ILayer
        Dim pDistFeature As IFeature
        Dim oSGKeyFldIdx As Integer, oPlanLockIdx As Integer
        Dim sSGKeyFld As String
        Dim oPlanGeogKey As Object = Nothing, oPlanPlanLock As String = Nothing
        Dim bIsUnLocked As Boolean
        pDistFeature = pFeatCursor.NextFeature

        Dim oTable As ITable
        Dim oField As IField
        Dim sWhereClause As String, sLayerKey As String
        Dim iLayer As Integer
        Dim pLTabCol As IStandaloneTableCollection
        Dim pStandaloneTable As IStandaloneTable
        Dim pQF As IQueryFilter, pCursor As ICursor, pRow As IRow

        If Not pDistFeature Is Nothing Then
            pPlanProp = pPlan
            sSGKeyFld = pPlanProp.SGKeyFld

            ' Joined field names are qualified by table name, e.g. a key field GEOID on a census
            ' table CENSUS is found as CENSUS.GEOID.
            oSGKeyFldIdx = pDistFeature.Fields.FindField(pPlanProp.CensusGeogTable & "." & sSGKeyFld)
            oPlanLockIdx = pDistFeature.Fields.FindField(pPlanProp.PlanTable & ".LOCK_STATUS")
            If Not pDistFeature Is Nothing Then
                oPlanGeogKey = pDistFeature.Value(oSGKeyFldIdx)
                oPlanPlanLock = Convert.ToString(pDistFeature.Value(oPlanLockIdx))
            End If
            ' Any status other than exactly UNLOCKED, including LOCKED, an empty value or a null
            ' converted to an empty string, counts as locked, so the click will set it to
            ' UNLOCKED.
            If oPlanPlanLock = "UNLOCKED" Then
                bIsUnLocked = True
            Else : bIsUnLocked = False
            End If

            ' Update
            pLTabCol = m_pMxDoc.FocusMap
            ' Takes the first standalone table in the focus map whose name equals the plan table
            ' name; if none matches, oTable stays Nothing and the message below is shown.
            For iLayer = 0 To pLTabCol.StandaloneTableCount - 1
                pStandaloneTable = pLTabCol.StandaloneTable(iLayer)
                If (pStandaloneTable.Name = pPlanProp.PlanTable) Then
                    oTable = pStandaloneTable.Table
                    Exit For
                End If
            Next iLayer

            sLayerKey = pPlanProp.SGKeyFld

            If Not oTable Is Nothing Then
                ' The key field's type decides how the key is written into the where clause.
                oField = oTable.Fields.Field(oTable.FindField(sLayerKey))
                ' get the field data type
                If oField.Type = esriFieldType.esriFieldTypeString Then
                    ' String keys are quoted with embedded quotes doubled, e.g. key 12'3 on field
                    ' GEOID gives GEOID = '12''3'.
                    sWhereClause = sLayerKey & " = '" & Replace(oPlanGeogKey & "", "'", "''") & "'"
                Else
                    ' Numeric keys are concatenated bare, e.g. GEOID = 42.
                    sWhereClause = sLayerKey & " = " & oPlanGeogKey
                End If

                pQF = New QueryFilter
                pQF.WhereClause = sWhereClause
                pQF.SubFields = "*"
                ' An update cursor lets the row be changed in place through UpdateRow; only the
                ' first matching row is touched.
                pCursor = oTable.Update(pQF, False)
                pRow = pCursor.NextRow
                If Not pRow Is Nothing Then
                    ' Flips the stored value: UNLOCKED becomes LOCKED, anything else becomes
                    ' UNLOCKED.
                    If bIsUnLocked = True Then
                        pRow.Value(pRow.Fields.FindField("LOCK_STATUS")) = "LOCKED"
                    Else
                        pRow.Value(pRow.Fields.FindField("LOCK_STATUS")) = "UNLOCKED"
                    End If
                    ' save data
                    pCursor.UpdateRow(pRow)
                End If
            Else
                MsgBox("plan table is nothing")
            End If
            ' Redraws the active view so the changed status can show on the map.
            m_pMxDoc.ActiveView.Refresh()
            'if the feature has a value
        End If
        'pdistfeature is empty, user clicks outside of feature
        m_pMouseCursor.SetCursor(0)

        ' Cleanup
        If Not pCursor Is Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
        pCursor = Nothing
        ' Both cursors are released explicitly so their COM references are freed now rather than
        ' whenever the garbage collector runs.
        If Not pFeatCursor Is Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
        pPlan = Nothing
        pFLayer = Nothing
        pPoint = Nothing
        pSpatialFilter = Nothing
        pDispTable = Nothing
        pFeatCursor = Nothing
        pLayer = Nothing
        pDistFeature = Nothing
        pPlanProp = Nothing
        oField = Nothing
        pLTabCol = Nothing
        pStandaloneTable = Nothing
        oTable = Nothing
    End Sub
    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
    End Sub
    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp

    End Sub
    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
    End Sub
#End Region

    Private Sub SetSourceGeogLock()

    End Sub

End Class
