Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

Public Class AdminTests
    Private ReadOnly m_app As Application
    Private ReadOnly m_shapefile As String

    ''' <summary>
    ''' Each test gets its own host and shapefile, because xUnit builds a new instance of the class
    ''' for every test.
    ''' </summary>
    Public Sub New()
        m_app = TestPlan.StartHost()
        ' The shapefile is a 3 by 2 grid. The counts asserted below (6 features, 2100 people) fit
        ' six units with POP of 100 times n: 100 + 200 + … + 600 = 2100.
        m_shapefile = TestPlan.WriteCensus(3, 2)
    End Sub

    ''' <summary>
    ''' Looks up the host's command object by type. DirectCast throws if the object returned is not
    ''' a T.
    ''' </summary>
    Private Function Command(Of T)() As T
        Return DirectCast(m_app.GetCommand(GetType(T)), T)
    End Function

    ''' <summary>
    ''' Opens the workspace again from its path on every call, so each assertion reads what the
    ''' commands last wrote. The 0 is the window handle argument of OpenFromFile.
    ''' </summary>
    Private Function Workspace(ByVal sPath As String) As IFeatureWorkspace
        Return New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory().OpenFromFile(sPath, 0)
    End Function

    ''' <summary>
    ''' The key field GEOID is also the key used for the attributes in AddSources, and the shapefile
    ''' path comes from the constructor.
    ''' </summary>
    Private Function SourceGeography(ByVal sWS As String) As esriDistGenPlan._ISGFormProperties
        SourceGeography = New esriDistGenPlan.SGFormProperties
        SourceGeography.PlanWSPath = sWS : SourceGeography.SourceDataSetPath = m_shapefile : SourceGeography.SGKeyFld = "GEOID"
    End Function

    ''' <summary>
    ''' The attributes name the feature class "tracts", which AddSourceGeography copied into the
    ''' workspace, so the geography is added first. The IDs are read back from the property objects
    ''' after both commands have run.
    ''' </summary>
    Private Function AddSources(ByVal sWS As String) As Integer()
        Dim sg As esriDistGenPlan._ISGFormProperties = SourceGeography(sWS)
        Assert.True(Command(Of esriDistGenPF.AddSG)().AddSourceGeography(sg))
        Dim sa As esriDistGenPlan._ISAFormProperties = New esriDistGenPlan.SAFormProperties
        sa.PlanWSPath = sWS : sa.SourceDataSetName = "tracts" : sa.SAKeyFld = "GEOID" : sa.UnivFld = "POP" : sa.OptFld = "POP"
        Assert.True(Command(Of esriDistGenPF.AddSA)().AddSourceAttributes(sa, {}))
        Return {sg.SGNameID, sa.SANameID}
    End Function

    ' Create Plan Workspace copies the shipped template into PLAN_HOME.
    <Fact>
    Public Sub CreateWorkspaceMakesThePlanWorkspaceFromTheTemplate()
        Dim sWS As String = Command(Of esriDistGenPF.CreateDXWorkspace)().CreateWorkspace("Congressional")
        ' A new workspace holds the template's tables with no rows in them.
        Assert.Equal(0, Workspace(sWS).OpenTable("DX_PLAN_DATA").RowCount(Nothing))
        Assert.Equal(0, Workspace(sWS).OpenTable("DX_SG").RowCount(Nothing))
    End Sub

    ' Add Source Geography copies the shapefile into the workspace and records its key in DX_SG.
    <Fact>
    Public Sub AddSourceGeographyCopiesTheShapefileAndRecordsItsKey()
        Dim sWS As String = Command(Of esriDistGenPF.CreateDXWorkspace)().CreateWorkspace("Congressional")
        Assert.True(Command(Of esriDistGenPF.AddSG)().AddSourceGeography(SourceGeography(sWS)))
        Assert.Equal(6, Workspace(sWS).OpenFeatureClass("tracts").FeatureCount(Nothing))
        Dim row As IRow = Workspace(sWS).OpenTable("DX_SG").Search(Nothing, False).NextRow
        ' Columns 0, 2 and 3 of the first DX_SG row hold the ID, the feature class name and the
        ' key field. The first source added gets ID 1.
        Assert.Equal({"1", "tracts", "GEOID"}, {CStr(row.Value(0)), CStr(row.Value(2)), CStr(row.Value(3))})
    End Sub

    ' Add Source Attributes records the universe and target totals and the statistics variables.
    <Fact>
    Public Sub AddSourceAttributesRecordsTotalsAndVariables()
        Dim sWS As String = Command(Of esriDistGenPF.CreateDXWorkspace)().CreateWorkspace("Congressional")
        AddSources(sWS)
        Dim row As IRow = Workspace(sWS).OpenTable("DX_SA").Search(Nothing, False).NextRow
        ' The universe total is the sum of POP over the six units: 2100.
        Assert.Equal(2100.0, CDbl(row.Value(row.Fields.FindField("SA_UNIV_TOTAL"))))
        Dim vars As ICursor = Workspace(sWS).OpenTable("DX_VARS").Search(Nothing, False)
        ' DX_VARS lists the statistics variables in its column 1: POP first, then POP_DEV.
        Assert.Equal("POP", vars.NextRow.Value(1))
        Assert.Equal("POP_DEV", vars.NextRow.Value(1))
    End Sub

    ' Remove Source Attributes and Remove Source Geography take unused sources out again.
    <Fact>
    Public Sub RemoveCommandsTakeUnusedSourcesOut()
        Dim sWS As String = Command(Of esriDistGenPF.CreateDXWorkspace)().CreateWorkspace("Congressional")
        Dim ids As Integer() = AddSources(sWS)
        ' The attributes come out before the geography they were built on, the reverse of the
        ' order in AddSources.
        Assert.True(Command(Of esriDistGenPF.RemoveSA)().RemoveSA(sWS, ids(1)))
        Assert.True(Command(Of esriDistGenPF.RemoveSG)().RemoveSG(sWS, ids(0)))
        ' The three counts are added together, so a row left in any one of these tables fails the
        ' test.
        Assert.Equal(0, Workspace(sWS).OpenTable("DX_SA").RowCount(Nothing) + Workspace(sWS).OpenTable("DX_VARS").RowCount(Nothing) + Workspace(sWS).OpenTable("DX_SG").RowCount(Nothing))
        ' NameExists belongs to IWorkspace2, hence the cast. The copied feature class must be gone
        ' as well as its DX_SG row.
        Assert.False(DirectCast(Workspace(sWS), IWorkspace2).NameExists(esriDatasetType.esriDTFeatureClass, "tracts"))
    End Sub

    ' Create New Plan makes the plan's tables, geography, statistics queries, XML and document.
    <Fact>
    Public Sub CreateNewPlanMakesThePlan()
        Dim sWS As String = Command(Of esriDistGenPF.CreateDXWorkspace)().CreateWorkspace("Congressional")
        Dim ids As Integer() = AddSources(sWS)
        Dim plan As esriDistGenPlan.IPlanProperties = New esriDistGenPlan.Plan
        ' The plan links to the source geography and attributes by the IDs that AddSources
        ' returned.
        plan.PlanWorkspacePath = sWS : plan.PlanName = "Plan1" : plan.NumDistricts = 3 : plan.DistrictCaption = "District" : plan.CensusGeogID = ids(0) : plan.CensusAttrID = ids(1)
        Dim sDoc As String = Command(Of esriDistGenPF.CCreateNewPlan)().CreatePlan(plan)
        ' The plan document and an XML file of the same name sit side by side.
        Assert.True(IO.File.Exists(sDoc) And IO.File.Exists(IO.Path.ChangeExtension(sDoc, ".xml")))
        Dim ws As IFeatureWorkspace = Workspace(sWS)
        ' The plan table has one row per unit of the source geography: 6.
        Assert.Equal(6, ws.OpenTable("DX_PLAN_1").RowCount(Nothing))
        Assert.Equal(0, ws.OpenFeatureClass("DX_GEOG_1").Search(Nothing, False).NextFeature.Value(2))
        Dim stats As IRow = ws.OpenTable("DX_STATS_CURR_1").Search(Nothing, False).NextRow
        Assert.Equal({"0", "2100", "1400"}, {CStr(stats.Value(0)), CStr(stats.Value(2)), CStr(stats.Value(3))})
        Assert.Equal("Plan1", ws.OpenTable("DX_PLAN_DATA").Search(Nothing, False).NextRow.Value(1))
        ' The selected-features table is made empty with the plan.
        Assert.Equal(0, ws.OpenTable("DX_SelectedFeatures_1").RowCount(Nothing))
    End Sub
End Class
