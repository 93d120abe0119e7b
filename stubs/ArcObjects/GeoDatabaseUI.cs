// Stand-in for the host API namespace ESRI.ArcGIS.GeoDatabaseUI.

namespace ESRI.ArcGIS.GeoDatabaseUI
{
    public interface ITableView2 { }
}
