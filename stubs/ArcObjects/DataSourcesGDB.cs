// Stand-in for the host API namespace ESRI.ArcGIS.DataSourcesGDB.

namespace ESRI.ArcGIS.DataSourcesGDB
{
    public class AccessWorkspaceFactory { }
    public class FileGDBScratchWorkspaceFactory { }
    public class InMemoryWorkspaceFactory { }
    public class SdeWorkspaceFactory { }
}
