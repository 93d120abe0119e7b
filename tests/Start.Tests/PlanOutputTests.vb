Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports Xunit
Imports App = ESRI.ArcGIS.Framework.Application

Public Class PlanOutputTests
    Private ReadOnly m_app As App = TestPlan.OpenNewPlan(4, 1, 2)
    Private ReadOnly m_ext As pelvaVan.IDxExtension = m_app.FindExtensionByName("Generic Districting Extension")
    Private ReadOnly m_plan As esriDistGenPlan.IPlanProperties = m_ext.Plan
    Private ReadOnly m_unexpected As New List(Of String)

    ' Units T1..T4 (POP 100..400) put in the given districts in the plan table, the plan geography rebuilt from it.
    Private Sub Assign(ParamArray districts As Integer())
        Dim cursor As ICursor = DirectCast(m_ext.Workspace, IFeatureWorkspace).OpenTable(m_plan.PlanTable).Update(Nothing, False)
        Dim row As IRow = cursor.NextRow
        Do Until row Is Nothing
            Dim d As Integer = districts(CInt(Mid(row.Value(0), 2)) - 1)
            row.Value(1) = d : row.Value(2) = If(d = 0, "Unassigned", "D" & d)
            cursor.UpdateRow(row)
            row = cursor.NextRow
        Loop
        Call New esriDistGenPF.PlanGeographyUtil().PopulatePlanGeog(m_plan, False, False)
    End Sub

    ' The plan table's districts of T1..T4, and the span along the row of each district's polygon.
    Private Function Districts() As String
        Dim ws As IFeatureWorkspace = m_ext.Workspace
        Dim units As New SortedDictionary(Of String, Object)
        Dim cursor As ICursor = ws.OpenTable(m_plan.PlanTable).Search(Nothing, False)
        Dim r As IRow = cursor.NextRow
        Do Until r Is Nothing
            units(CStr(r.Value(0))) = r.Value(1) : r = cursor.NextRow
        Loop
        Dim spans As New SortedDictionary(Of Integer, String)
        Dim features As IFeatureCursor = ws.OpenFeatureClass(m_plan.PlanGeogTable).Search(Nothing, False)
        Dim f As IFeature = features.NextFeature
        Do Until f Is Nothing
            If Not f.Shape.IsEmpty Then spans(CInt(f.Value(f.Fields.FindField("DIST_ID")))) = f.Shape.Envelope.XMin & "-" & f.Shape.Envelope.XMax
            f = features.NextFeature
        Loop
        Return String.Join(" ", units.Select(Function(u) u.Key & "=" & u.Value)) & " | " & String.Join(" ", spans.Select(Function(d) d.Key & ":" & d.Value))
    End Function

    ' Runs a command while a timer drives the modal windows it opens, each once, by its caption, a second after it
    ' shows (Mono's file dialog takes no click while it is still filling itself); any other is noted and closed.
    Private Sub Run(ByVal command As Type, ByVal windows As Dictionary(Of String, Action(Of Form)))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(w) w.Modal AndAlso w.Tag Is Nothing).ToList()
                                       form.Tag = Now.AddSeconds(1)
                                   Next
                                   For Each form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(w) w.Modal AndAlso TypeOf w.Tag Is Date AndAlso Now > CDate(w.Tag)).ToList()
                                       form.Tag = "seen"
                                       Dim handler As Action(Of Form) = Nothing
                                       If windows.TryGetValue(form.Text, handler) Then form.BeginInvoke(Sub() handler(form)) Else m_unexpected.Add(form.Text) : form.Close()
                                   Next
                               End Sub
        timer.Start()
        Try
            DirectCast(m_app.GetCommand(command), ICommand).OnClick()
        Finally
            timer.Stop()
        End Try
        Assert.Empty(m_unexpected)
    End Sub

    ' A file dialog given a file name and its Save or Open button clicked.
    Private Shared Function FileDialog(ByVal sFile As String) As Action(Of Form)
        Return Sub(dialog)
                   dialog.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFile
                   dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
               End Sub
    End Function

    Private Shared Function Click(ByVal sButton As String) As Action(Of Form)
        Return Sub(form) form.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sButton).PerformClick()
    End Function

    Private Shared Function TempFile() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "plan" & Guid.NewGuid().ToString("N") & ".txt")
    End Function

    ' Shows the Plan Report (raising its Activated, which no window manager does here), saves it and closes it; gives the text shown.
    Private Function Report(ByVal sFile As String) As String
        Dim shown As String = Nothing
        Run(GetType(zallaRa.cmdReport), New Dictionary(Of String, Action(Of Form)) From {
            {"Plan Report", Sub(form)
                                GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {EventArgs.Empty})
                                shown = form.Controls.Find("richReport", True)(0).Text
                                Click("Save")(form)
                                Click("Close")(form)
                            End Sub},
            {"Save As", FileDialog(sFile)}})
        Return shown
    End Function

    ' The report's rows below its header, their columns joined by two spaces.
    Private Shared Function Rows(ByVal sReport As String) As String()
        Return sReport.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Skip(1).Select(Function(l) String.Join("  ", l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))).ToArray()
    End Function

    Private Sub Export(ByVal sFile As String)
        Run(GetType(zallaRa.Export), New Dictionary(Of String, Action(Of Form)) From {{"Save As", FileDialog(sFile)}})
    End Sub

    Private Sub Import(ByVal sFile As String)
        If Not DirectCast(m_ext, pelvaVan.IDxEdit).EditState = pelvaVan.esriDxEditState.esriDxStateEditing Then DirectCast(m_app.GetCommand(GetType(zallaRa.StartEditing)), ICommand).OnClick()
        Run(GetType(zallaRa.Import), New Dictionary(Of String, Action(Of Form)) From {{"Import Plan", Click("Yes")}, {"Open", FileDialog(sFile)}})
    End Sub

    ' The Plan Report shows each district's population sum and deviation, and saves that text.
    <Fact>
    Public Sub PlanReportShowsAndSavesTheDistrictSums()
        Assign(1, 1, 2, 0)
        Dim sFile As String = TempFile()
        Dim shown As String = Report(sFile)
        Assert.Equal({"0  Unassigned  400  -100", "1  D1  300  -200", "2  D2  300  -200"}, Rows(shown))
        Assert.Equal(shown & vbCrLf, IO.File.ReadAllText(sFile))
    End Sub

    ' Plan Layout shows the page layout with the plan's title, the map frame, the statistics table and the chart picture.
    <Fact>
    Public Sub PlanLayoutHoldsTitleMapTableAndChart()
        DirectCast(m_app.GetCommand(GetType(esriDistGenDW.cmdChart)), ICommand).OnClick()
        DirectCast(m_app.GetCommand(GetType(zallaRa.cmdLayout)), ICommand).OnClick()

        Dim doc As ESRI.ArcGIS.ArcMapUI.IMxDocument = m_app.Document
        Assert.Same(doc.PageLayout, doc.ActiveView)
        Dim elements = DirectCast(doc.PageLayout, PageLayout).Elements.ToDictionary(Function(e) DirectCast(e, IElementProperties).Name)
        Assert.Equal({"Layers", "DX_PLAN_TITLE", "DX_PLANSTATS_ELEMENT", "DX_PLANCHART_ELEMENT"}, elements.Keys)
        Assert.Same(doc.FocusMap, DirectCast(elements("Layers"), MapFrame).Map)
        Assert.Equal("Plan1", DirectCast(elements("DX_PLAN_TITLE"), ITextElement).Text)
        Assert.Equal("DX_STATS_CURR_1", DirectCast(DirectCast(elements("DX_PLANSTATS_ELEMENT"), ESRI.ArcGIS.ArcMapUI.ITableFrame).Table, IDataset).Name)
        Assert.NotNull(DirectCast(elements("DX_PLANCHART_ELEMENT"), BmpPictureElement).Picture.Image)
    End Sub

    ' Plan Layout run again rebuilds the statistics table where it stood, its first column (the district key) still hidden.
    <Fact>
    Public Sub PlanLayoutRunAgainKeepsTheTablesFirstColumnHidden()
        DirectCast(m_app.GetCommand(GetType(esriDistGenDW.cmdChart)), ICommand).OnClick()
        DirectCast(m_app.GetCommand(GetType(zallaRa.cmdLayout)), ICommand).OnClick()
        DirectCast(m_app.GetCommand(GetType(zallaRa.cmdLayout)), ICommand).OnClick()

        Dim doc As ESRI.ArcGIS.ArcMapUI.IMxDocument = m_app.Document
        Dim table = DirectCast(doc.PageLayout, PageLayout).Elements.Single(Function(e) DirectCast(e, IElementProperties).Name = "DX_PLANSTATS_ELEMENT")
        Assert.Equal(1, DirectCast(table, ESRI.ArcGIS.ArcMapUI.ITableFrame).StartCol)
    End Sub

    ' Export Plan writes the district count, the key field and each unit's district.
    <Fact>
    Public Sub ExportPlanWritesEachUnitsDistrict()
        Assign(1, 1, 2, 0)
        Dim sFile As String = TempFile()
        Export(sFile)
        Assert.Equal({" 2 ", "GEOID", "T1,1", "T2,1", "T3,2", "T4,0"}, IO.File.ReadAllLines(sFile))
    End Sub

    ' Import Plan replaces the plan table's assignments and rebuilds the district polygons.
    <Fact>
    Public Sub ImportPlanReplacesTheAssignmentsAndDistricts()
        Dim sFile As String = TempFile()
        IO.File.WriteAllLines(sFile, {"2", "GEOID", "T1,2", "T2,0", "T3,1", "T4,1"})
        Import(sFile)
        Assert.Equal("T1=2 T2=0 T3=1 T4=1 | 0:1-2 1:2-4 2:0-1", Districts())
    End Sub

    ' Declining a file with more districts than the plan leaves the plan's assignments as they were.
    <Fact>
    Public Sub ImportDeclinedForMoreDistrictsKeepsTheAssignments()
        Assign(1, 1, 2, 0)
        Dim before As String = Districts()
        Dim sFile As String = TempFile()
        IO.File.WriteAllLines(sFile, {"3", "GEOID", "T1,3", "T2,3", "T3,3", "T4,3"})
        DirectCast(m_app.GetCommand(GetType(zallaRa.StartEditing)), ICommand).OnClick()
        Dim answers As New Queue(Of String)({"Yes", "No"})
        Run(GetType(zallaRa.Import), New Dictionary(Of String, Action(Of Form)) From {{"Import Plan", Sub(form) Click(answers.Dequeue())(form)}, {"Open", FileDialog(sFile)}})
        Assert.Empty(answers)
        Assert.Equal(before, Districts())
    End Sub

    ' Create Shapefile (saved, then added to the map) writes each district's length and numeric statistics, and the
    ' host lists its layer in the table of contents.
    <Fact>
    Public Sub CreateShapefileWritesNumbersAndListsItsLayer()
        Assign(1, 1, 2, 0)
        Dim sFile As String = IO.Path.ChangeExtension(TempFile(), ".shp"), sName As String = IO.Path.GetFileNameWithoutExtension(sFile)
        Run(GetType(zallaRa.CreateShapefile), New Dictionary(Of String, Action(Of Form)) From {
            {"Create Shapefile", Sub(form) If form.Controls.OfType(Of ComboBox).Any() Then FileDialog(sFile)(form) Else Click("Yes")(form)}})
        Dim Below As Func(Of Control, IEnumerable(Of Control)) = Nothing
        Below = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(x) Below(x).Concat({x}))
        Assert.Contains(sName, Below(m_app.MainWindow).OfType(Of TreeView).Single().Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Dim shp As IFeatureClass = DirectCast(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(IO.Path.GetDirectoryName(sFile), 0), IFeatureWorkspace).OpenFeatureClass(sName)
        Assert.Equal({"Double", "Integer", "Integer"}, {"SHAPE_Leng", "POP", "DX_DEV"}.Select(Function(n) shp.Fields.Field(shp.FindField(n)).Type.ToString().Replace("esriFieldType", "")))
        Dim rows As New List(Of String), cursor As IFeatureCursor = shp.Search(Nothing, False), f As IFeature = cursor.NextFeature
        Do Until f Is Nothing
            rows.Add(String.Join(":", {"DIST_ID", "SHAPE_Leng", "POP", "DX_DEV"}.Select(Function(n) f.Value(shp.FindField(n)))))
            f = cursor.NextFeature
        Loop
        Assert.Equal({"1:6:300:-200", "2:4:300:-200", "0:4:400:-100"}, rows)
    End Sub

    ' An exported plan, imported after the districts changed, gives back the same assignments and polygons; the report follows.
    <Fact>
    Public Sub ExportThenImportGivesBackTheSameDistricts()
        Assign(2, 1, 1, 0)
        Dim before As String = Districts()
        Dim sFile As String = TempFile()
        Export(sFile)
        Assign(1, 1, 1, 1)
        Assert.Equal({"1  D1  1000  500"}, Rows(Report(TempFile())))
        Import(sFile)
        Assert.Equal(before, Districts())
        Assert.Equal("T1=2 T2=1 T3=1 T4=0 | 0:3-4 1:1-3 2:0-1", before)
    End Sub
End Class
