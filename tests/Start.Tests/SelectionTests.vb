Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports Xunit

Public Class SelectionTests
    ' A 4 x 3 plan (T1..T12 row by row from the bottom, POP 100..1200) in an edit session, District 1 chosen in the bar's
    ' combo box, and a 400 x 300 map view showing the whole plan.
    Private Shared Function EditPlan() As Application
        Dim app As Application = TestPlan.OpenNewPlan(4, 3, 3)
        DirectCast(app.GetCommand(GetType(zallaRa.StartEditing)), ICommand).OnClick()
        Dim combo As ICommand = app.GetCommand(GetType(zallaRa.DistrictComboBox))
        Assert.True(combo.Enabled)
        DirectCast(Control.FromHandle(New IntPtr(DirectCast(combo, IToolControl).hWnd)).Controls.Find("cboDistrict", True)(0), ComboBox).SelectedIndex = 1
        Dim view As IActiveView = DirectCast(app.Document, IMxDocument).ActiveView
        DirectCast(view.ScreenDisplay, ScreenDisplay).SetDeviceFrame(400, 300)
        view.Extent = Plan(app).SourceGeography.AreaOfInterest
        Return app
    End Function

    Private Shared Function Plan(ByVal app As Application) As esriDistGenPlan.IPlan
        Return DirectCast(app.FindExtensionByName("Generic Districting Extension"), pelvaVan.IDxExtension).Plan
    End Function

    ' The tool chosen on the bar's menu becomes the host's current tool, which gets the view's mouse events.
    Private Shared Function ChooseTool(ByVal app As Application, ByVal t As Type) As ITool
        Dim menu = DirectCast(app.Document, MxDocument).Bars.Bars.Single(Function(b) TypeOf b.Def Is zallaRa.DxToolbar).Items.Single(Function(i) TypeOf i.Command Is evraRen.SelectionToolMenu)
        Dim item = DirectCast(menu.UI, ToolStripDropDownItem).DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = DirectCast(app.GetCommand(t), ICommand).Caption)
        item.Enabled = True ' the host's click still asks the command whether it is enabled
        item.PerformClick()
        Assert.Same(app.GetCommand(t), app.CurrentTool)
        Return app.CurrentTool
    End Function

    ' The window point of map point (x, y) through the view's display transformation.
    Private Shared Function At(ByVal app As Application, ByVal x As Double, ByVal y As Double) As Drawing.Point
        Dim p As New ESRI.ArcGIS.Geometry.Point With {.X = x, .Y = y}
        Dim sx, sy As Integer
        DirectCast(app.Document, IMxDocument).ActiveView.ScreenDisplay.DisplayTransformation.FromMapPoint(p, sx, sy)
        Return New Drawing.Point(sx, sy)
    End Function

    Private Shared Sub Press(ByVal tool As ITool, ByVal p As Drawing.Point, Optional ByVal iShift As Integer = 0)
        tool.OnMouseDown(1, iShift, p.X, p.Y) : tool.OnMouseUp(1, iShift, p.X, p.Y)
    End Sub

    ' A double click as the view sends it: press, release, press, double click, release.
    Private Shared Sub DoubleClick(ByVal tool As ITool, ByVal p As Drawing.Point)
        Press(tool, p) : tool.OnMouseDown(1, 0, p.X, p.Y) : tool.OnDblClick() : tool.OnMouseUp(1, 0, p.X, p.Y)
    End Sub

    Private Shared Function Selected(ByVal app As Application) As String()
        Dim cursor As ICursor = Nothing
        DirectCast(Plan(app).SourceGeography, IFeatureSelection).SelectionSet.Search(Nothing, False, cursor)
        Dim keys As New List(Of String)
        Dim row As IRow = cursor.NextRow
        Do While row IsNot Nothing
            keys.Add(CStr(row.Value(row.Fields.FindField("GEOID"))))
            row = cursor.NextRow
        Loop
        Return keys.OrderBy(Function(k) CInt(k.Substring(1))).ToArray()
    End Function

    ' District and value columns of a statistics tab.
    Private Shared Function Tab(ByVal sList As String) As String()
        Dim lv As ListView = pelvaVan.frmPlanStatistics.GetInstance.Controls.Find(sList, True)(0)
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text & "=" & i.SubItems(2).Text).ToArray()
    End Function

    ' A drag with the default tool selects the units in the box; the statistics show the selection as District 1's.
    <Fact>
    Public Sub DefaultToolSelectsTheUnitsInTheDraggedBox()
        Dim app = EditPlan()
        Dim tool = ChooseTool(app, GetType(evraRen.SelectDefault))
        Dim a = At(app, 0.5, 0.5), b = At(app, 1.5, 0.7)
        tool.OnMouseDown(1, 0, a.X, a.Y) : tool.OnMouseMove(1, 0, b.X, b.Y) : tool.OnMouseUp(1, 0, b.X, b.Y)

        Assert.Equal({"T1", "T2"}, Selected(app))
        Assert.Equal({"D1=300"}, Tab("lvAssignmentStat"))
        Assert.Contains("D1=300", Tab("lvProposedStat"))
    End Sub

    ' The circle tool (press at the centre, move to the radius, double click) selects the units the circle touches.
    <Fact>
    Public Sub CircleToolSelectsTheUnitsTheCircleTouches()
        Dim app = EditPlan()
        Dim tool = ChooseTool(app, GetType(evraRen.SelectCircle))
        Dim centre = At(app, 1.5, 1.5), edge = At(app, 1.5, 2.1)
        Press(tool, centre) : tool.OnMouseMove(0, 0, edge.X, edge.Y) : DoubleClick(tool, edge)

        ' Radius 0.6: the four units beside T6 are touched, the corner units (0.71 away) are not.
        Assert.Equal({"T2", "T5", "T6", "T7", "T10"}, Selected(app))
    End Sub

    ' The line tool (a click for each vertex, a double click at the end) selects the units the line crosses.
    <Fact>
    Public Sub LineToolSelectsTheUnitsTheLineCrosses()
        Dim app = EditPlan()
        Dim tool = ChooseTool(app, GetType(evraRen.SelectLine))
        Press(tool, At(app, 0.5, 0.5)) : Press(tool, At(app, 1.5, 0.5)) : DoubleClick(tool, At(app, 1.5, 2.5))

        Assert.Equal({"T1", "T2", "T6", "T10"}, Selected(app))
    End Sub

    ' The polygon tool selects the units the drawn polygon overlaps.
    <Fact>
    Public Sub PolygonToolSelectsTheUnitsInThePolygon()
        Dim app = EditPlan()
        Dim tool = ChooseTool(app, GetType(evraRen.SelectPolygon))
        Press(tool, At(app, 2.2, 2.8)) : Press(tool, At(app, 3.8, 2.8)) : DoubleClick(tool, At(app, 3.6, 1.5))

        Assert.Equal({"T8", "T11", "T12"}, Selected(app))
    End Sub

    ' Select by Attributes (the context menu's first item) runs the query the dialog builds.
    <Fact>
    Public Sub SelectByAttributesSelectsTheUnitsTheQueryFinds()
        Dim app = EditPlan()
        Dim menu = DirectCast(app.Document, MxDocument).Bars.Bars.Single(Function(b) TypeOf b.Def Is zallaRa.DxContextMenu)
        Assert.IsType(Of evraRen.SelectAttribute)(menu.Items(0).Command)
        Using form As Form = Activator.CreateInstance(GetType(evraRen.SelectAttribute).Assembly.GetType("evraRen.frmAttQuery"), True)
            CallByName(form, "SetUp", CallType.Method, app)
            form.Show()
            form.Controls.Find("txtSQL", True)(0).Text = "tracts.POP > 1000"
            DirectCast(form.Controls.Find("cmdApply", True)(0), Button).PerformClick()
            form.Close()
        End Using

        Assert.Equal({"T11", "T12"}, Selected(app))
        Assert.Equal({"D1=2300"}, Tab("lvAssignmentStat"))
    End Sub

    ' Select by Attributes' Close button (the dialog's Cancel button) removes the census join and closes the dialog.
    <Fact>
    Public Sub SelectByAttributesCloseRemovesTheJoinAndClosesTheDialog()
        Dim app = EditPlan()
        Dim layer As IDisplayTable = Plan(app).SourceGeography
        Dim iFields As Integer = layer.DisplayTable.Fields.FieldCount, iJoined As Integer
        Dim drive As EventHandler = Sub()
                                        Dim dialog As Form = System.Windows.Forms.Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) f.Text = "Select Source Geography by Attribute")
                                        If dialog Is Nothing Then Return
                                        RemoveHandler System.Windows.Forms.Application.Idle, drive
                                        iJoined = layer.DisplayTable.Fields.FieldCount
                                        DirectCast(dialog.Controls.Find("cmdClose", True)(0), Button).PerformClick()
                                    End Sub
        AddHandler System.Windows.Forms.Application.Idle, drive
        DirectCast(app.GetCommand(GetType(evraRen.SelectAttribute)), ICommand).OnClick()

        Assert.True(iJoined > iFields)
        Assert.Equal(iFields, layer.DisplayTable.Fields.FieldCount)
    End Sub

    ' Select by Location selects the units related to the selected features of another layer, a shapefile of two
    ' polygons added to the map as the host's Add Data adds one; as a new selection, it drops a unit selected before.
    <Fact>
    Public Sub SelectByLocationSelectsTheUnitsRelatedToAnotherLayersSelection()
        Dim app = EditPlan()
        Dim sDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        ' Two boxes: one over the centres of T1, T2, T5 and T6, one over those of T11 and T12.
        Dim boxes = {New NetTopologySuite.Geometries.Envelope(0.2, 1.8, 0.2, 1.8), New NetTopologySuite.Geometries.Envelope(2.2, 3.8, 2.2, 2.8)}
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(boxes.Select(Function(b) New NetTopologySuite.Features.Feature(New NetTopologySuite.Geometries.GeometryFactory().ToGeometry(b),
            New NetTopologySuite.Features.AttributesTable From {{"NAME", "Box"}})), IO.Path.Combine(sDir, "Reference.shp"))
        Dim ws As IFeatureWorkspace = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(sDir, 0)
        Dim reference As New FeatureLayer With {.FeatureClass = ws.OpenFeatureClass("Reference"), .Name = "Reference"}
        DirectCast(app.Document, IMxDocument).FocusMap.AddLayer(reference)
        reference.SelectFeatures(New QueryFilter, esriSelectionResultEnum.esriSelectionResultNew, False)
        DirectCast(Plan(app).SourceGeography, IFeatureSelection).SelectFeatures(New QueryFilter With {.WhereClause = "tracts.GEOID = 'T3'"}, esriSelectionResultEnum.esriSelectionResultNew, False)
        Using form As Form = Activator.CreateInstance(GetType(evraRen.SelectLocation).Assembly.GetType("evraRen.frmSpatQuery"), True)
            CallByName(form, "SetApplication", CallType.Method, app, app.FindExtensionByName("Generic Districting Extension"))
            form.Show()
            Assert.Equal("Reference", form.Controls.Find("cboEDLayers", True)(0).Text)
            DirectCast(form.Controls.Find("cboSpatialFilter", True)(0), ComboBox).SelectedIndex = 3 ' have their center in
            DirectCast(form.Controls.Find("cmdApply", True)(0), Button).PerformClick()
            form.Close()
        End Using

        Assert.Equal({"T1", "T2", "T5", "T6", "T11", "T12"}, Selected(app))
        Assert.Equal({"D1=3700"}, Tab("lvAssignmentStat"))
    End Sub

    ' Locked units are left out of a selection.
    <Fact>
    Public Sub LockedUnitsAreNotSelected()
        Dim app = EditPlan()
        Dim props As esriDistGenPlan.IPlanProperties = Plan(app)
        Dim ws As IFeatureWorkspace = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory().OpenFromFile(props.PlanWorkspacePath, 0)
        Dim table As ITable = ws.OpenTable(props.PlanTable)
        Dim cursor As ICursor = table.Update(New QueryFilter With {.WhereClause = "GEOID = 'T2'"}, False)
        Dim row As IRow = cursor.NextRow
        row.Value(table.FindField("LOCK_STATUS")) = "LOCKED"
        cursor.UpdateRow(row)
        Dim tool = ChooseTool(app, GetType(evraRen.SelectDefault))
        Dim a = At(app, 0.5, 0.5), b = At(app, 2.5, 0.5)
        tool.OnMouseDown(1, 0, a.X, a.Y) : tool.OnMouseMove(1, 0, b.X, b.Y) : tool.OnMouseUp(1, 0, b.X, b.Y)

        Assert.Equal({"T1", "T3"}, Selected(app))
    End Sub

    ' A shift click drops a selected unit again; when nothing is left selected, the statistics show the current plan again.
    <Fact>
    Public Sub ShiftClickDropsAUnitAndAnEmptySelectionClearsTheStatistics()
        Dim app = EditPlan()
        Dim tool = ChooseTool(app, GetType(evraRen.SelectDefault))
        Press(tool, At(app, 0.5, 0.5))
        Assert.Equal({"T1"}, Selected(app))
        Press(tool, At(app, 0.5, 0.5), 1)

        Assert.Empty(Selected(app))
        Assert.False(DirectCast(app.FindExtensionByName("Generic Districting Extension"), pelvaVan.IDxProperties).Selection)
        Assert.Equal({"Unassigned=7800"}, Tab("lvCurrentStat"))
    End Sub
End Class
