// Stand-in for the host API namespace ESRI.ArcGIS.DataManagementTools (the geoprocessing tools the parts run).
using ESRI.ArcGIS.Geoprocessor;

namespace ESRI.ArcGIS.DataManagementTools
{
    public class Dissolve : IGPProcess
    {
        public object in_features { get; set; }
        public object out_feature_class { get; set; }
        public object multi_part { get; set; }
        public object unsplit_lines { get; set; }
    }

    public class PackageLayer : IGPProcess
    {
        public object in_layer { get; set; }
        public object output_file { get; set; }
        public object convert_data { get; set; }
        public object convert_arcsde_data { get; set; }
        public object version { get; set; }
    }

    public class SharePackage : IGPProcess
    {
        public object in_package { get; set; }
        public object username { get; set; }
        public object password { get; set; }
        public object summary { get; set; }
        public object tags { get; set; }
    }
}
