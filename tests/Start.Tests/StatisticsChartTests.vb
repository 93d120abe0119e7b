Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports Xunit

Public Class StatisticsChartTests
    ' The Statistics Window command shows the statistics panel; its current tab holds the sums of DX_STATS_CURR_1.
    <Fact>
    Public Sub StatisticsWindowShowsTheDistrictSums()
        Dim app As Application = TestPlan.OpenNewPlan(6, 1, 3)

        DirectCast(app.GetCommand(GetType(esriDistGenDW.cmdStatistics)), ICommand).OnClick()

        Dim win = app.DockableWindows.Single(Function(w) TypeOf w.Def Is esriDistGenDW.DockWinStatistics)
        Assert.True(win.IsVisible())
        Dim tabs As TabControl = win.Window.Controls.Find("vsIndexTabPlanStats", True).Single()
        Assert.Equal({"Current Statistics", "Proposed Statistics", "Assign Statistics"}, tabs.TabPages.Cast(Of TabPage).Select(Function(p) p.Text))
        Assert.Equal({"Unassigned|2100"}, Rows(win, "lvCurrentStat"))
    End Sub

    ' The Chart Window command shows the chart window; its picture is the chart drawn from the current statistics.
    <Fact>
    Public Sub ChartWindowShowsTheChartOfTheCurrentStatistics()
        Dim app As Application = TestPlan.OpenNewPlan(6, 1, 3)

        DirectCast(app.GetCommand(GetType(esriDistGenDW.cmdChart)), ICommand).OnClick()

        Dim win = app.DockableWindows.Single(Function(w) TypeOf w.Def Is esriDistGenDW.DockWinChart)
        Assert.True(win.IsVisible())
        Assert.True(SamePicture(ChartPicture(win), DrawnChart(app, "bar:horizontal")))
        ' The layout reads the chart from the temporary folder's chart.bmp.
        Assert.True(SamePicture(ChartPicture(win), New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(IO.Path.GetTempPath() & "chart.bmp")))))
    End Sub

    ' A changed plan table and the statistics refresh the code does: the sums of all three tabs and the chart follow.
    <Fact>
    Public Sub StatisticsAndChartFollowThePlanTable()
        Dim app As Application = TestPlan.OpenNewPlan(6, 1, 3)
        DirectCast(app.GetCommand(GetType(esriDistGenDW.cmdStatistics)), ICommand).OnClick()
        DirectCast(app.GetCommand(GetType(esriDistGenDW.cmdChart)), ICommand).OnClick()
        Dim ext As pelvaVan.IDxExtension = app.FindExtensionByName("Generic Districting Extension")
        Dim win = app.DockableWindows.Single(Function(w) TypeOf w.Def Is esriDistGenDW.DockWinStatistics)

        SetPlanRows(app, "GEOID IN ('T1', 'T2')", "DIST_ID", 1, "District 1")
        SetPlanRows(app, "GEOID = 'T3'", "DIST_ID", 2, "District 2")
        ext.PlanStatistics.PopulateAllStatsForm()

        Assert.Equal({"Unassigned|1500", "District 1|300", "District 2|300"}, Rows(win, "lvCurrentStat"))
        Dim chart = app.DockableWindows.Single(Function(w) TypeOf w.Def Is esriDistGenDW.DockWinChart)
        Assert.True(SamePicture(ChartPicture(chart), DrawnChart(app, "bar:horizontal")))

        ' A proposal for T4 and T5 (selected) as the preview writes it, loaded the way the preview reloads the tabs.
        SetPlanRows(app, "GEOID IN ('T4', 'T5')", "PROP_ID", 3, "District 3")
        Dim ws As IFeatureWorkspace = New elneVo.DxAdmin_ado().GetDxWorkspace(DirectCast(ext.Plan, esriDistGenPlan.IPlanProperties).PlanWorkspacePath)
        Dim sel As ITable = ws.OpenTable("DX_SelectedFeatures_1")
        For Each sKey In {"T4", "T5"}
            Dim row As IRow = sel.CreateRow() : row.Value(sel.FindField("GEOID")) = sKey : row.Store()
        Next
        pelvaVan.frmPlanStatistics.GetInstance.LoadStatisticsForTabIndex(1)

        Assert.Equal({"Unassigned|1200", "District 3|900"}, Rows(win, "lvProposedStat"))
        Assert.Equal({"District 3|900"}, Rows(win, "lvAssignmentStat"))
    End Sub

    ' The chart properties dialog: the chart type chosen in its tree and applied is the chart drawn, also when the window
    ' redraws it later; back to Horizontal Bar, the first chart again.
    <Fact>
    Public Sub ChartPropertiesChoiceChangesTheChart()
        Dim app As Application = TestPlan.OpenNewPlan(6, 1, 3)
        Dim cmd As ICommand = app.GetCommand(GetType(esriDistGenDW.cmdChart))
        cmd.OnClick()
        Dim win = app.DockableWindows.Single(Function(w) TypeOf w.Def Is esriDistGenDW.DockWinChart)
        Dim before As New Bitmap(ChartPicture(win))
        Dim control As esriDistGenDW.ChartControl = win.Window.Controls.Find("ccChartView", True).Single()

        ' Opened as the chart control opens it, with a graph set as its first chart's.
        Dim graph As IDataGraphT = FirstChart(app, "bar:horizontal")
        Dim dlg = New esriDistGenDW.frmChartProperties(control, "bar:horizontal", "Current Statistics", "ValueField", ChartTable(app), IO.Path.GetTempPath() & "chart.bmp")
        dlg.DataGraphT = graph : dlg.SeriesProps = graph.AddSeries("bar:horizontal") : dlg.BarSeriesProperties = dlg.SeriesProps
        dlg.SeriesProps.ColorPalette = "Classic" : dlg.BarSeriesProperties.BarSize = 90
        dlg.Show()
        Dim tree As TreeView = dlg.Controls.Find("tvChartTypes", True).Single()
        Dim apply As Button = dlg.Controls.Find("btnApply", True).Single()
        Dim choose = Sub(sText As String) tree.SelectedNode = tree.Nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(n.Nodes.Cast(Of TreeNode))).Single(Function(n) n.Text = sText)

        choose("Pie") : apply.PerformClick()
        Assert.Equal(9S, control.ChartType)
        Dim pie As New Bitmap(ChartPicture(win))
        Assert.False(SamePicture(pie, before))
        cmd.OnClick() : cmd.OnClick()
        Assert.True(SamePicture(ChartPicture(win), pie))

        choose("Horizontal Bar") : apply.PerformClick()
        dlg.Close()
        Assert.Equal(0S, control.ChartType)
        Assert.True(SamePicture(ChartPicture(win), before))
    End Sub

    Private Shared Function Rows(ByVal win As DockableWindow, ByVal sList As String) As String()
        Dim lv As ListView = win.Window.Controls.Find(sList, True).Single()
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text & "|" & i.SubItems(2).Text).ToArray()
    End Function

    Private Shared Function ChartPicture(ByVal win As DockableWindow) As Image
        Return DirectCast(win.Window.Controls.Find("pbChart", True).Single(), PictureBox).Image
    End Function

    Private Shared Function ChartTable(ByVal app As Application) As ITable
        Dim ext As pelvaVan.IDxExtension = app.FindExtensionByName("Generic Districting Extension")
        Return ext.PlanStatistics.TabStatisticsAsTable("Current Statistics")
    End Function

    ' The chart as the chart control first draws it, from the current statistics table.
    Private Shared Function DrawnChart(ByVal app As Application, ByVal sSeries As String) As Image
        Dim sFile As String = IO.Path.GetTempFileName()
        FirstChart(app, sSeries).ExportToFile(sFile)
        Return New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(sFile)))
    End Function

    Private Shared Function FirstChart(ByVal app As Application, ByVal sSeries As String) As IDataGraphT
        FirstChart = New ESRI.ArcGIS.CartoUI.DataGraphTClass()
        Dim graph As IDataGraphT = FirstChart
        graph.GeneralProperties.Title = "Current Statistics"
        graph.LegendProperties.Visible = False
        Dim series = graph.AddSeries(sSeries)
        series.SourceData = ChartTable(app)
        series.SetField(1, "ValueField") : series.LabelField = "NameField"
        series.ColorType = esriGraphColorType.esriGraphColorByCategory : series.ColorPalette = "Classic" : series.Marks = False
        DirectCast(series, IBarSeriesProperties).BarSize = 90
    End Function

    Private Shared Function SamePicture(ByVal a As Image, ByVal b As Image) As Boolean
        Dim x As New Bitmap(a), y As New Bitmap(b)
        If x.Size <> y.Size Then Return False
        For i As Integer = 0 To x.Width - 1 Step 3
            For j As Integer = 0 To x.Height - 1 Step 3
                If x.GetPixel(i, j).ToArgb() <> y.GetPixel(i, j).ToArgb() Then Return False
            Next
        Next
        Return True
    End Function

    ' Sets a district field (and its name field) of the plan table's rows matching the where clause, through the map's plan table.
    Private Shared Sub SetPlanRows(ByVal app As Application, ByVal sWhere As String, ByVal sField As String, ByVal nID As Integer, ByVal sName As String)
        Dim tables As IStandaloneTableCollection = DirectCast(app.Document, IMxDocument).FocusMap
        Dim table As ITable = Enumerable.Range(0, tables.StandaloneTableCount).Select(Function(i) tables.StandaloneTable(i)).Single(Function(t) t.Name = "DX_PLAN_1").Table
        Dim cursor As ICursor = table.Update(New QueryFilter With {.WhereClause = sWhere}, False)
        Dim row As IRow = cursor.NextRow()
        While row IsNot Nothing
            row.Value(table.FindField(sField)) = nID
            row.Value(table.FindField(sField.Replace("_ID", "_NAME"))) = sName
            cursor.UpdateRow(row)
            row = cursor.NextRow()
        End While
    End Sub
End Class
