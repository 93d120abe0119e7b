// Stand-in for the host API namespace ESRI.ArcGIS.DataManagementTools (the geoprocessing tools the parts run).
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Text;
using System.Web.Script.Serialization;
using ESRI.ArcGIS.Geodatabase;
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

        // The package is a zip of the layer file (its data source pointed at commondata) and the layer's features as a shapefile in commondata.
        internal object Run(bool overwrite)
        {
            // convert_data, convert_arcsde_data and version are never read here, so the data is
            // always exported; the ArcGIS tool takes these settings into account.
            string layerFile = Workspace.FullPath((string)in_layer), output = Workspace.FullPath((string)output_file);
            // The layer file is read as plain key=value text lines, unlike real ArcGIS .lyr files,
            // which are binary and would not parse here.
            var layer = File.ReadAllLines(layerFile).Where(l => l.Contains("=")).ToDictionary(l => l.Substring(0, l.IndexOf('=')), l => l.Substring(l.IndexOf('=') + 1));
            if (File.Exists(output) && !overwrite) throw new IOException("Output exists: " + output);
            var features = (GdbTable)((IFeatureWorkspace)Workspace.OpenFile(layer["workspace"], false)).OpenFeatureClass(layer["dataset"]);
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(dir, "commondata"));
            Shapefiles.Write(features, Path.Combine(dir, "commondata", layer["dataset"] + ".shp"));
            layer["workspace"] = "commondata";
            File.WriteAllLines(Path.Combine(dir, Path.GetFileName(layerFile)), layer.Select(kv => kv.Key + "=" + kv.Value));
            File.Delete(output);
            ZipFile.CreateFromDirectory(dir, output);
            Directory.Delete(dir, true);
            return output;
        }
    }

    public class SharePackage : IGPProcess
    {
        public object in_package { get; set; }
        public object username { get; set; }
        public object password { get; set; }
        public object summary { get; set; }
        public object tags { get; set; }

        // Signs in to the portal the PORTAL_URL setting names and adds the package to the user's content with the tags and summary.
        internal object Run()
        {
            string root = Environment.GetEnvironmentVariable("PORTAL_URL");
            if (string.IsNullOrEmpty(root)) throw new InvalidOperationException("PORTAL_URL is not set");
            var wc = new WebClient();
            var token = Answer(wc.UploadValues(root + "/generateToken", new NameValueCollection { { "f", "json" }, { "username", (string)username }, { "password", (string)password } }))["token"];
            string package = Workspace.FullPath((string)in_package);
            string query = "?f=json&token=" + token + "&name=" + Uri.EscapeDataString(Path.GetFileName(package)) + "&title=" + Uri.EscapeDataString(Path.GetFileNameWithoutExtension(package))
                + "&type=" + Uri.EscapeDataString("Layer Package") + "&tags=" + Uri.EscapeDataString((string)tags ?? "") + "&description=" + Uri.EscapeDataString((string)summary ?? "");
            return Answer(wc.UploadFile(root + "/content/users/" + Uri.EscapeDataString((string)username) + "/addItem" + query, "POST", package))["id"];
        }

        private static Dictionary<string, object> Answer(byte[] response)
        {
            var answer = new JavaScriptSerializer().Deserialize<Dictionary<string, object>>(Encoding.UTF8.GetString(response));
            if (answer.ContainsKey("error")) throw new Exception((string)((Dictionary<string, object>)answer["error"])["message"]);
            return answer;
        }
    }
}
