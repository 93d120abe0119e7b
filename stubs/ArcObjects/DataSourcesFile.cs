// Stand-in for the host API namespace ESRI.ArcGIS.DataSourcesFile (the shapefile workspace factory).
using System;
using System.IO;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.DataSourcesFile
{
    // A shapefile workspace is a folder of shapefiles.
    [ProgId("esriDataSourcesFile.ShapefileWorkspaceFactory.1")]
    public class ShapefileWorkspaceFactory : IWorkspaceFactory
    {
        public IWorkspaceName Create(string parentDirectory, string Name, IPropertySet ConnectionProperties, int hWnd)
        {
            var name = new WorkspaceName { PathName = Path.Combine(parentDirectory, Name), WorkspaceFactoryProgID = ShapefileWorkspace.ShapefileProgID };
            Directory.CreateDirectory(Workspace.FullPath(name.PathName));
            return name;
        }

        public IWorkspace Open(IPropertySet ConnectionProperties, int hWnd) { return OpenFromFile((string)ConnectionProperties.GetProperty("DATABASE"), hWnd); }

        public IWorkspace OpenFromFile(string fileName, int hWnd)
        {
            // A missing folder throws DirectoryNotFoundException in this stub, whereas ArcObjects
            // reports the failure as a COMException.
            if (!Directory.Exists(Workspace.FullPath(fileName))) throw new DirectoryNotFoundException("Shapefile folder not found: " + fileName);
            return Workspace.OpenFile(fileName, false);
        }
    }
}
