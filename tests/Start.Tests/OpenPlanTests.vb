Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports Xunit

Public Class OpenPlanTests
    ' J7: a plan made by the admin commands opens in the host: a valid plan, both layers in "Layers", the join and the statistics.
    <Fact>
    Public Sub OpeningAPlanLoadsItsLayersJoinAndStatistics()
        Dim sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "open" & Guid.NewGuid().ToString("N"))
        Dim app As New Application()
        Dim form As New HostStandIn.MainForm(app)
        app.MainWindow = form
        HostStandIn.Program.RegisterParts()
        HostStandIn.Program.StartExtensions(app)
        form.BuildCommandBars()
        elneVo.InitMain.g_PlanHome = IO.Path.Combine(sDir, "Plans")
        Dim features As New List(Of NetTopologySuite.Features.IFeature)
        For i As Integer = 0 To 5
            Dim square = New GeometryFactory().CreatePolygon({New Coordinate(i, 0), New Coordinate(i, 1), New Coordinate(i + 1, 1), New Coordinate(i + 1, 0), New Coordinate(i, 0)})
            features.Add(New NetTopologySuite.Features.Feature(square, New AttributesTable From {{"GEOID", "T" & (i + 1)}, {"POP", 100 * (i + 1)}}))
        Next
        IO.Directory.CreateDirectory(sDir)
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(features, IO.Path.Combine(sDir, "tracts.shp"))
        Dim sWS As String = app.GetCommand(GetType(esriDistGenPF.CreateDXWorkspace)).CreateWorkspace("Congressional")
        Dim sg As esriDistGenPlan._ISGFormProperties = New esriDistGenPlan.SGFormProperties
        sg.PlanWSPath = sWS : sg.SourceDataSetPath = IO.Path.Combine(sDir, "tracts.shp") : sg.SGKeyFld = "GEOID"
        app.GetCommand(GetType(esriDistGenPF.AddSG)).AddSourceGeography(sg)
        Dim sa As esriDistGenPlan._ISAFormProperties = New esriDistGenPlan.SAFormProperties
        sa.PlanWSPath = sWS : sa.SourceDataSetName = "tracts" : sa.SAKeyFld = "GEOID" : sa.UnivFld = "POP" : sa.OptFld = "POP"
        app.GetCommand(GetType(esriDistGenPF.AddSA)).AddSourceAttributes(sa, New String() {})
        Dim plan As esriDistGenPlan.IPlanProperties = New esriDistGenPlan.Plan
        plan.PlanWorkspacePath = sWS : plan.PlanName = "Plan1" : plan.NumDistricts = 3 : plan.DistrictCaption = "District" : plan.CensusGeogID = sg.SGNameID : plan.CensusAttrID = sa.SANameID
        Dim sDoc As String = app.GetCommand(GetType(esriDistGenPF.CCreateNewPlan)).CreatePlan(plan)

        app.OpenDocument(sDoc)

        Dim ext As pelvaVan.IDxExtension = app.FindExtensionByName("Generic Districting Extension")
        Assert.True(ext.IsValid)
        Assert.Equal("Plan:  Plan1", app.Caption)
        Dim map As IMap = DirectCast(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
        Assert.Equal("Layers", map.Name)
        Assert.Equal({"DX_GEOG_1", "tracts"}, {0, 1}.Select(Function(i) DirectCast(DirectCast(map.Layer(i), IFeatureLayer).FeatureClass, IDataset).Name))
        Assert.True(DirectCast(map.Layer(1), IDisplayTable).DisplayTable.Fields.FindField("DX_PLAN_1.DIST_ID") >= 0)
        Dim lv As ListView = pelvaVan.frmPlanStatistics.GetInstance.Controls.Find("lvCurrentStat", True)(0)
        Assert.Equal({"Unassigned", "2100"}, {lv.Items(0).SubItems(1).Text, lv.Items(0).SubItems(2).Text})
    End Sub
End Class
