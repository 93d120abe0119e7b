// Stand-in for the host API namespace ESRI.ArcGIS.DataSourcesFile.

namespace ESRI.ArcGIS.DataSourcesFile
{
    public class ShapefileWorkspaceFactory { }
}
