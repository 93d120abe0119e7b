Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports Xunit

Public Class PublicClassesTests
    ' J31: the Locator tool's dialog, given a unit's key, zooms the map to that unit (T5, the square (1,1)-(2,2)), widened to the window.
    <Fact>
    Public Sub LocatorToolZoomsToTheUnitWhoseKeyIsTyped()
        Dim app As Application = TestPlan.OpenNewPlan(3, 2, 2)
        Dim locate As ICommand = app.GetCommand(GetType(zallaRa.Locate))
        Assert.True(locate.Enabled)
        Dim drive As EventHandler = Sub()
                                        Dim dialog As Form = System.Windows.Forms.Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) f.Text = "Locator Tool")
                                        If dialog Is Nothing Then Return
                                        RemoveHandler System.Windows.Forms.Application.Idle, drive
                                        dialog.Controls.Find("txtUnit", True)(0).Text = "T5"
                                        DirectCast(dialog.Controls.Find("cmdLocate", True)(0), Button).PerformClick()
                                        dialog.Close()
                                    End Sub
        AddHandler System.Windows.Forms.Application.Idle, drive
        locate.OnClick()

        Dim extent = DirectCast(app.Document, IMxDocument).ActiveView.Extent
        Assert.Equal({1.5, 1.0, 2.0}, {Math.Round((extent.XMin + extent.XMax) / 2, 9), extent.YMin, extent.YMax})
    End Sub
End Class
