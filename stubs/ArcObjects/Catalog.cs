// Stand-in for the host API namespace ESRI.ArcGIS.Catalog.

namespace ESRI.ArcGIS.Catalog
{
    public class GxFilterShapefilesClass { }
    public interface IGxObject { }
    public interface IGxObjectFilter { }
}
