' Selects features in the plan's source geography by how they relate to the features already
' selected in a chosen map layer. SetApplication must run before the form is first shown, because
' Load fills the layer list from the extension's plan and the focus map. Apply unions the chosen
' layer's selected shapes into one polygon in the source geography's spatial reference. It stores
' that reference and the chosen relation in fields, then passes the polygon to SpatialSelect or
' CenterSelect, which read those fields and apply the cboMethod choice.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Friend Class frmSpatQuery
	Inherits System.Windows.Forms.Form
	
	Private m_pApp As ESRI.ArcGIS.Framework.IApplication
	Private m_pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
	Private m_pDxExtension As pelvaVan.IDxExtension
	
	''' <summary>
	''' Name of the layer whose selected features form the query shape; it follows cboEDLayers
	''' through its change handler.
	''' </summary>
	Private m_sEDLayer As String
	''' <summary>
	''' Set in cmdApply_Click before either selection routine runs, since both read it for the
	''' filter's relation.
	''' </summary>
	Private m_iSpatialFilter As Integer
	''' <summary>
	''' Set in cmdApply_Click from the source geography and read by both selection routines, so the
	''' query shape and the filters share one spatial reference.
	''' </summary>
	Private m_pSR As ESRI.ArcGIS.Geometry.ISpatialReference
	
	Public Sub SetApplication(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pDxExtension As pelvaVan.IDxExtension)
		
		m_pApp = pApp
		
		m_pMxDoc = m_pApp.Document
		
		m_pDxExtension = pDxExtension
		
	End Sub
	
	Private Sub cboEDLayers_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboEDLayers.SelectedIndexChanged
		
		m_sEDLayer = cboEDLayers.Text
		
	End Sub
	
	Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApply.Click
		
		Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' There is no Exit For, so if several feature layers share the chosen name the last one
		' wins; if none match, pLayer stays Nothing.
		For i As Integer = 0 To m_pMxDoc.FocusMap.LayerCount - 1
			
			If TypeOf m_pMxDoc.FocusMap.Layer(i) Is IFeatureLayer Then
				
				Dim sLayerName As String
				sLayerName = m_pMxDoc.FocusMap.Layer(i).Name
				
				If sLayerName = m_sEDLayer Then pLayer = m_pMxDoc.FocusMap.Layer(i)
				
			End If
			
		Next
		
		If pLayer Is Nothing Then
			MsgBox("The " & m_sEDLayer & " layer is not in the map.", MsgBoxStyle.Information, "Select")
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		Dim pFeatureSelection As IFeatureSelection
		pFeatureSelection = pLayer
		
		Dim pErgSelSet As ISelectionSet
		pErgSelSet = pFeatureSelection.SelectionSet
		
		If pErgSelSet.Count = 0 Then
			
			MsgBox("There are no features selected in the " & pLayer.Name & " layer.", MsgBoxStyle.Information, "Select")
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
		Else
			
			Dim pSourceGeogGeoDs As IGeoDataset
			
			pSourceGeogGeoDs = m_pDxExtension.Plan.SourceGeography
			
			m_pSR = pSourceGeogGeoDs.SpatialReference
			
			Dim pEnumSelFeatureGeo As ESRI.ArcGIS.Geodatabase.IEnumGeometryBind
			
			pEnumSelFeatureGeo = New ESRI.ArcGIS.Geodatabase.EnumFeatureGeometryClass()
			
			Dim pErgQueryFilter As IQueryFilter
			
			pErgQueryFilter = New QueryFilterClass()
			
			'set the selected geometry's spatial reference
			
			pErgQueryFilter.OutputSpatialReference("SHAPE") = m_pSR
			
			' Binding the filter with the selection set makes the enumerator yield each selected
			' feature's shape in m_pSR.
			pEnumSelFeatureGeo.BindGeometrySource(pErgQueryFilter, pErgSelSet)
			
			Dim pErgTOP As ITopologicalOperator
			pErgTOP = New Polygon
			' All selected shapes merge into one polygon, which may be multipart; three separate
			' selected polygons become a single query geometry.
			pErgTOP.ConstructUnion(pEnumSelFeatureGeo)
			
			'Select features
			
			If cboSpatialFilter.SelectedIndex = 0 Then
				m_iSpatialFilter = esriSpatialRelEnum.esriSpatialRelContains
				
			ElseIf cboSpatialFilter.SelectedIndex = 1 Then 
				m_iSpatialFilter = esriSpatialRelEnum.esriSpatialRelIntersects
				
			ElseIf cboSpatialFilter.SelectedIndex = 2 Then 
				m_iSpatialFilter = esriSpatialRelEnum.esriSpatialRelWithin
				
			ElseIf cboSpatialFilter.SelectedIndex = 3 Then 
				m_iSpatialFilter = esriSpatialRelEnum.esriSpatialRelIntersects
				
			End If
			
			' Index 3 uses the intersects relation set above, so CenterSelect first gathers the
			' features that touch the union and then keeps only those whose centroid lies within
			' it.
			If cboSpatialFilter.SelectedIndex = 3 Then
				CenterSelect(pErgTOP, m_pDxExtension.Plan.SourceGeography)
			Else
				SpatialSelect(pErgTOP, m_pDxExtension.Plan.SourceGeography)
			End If
			
			' The chosen layer's selection is cleared only after the union has read it.
			pFeatureSelection.Clear()
			
			'Refresh Data Frame
			UtilityFunctions.Update(m_pApp)
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
		End If
		
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		
		' Hiding keeps the references set, and Load does not run again when the form is shown
		' anew; FormClosed is where they are released.
		Me.Hide()
		
	End Sub
	
	Private Sub frmSpatQuery_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' SelectFeatures receives cboMethod.SelectedIndex directly as the selection result value,
		' so this item order must stay as listed.
		With cboMethod
			.Items.Add("Create a new selection") ' Index = 0 esriSelectionResultNew
			.Items.Add("Add to the current selection") ' Index = 1 esriSelectionResultAdd
			.Items.Add("Remove from the current selection") ' Index = 2 esriSelectionResultSubtract
			.Items.Add("Select from the current selection") ' Index = 3 esriSelectionResultAnd
			.SelectedIndex = 0
		End With
		
		' cmdApply_Click turns these indexes into relations through its If chain, so the two must
		' stay in the same order.
		With cboSpatialFilter
			.Items.Add("contain") ' Index = 0 esriSpatialRelContains
			.Items.Add("intersects") ' Index = 1 esriSpatialRelIntersects
			.Items.Add("within") '         Index = 2 esriSpatialRelWithin
			.Items.Add("have their center in") '  Index = 3 centroid within
			.SelectedIndex = 0
		End With
		
		LoadLayers()
		
	End Sub
	
	Private Sub LoadLayers()
		
		Dim sPlanName, sCensusName As String
		
		Dim pPlanPro As esriDistGenPlan.IPlanProperties
		
		pPlanPro = m_pDxExtension.Plan
		
		sPlanName = pPlanPro.PlanName
		sCensusName = pPlanPro.CensusGeogName
		
		'Loop thru layers looking for geographies that could potentially be selected
		For iNumLayers As Integer = 0 To m_pMxDoc.FocusMap.LayerCount - 1
			
			If TypeOf m_pMxDoc.FocusMap.Layer(iNumLayers) Is IFeatureLayer Then
				
				Dim sLayerName As String
				sLayerName = m_pMxDoc.FocusMap.Layer(iNumLayers).Name
				
				' Layers whose names match the plan or census layer are skipped; a name shared by
				' two other layers is listed twice.
				If sLayerName <> sPlanName And sLayerName <> sCensusName Then
					
					cboEDLayers.Items.Add(sLayerName)
					
				End If
				
			End If
			
		Next
		
		' Setting SelectedIndex raises SelectedIndexChanged, which fills m_sEDLayer; with no
		' candidate layers Apply is disabled, as there is nothing to query.
		If cboEDLayers.Items.Count > 0 Then
			
			'Default to a value of the first layer
			cboEDLayers.SelectedIndex = 0
			
		Else
			
			cmdApply.Enabled = False
			
		End If
		
	End Sub
	
	Private Sub frmSpatQuery_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
		
		m_pDxExtension = Nothing
		m_pMxDoc = Nothing
		m_pApp = Nothing
		
	End Sub
	
	Private Sub SpatialSelect(ByRef pSelection As ESRI.ArcGIS.Geometry.IGeometry, ByRef pLayer As IFeatureLayer, Optional ByRef Shift As Integer = 0)
		
		Dim pSpatFilter As ISpatialFilter
		
		pSpatFilter = New SpatialFilterClass()
		
		With pSpatFilter
			
			.Geometry = pSelection
			
			.SpatialRel = m_iSpatialFilter
			.OutputSpatialReference("SHAPE") = m_pSR
			
			.WhereClause = ""
			.SubFields = "*"
			
		End With
		
		Dim pDisTable As IDisplayTable
		Dim pFeatSel As IFeatureSelection
		
		pDisTable = pLayer
		pFeatSel = pDisTable
		' The False argument lets every matching feature be selected, not just the first.
		pFeatSel.SelectFeatures(pSpatFilter, cboMethod.SelectedIndex, False)
		
		Dim pSS As ISelectionSet
		pSS = pFeatSel.SelectionSet
		
		If pSS.Count > 0 Then
			
			m_bSelection = True
			
		Else
			
			m_bSelection = False
			
		End If
		
	End Sub
	
	Private Sub CenterSelect(ByRef pSelection As ESRI.ArcGIS.Geometry.IGeometry, ByRef pLayer As IFeatureLayer, Optional ByRef Shift As Integer = 0)
		
		Dim pFeatSel As IFeatureSelection
		
		pFeatSel = pLayer
		
		Dim pSpatFilter As ISpatialFilter
		
		pSpatFilter = New SpatialFilterClass()
		
		With pSpatFilter
			
			.Geometry = pSelection
			
			.SpatialRel = m_iSpatialFilter
			.OutputSpatialReference("SHAPE") = m_pSR
			
			.WhereClause = ""
			.SubFields = "*"
			
		End With
		
		Dim pFeatCur As IFeatureCursor
		
		Dim pDisTable As IDisplayTable
		
		pDisTable = pLayer
		
		' Non-recycling cursor, so each NextFeature returns a separate feature object.
		pFeatCur = pDisTable.SearchDisplayTable(pSpatFilter, False)
		
		'Get the first Shape
		Dim pFeat As IFeature
		pFeat = pFeatCur.NextFeature
		' The object ids of the matches; -1 is no feature's id, so the list is never empty.
		Dim sOIDs As String = "-1"
		
		' Each shape is read through IArea, so the loop works on polygon features; each centroid
		' is tested against the full union shape.
		Do Until pFeat Is Nothing
			
			Dim pArea As IArea
			
			pArea = pFeat.Shape
			
			Dim pCentroid As IPoint
			
			pCentroid = pArea.Centroid
			
			Dim pRelOp As IRelationalOperator
			
			pRelOp = pCentroid
			
			If pRelOp.Within(pSelection) Then
				
				sOIDs = sOIDs & "," & pFeat.OID
				
			End If
			
			pFeat = pFeatCur.NextFeature
			
		Loop
		
		' The matches are selected with the cboMethod choice, as SpatialSelect does.
		Dim pQF As IQueryFilter = New QueryFilterClass()
		' With matches 5 and 9 the clause reads "<oid field> IN (-1,5,9)"; with no matches it
		' reads "<oid field> IN (-1)", which selects nothing.
		pQF.WhereClause = pDisTable.DisplayTable.OIDFieldName & " IN (" & sOIDs & ")"
		pFeatSel.SelectFeatures(pQF, cboMethod.SelectedIndex, False)
		
		Dim pSS As ISelectionSet
		pSS = pFeatSel.SelectionSet
		
		If pSS.Count > 0 Then
			
			m_bSelection = True
			
		Else
			
			m_bSelection = False
			
		End If
		
		' Releasing the cursor here frees its COM resources at once instead of leaving them to
		' garbage collection.
		If Not pFeatCur Is Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCur)
		
	End Sub
End Class
