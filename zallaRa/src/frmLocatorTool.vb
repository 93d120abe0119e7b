''' <summary>
''' Locator tool dialog that Locate shows modally: finds a unit of the plan's source geography by its key and zooms to it.
''' </summary>
Friend Class frmLocatorTool
	Inherits System.Windows.Forms.Form

	' Locate shows this one instance on every click and calls Close once ShowDialog returns: it is kept, hidden.
	Public Shadows Sub Close()
		Me.Hide()
	End Sub

	Private Sub cmdLocate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLocate.Click
		Dim pApp As ESRI.ArcGIS.Framework.IApplication
		Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
		Dim pDxExtension As pelvaVan.IDxExtension
		Dim pPlan As esriDistGenPlan.IPlan
		Dim pPlanProps As esriDistGenPlan.IPlanProperties
		Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
		Dim pQFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter
		Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
		Dim iField As Integer

		' The form has no hook; the running application is found as GetPlanGeographyLayer finds it.
		pApp = CreateObject("esriFramework.AppRef")
		pMxDoc = pApp.Document
		pDxExtension = UtilityFunctions.GetPlanProperties(pApp)
		pPlan = pDxExtension.Plan
		pPlanProps = pPlan
		pFClass = pPlan.SourceGeography.FeatureClass
		iField = pFClass.FindField(pPlanProps.SGKeyFld)

		pQFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
		If pFClass.Fields.Field(iField).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
			pQFilter.WhereClause = pPlanProps.SGKeyFld & " = '" & Replace(Trim(txtUnit.Text), "'", "''") & "'"
		Else
			pQFilter.WhereClause = pPlanProps.SGKeyFld & " = " & Val(txtUnit.Text)
		End If
		pFeat = pFClass.Search(pQFilter, False).NextFeature

		If Not pFeat Is Nothing Then
			pMxDoc.ActiveView.Extent = pFeat.Extent
			pMxDoc.ActiveView.Refresh()
		Else
			MsgBox("There is no unit " & txtUnit.Text & " in the plan.", MsgBoxStyle.Information, "Locator Tool")
		End If
	End Sub
End Class
