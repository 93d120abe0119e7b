Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Xunit

' Editing jobs on a 5 x 4 plan with 3 districts: units T1..T20 (T1 at the bottom left, T6 above it), POP 100 x n.
Public Class EditTests
    Implements IDisposable
    Private m_app As Application
    Private m_ext As pelvaVan.IDxExtension
    Private ReadOnly m_boxes As New List(Of String)
    Private WithEvents m_timer As New Timer With {.Interval = 200, .Enabled = True}

    ' A message box (the parts report their errors in one) is closed and fails the test instead of blocking it.
    Private Sub CloseMessageBoxes() Handles m_timer.Tick
        For Each box In System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            m_boxes.Add(box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
            box.Close()
        Next
    End Sub

    Public Sub New()
        OpenPlan(5, 4)
    End Sub

    Private Sub OpenPlan(ByVal iColumns As Integer, ByVal iRows As Integer)
        m_app = TestPlan.OpenNewPlan(iColumns, iRows, 3)
        m_ext = m_app.FindExtensionByName("Generic Districting Extension")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Dispose()
        Assert.Empty(m_boxes)
    End Sub

    Private Sub Click(Of T)()
        Dim command As ESRI.ArcGIS.SystemUI.ICommand = m_app.GetCommand(GetType(T))
        Assert.True(command.Enabled, GetType(T).Name & " is disabled")
        command.OnClick()
    End Sub

    ' Picks the district in the bar's combo box, as the user does.
    Private Sub PickDistrict(ByVal iDistrict As Integer)
        Dim command As ESRI.ArcGIS.SystemUI.ICommand = m_app.GetCommand(GetType(zallaRa.DistrictComboBox))
        Assert.True(command.Enabled)
        DirectCast(m_app.MainWindow.Controls.Find("cboDistrict", True).Single(), ComboBox).SelectedIndex = iDistrict
    End Sub

    ' Selects units in the census layer and hands the selection on as the selection tools do (statistics, auto preview).
    Private Sub SelectUnits(ByVal ParamArray units() As String)
        Dim layer As IFeatureSelection = m_ext.Plan.SourceGeography
        layer.SelectFeatures(New QueryFilter With {.WhereClause = "tracts.GEOID IN ('" & String.Join("','", units) & "')"}, esriSelectionResultEnum.esriSelectionResultNew, False)
        Dim props As pelvaVan.IDxProperties = m_ext
        props.StatsUpdated = False : props.Selection = True
        DirectCast(New esriDistGenUM.ViewStatistics, esriDistGenUM.IViewStatistics).ApplyStatistics(m_app)
        If props.AutoPreview Then m_ext.PlanStatistics.PreviewSelection()
    End Sub

    Private Function Units(ByVal iDistrict As Integer) As String()
        Dim table As ITable = DirectCast(m_ext.Workspace, IFeatureWorkspace).OpenTable("DX_PLAN_1")
        Dim cursor As ICursor = table.Search(New QueryFilter With {.WhereClause = "DIST_ID = " & iDistrict}, False)
        Dim list As New List(Of String)
        Dim row As IRow = cursor.NextRow
        Do Until row Is Nothing
            list.Add(CStr(row.Value(0))) : row = cursor.NextRow
        Loop
        Return list.OrderBy(Function(s) CInt(s.Substring(1))).ToArray()
    End Function

    Private Function Shape(ByVal sClass As String, ByVal sWhere As String) As ITopologicalOperator
        Dim cursor As IFeatureCursor = DirectCast(m_ext.Workspace, IFeatureWorkspace).OpenFeatureClass(sClass).Search(New QueryFilter With {.WhereClause = sWhere}, False)
        Dim bag As New GeometryBag
        Dim feature As IFeature = cursor.NextFeature
        Do Until feature Is Nothing
            bag.AddGeometry(feature.Shape) : feature = cursor.NextFeature
        Loop
        Shape = New Polygon
        Shape.ConstructUnion(bag)
    End Function

    ' The rule assignment rests on: each district's polygon in the plan geography is the union of its units in the plan table.
    Private Sub AssertGeographyFollowsPlanTable()
        For i As Integer = 0 To 3
            Dim units As IGeometry = Shape("tracts", "GEOID IN ('" & String.Join("','", Me.Units(i)) & "')")
            Dim district As ITopologicalOperator = Shape("DX_GEOG_1", "DIST_ID = " & i)
            Assert.True(district.SymmetricDifference(units).IsEmpty, "district " & i)
        Next
    End Sub

    Private Function Populations(ByVal sList As String) As String()
        Dim lv As ListView = pelvaVan.frmPlanStatistics.GetInstance.Controls.Find(sList, True)(0)
        Return lv.Items.Cast(Of ListViewItem).Select(Function(it) it.SubItems(1).Text & "=" & it.SubItems(2).Text).ToArray()
    End Function

    ' The combo box lists the districts under the plan's caption and makes the picked one current.
    <Fact>
    Public Sub ComboBoxMakesThePickedDistrictCurrent()
        PickDistrict(2)
        Dim combo As ComboBox = m_app.MainWindow.Controls.Find("cboDistrict", True).Single()
        Assert.Equal({"Unassigned", "D1", "D2", "D3"}, combo.Items.Cast(Of String).ToArray())
        Assert.Equal(" District: ", m_app.MainWindow.Controls.Find("lblCaption", True).Single().Text)
        Assert.Equal(2, m_ext.Plan.CurrentDistrictNumber)
        Assert.Equal("D2", DirectCast(m_ext.Plan, esriDistGenPlan.IPlanProperties).CurrentDistrictName)
    End Sub

    ' Before any district is picked the current district is Unassigned, by name too: a selection previews and assigns as one.
    <Fact>
    Public Sub BeforeAnyDistrictIsPickedASelectionPreviewsAndAssignsAsUnassigned()
        Click(Of zallaRa.StartEditing)()
        SelectUnits("T1", "T2")
        Assert.Equal({"Unassigned=21000"}, Populations("lvProposedStat"))
        Click(Of esriDistGenUM.Assign)()
        Assert.Equal({"Unassigned=21000"}, Populations("lvCurrentStat"))
    End Sub

    ' Start Editing backs up the plan table, Save Edits keeps the edits, Stop Editing ends the session and drops the backup.
    <Fact>
    Public Sub StartSaveStopEditingKeepTheSavedAssignment()
        Dim edit As pelvaVan.IDxEdit = m_ext
        Click(Of zallaRa.StartEditing)()
        Assert.Equal(pelvaVan.esriDxEditState.esriDxStateEditing, edit.EditState)
        Assert.Equal(20, DirectCast(m_ext.Workspace, IFeatureWorkspace).OpenTable("DX_PLAN_1_BACKUP").RowCount(Nothing))
        PickDistrict(1) : SelectUnits("T1", "T2") : Click(Of esriDistGenUM.Assign)()
        Click(Of zallaRa.SaveEdits)()
        Assert.False(edit.HasEdits Or edit.HasUndo)
        Click(Of zallaRa.StopEditing)()
        Assert.Equal(pelvaVan.esriDxEditState.esriDxStateNotEditing, edit.EditState)
        Assert.False(DirectCast(m_ext.Workspace, IWorkspace2).NameExists(esriDatasetType.esriDTTable, "DX_PLAN_1_BACKUP"))
        Assert.Equal({"T1", "T2"}, Units(1))
    End Sub

    ' Assign Selection moves the selected units to the current district, in the plan table and the plan geography.
    <Fact>
    Public Sub AssignSelectionMovesTheUnitsToTheCurrentDistrict()
        Click(Of zallaRa.StartEditing)()
        PickDistrict(1) : SelectUnits("T11", "T12", "T16", "T17")
        Click(Of esriDistGenUM.Assign)()
        Assert.Equal({"T11", "T12", "T16", "T17"}, Units(1))
        Assert.Equal({"Unassigned=15400", "D1=5600"}, Populations("lvCurrentStat"))
        AssertGeographyFollowsPlanTable()
        ' With undo and redo turned off (IDxEdit.EnableUndoRedo, as the Preferences form sets it), the units are assigned all the same.
        DirectCast(m_ext, pelvaVan.IDxEdit).EnableUndoRedo = False
        PickDistrict(2) : SelectUnits("T1", "T2") : Click(Of esriDistGenUM.Assign)()
        Assert.Equal({"T1", "T2"}, Units(2))
    End Sub

    ' With automatic preview off, Preview Statistics shows the selection's populations on the proposed tab.
    <Fact>
    Public Sub PreviewStatisticsShowsTheProposedPopulations()
        DirectCast(m_ext, pelvaVan.IDxProperties).AutoPreview = False
        Click(Of zallaRa.StartEditing)()
        PickDistrict(3) : SelectUnits("T19", "T20")
        Click(Of esriDistGenUM.PreviewStatistics)()
        Assert.Equal({"Unassigned=17100", "D3=3900"}, Populations("lvProposedStat"))
        Assert.Equal(20, Units(0).Length)
    End Sub

    ' Undo takes the last assignment back and Redo makes it again, in the plan table, the geography and the statistics.
    <Fact>
    Public Sub UndoAndRedoTheLastAssignment()
        Click(Of zallaRa.StartEditing)()
        PickDistrict(1) : SelectUnits("T1", "T2") : Click(Of esriDistGenUM.Assign)()
        PickDistrict(2) : SelectUnits("T2", "T3") : Click(Of esriDistGenUM.Assign)()
        Click(Of zallaRa.Undo)()
        Assert.Equal({"T1", "T2"}, Units(1))
        Assert.Empty(Units(2))
        AssertGeographyFollowsPlanTable()
        Click(Of zallaRa.Redo)()
        Assert.Equal({"T1"}, Units(1))
        Assert.Equal({"T2", "T3"}, Units(2))
        Assert.Equal({"Unassigned=20400", "D1=100", "D2=500"}, Populations("lvCurrentStat"))
        AssertGeographyFollowsPlanTable()
    End Sub

    ' Assign Selection from 5,000 units up: the selection is dissolved by the geoprocessor into the scratch workspace, then assigned.
    <Fact>
    Public Sub AssignSelectionOfManyUnitsGoesThroughDissolve()
        OpenPlan(100, 50)
        Click(Of zallaRa.StartEditing)()
        PickDistrict(2) : SelectUnits(Enumerable.Range(1, 5000).Select(Function(i) "T" & i).ToArray())
        Click(Of esriDistGenUM.Assign)()
        Assert.Equal(5000, Units(2).Length)
        AssertGeographyFollowsPlanTable()
        Dim scratch As IWorkspace = New ESRI.ArcGIS.DataSourcesGDB.FileGDBScratchWorkspaceFactory().DefaultScratchWorkspace
        Assert.NotNull(scratch.DatasetNames(esriDatasetType.esriDTFeatureClass).Next)
    End Sub

    ' Units taken from a district around an enclave (D1 inside Unassigned) leave the enclave out of that district.
    <Fact>
    Public Sub TakingUnitsFromADistrictAroundAnEnclaveKeepsItsHole()
        Click(Of zallaRa.StartEditing)()
        PickDistrict(1) : SelectUnits("T7", "T8") : Click(Of esriDistGenUM.Assign)()
        PickDistrict(3) : SelectUnits("T10") : Click(Of esriDistGenUM.Assign)()
        PickDistrict(2) : SelectUnits("T10", "T15") : Click(Of esriDistGenUM.Assign)()
        AssertGeographyFollowsPlanTable()
    End Sub

    ' Assignments that take units from other districts, empty a district, then are undone, redone and rolled back by
    ' stopping without saving: the geography stays the union of each district's units throughout.
    <Fact>
    Public Sub GeographyStaysTheUnionOfEachDistrictsUnits()
        Dim edit As pelvaVan.IDxEdit = m_ext
        Click(Of zallaRa.StartEditing)()
        PickDistrict(1) : SelectUnits("T7", "T8", "T12", "T13") : Click(Of esriDistGenUM.Assign)()
        PickDistrict(2) : SelectUnits("T8", "T9", "T13", "T14") : Click(Of esriDistGenUM.Assign)()
        AssertGeographyFollowsPlanTable()
        PickDistrict(3) : SelectUnits("T7", "T12", "T6", "T11") : Click(Of esriDistGenUM.Assign)()
        Assert.Empty(Units(1))
        AssertGeographyFollowsPlanTable()
        Click(Of zallaRa.Undo)() : Click(Of zallaRa.Undo)()
        Assert.Equal({"T7", "T8", "T12", "T13"}, Units(1))
        AssertGeographyFollowsPlanTable()
        Click(Of zallaRa.Redo)()
        AssertGeographyFollowsPlanTable()
        edit.SaveEdits(False)
        Assert.Equal(20, Units(0).Length)
        AssertGeographyFollowsPlanTable()
    End Sub
End Class
