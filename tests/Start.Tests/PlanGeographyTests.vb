Imports ESRI.ArcGIS.Framework
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports Xunit

Public Class PlanGeographyTests
    ' A census of nested levels: counties 1, 2 of two tracts each (11, 12, 21, 22), a block group per tract (111 ...), two blocks per block group (1111, 1112 ...).
    Private Shared Function WriteNestedCensus() As String
        Dim features As New List(Of NetTopologySuite.Features.IFeature)
        Dim Add = Sub(x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer, id As Integer, parent As Integer, level As Integer, pop As Integer)
                      Dim box = New GeometryFactory().CreatePolygon({New Coordinate(x0, y0), New Coordinate(x0, y1), New Coordinate(x1, y1), New Coordinate(x1, y0), New Coordinate(x0, y0)})
                      features.Add(New NetTopologySuite.Features.Feature(box, New AttributesTable From {{"SG_ID", id}, {"SG_P_ID", parent}, {"SUM_LEVEL", level}, {"POP", pop}}))
                  End Sub
        For c As Integer = 1 To 2
            Add(2 * c - 2, 0, 2 * c, 2, c, 0, 1, 1000 * c)
            For t As Integer = 1 To 2
                Add(2 * c + t - 3, 0, 2 * c + t - 2, 2, 10 * c + t, c, 2, 500 * c)
                Add(2 * c + t - 3, 0, 2 * c + t - 2, 2, 100 * c + 10 * t + 1, 10 * c + t, 3, 500 * c)
                For b As Integer = 1 To 2
                    Add(2 * c + t - 3, b - 1, 2 * c + t - 2, b, 1000 * c + 100 * t + 10 + b, 100 * c + 10 * t + 1, 4, 250 * c)
                Next
            Next
        Next
        Dim sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "plan" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sDir)
        elneVo.InitMain.g_PlanHome = IO.Path.Combine(sDir, "Plans")
        WriteNestedCensus = IO.Path.Combine(sDir, "census.shp")
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(features, WriteNestedCensus)
    End Function

    Private Shared Function CreateNestedPlan(ByVal app As Application, ByVal sCaption As String) As String
        Dim sCensus As String = WriteNestedCensus()
        Dim sWS As String = app.GetCommand(GetType(esriDistGenPF.CreateDXWorkspace)).CreateWorkspace("Congressional")
        Dim sg As esriDistGenPlan._ISGFormProperties = New esriDistGenPlan.SGFormProperties
        sg.PlanWSPath = sWS : sg.SourceDataSetPath = sCensus : sg.SGKeyFld = "SG_ID"
        app.GetCommand(GetType(esriDistGenPF.AddSG)).AddSourceGeography(sg)
        Dim sa As esriDistGenPlan._ISAFormProperties = New esriDistGenPlan.SAFormProperties
        sa.PlanWSPath = sWS : sa.SourceDataSetName = "census" : sa.SAKeyFld = "SG_ID" : sa.UnivFld = "POP" : sa.OptFld = "POP"
        app.GetCommand(GetType(esriDistGenPF.AddSA)).AddSourceAttributes(sa, New String() {})
        Dim plan As esriDistGenPlan.IPlanProperties = New esriDistGenPlan.Plan
        plan.PlanWorkspacePath = sWS : plan.PlanName = "Plan1" : plan.NumDistricts = 2 : plan.DistrictCaption = sCaption : plan.CensusGeogID = sg.SGNameID : plan.CensusAttrID = sa.SANameID
        Return app.GetCommand(GetType(esriDistGenPF.CCreateNewPlan)).CreatePlan(plan)
    End Function

    ' The host with a new plan on the nested census, counties 1 and 2 assigned to districts 1 and 2; gives the connection to its workspace.
    Private Shared Function OpenAssignedPlan(ByRef app As Application, Optional ByVal sCaption As String = "District") As elneVo.ConUtilADONET
        app = TestPlan.StartHost()
        app.OpenDocument(CreateNestedPlan(app, sCaption))
        OpenAssignedPlan = New elneVo.ConUtilADONET With {.ConnectString = "Data Source=" & Plan(app).PlanWorkspacePath}
        OpenAssignedPlan.Connect()
        OpenAssignedPlan.Execute("update DX_PLAN_1 set DIST_ID = SG_ID, PROP_ID = SG_ID, DIST_NAME = 'D' || SG_ID, PROP_NAME = 'D' || SG_ID")
    End Function

    Private Shared Function Plan(ByVal app As Application) As esriDistGenPlan.IPlanProperties
        Return DirectCast(app.FindExtensionByName("Generic Districting Extension"), pelvaVan.IDxExtension).Plan
    End Function

    Private Shared Function Rows(ByVal db As elneVo.ConUtilADONET, ByVal sql As String) As String
        Return String.Join(" ", db.ExecuteSql(sql).Rows.Cast(Of System.Data.DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Function

    Private Shared Sub Click(ByVal app As Application, ByVal t As Type)
        DirectCast(app.GetCommand(t), ESRI.ArcGIS.SystemUI.ICommand).OnClick()
    End Sub

    ' Add Source Attributes on a nested census totals the level a new plan starts at (the counties, 1000 + 2000), so the ideal is half of that.
    <Fact>
    Public Sub NestedCensusTotalsAreThoseOfTheLevelAPlanStartsAt()
        Dim app As Application = Nothing
        OpenAssignedPlan(app)
        Assert.Equal({3000.0, 1500.0}, {Plan(app).TotalPop, Plan(app).IdealPop})
    End Sub

    ' The plan geography goes to a shapefile with the statistics of each district; a statistics field name over ten characters is cut to ten.
    <Fact>
    Public Sub CreateShapefileWritesDistrictsWithTheirStatistics()
        Dim app As Application = Nothing
        OpenAssignedPlan(app, "Congressional")
        Click(app, GetType(zallaRa.RepairPlanGeography))
        Dim ext As pelvaVan.IDxExtension = app.FindExtensionByName("Generic Districting Extension")
        Dim sDir As String = IO.Path.GetDirectoryName(Plan(app).PlanWorkspacePath.Replace("\", "/"))
        ' The command's own steps after its save dialog (CreateShapefileUtility is the command's helper).
        Dim util As Object = Activator.CreateInstance(GetType(zallaRa.CreateShapefile).Assembly.GetType("zallaRa.CreateShapefileUtility"), True)
        Dim shp As ESRI.ArcGIS.Geodatabase.IFeatureClass = util.CreateShapefile(DirectCast(DirectCast(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.Layer(0), ESRI.ArcGIS.Carto.IFeatureLayer).FeatureClass, sDir, "PlanPlan1.shp")
        util.AddFields(shp, DirectCast(ext.Workspace, ESRI.ArcGIS.Geodatabase.IFeatureWorkspace).OpenTable(Plan(app).PlanStatsTable))

        Dim read As ESRI.ArcGIS.Geodatabase.IFeatureClass = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(sDir, 0), ESRI.ArcGIS.Geodatabase.IFeatureWorkspace).OpenFeatureClass("PlanPlan1")
        Dim cursor = read.Search(Nothing, False)
        Dim found As New List(Of String)
        Dim f = cursor.NextFeature
        Do Until f Is Nothing
            ' Districts without units have empty shapes; the command's next step deletes them (SHAPE_Area = 0).
            If f.Value(read.FindField("SHAPE_Area")) > 0 Then found.Add(f.Value(read.FindField("DIST_ID")) & ":" & f.Value(read.FindField("Congressio")) & ":" & CInt(f.Value(read.FindField("POP"))) & ":" & (CInt(f.Value(read.FindField("DX_DEV"))) = CInt(f.Value(read.FindField("POP"))) - Plan(app).IdealPop) & ":" & f.Value(read.FindField("SHAPE_Area")))
            f = cursor.NextFeature
        Loop
        Assert.Equal({"1:D1:1000:True:4", "2:D2:2000:True:4"}, found)
    End Sub

    ' Repair Plan Geography rebuilds the district polygons from the plan table.
    <Fact>
    Public Sub RepairRebuildsDistrictPolygonsFromThePlanTable()
        Dim app As Application = Nothing
        Dim db As elneVo.ConUtilADONET = OpenAssignedPlan(app)
        Assert.Equal("0|Unassigned|8", Rows(db, "select DIST_ID, DIST_NAME, SHAPE_Area from DX_GEOG_1 where SHAPE_Area > 0"))
        CType(app.FindExtensionByName("Generic Districting Extension"), pelvaVan.IDxEdit).StartEditing()
        Click(app, GetType(zallaRa.RepairPlanGeography))
        Assert.Equal("1|D1|4 2|D2|4", Rows(db, "select DIST_ID, DIST_NAME, SHAPE_Area from DX_GEOG_1 where SHAPE_Area > 0 order by DIST_ID"))
    End Sub

    ' Explode All to tracts, then to blocks, changes the plan's units, unlocked as the lock tool, renderer and selection take them; UnExplode gives the counties back as they were.
    <Fact>
    Public Sub ExplodeAllThenUnExplodeRestoresThePlanTable()
        Dim app As Application = Nothing
        Dim db As elneVo.ConUtilADONET = OpenAssignedPlan(app)
        Dim before As String = Rows(db, "select * from DX_PLAN_1 order by SG_ID")
        Click(app, GetType(zallaRa.ExplodeTract))
        Assert.Equal("11|1|D1|UNLOCKED 12|1|D1|UNLOCKED 21|2|D2|UNLOCKED 22|2|D2|UNLOCKED", Rows(db, "select SG_ID, DIST_ID, DIST_NAME, LOCK_STATUS from DX_PLAN_1 order by SG_ID"))
        Click(app, GetType(zallaRa.ExplodeBlock))
        Assert.Equal("1111 1112 1211 1212 2111 2112 2211 2212", Rows(db, "select SG_ID from DX_PLAN_1 where LOCK_STATUS = 'UNLOCKED' order by SG_ID"))
        ' UnExplode's OnClick asks first, then calls this.
        Call New elneVo.PlanGeography().InsertMaxPlanLevel()
        Assert.Equal(before, Rows(db, "select * from DX_PLAN_1 order by SG_ID"))
    End Sub

    ' A unit exploded into its children (the Explode tools), while under a preview, gives children proposed as they stand; merged back into its parent (the UnExplode Selection tool).
    <Fact>
    Public Sub ExplodedUnitMergesBackIntoItsParent()
        Dim app As Application = Nothing
        Dim db As elneVo.ConUtilADONET = OpenAssignedPlan(app)
        db.Execute("update DX_PLAN_1 set PROP_ID = 1, PROP_NAME = 'D1' where SG_ID = 2")
        Call New elneVo.PlanGeography().InsertChildFeatures(1, 2)
        Assert.Equal("1|1|1|D1|UNLOCKED 21|2|2|D2|UNLOCKED 22|2|2|D2|UNLOCKED", Rows(db, "select SG_ID, DIST_ID, PROP_ID, PROP_NAME, LOCK_STATUS from DX_PLAN_1 order by SG_ID"))
        Call New elneVo.PlanGeography().InsertParentFeature(22)
        Assert.Equal("1|1|D1|UNLOCKED 2|2|D2|UNLOCKED", Rows(db, "select SG_ID, DIST_ID, DIST_NAME, LOCK_STATUS from DX_PLAN_1 order by SG_ID"))
    End Sub
End Class
