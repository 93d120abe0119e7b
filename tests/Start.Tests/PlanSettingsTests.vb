Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports Xunit

''' <summary>
''' Every test opens its own plan with TestPlan.OpenNewPlan and drives one dialog through Run. The
''' tests on OpenNewPlan(3, 2, 2) expect an optimal value of 1050 before any change, which is the
''' 2100 total split over two districts.
''' </summary>
Public Class PlanSettingsTests
    ' Clicks the command while a timer drives the dialog it shows (named by its caption), after the tick; message boxes are closed and their texts given back.
    Private Shared Function Run(ByVal command As ICommand, ByVal sCaption As String, ByVal act As Action(Of Func(Of String, Control))) As List(Of String)
        ' Message box texts are collected in the order the boxes show. Callers compare the whole
        ' list, so any extra box makes the test fail.
        Dim messages As New List(Of String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' A form is taken only once it is visible and still untagged.
                                   ' Tagging it "seen" keeps later ticks from handling the same
                                   ' dialog or box again while it stays open.
                                   For Each form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Tag Is Nothing).ToList()
                                       form.Tag = "seen"
                                       If form.GetType().Name = "MessageBoxForm" Then
                                           ' The text comes from the non-public instance field
                                           ' msgbox_text by reflection. If the form type had no
                                           ' such field, GetField would give Nothing and GetValue
                                           ' would throw.
                                           messages.Add(CStr(form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)))
                                           ' Closing the box hands control back to the dialog code
                                           ' that showed it, so a click in act can finish.
                                           form.Close()
                                       ElseIf form.Text = sCaption Then
                                           Dim f = form
                                           ' BeginInvoke runs act after this Tick handler returns.
                                           ' Clicks that open message boxes or close the dialog
                                           ' then run from the message loop and not inside the
                                           ' loop over OpenForms. The lookup given to act uses
                                           ' Single, so a missing or repeated control name throws.
                                           f.BeginInvoke(Sub() act(Function(name) f.Controls.Find(name, True).Single()))
                                       End If
                                   Next
                               End Sub
        timer.Start()
        command.OnClick()
        ' Boxes that show after OnClick has returned are not collected.
        timer.Stop()
        Return messages
    End Function

    Private Shared Sub Click(ByVal c As Control)
        ' Throws if the named control is not a Button.
        DirectCast(c, Button).PerformClick()
    End Sub

    Private Shared Function PlanLayer(ByVal app As Application) As IGeoFeatureLayer
        ' The plan layer is taken to be the first layer of the focus map.
        Return DirectCast(DirectCast(app.Document, IMxDocument).FocusMap.Layer(0), IGeoFeatureLayer)
    End Function

    ' Plan Properties sets a new optimal value; the statistics queries and the statistics window follow, and the caption shows it.
    <Fact>
    Public Sub PlanPropertiesChangesTheIdealPopulationAndTheStatisticsFollow()
        Dim app As Application = TestPlan.OpenNewPlan(3, 2, 2)
        Dim ext As pelvaVan.IDxExtension = app.FindExtensionByName("Generic Districting Extension")

        ' An accepted value shows no message box, so the list must be empty.
        Assert.Empty(Run(app.GetCommand(GetType(zallaRa.PlanProperties)), "Plan Properties", Sub(c)
                                                                                               c("txtIdealPop").Text = "1000"
                                                                                               Click(c("cmdOK"))
                                                                                           End Sub))

        Assert.Equal(1000.0, CDbl(DirectCast(ext.Plan, esriDistGenPlan.IPlanProperties).IdealPop))
        Dim lv As ListView = pelvaVan.frmPlanStatistics.GetInstance.Controls.Find("lvCurrentStat", True)(0)
        ' SubItems 1 to 3 are name, sum and deviation. The Unassigned row holds the whole 2100,
        ' and 2100 - 1000 = 1100 is its deviation against the new optimal value.
        Assert.Equal({"Unassigned", "2100", "1100"}, {lv.Items(0).SubItems(1).Text, lv.Items(0).SubItems(2).Text, lv.Items(0).SubItems(3).Text})
        ' The caption must end with the new value, not the 1050 it had before.
        Assert.EndsWith("(Optimal Value: 1000)", app.Caption)
    End Sub

    ' The optimal value must be given, above zero and at most twice the total over the districts (2100 / 2 here); a refused value leaves the plan as it was.
    <Theory>
    <InlineData("", "Invalid optimal value.", 1050)>
    <InlineData("0", "Invalid optimal value (Optimal value must be a positive non-zero value).", 1050)>
    <InlineData("2101", "Optimal value is too large. It more than doubles the estimated value.", 1050)>
    <InlineData("2100", Nothing, 2100)>
    Public Sub TheOptimalValueIsCheckedAgainstZeroAndTwiceTheEstimate(ByVal sValue As String, ByVal sMessage As String, ByVal dIdeal As Double)
        Dim app As Application = TestPlan.OpenNewPlan(3, 2, 2)
        Dim plan As esriDistGenPlan.IPlanProperties = DirectCast(app.FindExtensionByName("Generic Districting Extension"), pelvaVan.IDxExtension).Plan

        Dim messages = Run(app.GetCommand(GetType(zallaRa.PlanProperties)), "Plan Properties", Sub(c)
                                                                                                   c("txtIdealPop").Text = sValue
                                                                                                   Click(c("cmdOK"))
                                                                                                   ' A refused value leaves the dialog open behind its
                                                                                                   ' message box, so Cancel closes it. An accepted
                                                                                                   ' value has already closed the form with OK, and
                                                                                                   ' Cancel is not clicked.
                                                                                                   If c("cmdCancel").FindForm().Visible Then Click(c("cmdCancel"))
                                                                                               End Sub)

        ' A Nothing message stands for no box at all, so the expected list is empty.
        Assert.Equal(If(sMessage Is Nothing, {}, {sMessage}), messages)
        ' The limit is twice the estimate, 2 × 1050 = 2100. So 2100 is accepted and becomes the
        ' optimal value, while 2101, 0 and an empty box leave 1050.
        Assert.Equal(dIdeal, CDbl(plan.IdealPop))
    End Sub

    ' Apply refuses an optimal value above twice the estimate as OK does, and leaves the plan as it was.
    <Fact>
    Public Sub ApplyRefusesAnOptimalValueAboveTwiceTheEstimate()
        Dim app As Application = TestPlan.OpenNewPlan(3, 2, 2)
        Dim plan As esriDistGenPlan.IPlanProperties = DirectCast(app.FindExtensionByName("Generic Districting Extension"), pelvaVan.IDxExtension).Plan

        Dim messages = Run(app.GetCommand(GetType(zallaRa.PlanProperties)), "Plan Properties", Sub(c)
                                                                                                   c("txtIdealPop").Text = "2101"
                                                                                                   Click(c("cmdApply"))
                                                                                                   ' Cancel closes the dialog after the refused Apply
                                                                                                   ' without storing anything.
                                                                                                   Click(c("cmdCancel"))
                                                                                               End Sub)

        Assert.Equal({"Optimal value is too large. It more than doubles the estimated value."}, messages)
        ' After the refused Apply and the Cancel, IdealPop still holds the 1050 the plan started
        ' with.
        Assert.Equal(1050.0, CDbl(plan.IdealPop))
    End Sub

    ' Preferences: assigning at once forces the immediate statistics preview, and both reach the extension.
    <Fact>
    Public Sub PreferencesSetAutoAssignAndWithItAutoPreview()
        Dim app As Application = TestPlan.OpenNewPlan(2, 1, 2)
        Dim props As pelvaVan.IDxProperties = app.FindExtensionByName("Generic Districting Extension")
        ' AutoPreview starts False, so its True at the end can only come from the dialog forcing
        ' it along with AutoAssign.
        props.AutoPreview = False

        Assert.Empty(Run(app.GetCommand(GetType(zallaRa.DistrictOptions)), "Preferences", Sub(c)
                                                                                               ' The radio button is checked directly; no click
                                                                                               ' event is raised.
                                                                                               DirectCast(c("optAssignTrue"), RadioButton).Checked = True
                                                                                               Click(c("cmdOk"))
                                                                                           End Sub))

        Assert.True(props.AutoAssign)
        Assert.True(props.AutoPreview)
    End Sub

    ' Symbology: a cross-hatched multi-colour fill reaches the plan layer's renderer, each district in its style colour.
    <Fact>
    Public Sub SymbologyGivesThePlanLayerCrossHatchedDistrictFills()
        Dim app As Application = TestPlan.OpenNewPlan(2, 1, 2)

        Assert.Empty(Run(app.GetCommand(GetType(zallaRa.SymbologyPlan)), "District Symbology", Sub(c)
                                                                                                    DirectCast(c("optSolidFill"), RadioButton).Checked = True
                                                                                                    ' Index 5 of the fill type list is the entry the
                                                                                                    ' test expects to give esriSFSCross.
                                                                                                    DirectCast(c("cboFillType"), ComboBox).SelectedIndex = 5
                                                                                                    Click(c("cmdOk"))
                                                                                                End Sub))

        Dim legend As ILegendGroup = DirectCast(PlanLayer(app).Renderer, ILegendInfo).LegendGroup(0)
        ' Class 1 of the first legend group is the class checked here; its colour is compared with
        ' the expected style colour.
        Dim fill As ISimpleFillSymbol = legend.Class(1).Symbol
        Assert.Equal(esriSimpleFillStyle.esriSFSCross, fill.Style)
        Dim color As IRgbColor = fill.Color
        Assert.Equal({141, 211, 199}, {color.Red, color.Green, color.Blue})
    End Sub

    ' The District Colors page of the layer's properties gives a district a new colour and name: legend, plan colours, plan table.
    <Fact>
    Public Sub DistrictColorsPageRecoloursAndRenamesADistrict()
        Dim app As Application = TestPlan.OpenNewPlan(2, 1, 2)
        Dim ext As pelvaVan.IDxExtension = app.FindExtensionByName("Generic Districting Extension")
        Dim plan As esriDistGenPlan.IPlanProperties = ext.Plan
        Dim table As ITable = DirectCast(ext.Workspace, IFeatureWorkspace).OpenTable(plan.PlanTable)
        Dim unit As IRow = table.Search(New QueryFilter With {.WhereClause = "GEOID = 'T1'"}, False).NextRow()
        ' T1 is put in district 1 first, so the renaming of D1 below has a unit row in the plan
        ' table to reach.
        unit.Value(unit.Fields.FindField("DIST_ID")) = 1
        unit.Store()

        ' Using disposes the dialog once Apply has run.
        Using dialog As New HostStandIn.LayerProperties(app, PlanLayer(app))
            Dim grid As DataGridView = dialog.Controls.Find("msGrid", True).Single()
            ' Grid rows 1 to 3 hold Unassigned, D1 and D2 in column 2; row 0 is not read.
            Assert.Equal({"Unassigned", "D1", "D2"}, Enumerable.Range(1, 3).Select(Function(r) CStr(grid.Rows(r).Cells(2).Value)))
            ' Row 2 is D1; its colour is set through the back colour of cell 0.
            grid.Rows(2).Cells(0).Style.BackColor = Drawing.Color.FromArgb(255, 0, 0)
            grid.Rows(2).Cells(2).Value = "North"
            ' Apply writes the changes while the dialog stays open.
            dialog.Apply()
        End Using

        ' The new colour is checked on the outline of the fill symbol of legend class 1.
        Dim line As ILineSymbol = DirectCast(DirectCast(PlanLayer(app).Renderer, ILegendInfo).LegendGroup(0).Class(1).Symbol, ISimpleFillSymbol).Outline
        Assert.Equal({255, 0}, {DirectCast(line.Color, IRgbColor).Red, DirectCast(line.Color, IRgbColor).Green})
        Dim colors As New Xml.XmlDocument
        colors.LoadXml(plan.ColorsXML)
        ' The plan's colour XML must hold the new red under the id of district 1.
        Assert.Equal("255", colors.SelectSingleNode("symbolcolors/color[@id='1']/@red").Value)
        unit = table.Search(New QueryFilter With {.WhereClause = "GEOID = 'T1'"}, False).NextRow()
        ' T1 is read again from the table, so the name comes from the stored row and not from the
        ' copy read before.
        Assert.Equal("North", unit.Value(unit.Fields.FindField("DIST_NAME")))
    End Sub
End Class
