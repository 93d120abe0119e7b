// Stand-in for the host API namespace ESRI.ArcGIS.DataSourcesGDB (personal, enterprise, scratch and in-memory workspace factories).
using System;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.DataSourcesGDB
{
    public class AccessWorkspaceFactory : IWorkspaceFactory
    {
        public IWorkspaceName Create(string parentDirectory, string Name, IPropertySet ConnectionProperties, int hWnd) { throw new NotImplementedException(); }
        public IWorkspace Open(IPropertySet ConnectionProperties, int hWnd) { throw new NotImplementedException(); }
        public IWorkspace OpenFromFile(string fileName, int hWnd) { throw new NotImplementedException(); }
    }

    public class SdeWorkspaceFactory : IWorkspaceFactory
    {
        public IWorkspaceName Create(string parentDirectory, string Name, IPropertySet ConnectionProperties, int hWnd) { throw new NotImplementedException(); }
        public IWorkspace Open(IPropertySet ConnectionProperties, int hWnd) { throw new NotImplementedException(); }
        public IWorkspace OpenFromFile(string fileName, int hWnd) { throw new NotImplementedException(); }
    }

    public class InMemoryWorkspaceFactory : IWorkspaceFactory
    {
        public IWorkspaceName Create(string parentDirectory, string Name, IPropertySet ConnectionProperties, int hWnd) { throw new NotImplementedException(); }
        public IWorkspace Open(IPropertySet ConnectionProperties, int hWnd) { throw new NotImplementedException(); }
        public IWorkspace OpenFromFile(string fileName, int hWnd) { throw new NotImplementedException(); }
    }

    public class FileGDBScratchWorkspaceFactory : IScratchWorkspaceFactory2
    {
        public IWorkspace DefaultScratchWorkspace { get { throw new NotImplementedException(); } }
    }
}
