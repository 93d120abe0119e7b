Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports Xunit

Public Class StartTests
    ' The host stand-in starts as its Main does; the extension runs and the Districting bar and menus hold the real commands.
    <Fact>
    Public Sub HostStartsTheExtensionAndBuildsTheDistrictingBarAndMenu()
        Dim app As Application = TestPlan.StartHost()

        Assert.IsType(Of pelvaVan.DxExtension)(app.FindExtensionByName("Generic Districting Extension"))
        Dim bars = DirectCast(app.Document, ESRI.ArcGIS.ArcMapUI.MxDocument).Bars.Bars
        ' Single fails if the Districting toolbar is missing or appears more than once.
        Dim toolbar = bars.Single(Function(b) TypeOf b.Def Is zallaRa.DxToolbar)
        ' Assert.Equal compares the two sequences item by item, so the commands must appear in
        ' exactly this order.
        Assert.Equal({GetType(zallaRa.DistrictingMenu), GetType(zallaRa.DistrictComboBox), GetType(evraRen.SelectionToolMenu),
                      GetType(zallaRa.LockPlanGeography), GetType(ESRI.ArcGIS.ArcMapUI.ZoomToSelectedCommand), GetType(zallaRa.DistZoomUnassign), GetType(zallaRa.Undo), GetType(zallaRa.Redo),
                      GetType(zallaRa.cmdReport), GetType(zallaRa.cmdLayout), GetType(esriDistGenDW.cmdChart), GetType(esriDistGenDW.cmdStatistics)},
                     toolbar.Items.Select(Function(i) i.Command.GetType()))
        Dim menu = bars.Single(Function(b) TypeOf b.Def Is zallaRa.DistrictingMenu)
        ' Tool controls are left out. Every other item's text must be its menu's caption;
        ' otherwise the command's caption, or its tooltip when the caption is null or empty.
        For Each item In toolbar.Items.Concat(menu.Items).Where(Function(i) Not TypeOf i.Command Is IToolControl)
            Dim command = TryCast(item.Command, ICommand)
            Assert.Equal(If(TryCast(item.Command, IMenuDef)?.Caption, If(String.IsNullOrEmpty(command.Caption), command.Tooltip, command.Caption)), item.UI.Text)
        Next

        ' The Districting Admin submenu must appear once. Its item texts, in order, must equal the
        ' captions of newly created admin commands.
        Dim admin = menu.Strip.Items.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = "Districting Admin")
        Dim adminCommands = {GetType(esriDistGenPF.OpenPlan), GetType(esriDistGenPF.CCreateNewPlan), GetType(esriDistGenPF.CreateDXWorkspace),
                             GetType(esriDistGenPF.AddSG), GetType(esriDistGenPF.AddSA), GetType(esriDistGenPF.RemoveSG), GetType(esriDistGenPF.RemoveSA)}
        Assert.Equal(adminCommands.Select(Function(t) DirectCast(Activator.CreateInstance(t), ICommand).Caption),
                     admin.DropDownItems.OfType(Of ToolStripMenuItem).Select(Function(m) m.Text))
        ' The Plan Geography submenu only has to be present; its items are not checked.
        Assert.Contains(menu.Strip.Items.OfType(Of ToolStripMenuItem), Function(m) m.Text = "Plan Geography")
    End Sub
End Class
