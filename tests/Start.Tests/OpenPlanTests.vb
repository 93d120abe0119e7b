Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

Public Class OpenPlanTests
    ' A plan made by the admin commands opens in the host: a valid plan, both layers in "Layers", the join and the statistics.
    <Fact>
    Public Sub OpeningAPlanLoadsItsLayersJoinAndStatistics()
        Dim app As Application = TestPlan.OpenNewPlan(6, 1, 3)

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
