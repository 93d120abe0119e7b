// Stand-in for the host API namespace ESRI.ArcGIS.DataManagementTools.

namespace ESRI.ArcGIS.DataManagementTools
{
    public class Dissolve { }
    public class PackageLayer { }
    public class SharePackage { }
}
