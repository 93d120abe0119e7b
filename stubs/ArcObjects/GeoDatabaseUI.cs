// Stand-in for the host API namespace ESRI.ArcGIS.GeoDatabaseUI (the table view).
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.GeoDatabaseUI
{
    public interface ITableView2
    {
        ITable Table { get; set; }
        void Show(int hWndParent, tagRECT rect, bool Visible);
    }

    public class TableView : ITableView2
    {
        public ITable Table { get; set; }

        public void Show(int hWndParent, tagRECT rect, bool Visible) { }
    }
}
