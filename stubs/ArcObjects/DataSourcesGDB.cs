// Stand-in for the host API namespace ESRI.ArcGIS.DataSourcesGDB (personal, enterprise, scratch and in-memory workspace factories).
using System;
using System.IO;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.DataSourcesGDB
{
    // A personal geodatabase is a SQLite file at its .mdb path.
    public class AccessWorkspaceFactory : IWorkspaceFactory
    {
        public IWorkspaceName Create(string parentDirectory, string Name, IPropertySet ConnectionProperties, int hWnd)
        {
            string path = Path.Combine(parentDirectory, Name.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) ? Name : Name + ".mdb");
            Workspace.OpenFile(path, true);
            return new WorkspaceName { PathName = Workspace.FullPath(path), WorkspaceFactoryProgID = Workspace.AccessProgID };
        }

        public IWorkspace Open(IPropertySet ConnectionProperties, int hWnd) { return OpenFromFile((string)ConnectionProperties.GetProperty("DATABASE"), hWnd); }
        public IWorkspace OpenFromFile(string fileName, int hWnd) { return Workspace.OpenFile(fileName, false); }
    }

    public class SdeWorkspaceFactory : IWorkspaceFactory
    {
        public IWorkspaceName Create(string parentDirectory, string Name, IPropertySet ConnectionProperties, int hWnd) { throw new NotImplementedException(); }
        public IWorkspace Open(IPropertySet ConnectionProperties, int hWnd) { throw new NotImplementedException(); }
        public IWorkspace OpenFromFile(string fileName, int hWnd) { throw new NotImplementedException(); }
    }

    // An in-memory workspace is a new SQLite file in the temporary folder, deleted when the process ends.
    public class InMemoryWorkspaceFactory : IWorkspaceFactory
    {
        public IWorkspaceName Create(string parentDirectory, string Name, IPropertySet ConnectionProperties, int hWnd)
        {
            string path = Path.Combine(Path.GetTempPath(), "inmemory_" + Guid.NewGuid().ToString("N") + ".sqlite");
            Workspace.OpenFile(path, true);
            AppDomain.CurrentDomain.ProcessExit += (s, e) => File.Delete(path);
            return new WorkspaceName { PathName = path, WorkspaceFactoryProgID = "esriDataSourcesGDB.InMemoryWorkspaceFactory.1" };
        }

        public IWorkspace Open(IPropertySet ConnectionProperties, int hWnd) { throw new NotSupportedException("An in-memory workspace is opened through its name."); }
        public IWorkspace OpenFromFile(string fileName, int hWnd) { return Workspace.OpenFile(fileName, false); }
    }

    // The scratch workspace is one SQLite file per process in the temporary folder.
    public class FileGDBScratchWorkspaceFactory : IScratchWorkspaceFactory2
    {
        private static readonly string s_path = Path.Combine(Path.GetTempPath(), "scratch_" + System.Diagnostics.Process.GetCurrentProcess().Id + ".gdb");

        public IWorkspace DefaultScratchWorkspace { get { return Workspace.OpenFile(s_path, true); } }
    }
}
