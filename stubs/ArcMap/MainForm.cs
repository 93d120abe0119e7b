// Stands in for the host program's main window: menus, toolbars, table of contents and map view.
using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.SystemUI;
using App = ESRI.ArcGIS.Framework.Application;

namespace HostStandIn
{
    public class MainForm : Form
    {
        // The id under which the parts find the host's Help menu.
        const string HelpMenuID = "{119591D1-0255-11D2-8D20-080009EE4E51}";

        readonly App app;
        readonly MenuStrip menu = new MenuStrip();
        readonly ToolStripPanel toolbars = new ToolStripPanel { Dock = DockStyle.Top };
        readonly TreeView toc = new TreeView { Dock = DockStyle.Fill };
        readonly MapView view = new MapView { Dock = DockStyle.Fill, BackColor = Color.White };
        readonly Timer idle = new Timer { Interval = 400 };

        MxDocument Doc { get { return (MxDocument)app.Document; } }

        public MainForm(App app)
        {
            this.app = app;
            Size = new Size(1100, 760);
            var split = new SplitContainer { Dock = DockStyle.Fill };
            Load += (s, e) => split.SplitterDistance = 240;
            split.Panel1.Controls.Add(toc);
            split.Panel2.Controls.Add(view);
            Controls.Add(split);
            Controls.Add(toolbars);
            Controls.Add(menu);
            MainMenuStrip = menu;

            var file = new ToolStripMenuItem("File");
            file.DropDownItems.Add("Open...", null, (s, e) => OpenDocument());
            file.DropDownItems.Add("Exit", null, (s, e) => Close());
            menu.Items.Add(file);

            toc.NodeMouseClick += (s, e) => { if (e.Button == MouseButtons.Right) ContextMenu(toc.PointToScreen(e.Location)); };
            toc.MouseUp += (s, e) => { if (e.Button == MouseButtons.Right && toc.GetNodeAt(e.Location) == null) ContextMenu(toc.PointToScreen(e.Location)); };
            view.MouseDown += (s, e) => Tool(t => t.OnMouseDown(Button(e), Shift(), e.X, e.Y));
            view.MouseMove += (s, e) => Tool(t => t.OnMouseMove(Button(e), Shift(), e.X, e.Y));
            view.MouseUp += (s, e) =>
            {
                Tool(t => t.OnMouseUp(Button(e), Shift(), e.X, e.Y));
                if (e.Button != MouseButtons.Right) return;
                var tool = app.CurrentTool as ITool;
                bool handled = false;
                try { handled = tool != null && tool.OnContextMenu(e.X, e.Y); } catch { }
                if (!handled) ContextMenu(view.PointToScreen(e.Location));
            };
            view.DoubleClick += (s, e) => Tool(t => t.OnDblClick());
            view.Paint += (s, e) => Tool(t => t.Refresh(0));
            KeyPreview = true;
            KeyDown += (s, e) => { if (view.Focused) Tool(t => t.OnKeyDown((int)e.KeyCode, Shift())); };
            KeyUp += (s, e) => { if (view.Focused) Tool(t => t.OnKeyUp((int)e.KeyCode, Shift())); };

            idle.Tick += (s, e) => UpdateBars();
            idle.Start();
            FormClosing += (s, e) =>
            {
                idle.Stop();
                app.Close();
                foreach (var w in app.DockableWindows) { try { w.Def.OnDestroy(); } catch { } }
            };
        }

