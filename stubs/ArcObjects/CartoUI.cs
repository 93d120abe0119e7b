// Stand-in for the host API namespace ESRI.ArcGIS.CartoUI.

namespace ESRI.ArcGIS.CartoUI
{
    public class DataGraphTClass { }
    public interface IHistogram { }
    public interface IRendererPropertyPage { }
    public class TableHistogram { }
}
