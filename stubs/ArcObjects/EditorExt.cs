// Stand-in for the host API namespace ESRI.ArcGIS.EditorExt (the layout table frame).
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.GeoDatabaseUI;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;

namespace ESRI.ArcGIS.EditorExt
{
    public class TableFrame : ITableFrame, IElement, IElementProperties
    {
        public IGeometry Geometry { get; set; }
        public string Name { get; set; }
        public string Type { get; set; } = "Table Frame";
        public ITable Table { get; set; }
        public int StartCol { get; set; }
        public int StartRow { get; set; }
        /// <summary>
        /// This view's Show draws nothing, unlike the library's table view, which displays the
        /// table.
        /// </summary>
        public ITableView2 TableView { get; } = new TableView();

        object ITableFrame.TableView { get { return TableView; } }
    }

    public class TableFrameClass : TableFrame { }
}
