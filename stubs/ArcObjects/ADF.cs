// Stand-in for the host API helper namespace ESRI.ArcGIS.ADF.

namespace ESRI.ArcGIS.ADF
{
    public class ComReleaser { }
}