        // Toolbars and menus registered under MxCommandBars, and the host's Help menu the parts add to.
        public void BuildCommandBars()
        {
            var bars = Doc.Bars;
            var help = bars.Create(null, HelpMenuID, "Help");
            foreach (Type t in MxCommandBars.Category.Classes)
            {
                CommandBar bar;
                try { bar = Doc.Bars.Bars.FirstOrDefault(b => b.Def != null && b.Def.GetType() == t) ?? Doc.Bars.Create(app.GetCommand(t), t.GUID != Guid.Empty ? t.GUID.ToString("B") : t.FullName); }
                catch (Exception ex) { Console.Error.WriteLine("Command bar " + t.FullName + ": " + (ex.InnerException ?? ex).Message); continue; }
                if (bar.Def is IToolBarDef) { toolbars.Join(bar.Strip); bar.Dock(esriDockFlags.esriDockShow); }
                else if (bar.Def is IRootLevelMenu) menu.Items.Add(bar.MenuItem);
            }
            // A root-level menu stands on the menu bar by itself, registered in MxCommandBars or not.
            foreach (Type t in ComClasses.ByKey.Values.Where(t => typeof(IRootLevelMenu).IsAssignableFrom(t) && typeof(IMenuDef).IsAssignableFrom(t)).Distinct())
            {
                if (Doc.Bars.Bars.Any(b => b.Def != null && b.Def.GetType() == t && menu.Items.Contains(b.MenuItem))) continue;
                try { var def = app.GetCommand(t); menu.Items.Add(Doc.Bars.Create(def, t.FullName).MenuItem); }
                catch (Exception ex) { Console.Error.WriteLine("Menu " + t.FullName + ": " + (ex.InnerException ?? ex).Message); }
            }
            menu.Items.Add(help.MenuItem);
            foreach (ToolStripMenuItem m in menu.Items.OfType<ToolStripMenuItem>())
            {
                var bar = Doc.Bars.Bars.FirstOrDefault(b => b.MenuItem == m);
                if (bar != null) m.DropDownOpening += (s, e) => bar.UpdateItems();
            }
            Doc.ContentsUpdated += (s, e) => ShowContents();
            Doc.ActiveViewChanged += (s, e) => view.Invalidate();
        }

        void UpdateBars()
        {
            foreach (var b in Doc.Bars.Bars.Where(b => b.Def is IToolBarDef && b.Strip.Visible)) b.UpdateItems();
        }

        void ContextMenu(Point screen)
        {
            try { Doc.RaiseContextMenu(screen.X, screen.Y); }
            catch (Exception ex) { Console.Error.WriteLine("OnContextMenu: " + ex.Message); }
        }

        void OpenDocument()
        {
            using (var d = new OpenFileDialog { Filter = "Map documents (*.mxd)|*.mxd|All files|*.*" })
                if (d.ShowDialog(this) == DialogResult.OK)
                {
                    try { app.OpenDocument(d.FileName); }
                    catch (Exception ex) { MessageBox.Show(this, ex.Message, "Open Document"); }
                }
        }

        void Tool(Action<ITool> a)
        {
            var t = app.CurrentTool as ITool;
            if (t == null) return;
            try { a(t); }
            catch (Exception ex) { Console.Error.WriteLine("Tool: " + ex.Message); }
            // A tool's cursor handle is a 32-bit cut of a native pointer here; a tool with a cursor gets the cross.
            try { view.Cursor = t.Cursor == 0 ? Cursors.Default : Cursors.Cross; } catch { view.Cursor = Cursors.Default; }
        }

        static int Button(MouseEventArgs e)
        {
            return (e.Button == MouseButtons.Left ? 1 : 0) | (e.Button == MouseButtons.Right ? 2 : 0) | (e.Button == MouseButtons.Middle ? 4 : 0);
        }

        static int Shift()
        {
            var k = Control.ModifierKeys;
            return ((k & Keys.Shift) != 0 ? 1 : 0) | ((k & Keys.Control) != 0 ? 2 : 0) | ((k & Keys.Alt) != 0 ? 4 : 0);
        }

        // The table of contents: each map and the names of its layers.
        void ShowContents()
        {
            toc.BeginUpdate();
            toc.Nodes.Clear();
            var maps = Doc.Maps;
            for (int i = 0; maps != null && i < maps.Count; i++)
            {
                var map = maps[i];
                var node = toc.Nodes.Add(map.Name);
                for (int j = 0; j < map.LayerCount; j++) node.Nodes.Add(map.Layer(j).Name);
                node.Expand();
            }
            toc.EndUpdate();
            view.Invalidate();
        }
    }

    // The map view: it hands its mouse and key events to the current tool; the layers' drawing comes with the map job.
    class MapView : Panel
    {
        public MapView() { DoubleBuffered = true; TabStop = true; }
        protected override void OnMouseDown(MouseEventArgs e) { Focus(); base.OnMouseDown(e); }
    }
}
