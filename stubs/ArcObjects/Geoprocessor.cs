// Stand-in for the host API namespace ESRI.ArcGIS.Geoprocessor (the geoprocessor that runs tools).
using System;
using System.IO;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Geometry;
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

        /// <summary>
        /// Gives null in this stub instead of the tool's validation messages.
        /// </summary>
        public IGPMessages Validate(IGPProcess process, bool updateValues) { return null; }

        // Dissolve unions the input's features (a layer's selected ones when it has a selection) into one feature of a new feature class.
        public object Execute(IGPProcess process, ITrackCancel trackCancel)
        {
            if (process is DataManagementTools.PackageLayer) return ((DataManagementTools.PackageLayer)process).Run(OverwriteOutput);
            if (process is DataManagementTools.SharePackage) return ((DataManagementTools.SharePackage)process).Run();
            var dissolve = process as DataManagementTools.Dissolve;
            // Only these three tools run in this stub, while ArcObjects runs any tool; trackCancel
            // is ignored here, whereas in ArcObjects it can stop a running tool.
            if (dissolve == null) throw new NotImplementedException("Tool not available: " + process.GetType().Name);
            var layer = dissolve.in_features as IFeatureLayer;
            var input = (IFeatureClass)(layer?.FeatureClass ?? dissolve.in_features);
            var shapes = new EnumFeatureGeometry();
            var selection = (layer as IFeatureSelection)?.SelectionSet;
            shapes.BindGeometrySource(null, selection != null && selection.Count > 0 ? (object)selection : input);
            var union = new Polygon();
            union.ConstructUnion(shapes);

            string output = Workspace.FullPath((string)dissolve.out_feature_class);
            var ws = (IFeatureWorkspace)Workspace.OpenFile(Path.GetDirectoryName(output), false);
            string name = Path.GetFileName(output);
            if (OverwriteOutput && ((IWorkspace2)ws).NameExists(esriDatasetType.esriDTFeatureClass, name)) ((IDataset)ws.OpenFeatureClass(name)).Delete();
            var fields = new Fields();
            fields.AddField(new Field { Name = "OBJECTID", Type = esriFieldType.esriFieldTypeOID, Length = 4 });
            fields.AddField(new Field { Name = "SHAPE", Type = esriFieldType.esriFieldTypeGeometry });
            var result = ws.CreateFeatureClass(name, fields, null, null, esriFeatureType.esriFTSimple, "SHAPE", "");
            var feature = result.CreateFeature();
            feature.Shape = union;
            feature.Store();
            return output;
        }
    }
}
