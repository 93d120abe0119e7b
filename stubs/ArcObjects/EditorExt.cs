// Stand-in for the host API namespace ESRI.ArcGIS.EditorExt.

namespace ESRI.ArcGIS.EditorExt
{
    public class TableFrame { }
    public class TableFrameClass : TableFrame { }
}
