// Stand-in for the host API namespace ESRI.ArcGIS.Catalog (catalog objects and filters).
namespace ESRI.ArcGIS.Catalog
{
    public interface IGxObject { string FullName { get; } }

    public interface IGxObjectFilter { }

    public class GxFilterShapefilesClass : IGxObjectFilter
    {
    }
}
