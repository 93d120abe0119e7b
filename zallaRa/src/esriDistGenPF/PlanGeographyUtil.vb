Imports ESRI.ArcGIS.Framework

Namespace Global.esriDistGenPF

    ''' <summary>
    ''' Builds a plan's geography from its plan table; Import and RepairPlanGeography set App first.
    ''' </summary>
    Public Class PlanGeographyUtil

        ''' <summary>
        ''' Rebuilds a plan's district polygons from its plan table. PopulatePlanGeog maps each unit
        ''' key to its district and collects the matching source shapes per district. It then
        ''' replaces every feature in the plan geography with one unioned polygon per district.
        ''' m_pApp, set through App, is used only to refresh the map after an existing plan changes.
        ''' </summary>
        Private m_pApp As IApplication

        Public Property App() As IApplication
            Get
                App = m_pApp
            End Get
            Set(ByVal Value As IApplication)
                m_pApp = Value
            End Set
        End Property

        ''' <summary>
        ''' Rewrites the plan geography: one feature per district, the union of its units in the plan table.
        ''' </summary>
        Public Sub PopulatePlanGeog(ByVal pPlanProps As esriDistGenPlan.IPlanProperties, ByVal bNewPlan As Boolean, ByVal bImport As Boolean)
            Dim pFWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = New elneVo.DxAdmin_ado().GetDxWorkspace(pPlanProps.PlanWorkspacePath)
            Dim pPlanTable As ESRI.ArcGIS.Geodatabase.ITable = pFWS.OpenTable(pPlanProps.PlanTable)
            Dim pSource As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFWS.OpenFeatureClass(pPlanProps.CensusGeogTable)
            Dim pPlanGeog As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFWS.OpenFeatureClass(pPlanProps.PlanGeogTable)
            Dim nKey As Integer = pPlanTable.FindField(pPlanProps.SGKeyFld)
            Dim nDist As Integer = pPlanTable.FindField("DIST_ID")
            Dim colDist As New Dictionary(Of String, Integer)
            Dim colNames As New Dictionary(Of Integer, String)
            Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor = pPlanTable.Search(Nothing, False)
            Dim pRow As ESRI.ArcGIS.Geodatabase.IRow = pCursor.NextRow
            Do Until pRow Is Nothing
                ' Keys are compared as strings, so numeric and text key fields match alike. A key
                ' seen twice keeps its last district, and each district keeps the last DIST_NAME
                ' read.
                colDist(CStr(pRow.Value(nKey))) = CInt(pRow.Value(nDist))
                colNames(CInt(pRow.Value(nDist))) = CStr(pRow.Value(pPlanTable.FindField("DIST_NAME")))
                pRow = pCursor.NextRow
            Loop

            Dim colBags As New Dictionary(Of Integer, ESRI.ArcGIS.Geometry.GeometryBag)
            Dim nSourceKey As Integer = pSource.FindField(pPlanProps.SGKeyFld)
            Dim pFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = pSource.Search(Nothing, False)
            Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature = pFCursor.NextFeature
            Do Until pFeat Is Nothing
                ' Source units with no plan-table row, such as those on SUM_LEVELs a new plan left
                ' out, add no shape.
                If colDist.ContainsKey(CStr(pFeat.Value(nSourceKey))) Then
                    Dim nID As Integer = colDist(CStr(pFeat.Value(nSourceKey)))
                    If Not colBags.ContainsKey(nID) Then colBags(nID) = New ESRI.ArcGIS.Geometry.GeometryBag
                    ' ShapeCopy adds a copy, so the source feature's own geometry is not changed.
                    colBags(nID).AddGeometry(pFeat.ShapeCopy)
                End If
                pFeat = pFCursor.NextFeature
            Loop
            ' Every district 0..NumDistricts keeps a feature (empty when it has no units): assignment and undo look each one up.
            Dim sPrefix As String = If(Len(pPlanProps.DistrictCaption) = 2, pPlanProps.DistrictCaption, Left(pPlanProps.DistrictCaption, 1))
            ' Every district from 0 to NumDistricts gets a bag and a default name if no unit
            ' supplied them, so 3 districts always give at least four features.
            For nID As Integer = 0 To pPlanProps.NumDistricts
                If Not colBags.ContainsKey(nID) Then colBags(nID) = New ESRI.ArcGIS.Geometry.GeometryBag
                If Not colNames.ContainsKey(nID) Then colNames(nID) = If(nID = 0, "Unassigned", sPrefix & nID)
            Next

            ' All old features are deleted first, so each call fully replaces the geography rather
            ' than adding to it.
            CType(pPlanGeog, ESRI.ArcGIS.Geodatabase.ITable).DeleteSearchedRows(Nothing)
            For Each nID As Integer In colBags.Keys
                Dim pUnion As ESRI.ArcGIS.Geometry.ITopologicalOperator = New ESRI.ArcGIS.Geometry.Polygon
                pUnion.ConstructUnion(colBags(nID))
                Dim pNew As ESRI.ArcGIS.Geodatabase.IFeature = pPlanGeog.CreateFeature
                pNew.Shape = pUnion
                pNew.Value(pPlanGeog.FindField("DIST_ID")) = nID
                pNew.Value(pPlanGeog.FindField("DIST_NAME")) = colNames(nID)
                pNew.Store()
            Next
            ' Only an existing plan with App set refreshes the active view; a new plan skips the
            ' refresh.
            If Not m_pApp Is Nothing And Not bNewPlan Then CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).ActiveView.Refresh()
        End Sub

    End Class

End Namespace
