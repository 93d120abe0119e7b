Imports ESRI.ArcGIS.Framework
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries

' Makes plans for the tests as a user does: the host started as its Main does, a census shapefile, the admin commands.
Public Module TestPlan
    Private s_form As HostStandIn.MainForm

    ' The window of the host started last is disposed before the next one, and at the end of the run, since Mono's
    ' finalizers cannot free a window's drawing buffers once the test domain unloads.
    Public Function StartHost() As Application
        If s_form Is Nothing Then AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() s_form.Dispose()
        s_form?.Dispose()
        StartHost = New Application()
        s_form = New HostStandIn.MainForm(StartHost)
        Dim form As HostStandIn.MainForm = s_form
        StartHost.MainWindow = form
        HostStandIn.Program.RegisterParts()
        HostStandIn.Program.StartExtensions(StartHost)
        form.BuildCommandBars()
    End Function

    ' A grid of unit squares in a fresh folder, GEOID T1..Tn and POP 100, 200, ... row by row; PLAN_HOME goes beside it.
    Public Function WriteCensus(ByVal iColumns As Integer, ByVal iRows As Integer) As String
        Dim sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "plan" & Guid.NewGuid().ToString("N"))
        Dim features As New List(Of NetTopologySuite.Features.IFeature)
        For i As Integer = 0 To iColumns * iRows - 1
            Dim x As Integer = i Mod iColumns, y As Integer = i \ iColumns
            Dim square = New GeometryFactory().CreatePolygon({New Coordinate(x, y), New Coordinate(x, y + 1), New Coordinate(x + 1, y + 1), New Coordinate(x + 1, y), New Coordinate(x, y)})
            features.Add(New NetTopologySuite.Features.Feature(square, New AttributesTable From {{"GEOID", "T" & (i + 1)}, {"POP", 100 * (i + 1)}}))
        Next
        IO.Directory.CreateDirectory(sDir)
        elneVo.InitMain.g_PlanHome = IO.Path.Combine(sDir, "Plans")
        WriteCensus = IO.Path.Combine(sDir, "tracts.shp")
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(features, WriteCensus)
    End Function

    ' Create Plan Workspace, Add Source Geography and Attributes (POP), Create New Plan; gives the plan's document.
    Public Function CreatePlan(ByVal app As Application, ByVal sShapefile As String, ByVal iDistricts As Integer) As String
        Dim sWS As String = app.GetCommand(GetType(esriDistGenPF.CreateDXWorkspace)).CreateWorkspace("Congressional")
        Dim sg As esriDistGenPlan._ISGFormProperties = New esriDistGenPlan.SGFormProperties
        sg.PlanWSPath = sWS : sg.SourceDataSetPath = sShapefile : sg.SGKeyFld = "GEOID"
        app.GetCommand(GetType(esriDistGenPF.AddSG)).AddSourceGeography(sg)
        Dim sa As esriDistGenPlan._ISAFormProperties = New esriDistGenPlan.SAFormProperties
        sa.PlanWSPath = sWS : sa.SourceDataSetName = IO.Path.GetFileNameWithoutExtension(sShapefile) : sa.SAKeyFld = "GEOID" : sa.UnivFld = "POP" : sa.OptFld = "POP"
        app.GetCommand(GetType(esriDistGenPF.AddSA)).AddSourceAttributes(sa, New String() {})
        Dim plan As esriDistGenPlan.IPlanProperties = New esriDistGenPlan.Plan
        plan.PlanWorkspacePath = sWS : plan.PlanName = "Plan1" : plan.NumDistricts = iDistricts : plan.DistrictCaption = "District" : plan.CensusGeogID = sg.SGNameID : plan.CensusAttrID = sa.SANameID
        Return app.GetCommand(GetType(esriDistGenPF.CCreateNewPlan)).CreatePlan(plan)
    End Function

    ' The host with a new plan of iColumns x iRows units and iDistricts districts opened in it.
    Public Function OpenNewPlan(ByVal iColumns As Integer, ByVal iRows As Integer, ByVal iDistricts As Integer) As Application
        OpenNewPlan = StartHost()
        OpenNewPlan.OpenDocument(CreatePlan(OpenNewPlan, WriteCensus(iColumns, iRows), iDistricts))
    End Function
End Module
