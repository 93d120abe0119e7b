Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports Xunit

Public Class LockZoomCloseTests
    ' With editing started, the Lock/Unlock tool clicked on a unit locks it in the plan table; a second click unlocks it.
    <Fact>
    Public Sub LockToolLocksAndUnlocksTheClickedUnit()
        Dim app As Application = OpenForEditing(3, 1, 2)
        Click(app, GetType(zallaRa.LockPlanGeography), 1.5, 0.5)
        Assert.Equal("T1 0 UNLOCKED|T2 0 LOCKED|T3 0 UNLOCKED", Units(app))
        Click(app, GetType(zallaRa.LockPlanGeography), 1.5, 0.5)
        Assert.Equal("T1 0 UNLOCKED|T2 0 UNLOCKED|T3 0 UNLOCKED", Units(app))
    End Sub

    ' Zoom To Plan shows the plan widened by 5%; Zoom to unassigned shows the unassigned area; the host's Zoom To Selected the selection.
    <Fact>
    Public Sub ZoomCommandsShowThePlanTheUnassignedAreaAndTheSelection()
        Dim app As Application = OpenForEditing(3, 1, 2)
        Dim view As ESRI.ArcGIS.Carto.IActiveView = DirectCast(app.Document, IMxDocument).ActiveView
        DirectCast(app.GetCommand(GetType(zallaRa.ZoomToPlan)), ICommand).OnClick()
        Assert.Equal(3.3, view.Extent.Width, 6)
        DirectCast(app.GetCommand(GetType(zallaRa.DistZoomUnassign)), ICommand).OnClick()
        Assert.Equal(3.0, view.Extent.Width, 6)
        SelectUnits(app, 1, 2.1, 0.1, 2.9, 0.9)
        DirectCast(app.GetCommand(GetType(ZoomToSelectedCommand)), ICommand).OnClick()
        Assert.Equal({2.5, 0.5, 1.0}, {(view.Extent.XMin + view.Extent.XMax) / 2, (view.Extent.YMin + view.Extent.YMax) / 2, view.Extent.Height})
    End Sub

    ' Saving edits, and the rule it rests on: a locked unit is left out of the next assignment; saved, closed and reopened, the plan
    ' keeps its assignments, and the plan XML written on close reads back with them.
    <Fact>
    Public Sub LockedUnitIsLeftOutOfAssignmentAndSavedPlanReopensWithIt()
        Dim app As Application = OpenForEditing(3, 1, 2)
        Click(app, GetType(zallaRa.LockPlanGeography), 0.5, 0.5)
        AssignUnits(app, 1)
        Assert.Equal("T1 0 LOCKED|T2 1 UNLOCKED|T3 1 UNLOCKED", Units(app))
        DirectCast(app.GetCommand(GetType(zallaRa.SaveEdits)), ICommand).OnClick()

        Dim sDoc As String = app.Templates.Item(app.Templates.Count - 1)
        app.OpenDocument(sDoc)
        Assert.True(Extension(app).IsValid)
        Assert.Equal("T1 0 LOCKED|T2 1 UNLOCKED|T3 1 UNLOCKED", Units(app))
        Dim plan As esriDistGenPlan.IPlanProperties = New esriDistGenPlan.Plan
        plan.PlanWorkspacePath = DirectCast(Extension(app).Plan, esriDistGenPlan.IPlanProperties).PlanWorkspacePath : plan.PlanName = "Plan1"
        Assert.True(New elneVo.PlanWorkspace().LoadPlanXML(plan))
        Assert.Equal({"DX_PLAN_1", "2"}, {plan.PlanTable, CStr(plan.NumDistricts)})
        Dim xml As New Xml.XmlDocument
        xml.Load(IO.Path.ChangeExtension(sDoc, ".xml"))
        Assert.Equal({"0 100", "1 500"}, xml.SelectNodes("//DistStats/rowset/row").Cast(Of Xml.XmlNode).Select(Function(r) r.ChildNodes(0).InnerText.Trim() & " " & r.ChildNodes(2).InnerText.Trim()))
    End Sub

    ' The plan XML a save writes stays XML when the description and the user's details hold & or <.
    <Fact>
    Public Sub SavedPlanXmlKeepsTextWithAmpersandsAndAngleBrackets()
        Dim app As Application = TestPlan.OpenNewPlan(2, 1, 2)
        Dim plan As esriDistGenPlan.IPlanProperties = Extension(app).Plan
        plan.PlanDescription = "Roads & Rivers" : plan.UserOrg = "Smith & Sons <North>"
        Assert.True(New elneVo.PlanWorkspace().SavePlanXML(plan))
        Dim xml As New Xml.XmlDocument
        xml.Load(IO.Path.ChangeExtension(app.Templates.Item(app.Templates.Count - 1), ".xml"))
        Assert.Equal({"Roads & Rivers", "Smith & Sons <North>"}, {xml.SelectSingleNode("//PlanDescription").InnerText.Trim(), xml.SelectSingleNode("//UserOrg").InnerText.Trim()})
    End Sub

    ' Edits not saved (the answer No to "Save Edits?": SaveEdits(False), editing ended) are rolled back; closed and reopened,
    ' the plan is as it was before editing.
    <Fact>
    Public Sub ClosingWithoutSavingRollsEditsBack()
        Dim app As Application = OpenForEditing(3, 1, 2)
        AssignUnits(app, 2)
        Assert.Equal("T1 2 UNLOCKED|T2 2 UNLOCKED|T3 2 UNLOCKED", Units(app))
        Dim edit As pelvaVan.IDxEdit = Extension(app)
        edit.SaveEdits(False)
        edit.EditState = pelvaVan.esriDxEditState.esriDxStateNotEditing
        app.OpenDocument(app.Templates.Item(app.Templates.Count - 1))
        Assert.Equal("T1 0 UNLOCKED|T2 0 UNLOCKED|T3 0 UNLOCKED", Units(app))
    End Sub

    ' A new plan opened in the host, its map view 400 x 300 pixels, with editing started (Districting > Start Editing).
    Private Shared Function OpenForEditing(ByVal iColumns As Integer, ByVal iRows As Integer, ByVal iDistricts As Integer) As Application
        OpenForEditing = TestPlan.OpenNewPlan(iColumns, iRows, iDistricts)
        DirectCast(DirectCast(OpenForEditing.Document, IMxDocument).ActiveView.ScreenDisplay, ESRI.ArcGIS.Display.ScreenDisplay).SetDeviceFrame(400, 300)
        DirectCast(OpenForEditing.GetCommand(GetType(zallaRa.StartEditing)), ICommand).OnClick()
    End Function

    ' A left click of the tool at a map point (a press and release there).
    Private Shared Sub Click(ByVal app As Application, ByVal tool As Type, ByVal x As Double, ByVal y As Double)
        Dim view As ESRI.ArcGIS.Carto.IActiveView = DirectCast(app.Document, IMxDocument).ActiveView
        Dim sx, sy As Integer
        view.ScreenDisplay.DisplayTransformation.FromMapPoint(New Point With {.X = x, .Y = y}, sx, sy)
        Dim t As ITool = app.GetCommand(tool)
        DirectCast(t, ICommand).OnClick()
        t.OnMouseDown(1, 0, sx, sy)
        t.OnMouseUp(1, 0, sx, sy)
    End Sub

    ' The district chosen in the District box, then the units under a drag of the Default Selection tool selected.
    Private Shared Sub SelectUnits(ByVal app As Application, ByVal iDistrict As Integer, ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double)
        Dim box As ICommand = app.GetCommand(GetType(zallaRa.DistrictComboBox))
        Assert.True(box.Enabled)
        DirectCast(Control.FromHandle(New IntPtr(DirectCast(box, IToolControl).hWnd)).Controls.Find("cboDistrict", True)(0), ComboBox).SelectedIndex = iDistrict
        Dim view As ESRI.ArcGIS.Carto.IActiveView = DirectCast(app.Document, IMxDocument).ActiveView
        Dim sx0, sy0, sx1, sy1 As Integer
        view.ScreenDisplay.DisplayTransformation.FromMapPoint(New Point With {.X = x0, .Y = y0}, sx0, sy0)
        view.ScreenDisplay.DisplayTransformation.FromMapPoint(New Point With {.X = x1, .Y = y1}, sx1, sy1)
        Dim t As ITool = app.GetCommand(GetType(evraRen.SelectDefault))
        t.OnMouseDown(1, 0, sx0, sy0)
        t.OnMouseMove(1, 0, sx1, sy1)
        t.OnMouseUp(1, 0, sx1, sy1)
    End Sub

    ' The units under a drag across the whole plan selected for the district, then Assign Selection.
    Private Shared Sub AssignUnits(ByVal app As Application, ByVal iDistrict As Integer)
        SelectUnits(app, iDistrict, 0.1, 0.1, 2.9, 0.9)
        ' Assign rebuilds the target district's feature; without one it stops in a message box.
        Dim ext As pelvaVan.IDxExtension = Extension(app)
        Dim pQF As IQueryFilter = New QueryFilter With {.WhereClause = "DIST_ID = " & iDistrict}
        Assert.True(DirectCast(ext.Workspace, IFeatureWorkspace).OpenFeatureClass(DirectCast(ext.Plan, esriDistGenPlan.IPlanProperties).PlanGeogTable).FeatureCount(pQF) = 1, "no plan geography feature for district " & iDistrict)
        DirectCast(app.GetCommand(GetType(esriDistGenUM.Assign)), ICommand).OnClick()
    End Sub

    Private Shared Function Extension(ByVal app As Application) As pelvaVan.IDxExtension
        Return app.FindExtensionByName("Generic Districting Extension")
    End Function

    ' The plan table as "key DIST_ID LOCK_STATUS" per unit, in key order.
    Private Shared Function Units(ByVal app As Application) As String
        Dim ext As pelvaVan.IDxExtension = Extension(app)
        Dim pTable As ITable = DirectCast(ext.Workspace, IFeatureWorkspace).OpenTable(DirectCast(ext.Plan, esriDistGenPlan.IPlanProperties).PlanTable)
        Dim rows As New List(Of String)
        Dim pCursor As ICursor = pTable.Search(Nothing, False)
        Dim pRow As IRow = pCursor.NextRow
        Do Until pRow Is Nothing
            rows.Add(pRow.Value(0) & " " & pRow.Value(pTable.FindField("DIST_ID")) & " " & pRow.Value(pTable.FindField("LOCK_STATUS")))
            pRow = pCursor.NextRow
        Loop
        Return String.Join("|", rows.OrderBy(Function(s) s))
    End Function
End Class
