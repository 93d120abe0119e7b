// Stand-in for the host API namespace ESRI.ArcGIS.Geoprocessor.

namespace ESRI.ArcGIS.Geoprocessor
{
    public class Geoprocessor { }
}
