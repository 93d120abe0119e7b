// Stands in for the host's map document and map application (ESRI.ArcGIS.ArcMapUI): the document, its maps, layout and events.
using System;
using System.Collections.Generic;
using System.Linq;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.ArcMapUI
{
    public interface IAppDisplay
    {
        IDisplayTransformation DisplayTransformation { get; }
    }

    public interface IMxApplication
    {
        IAppDisplay Display { get; }
        ISelectionEnvironment SelectionEnvironment { get; }
    }

    public interface IMxDocument
    {
        IActiveView ActiveView { get; set; }
        ICommandBars CommandBars { get; }
        IMap FocusMap { get; }
        IMaps Maps { get; }
        IPageLayout PageLayout { get; }
        bool RelativePaths { get; set; }
        IStyleGallery StyleGallery { get; }
        void UpdateContents();
    }

    public interface ITableFrame
    {
        ITable Table { get; set; }
        int StartCol { get; set; }
        int StartRow { get; set; }
        object TableView { get; }
    }

    public delegate bool IDocumentEvents_OpenDocumentEventHandler();
    public delegate bool IDocumentEvents_NewDocumentEventHandler();
    public delegate bool IDocumentEvents_CloseDocumentEventHandler();
    public delegate bool IDocumentEvents_BeforeCloseDocumentEventHandler();
    public delegate bool IDocumentEvents_OnContextMenuEventHandler(int x, int y);

    public interface IDocumentEvents_Event
    {
        event IDocumentEvents_OpenDocumentEventHandler OpenDocument;
        event IDocumentEvents_NewDocumentEventHandler NewDocument;
        event IDocumentEvents_CloseDocumentEventHandler CloseDocument;
        event IDocumentEvents_BeforeCloseDocumentEventHandler BeforeCloseDocument;
        event IDocumentEvents_OnContextMenuEventHandler OnContextMenu;
    }

    // The open document: its maps (the first is "Layers"), page layout, command bars and events.
    public class MxDocument : IMxDocument, IDocument, IDocumentEvents_Event
    {
        readonly CommandBars bars;
        readonly MapList maps = new MapList();
        object focusMap, pageLayout, activeView;
        bool open;

        internal MxDocument(Framework.Application app)
        {
            bars = new CommandBars(app);
            Reset("Untitled");
        }

        public string Title { get; private set; }
        public bool RelativePaths { get; set; }
        public ICommandBars CommandBars { get { return bars; } }
        public CommandBars Bars { get { return bars; } }
        public IMap FocusMap { get { return focusMap as IMap; } }
        public IMaps Maps { get { return maps; } }
        public IPageLayout PageLayout { get { return pageLayout as IPageLayout; } }
        public IActiveView ActiveView { get { return activeView as IActiveView; } set { activeView = value; if (ActiveViewChanged != null) ActiveViewChanged(this, EventArgs.Empty); } }
        /// <summary>
        /// Each read builds a new gallery here, while ArcMap hands back the one style gallery the
        /// application shares.
        /// </summary>
        public IStyleGallery StyleGallery { get { return (object)new Framework.StyleGallery() as IStyleGallery; } }

        // Host side: raised when the contents (table of contents) or the active view must be shown again.
        public event EventHandler ContentsUpdated;
        public event EventHandler ActiveViewChanged;
        public void UpdateContents()
        {
            foreach (var map in maps.Items.ToArray()) (map as Map)?.RaiseContentsChanged();
            if (ContentsUpdated != null) ContentsUpdated(this, EventArgs.Empty);
        }

        public event IDocumentEvents_OpenDocumentEventHandler OpenDocument;
        public event IDocumentEvents_NewDocumentEventHandler NewDocument;
        public event IDocumentEvents_CloseDocumentEventHandler CloseDocument;
        public event IDocumentEvents_BeforeCloseDocumentEventHandler BeforeCloseDocument;
        public event IDocumentEvents_OnContextMenuEventHandler OnContextMenu;

        internal void Reset(string title)
        {
            Title = title;
            RelativePaths = false;
            var map = new Map { Name = "Layers" };
            // The table of contents lists a layer as soon as it is added to the map (and drops it when removed).
            map.LayersChanged += () => ContentsUpdated?.Invoke(this, EventArgs.Empty);
            maps.Items.Clear();
            maps.Items.Add(map);
            focusMap = map;
            pageLayout = new Carto.PageLayout(map);
            activeView = map;
            UpdateContents();
        }

        internal void RaiseOpenDocument() { open = true; if (OpenDocument != null) OpenDocument(); UpdateContents(); }
        internal void RaiseNewDocument() { open = true; if (NewDocument != null) NewDocument(); UpdateContents(); }

        internal void Close()
        {
            if (!open) return;
            if (BeforeCloseDocument != null) BeforeCloseDocument();
            if (CloseDocument != null) CloseDocument();
            open = false;
        }

        // Host side: a right click in the table of contents or the map; True when a handler showed its menu.
        public bool RaiseContextMenu(int x, int y) { return OnContextMenu != null && OnContextMenu(x, y); }
    }

    internal class MapList : IMaps
    {
        internal readonly List<object> Items = new List<object>();
        public int Count { get { return Items.Count; } }
        public IMap this[int index] { get { return Items[index] as IMap; } }
    }

    internal class AppDisplay : IAppDisplay
    {
        readonly MxDocument doc;
        internal AppDisplay(MxDocument doc) { this.doc = doc; }
        public IDisplayTransformation DisplayTransformation
        {
            get { var v = doc.ActiveView; return v == null || v.ScreenDisplay == null ? null : v.ScreenDisplay.DisplayTransformation; }
        }
    }

    // The host's own command: zooms the active view to the extent of the features selected in the focus map's layers.
    [System.Runtime.InteropServices.ProgId("esriArcMapUI.ZoomToSelectedCommand")]
    public class ZoomToSelectedCommand : ESRI.ArcGIS.SystemUI.ICommand
    {
        IApplication app;
        IMxDocument Doc { get { return app == null ? null : app.Document as IMxDocument; } }

        public int Bitmap { get { return 0; } }
        public string Caption { get { return "Zoom To Selected Features"; } }
        public string Category { get { return "Selection"; } }
        public bool Checked { get { return false; } }
        public bool Enabled { get { return Selected().Any(); } }
        public int HelpContextID { get { return 0; } }
        public string HelpFile { get { return ""; } }
        public string Message { get { return "Zoom to the selected features"; } }
        public string Name { get { return "ZoomToSelectedCommand"; } }
        public string Tooltip { get { return "Zoom To Selected Features"; } }
        public void OnCreate(object hook) { app = hook as IApplication; }

        public void OnClick()
        {
            var env = new ESRI.ArcGIS.Geometry.Envelope();
            foreach (var e in Selected().Where(e => e != null && !e.IsEmpty))
                if (env.IsEmpty) env.PutCoords(e.XMin, e.YMin, e.XMax, e.YMax);
                else env.PutCoords(Math.Min(env.XMin, e.XMin), Math.Min(env.YMin, e.YMin), Math.Max(env.XMax, e.XMax), Math.Max(env.YMax, e.YMax));
            if (env.IsEmpty) return;
            Doc.ActiveView.Extent = env;
            Doc.ActiveView.Refresh();
        }

        // The extents of the selected features of the focus map's feature layers.
        IEnumerable<ESRI.ArcGIS.Geometry.IEnvelope> Selected()
        {
            var map = Doc == null ? null : Doc.FocusMap;
            for (int i = 0; map != null && i < map.LayerCount; i++)
            {
                var set = map.Layer(i) is IFeatureSelection sel ? sel.SelectionSet : null;
                if (set == null || set.Count == 0) continue;
                ICursor cursor = null;
                set.Search(null, false, ref cursor);
                for (var f = cursor.NextRow() as IFeature; f != null; f = cursor.NextRow() as IFeature) yield return f.Extent;
            }
        }
    }
}
