// Stand-in for the host API namespace ESRI.ArcGIS.Geoprocessor (the geoprocessor that runs tools).
using System;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.Geoprocessor
{
    public interface IGPProcess { }

    public class Geoprocessor
    {
        public bool AddOutputsToMap { get; set; } = true;
        public bool OverwriteOutput { get; set; }

        public void ResetEnvironments() { }

        public IGPMessages Validate(IGPProcess process, bool updateValues) { throw new NotImplementedException(); }

        public object Execute(IGPProcess process, ITrackCancel trackCancel) { throw new NotImplementedException(); }
    }
}
