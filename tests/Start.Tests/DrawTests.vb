Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports NetTopologySuite.IO.Esri
Imports Xunit

Public Class DrawTests
    ' The tools (J11, J15) rest on this: the map view draws each unit through the layer's renderer where a click, turned into a map point by the display transformation, selects it.
    <Fact>
    Public Sub AClickOnTheUnitDrawnAtAPointSelectsThatUnit()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "DrawTests")
        IO.Directory.CreateDirectory(dir)
        Using w = Shapefile.OpenWrite(IO.Path.Combine(dir, "units.shp"), New Shapefiles.Writers.ShapefileWriterOptions(ShapeType.Polygon, Dbf.Fields.DbfField.Create("ID", GetType(Integer))))
            For i = 0 To 3
                w.Geometry = New NetTopologySuite.Geometries.GeometryFactory().ToGeometry(New NetTopologySuite.Geometries.Envelope(100 + 10 * (i Mod 2), 110 + 10 * (i Mod 2), 50 + 10 * (i \ 2), 60 + 10 * (i \ 2)))
                w.Fields(0).Value = i
                w.Write()
            Next
        End Using
        Dim app As New ESRI.ArcGIS.Framework.Application()
        Dim form As New HostStandIn.MainForm(app)
        app.MainWindow = form
        form.Show()
        Dim doc As IMxDocument = app.Document
        Dim layer As New FeatureLayer With {.FeatureClass = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(dir, 0), IFeatureWorkspace).OpenFeatureClass("units")}
        Dim renderer As IUniqueValueRenderer = New UniqueValueRenderer
        renderer.FieldCount = 1
        renderer.Field(0) = "ID"
        For i = 0 To 3
            renderer.AddValue(CStr(i), "", New SimpleFillSymbol With {.Color = New RgbColor With {.Red = 50 + 60 * i}})
        Next
        layer.Renderer = renderer
        doc.FocusMap.AddLayer(layer)
        doc.ActiveView.Extent = layer.AreaOfInterest
        Dim view = form.Controls.OfType(Of SplitContainer)().Single().Panel2.Controls(0)
        Dim shot As New Bitmap(view.Width, view.Height)
        view.DrawToBitmap(shot, New Rectangle(0, 0, view.Width, view.Height))

        For i = 0 To 3
            Dim x, y As Integer
            doc.ActiveView.ScreenDisplay.DisplayTransformation.FromMapPoint(New ESRI.ArcGIS.Geometry.Point With {.X = 105 + 10 * (i Mod 2), .Y = 55 + 10 * (i \ 2)}, x, y)
            Assert.Equal(50 + 60 * i, CInt(shot.GetPixel(x, y).R))
            layer.SelectFeatures(New SpatialFilter With {.Geometry = doc.ActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(x, y)}, esriSelectionResultEnum.esriSelectionResultNew, False)
            Dim cursor As ICursor = Nothing
            layer.SelectionSet.Search(Nothing, False, cursor)
            Dim row = cursor.NextRow()
            Assert.Equal(i, CInt(row.Value(row.Fields.FindField("ID"))))
        Next
        form.Close()
    End Sub
End Class
