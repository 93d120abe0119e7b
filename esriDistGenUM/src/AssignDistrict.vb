' Moves the features selected in the source geography into one district of the plan layer. Assign
' first unions the selected shapes. It then cuts that area out of every other district feature it
' intersects, merges the area with the target district's existing feature, and writes the result
' as a new plan feature. When undo/redo is enabled, each touched district's shape is recorded
' before and after the edit in two parallel DxDistricts lists, which go to the editor as one edit.
' Per-call state lives in the fields, which the entry point fills and then clears, so the helpers
' must run in its order.
Imports esriDistGenPlan
Imports pelvaVan
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

<ProgId("AssignDistrict_NET.AssignDistrict")> _
Public Class AssignDistrict
    Implements IAssignDistrict

    '-------------------------------------------------------------
    ' Private pApp and pMxDoc:
    '-------------------------------------------------------------
    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument

    '-------------------------------------------------------------
    ' old parameters
    '-------------------------------------------------------------
    Private m_pDxExtension As IDxExtension
    ''' <summary>
    ''' Filled only when undo/redo is on. Shapes after the edit go here and shapes before it go into
    ''' m_pOldDistricts, with one entry per district touched.
    ''' </summary>
    Private m_pNewDistricts As IDxDistricts
    Private m_pOldDistricts As IDxDistricts

    Private m_pPlanGeog As IFeatureLayer
    Private m_pSourceGeog As IFeatureLayer
    ''' <summary>
    ''' Set by UnionAll to the merged shape that CreateNewDistrict writes; Refresh also uses it for
    ''' its redraw extent.
    ''' </summary>
    Private m_pNewDistrict As IGeometry
    ''' <summary>
    ''' Shape of the target district's feature before the assignment, or Nothing when it had none;
    ''' it is kept for the undo record.
    ''' </summary>
    Private m_pOldDistrict As IGeometry
    Private m_pSelection As ISelectionSet

    ''' <summary>
    ''' Copy of the district feature currently being cut in DifferenceDistrict; GetNewDistrict reads
    ''' it in its Contains case.
    ''' </summary>
    Private m_pOriginDistrict As IGeometry
    Private m_iDistrictNumber As Integer
    ''' <summary>
    ''' Field indexes into the plan layer's feature class, not field names.
    ''' </summary>
    Private m_iDistrictIDField As Integer
    Private m_iDistrictNameField As Integer
    Private m_sPlanTable As String
    ''' <summary>
    ''' Copy of the editor's EnableUndoRedo flag, read once per assignment.
    ''' </summary>
    Private m_bUndoRedo As Boolean

    Private Sub IAssignDistrict_Assign(ByRef pApp As IApplication, ByVal iDistrictNumber As Integer) Implements IAssignDistrict.Assign
        m_pApp = pApp
        m_pMxDoc = m_pApp.Document
        m_pDxExtension = GetPlanProperties(m_pApp)
        Dim pPlanProps As IPlanProperties
        pPlanProps = m_pDxExtension.Plan
        Dim pDxEdit As IDxEdit
        pDxEdit = m_pDxExtension
        m_bUndoRedo = pDxEdit.EnableUndoRedo
        ' The lists are created only when undo/redo is on, and every later AddDistrict call is
        ' guarded by the same flag.
        If m_bUndoRedo = True Then
            m_pNewDistricts = New DxDistricts
            m_pOldDistricts = New DxDistricts
        End If
        m_iDistrictNumber = iDistrictNumber
        'Get the plan geo layer or end
        Call GetPlanGeographyProperties()
        ' GetPlanGeographyProperties has already shown a message when the layer is missing; the
        ' call ends here without touching any feature.
        If (m_pPlanGeog Is Nothing) = True Then
            m_pNewDistricts = Nothing
            m_pOldDistricts = Nothing
            m_pMxDoc = Nothing
            m_pApp = Nothing
            Exit Sub
        End If
        'Get the source geography
        Call GetSourceGeography()
        'Get the selection
        Call GetFeatureSelection()
        Dim pStats As PlanStatistics
        pStats = m_pDxExtension.PlanStatistics
        pStats.CurrPlanProps = pPlanProps


        'Add Statistics:
        Dim pDxProps As IDxProperties
        pDxProps = m_pDxExtension
        ' With auto preview off, statistics for the selection are applied here, before they are
        ' committed below.
        If pDxProps.AutoPreview = False Then
            Dim pViewStat As IViewStatistics
            pViewStat = New ViewStatistics
            pViewStat.ApplyStatistics(m_pApp)
            pViewStat = Nothing
        End If

        pStats.CommitSelection()
        pStats.ClearSelection()

        Dim bAssigned As Boolean
        ' False only when the union of the selection failed. No feature has been written in that
        ' case, and the statistics transaction is undone instead.
        bAssigned = Assign()
        If bAssigned = True Then
            pDxEdit.HasEdits = True
            If m_bUndoRedo = True Then
                ' The after-list and the before-list go to the editor together as a single edit.
                pDxEdit.AddEdit(m_pNewDistricts, m_pOldDistricts)
            End If
            Call Refresh(pDxProps.AutoAssign, bAssigned)
            pStats.PopulateAllStatsForm()

        Else
            pStats.UndoTransaction()
        End If
        pDxEdit = Nothing
        pDxProps = Nothing

        m_pNewDistricts = Nothing
        m_pOldDistricts = Nothing
        m_pPlanGeog = Nothing
        m_pMxDoc = Nothing
        m_pApp = Nothing
    End Sub
    ''' <summary>
    ''' Called only after a successful assignment, so the full refresh at the end runs every time.
    ''' When auto-assign is off, the partial redraw of the selection layer happens first.
    ''' </summary>
    Private Sub Refresh(bAutoAssign As Boolean, ByRef bAssigned As Boolean)
        Try
            m_pMxDoc.FocusMap.ClearSelection()
            If bAutoAssign = False Then
                ' Redraws only the selection phase of the source layer, after the map selection
                ' has just been cleared, inside the new district's extent grown by 5% on each
                ' side.
                m_pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeoSelection, m_pSourceGeog, GetClearEnvelope(m_pNewDistrict.Envelope))
            End If
            If bAssigned = True Then
                m_pMxDoc.ActiveView.Refresh()
            End If
        Catch ex As Exception
            MsgBox("error " & Err.Number & " " & Err.Description, vbOKOnly, "Refresh")
        End Try
    End Sub

    ''' <summary>
    ''' Each step changes the plan layer. DifferenceDistrict stores the shrunk neighbouring
    ''' districts, UnionAll deletes the target's old feature, and CreateNewDistrict inserts its
    ''' replacement. The function returns True whenever the union of the selection succeeded.
    ''' </summary>
    Private Function Assign() As Boolean
        Dim t0 As Integer
        Dim t1 As Integer
        t0 = Environment.TickCount
        Dim bAssigned As Boolean = False
        Dim pGeomNew As IGeometry
        m_pNewDistrict = Nothing
        'Union the selected units
        'into the selected district
        'keep the unioned result - a Geometry
        Dim pPolyNewGeom As IPolygon
        pPolyNewGeom = UnionSelectedFeatures()
        ' Nothing when the dissolve failed; no district is cut then.
        If pPolyNewGeom Is Nothing Then Return False
        'Now Erase the selected Features
        DifferenceDistrict(pPolyNewGeom)
        'Union this with all the geography
        pGeomNew = pPolyNewGeom
        ' UnionAll leaves its result in m_pNewDistrict rather than in the argument, and
        ' CreateNewDistrict reads that field.
        Call UnionAll(pGeomNew)
        'Convert to polygon
        pPolyNewGeom = pGeomNew
        'Add pPolyNewGeom into Districts
        CreateNewDistrict()
        bAssigned = True

        Assign = bAssigned
        t1 = Environment.TickCount
    End Function

    ''' <summary>
    ''' Inserts one plan feature for the target district holding the merged shape, its number and
    ''' its name. It also adds that district's after-shape and before-shape to the undo lists.
    ''' </summary>
    Private Sub CreateNewDistrict()
        Dim t0 As Integer
        Dim t1 As Integer
        t0 = Environment.TickCount
        Dim pFeatCur As IFeatureCursor
        Dim pFeat As IFeature
        pFeatCur = m_pPlanGeog.FeatureClass.Search(Nothing, False)
        pFeat = m_pPlanGeog.FeatureClass.CreateFeature()
        Dim pDistrict As IDxDistrict
        pDistrict = New DxDistrict
        pDistrict.Shape = m_pNewDistrict
        pDistrict.DistrictNumber = m_iDistrictNumber
        If m_bUndoRedo = True Then
            Call m_pNewDistricts.AddDistrict(pDistrict)
        End If

        Dim i As Integer
        pFeat.Shape = m_pNewDistrict
        pFeat.Value(m_iDistrictIDField) = m_iDistrictNumber
        '------------------------------------------------------------
        'Get the district name
        Dim sName As String = Nothing
        Dim pPlan As IPlan
        pPlan = m_pDxExtension.Plan
        ' Takes the name of the first plan district with this number; when nothing matches, the
        ' name field is set to Nothing.
        For i = 0 To pPlan.Districts.DistrictCount - 1
            If pPlan.Districts.District(i).DistrictNumber = m_iDistrictNumber Then
                sName = pPlan.Districts.District(i).Name
                Exit For
            End If
        Next i
        pFeat.Value(m_iDistrictNameField) = sName
        ' Store writes the new row, replacing the target feature that UnionAll deleted.
        pFeat.Store()
        '-------------------------------------------------------------
        pDistrict = New DxDistrict
        ' m_pOldDistrict may be Nothing or empty when the district had no earlier feature, and it
        ' is recorded as it is.
        pDistrict.Shape = m_pOldDistrict
        pDistrict.DistrictNumber = m_iDistrictNumber
        If m_bUndoRedo = True Then
            Call m_pOldDistricts.AddDistrict(pDistrict)
        End If
        t1 = Environment.TickCount

        'Clean up
        If (pFeatCur Is Nothing) = False Then
            Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCur)
        End If
        pFeat = Nothing
        pFeatCur = Nothing
    End Sub

    ''' <summary>
    ''' Shrinks each plan feature of another district that intersects the assigned area and stores
    ''' its new shape in place, recording the before and after shapes for undo. A Nothing argument
    ''' skips the search entirely.
    ''' </summary>
    Private Sub DifferenceDistrict(ByRef pUnionGeometry As IPolygon)
        Dim t0 As Integer
        Dim t1 As Integer
        t0 = Environment.TickCount

        Dim i As Integer
        Dim pPolyDiff As IPolygon = Nothing
        Dim pPolyX As IPolygon
        Dim pFindDistFeatCur As IFeatureCursor = Nothing
        Dim pFindDistFeat As IFeature
        Dim pDistrict As IDxDistrict
        Dim pPolyTopOperator As ITopologicalOperator
        Dim pFindDistQF As ISpatialFilter
        If (pUnionGeometry Is Nothing) = False Then
            Dim j As Integer
            Dim pPolyHole As IGeometryCollection
            Dim pPolyHoleShape As IPolygon
            Dim pPolyHoleDiff As IPolygon
            Dim pGeomIntersect As IGeometryCollection
            Dim pClonedPolygon As ESRI.ArcGIS.esriSystem.IClone
            Dim pPolyExterior As IRing
            Dim pGeomCollHole As IGeometryCollection

            pFindDistQF = New SpatialFilter
            With pFindDistQF
                .Geometry = pUnionGeometry
                .GeometryField = "SHAPE"
                .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                ' Excludes the target district, whose feature UnionAll merges instead of cutting.
                ' The field names SHAPE and DIST_ID are written literally here rather than taken
                ' from the stored indexes.
                .WhereClause = "DIST_ID <> " & CStr(m_iDistrictNumber)
                .OutputSpatialReference("SHAPE") = pUnionGeometry.SpatialReference
            End With
            pFindDistFeatCur = m_pPlanGeog.FeatureClass.Search(pFindDistQF, False)
            pFindDistFeat = pFindDistFeatCur.NextFeature
            Do While (pFindDistFeat Is Nothing) = False
                '--------------------------------------------------------------
                'Get the Dist_ID
                i = pFindDistFeat.Value(m_iDistrictIDField)
                '-------------------------------------------------------------
                m_pOriginDistrict = pFindDistFeat.ShapeCopy 'Clone
                pDistrict = New DxDistrict
                pDistrict.Shape = pFindDistFeat.ShapeCopy ' Clone
                pDistrict.DistrictNumber = i
                If m_bUndoRedo = True Then
                    Call m_pOldDistricts.AddDistrict(pDistrict)
                End If

                pPolyX = pFindDistFeat.Shape
                pGeomIntersect = New GeometryBag
                pGeomCollHole = pPolyX
                ' A polygon with a single ring is cut directly. With several rings, each exterior
                ' ring becomes its own polygon and is cut on its own, and the pieces are then
                ' unioned. Intersecting that union with the original district restores the
                ' interior rings that the per-ring polygons left out. Example: a district made of
                ' two islands, one of them holding a lake, yields two one-ring polygons; after
                ' cutting, the intersect with the original puts the lake back.
                If pGeomCollHole.GeometryCount = 1 Then
                    pPolyDiff = GetNewDistrict(pPolyX, pUnionGeometry)
                Else
                    If pGeomCollHole.GeometryCount > 1 Then
                        For j = 0 To pGeomCollHole.GeometryCount - 1
                            pPolyExterior = pGeomCollHole.Geometry(j)
                            If pPolyExterior.IsExterior = True Then
                                pPolyHole = New PolygonClass
                                pPolyHole.AddGeometry(pPolyExterior)
                                pPolyHoleShape = pPolyHole
                                ' Simplifies the lone ring into a polygon before it is tested and
                                ' cut in GetNewDistrict.
                                pPolyHoleShape.SimplifyPreserveFromTo()
                                pPolyHoleDiff = GetNewDistrict(pPolyHole, pUnionGeometry)
                                pGeomIntersect.AddGeometry(pPolyHoleDiff)
                                pPolyHole = Nothing
                            End If
                        Next j
                        'Union Geometry Intersect
                        pPolyDiff = New PolygonClass
                        pPolyTopOperator = pPolyDiff
                        pPolyTopOperator.ConstructUnion(pGeomIntersect)
                        pPolyDiff = pPolyTopOperator.Intersect(m_pOriginDistrict, esriGeometryDimension.esriGeometry2Dimension)
                    End If
                End If
                '------------------------------------------------------------------------------

                If m_bUndoRedo = True Then
                    pDistrict = New DxDistrict
                    pDistrict.Shape = pPolyDiff
                    pDistrict.DistrictNumber = i
                    m_pNewDistricts.AddDistrict(pDistrict)
                End If
                pClonedPolygon = pPolyDiff
                ' A clone is stored, so the feature gets its own geometry object rather than
                ' pPolyDiff, which the undo list also holds.
                pFindDistFeat.Shape = pClonedPolygon.Clone
                Call pFindDistFeat.Store()
                pFindDistFeat = pFindDistFeatCur.NextFeature()
            Loop
        End If
        t1 = Environment.TickCount
        If (pFindDistFeatCur Is Nothing) = False Then
            Runtime.InteropServices.Marshal.FinalReleaseComObject(pFindDistFeatCur)
        End If
        m_pOriginDistrict = Nothing
        pFindDistFeat = Nothing
        pFindDistQF = Nothing
        pFindDistFeatCur = Nothing
        pPolyDiff = Nothing
        pPolyTopOperator = Nothing
    End Sub

    ''' <summary>
    ''' Takes the source layer's current selection set; its count decides which union method
    ''' UnionSelectedFeatures uses.
    ''' </summary>
    Private Sub GetFeatureSelection()
        Dim pDisplayTable As IDisplayTable
        pDisplayTable = m_pSourceGeog
        Dim pFeatureSel As IFeatureSelection
        pFeatureSel = pDisplayTable
        m_pSelection = pFeatureSel.SelectionSet
    End Sub

    ''' <summary>
    ''' A missing layer only produces a message. The field indexes and the plan table name are still
    ''' read, and the caller then tests m_pPlanGeog.
    ''' </summary>
    Private Sub GetPlanGeographyProperties()
        Dim pPlan As IPlan
        pPlan = m_pDxExtension.Plan

        m_pPlanGeog = GetPlanGeographyLayer(m_pApp, pPlan)
        If (m_pPlanGeog Is Nothing) = True Then
            MsgBox("m_pPlanGeog is nothing")
        End If
        m_iDistrictIDField = pPlan.Districts.DistrictIDField
        m_iDistrictNameField = pPlan.Districts.DistrictNameField

        Dim pPlanProps As IPlanProperties
        pPlanProps = pPlan
        m_sPlanTable = pPlanProps.PlanTable
    End Sub

    Private Sub GetSourceGeography()
        Dim pPlan As IPlan
        pPlan = m_pDxExtension.Plan
        m_pSourceGeog = pPlan.SourceGeography
    End Sub

    ''' <summary>
    ''' Looks up the target district's current plan feature, takes the first match from the cursor
    ''' and sets m_pNewDistrict. A non-empty old shape is unioned with the assigned area, and the
    ''' old feature is deleted. An empty or Nothing old shape, or no feature at all, leaves the
    ''' assigned area itself as the new shape after its Z and M awareness is switched off; an old
    ''' feature with an empty or Nothing shape is deleted too. m_pOldDistrict keeps the old shape,
    ''' or Nothing, for undo.
    ''' </summary>
    Private Sub UnionAll(ByRef pUnionGeometry As IGeometry)
        Dim t0 As Integer
        Dim t1 As Integer
        t0 = Environment.TickCount
        Dim pZAware As IZAware
        Dim pMAware As IMAware
        t1 = Environment.TickCount
        If (pUnionGeometry Is Nothing) = True Then
            Exit Sub
        End If
        Dim pQF As IQueryFilter
        Dim pOldCursor As IFeatureCursor
        Dim pOldFeat As IFeature
        Dim pGeomUnion As ITopologicalOperator
        Dim iType As esriFieldType
        iType = m_pPlanGeog.FeatureClass.Fields.Field(m_iDistrictIDField).Type
        pQF = New QueryFilter
        pQF.SubFields = "*"
        ' The district number is appended unquoted; for example, a field named DIST_ID and
        ' district 7 give DIST_ID = 7.
        pQF.WhereClause = m_pPlanGeog.FeatureClass.Fields.Field(m_iDistrictIDField).Name & " = " & CStr(m_iDistrictNumber)
        pOldCursor = m_pPlanGeog.FeatureClass.Search(pQF, False)
        pOldFeat = pOldCursor.NextFeature
        m_pOldDistrict = Nothing
        If (pOldFeat Is Nothing) = False Then
            m_pOldDistrict = pOldFeat.Shape
            If (m_pOldDistrict Is Nothing) = False Then
                If m_pOldDistrict.IsEmpty = False Then
                    pGeomUnion = pUnionGeometry
                    m_pNewDistrict = pGeomUnion.Union(m_pOldDistrict)
                    pOldFeat.Delete()
                Else
                    Dim pGeom As IGeometry = pOldFeat.Shape
                    If pGeom.IsEmpty = True Then
                        pOldFeat.Delete()
                    End If
                    pGeom = Nothing

                    pZAware = pUnionGeometry
                    pZAware.ZAware = False
                    pMAware = pUnionGeometry
                    pMAware.MAware = False
                    m_pNewDistrict = pUnionGeometry
                End If
            Else
                pOldFeat.Delete()
                pZAware = pUnionGeometry
                pZAware.ZAware = False
                pMAware = pUnionGeometry
                pMAware.MAware = False
                m_pNewDistrict = pUnionGeometry
            End If
        Else
            pZAware = pUnionGeometry
            pZAware.ZAware = False
            pMAware = pUnionGeometry
            pMAware.MAware = False
            m_pNewDistrict = pUnionGeometry
        End If
        t1 = Environment.TickCount
        If (pOldCursor Is Nothing) = False Then
            Runtime.InteropServices.Marshal.FinalReleaseComObject(pOldCursor)
        End If
        pQF = Nothing
        pOldFeat = Nothing
        pOldCursor = Nothing
        pGeomUnion = Nothing
    End Sub

    ''' <summary>
    ''' Under 5000 selected units, the selected shapes are unioned directly. From 5000 up, the
    ''' source layer is dissolved into the default scratch file geodatabase and the dissolve output
    ''' is unioned instead. Geoprocessing tools run on a layer's selected features, so the dissolve
    ''' sees only the selection. The result takes the plan layer's spatial reference. A failed
    ''' dissolve is shown and gives Nothing.
    ''' </summary>
    Private Function UnionSelectedFeatures() As IGeometry
        'depending upon the number of features
        'this will be done using
        'GeoProcessor - FFL and Dissolve
        'one shape - if we go to the workspace
        'and draw directly
        Dim t0 As Integer
        Dim t1 As Integer
        t0 = Environment.TickCount
        Dim pGeoDTemp As IGeoDataset
        pGeoDTemp = m_pPlanGeog
        Dim pSpRefTemp As ISpatialReference
        pSpRefTemp = pGeoDTemp.SpatialReference
        Dim pEnumGeomBind As IEnumGeometryBind
        pEnumGeomBind = New EnumFeatureGeometry
        If m_pSelection.Count < 5000 Then
            ' A Nothing filter binds every feature of the selection set.
            pEnumGeomBind.BindGeometrySource(Nothing, m_pSelection)
        Else
            'Create a filegeodatabase
            Try
                Dim pTempGP As Geoprocessor
                pTempGP = New Geoprocessor
                Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
                Dim pFeatureWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
                Dim pSWF2 As IScratchWorkspaceFactory2
                pSWF2 = New FileGDBScratchWorkspaceFactory
                pWorkspace = pSWF2.DefaultScratchWorkspace
                pFeatureWorkspace = pWorkspace
                Dim pInputFeatureClass As IFeatureClass
                Dim sTable As String
                ' TickCount is a signed Integer and can be negative, so the minus sign is trimmed
                ' to keep the name to letters, digits and underscore; for example, -123456 gives
                ' out_123456.
                sTable = "out_" & Environment.TickCount.ToString.Trim("-")
                Dim sOutputFeatureClass As String
                sOutputFeatureClass = pWorkspace.PathName & IO.Path.DirectorySeparatorChar & sTable
                Dim pDissolve As New Dissolve
                pDissolve.in_features = m_pSourceGeog
                pDissolve.out_feature_class = sOutputFeatureClass
                ' With no dissolve field set, the tool merges all of its input into one output
                ' feature, which may be multipart.
                pDissolve.multi_part = "true"
                pDissolve.unsplit_lines = "false"
                pTempGP.AddOutputsToMap = False
                pTempGP.Execute(pDissolve, Nothing)
                ' The output is opened by its table name in the same scratch workspace whose path
                ' was used to build the output path.
                pInputFeatureClass = pFeatureWorkspace.OpenFeatureClass(sTable)
                pEnumGeomBind.BindGeometrySource(Nothing, pInputFeatureClass)
            Catch ex As Exception
                MsgBox("error " & Err.Number & " " & Err.Description, vbOKOnly, "Assign")
                Return Nothing
            End Try

        End If
        Dim pTopOper As ITopologicalOperator
        Dim pGeom As IGeometry
        pTopOper = New PolygonClass
        pGeom = pTopOper
        pGeom.SpatialReference = pSpRefTemp
        pTopOper.ConstructUnion(pEnumGeomBind)
        ' Simplify makes the union topologically consistent before Assign runs relational tests on
        ' it and stores it.
        pTopOper.Simplify()
        UnionSelectedFeatures = pTopOper
        t1 = Environment.TickCount

        'Garbage collect
        pTopOper = Nothing
    End Function
    ''' <summary>
    ''' Returns a new envelope grown by 5% of the width on the left and right and by 5% of the
    ''' height at top and bottom. For example, X from 100 to 200 becomes 95 to 205, and Y from 0 to
    ''' 50 becomes -2.5 to 52.5. The input envelope is left unchanged.
    ''' </summary>
    Private Function GetClearEnvelope(ByRef pEnvelope As IEnvelope) As IEnvelope
        Dim pTempEnv As IEnvelope
        pTempEnv = New Envelope
        pTempEnv.XMin = pEnvelope.XMin - pEnvelope.Width * 0.05
        pTempEnv.XMax = pEnvelope.XMax + pEnvelope.Width * 0.05
        pTempEnv.YMin = pEnvelope.YMin - pEnvelope.Height * 0.05
        pTempEnv.YMax = pEnvelope.YMax + pEnvelope.Height * 0.05
        GetClearEnvelope = pTempEnv
        pTempEnv = Nothing
    End Function
    ''' <summary>
    ''' Unions the source-layer shapes of one district. A display-table selection picks the rows
    ''' whose plan-table DIST_ID equals nDistID, and those rows are then bound as a single geometry
    ''' source for ConstructUnion.
    ''' </summary>
    Private Function GetDistrict(ByVal nDistID As Integer) As IPolygon
        Dim pDistPoly As IPolygon
        Dim pTempPoly As IPolygon
        Dim pGeomColl As IGeometryCollection
        Dim pGeoDataset As IGeoDataset
        Dim pSpRef As ISpatialReference
        Dim pDT As IDisplayTable = m_pSourceGeog
        Dim pFC As IFeatureClass = m_pSourceGeog.FeatureClass
        Dim pGeom As IGeometry
        Dim pFeatCur As IFeatureCursor
        Dim pQF As IQueryFilter
        Dim pDistrictWhereClause As String
        Dim pFeat As IFeature
        'Create an Empty Polygon
        Dim pDS As IDataset = pFC
        Dim pWS As IWorkspace = pDS.Workspace
        Dim pPolyTempTop As ITopologicalOperator
        pPolyTempTop = New PolygonClass
        pGeom = pPolyTempTop
        pGeom.SpatialReference = pSpRef
        'Create a SearchFilter for the selected district
        pQF = New QueryFilter
        ' Qualifies DIST_ID with the plan table name; for example, plan table Plan1 and district 3
        ' give Plan1.DIST_ID = 3.
        pDistrictWhereClause = m_sPlanTable & ".DIST_ID = " & CStr(nDistID)
        pQF.OutputSpatialReference("SHAPE") = pSpRef
        pQF.WhereClause = pDistrictWhereClause
        pQF.SubFields = "*"
        Dim pSelSet As ISelectionSet
        pSelSet = pDT.SelectDisplayTable(pQF, esriSelectionType.esriSelectionTypeIDSet, esriSelectionOption.esriSelectionOptionNormal, pWS)
        Dim pEnumGeomBind As IEnumGeometryBind
        pEnumGeomBind = New EnumFeatureGeometry
        pEnumGeomBind.BindGeometrySource(pQF, pSelSet)
        Dim pEnumGeom As IEnumGeometry = pEnumGeomBind
        pPolyTempTop.ConstructUnion(pEnumGeom)
        If pPolyTempTop Is Nothing Then
            pPolyTempTop = New PolygonClass
        End If
        GetDistrict = pPolyTempTop
        If (pFeatCur Is Nothing) = False Then
            Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCur)
        End If
        pGeomColl = Nothing
        pGeoDataset = Nothing
        pFC = Nothing
        pFC = Nothing
        pSpRef = Nothing
        pDT = Nothing

        pGeom = Nothing
        pFeatCur = Nothing
        pQF = Nothing

        pFeat = Nothing
    End Function

    ''' <summary>
    ''' Returns what remains of pOrigin once the assigned area is removed, choosing by relation.
    ''' Overlap cuts with Difference. An origin lying within the area gives an empty polygon, so
    ''' that piece disappears. An area inside the origin cuts a hole. Any other contact, such as
    ''' touching, still takes the Difference, and a disjoint origin is returned unchanged.
    ''' </summary>
    Private Function GetNewDistrict(ByRef pOrigin As IGeometry, ByRef pUnionGeometry As IGeometry) As IGeometry
        Dim pTopOperator As ITopologicalOperator
        pTopOperator = pOrigin
        Dim pRelationalOperator As IRelationalOperator
        pRelationalOperator = pTopOperator
        If pRelationalOperator.Overlaps(pUnionGeometry) = True Then
            GetNewDistrict = pTopOperator.Difference(pUnionGeometry)

        ElseIf pRelationalOperator.Within(pUnionGeometry) = True Then
            GetNewDistrict = New PolygonClass
        ElseIf pRelationalOperator.Contains(pUnionGeometry) = True Then
            'Get the geometry size with and without the hole.
            'PolyDifference and then symmetric difference by unioned Geometry
            Dim pClonedGeom As ESRI.ArcGIS.esriSystem.IClone
            pClonedGeom = pOrigin
            Dim pOriginX As IGeometry
            pOriginX = pClonedGeom.Clone
            Dim pDiffGeom As IGeometry
            ' With the area wholly inside the origin, the symmetric difference equals the origin
            ' minus the area, and intersecting it with the whole district clips the result to the
            ' district. Example: an origin square from 0 to 10 and an area square from 4 to 6 give
            ' the 0 to 10 square with a 4 to 6 hole.
            pDiffGeom = pTopOperator.SymmetricDifference(pUnionGeometry)
            Dim pTopHoleNew As ITopologicalOperator
            pTopHoleNew = m_pOriginDistrict
            GetNewDistrict = pTopHoleNew.Intersect(pDiffGeom, esriGeometryDimension.esriGeometry2Dimension)

        Else
            If pRelationalOperator.Disjoint(pUnionGeometry) = False Then
                GetNewDistrict = pTopOperator.Difference(pUnionGeometry)
                Console.WriteLine("Geometry Not Disjoint...")

            Else
                ' In the multi-ring path, an exterior ring that never meets the assigned area
                ' reaches this branch and is kept whole.
                GetNewDistrict = pOrigin ' no difference - intersects along one edge
            End If
        End If
    End Function
End Class
