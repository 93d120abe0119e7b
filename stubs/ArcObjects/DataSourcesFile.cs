// Stand-in for the host API namespace ESRI.ArcGIS.DataSourcesFile (the shapefile workspace factory).
using System;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.DataSourcesFile
{
    public class ShapefileWorkspaceFactory : IWorkspaceFactory
    {
        public IWorkspaceName Create(string parentDirectory, string Name, IPropertySet ConnectionProperties, int hWnd) { throw new NotImplementedException(); }
        public IWorkspace Open(IPropertySet ConnectionProperties, int hWnd) { throw new NotImplementedException(); }
        public IWorkspace OpenFromFile(string fileName, int hWnd) { throw new NotImplementedException(); }
    }
}
