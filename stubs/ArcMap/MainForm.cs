// Stands in for the host program's main window: menus (Tools > Customize among them), toolbars, table of contents and map view.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.Geodatabase;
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
        readonly FlowLayoutPanel toolbars = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true, FlowDirection = FlowDirection.TopDown };
        readonly TreeView toc = new TreeView { Dock = DockStyle.Fill };
        readonly MapView view = new MapView { Dock = DockStyle.Fill, BackColor = Color.White };
        readonly Timer idle = new Timer { Interval = 400 };

        MxDocument Doc { get { return (MxDocument)app.Document; } }

        public MainForm(App app)
        {
            this.app = app;
            view.App = app;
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
            file.DropDownItems.Add("Add Data...", null, (s, e) => AddData());
            file.DropDownItems.Add("Exit", null, (s, e) => Close());
            menu.Items.Add(file);
            var views = new ToolStripMenuItem("View");
            views.DropDownItems.Add("Data View", null, (s, e) => Doc.ActiveView = (IActiveView)Doc.FocusMap);
            views.DropDownItems.Add("Layout View", null, (s, e) => Doc.ActiveView = (IActiveView)Doc.PageLayout);
            menu.Items.Add(views);
            // Selects every feature of the layer picked in the table of contents, as a reference for Select by Location.
            var selection = new ToolStripMenuItem("Selection");
            selection.DropDownItems.Add("Select All", null, (s, e) => { if (toc.SelectedNode?.Tag is IFeatureSelection l) { l.SelectFeatures(null, esriSelectionResultEnum.esriSelectionResultNew, false); view.Redraw(); } });
            menu.Items.Add(selection);
            var tools = new ToolStripMenuItem("Tools");
            tools.DropDownItems.Add("Customize...", null, (s, e) => { using (var d = new Customize(app, Doc.Bars.Bars.Where(b => b.Def is IToolBarDef && b.IsVisible()).ToList())) d.ShowDialog(this); });
            menu.Items.Add(tools);

            toc.NodeMouseClick += (s, e) => { if (e.Button == MouseButtons.Right) ContextMenu(toc.PointToScreen(e.Location)); };
            toc.NodeMouseDoubleClick += (s, e) => { if (e.Node.Tag is IGeoFeatureLayer) using (var d = new LayerProperties(app, (IGeoFeatureLayer)e.Node.Tag)) d.ShowDialog(this); };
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

            idle.Tick += (s, e) => { UpdateBars(); EnableWindows(); };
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
                if (bar.Def is IToolBarDef) { bar.Strip.LayoutStyle = ToolStripLayoutStyle.Flow; bar.Strip.Width = Width - 24; toolbars.Controls.Add(bar.Strip); bar.Dock(esriDockFlags.esriDockShow); }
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
            Doc.ActiveViewChanged += (s, e) => view.Redraw();
        }

        void UpdateBars()
        {
            foreach (var b in Doc.Bars.Bars.Where(b => b.Def is IToolBarDef && b.Strip.Visible)) b.UpdateItems();
        }

        // Under Mono a dialog ended by hiding it leaves the other windows disabled: the dialog showing last, or with none all windows, are enabled again.
        static void EnableWindows()
        {
            var forms = System.Windows.Forms.Application.OpenForms.Cast<Form>().ToList();
            var dialog = forms.LastOrDefault(f => f.Modal && f.Visible);
            foreach (var f in forms.Where(f => !f.Enabled && (dialog == null || f == dialog))) f.Enabled = true;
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

        // A shapefile added to the focus map as a feature layer named after the file.
        void AddData()
        {
            using (var d = new OpenFileDialog { Filter = "Shapefiles (*.shp)|*.shp" })
                if (d.ShowDialog(this) == DialogResult.OK)
                {
                    try
                    {
                        var ws = (IFeatureWorkspace)new ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(System.IO.Path.GetDirectoryName(d.FileName), 0);
                        string name = System.IO.Path.GetFileNameWithoutExtension(d.FileName);
                        Doc.FocusMap.AddLayer(new FeatureLayer { FeatureClass = ws.OpenFeatureClass(name), Name = name });
                    }
                    catch (Exception ex) { MessageBox.Show(this, ex.Message, "Add Data"); }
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
                for (int j = 0; j < map.LayerCount; j++) node.Nodes.Add(map.Layer(j).Name).Tag = map.Layer(j);
                node.Expand();
            }
            toc.EndUpdate();
            view.Redraw();
        }
    }

    // The map view: draws the focus map's feature layers through their renderers, the selection and the labels, and the feedbacks
    // being dragged; it hands its mouse and key events to the current tool.
    class MapView : Panel
    {
        public App App;
        Bitmap layers;
        ScreenDisplay display;
        Map map;
        PageLayout layout;

        public MapView() { DoubleBuffered = true; TabStop = true; }
        protected override void OnMouseDown(MouseEventArgs e) { Focus(); base.OnMouseDown(e); }
        protected override void OnSizeChanged(EventArgs e) { base.OnSizeChanged(e); Redraw(); }

        // The layers are drawn anew at the next paint.
        public void Redraw()
        {
            if (layers != null) layers.Dispose();
            layers = null;
            Display();
            Invalidate();
        }

        // The focus map's display, sized to the window; its refreshes and the map's new contents draw the view again.
        ScreenDisplay Display()
        {
            var doc = App == null ? null : App.Document as MxDocument;
            var m = doc == null ? null : doc.FocusMap as Map;
            if (m != map)
            {
                if (map != null) { display.Invalidated -= Invalidated; map.ContentsChanged -= Redraw; }
                map = m;
                display = m == null ? null : m.ScreenDisplay as ScreenDisplay;
                if (map != null) { display.Invalidated += Invalidated; map.ContentsChanged += Redraw; }
            }
            // The page layout, while it is the active view; its refreshes draw the view again.
            var l = doc == null ? null : doc.ActiveView as PageLayout;
            if (l != layout)
            {
                if (layout != null) ((ScreenDisplay)layout.ScreenDisplay).Invalidated -= Invalidated;
                layout = l;
                if (layout != null) ((ScreenDisplay)layout.ScreenDisplay).Invalidated += Invalidated;
            }
            if (display != null) display.SetDeviceFrame(ClientSize.Width, ClientSize.Height);
            return display;
        }

        void Invalidated(bool all)
        {
            if (InvokeRequired) { BeginInvoke(new Action<bool>(Invalidated), all); return; }
            if (all) Redraw(); else Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var d = Display();
            if (d == null || ClientSize.Width == 0 || ClientSize.Height == 0) return;
            if (layers == null)
            {
                layers = new Bitmap(ClientSize.Width, ClientSize.Height);
                using (var g = Graphics.FromImage(layers))
                {
                    g.Clear(BackColor);
                    if (layout != null) DrawLayout(g); else DrawMap(g);
                }
            }
            e.Graphics.DrawImage(layers, 0, 0);
            d.DrawFeedbacks(e.Graphics);
        }

        // Bottom to top: each layer's features through its renderer, then the labels, then the selected features.
        void DrawMap(Graphics g)
        {
            var all = FeatureLayers(Enumerable.Range(0, map.LayerCount).Select(map.Layer)).Reverse().ToList();
            // A map not yet zoomed shows all its layers.
            if (map.Extent.IsEmpty && all.Count > 0)
            {
                var bag = new ESRI.ArcGIS.Geometry.GeometryBag();
                foreach (var l in all) { var aoi = l.AreaOfInterest; if (!aoi.IsEmpty) bag.AddGeometry(aoi); }
                map.Extent = bag.Envelope;
            }
            display.StartDrawing(g);
            try
            {
                foreach (var l in all) Try(l, DrawLayer);
                foreach (var l in all) Try(l, DrawLabels);
                foreach (var l in all) Try(l, DrawSelection);
            }
            finally { display.FinishDrawing(); }
        }

        // The page fitted in the window and its elements: the map frame's map, text, table rows and pictures in their envelopes.
        void DrawLayout(Graphics g)
        {
            // The page is always letter size here, 8.5 by 11 inches, with width and height swapped
            // when Orientation is 2, whereas ArcMap takes the page size from its page setup.
            float pw = layout.Page.Orientation == 2 ? 11f : 8.5f, ph = layout.Page.Orientation == 2 ? 8.5f : 11f;
            float s = Math.Min((ClientSize.Width - 20) / pw, (ClientSize.Height - 20) / ph), ox = (ClientSize.Width - pw * s) / 2, oy = (ClientSize.Height - ph * s) / 2;
            Func<ESRI.ArcGIS.Geometry.IEnvelope, Rectangle> box = e => Rectangle.Round(new RectangleF(ox + (float)e.XMin * s, oy + (ph - (float)e.YMax) * s, (float)e.Width * s, (float)e.Height * s));
            g.Clear(Color.Gray);
            g.FillRectangle(Brushes.White, ox, oy, pw * s, ph * s);
            foreach (var element in layout.Elements)
            {
                if (element.Geometry == null || element.Geometry.IsEmpty) continue;
                var r = box(element.Geometry.Envelope);
                if (r.Width < 1 || r.Height < 1) continue;
                if (element is MapFrame frame && frame.Map == map && display != null)
                    using (var bitmap = new Bitmap(r.Width, r.Height))
                    {
                        using (var bg = Graphics.FromImage(bitmap)) { bg.Clear(Color.White); display.SetDeviceFrame(r.Width, r.Height); DrawMap(bg); }
                        display.SetDeviceFrame(ClientSize.Width, ClientSize.Height);
                        g.DrawImage(bitmap, r);
                        g.DrawRectangle(Pens.Black, r);
                    }
                else if (element is ITextElement text)
                {
                    var f = text.Symbol == null || text.Symbol.Font == null ? new stdole.StdFont() : text.Symbol.Font;
                    using (var font = new Font(f.Name, (float)f.Size * s / 72, f.Bold ? FontStyle.Bold : FontStyle.Regular, GraphicsUnit.Pixel))
                    using (var format = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                        g.DrawString(text.Text, font, Brushes.Black, r, format);
                }
                else if (element is ITableFrame table && table.Table != null) DrawTable(g, table, r, s);
                else if (element is BmpPictureElement picture && picture.Picture != null) g.DrawImage(picture.Picture.Image, r);
            }
        }

        // The table's field names, then its rows, from the frame's first column and row on, in columns across the frame.
        static void DrawTable(Graphics g, ITableFrame frame, Rectangle r, float scale)
        {
            var fields = frame.Table.Fields;
            var lines = new List<string[]> { Enumerable.Range(frame.StartCol, Math.Max(0, fields.FieldCount - frame.StartCol)).Select(i => fields[i].Name).ToArray() };
            var cursor = frame.Table.Search(null, false);
            int n = 0;
            for (var row = cursor.NextRow(); row != null; row = cursor.NextRow())
                if (n++ >= frame.StartRow) lines.Add(Enumerable.Range(frame.StartCol, lines[0].Length).Select(i => Convert.ToString(row[i])).ToArray());
            float h = Math.Min(r.Height / (float)lines.Count, 10 * scale / 72 * 1.6f), w = r.Width / (float)Math.Max(1, lines[0].Length);
            g.DrawRectangle(Pens.Black, r);
            using (var font = new Font("Arial", h / 1.6f, GraphicsUnit.Pixel))
                for (int y = 0; y < lines.Count; y++)
                    for (int x = 0; x < lines[y].Length; x++)
                        g.DrawString(lines[y][x], font, Brushes.Black, new RectangleF(r.X + x * w, r.Y + y * h, w, h));
        }

        static IEnumerable<IGeoFeatureLayer> FeatureLayers(IEnumerable<ILayer> layers)
        {
            foreach (var l in layers)
            {
                if (l is IGeoFeatureLayer f && f.FeatureClass != null) yield return f;
                if (l is ICompositeLayer c)
                    foreach (var inner in FeatureLayers(Enumerable.Range(0, c.Count).Select(c.Layer))) yield return inner;
            }
        }

        static void Try(IGeoFeatureLayer layer, Action<IGeoFeatureLayer> draw)
        {
            try { draw(layer); }
            catch (Exception ex) { Console.Error.WriteLine("Draw " + layer.Name + ": " + ex.Message); }
        }

        // The layer's features as it shows them: with the joined table's fields while a join is shown.
        static IFeatureCursor Search(IGeoFeatureLayer layer, IQueryFilter filter)
        {
            var table = layer as IDisplayTable;
            return table != null ? (IFeatureCursor)table.SearchDisplayTable(filter, false) : layer.Search(filter, false);
        }

        // Through the layer's renderer; a layer without one gets a plain fill.
        void DrawLayer(IGeoFeatureLayer layer)
        {
            var renderer = layer.Renderer;
            var filter = new QueryFilter();
            if (renderer == null)
            {
                display.SetSymbol(new SimpleFillSymbol { Color = new RgbColor { Red = 230, Green = 226, Blue = 200 }, Outline = new SimpleLineSymbol { Color = new RgbColor { Red = 110, Green = 110, Blue = 110 } } });
                var cursor = Search(layer, filter);
                for (IFeature f = cursor.NextFeature(); f != null; f = cursor.NextFeature()) display.DrawPolygon(f.Shape);
                return;
            }
            if (!renderer.CanRender(layer.FeatureClass, display) || !renderer[esriDrawPhase.esriDPGeography]) return;
            renderer.PrepareFilter(layer.FeatureClass, filter);
            renderer.Draw(Search(layer, filter), esriDrawPhase.esriDPGeography, display, new CancelTracker());
        }

        // The selected features outlined in the selection colour.
        void DrawSelection(IGeoFeatureLayer layer)
        {
            var set = layer is IFeatureSelection sel ? sel.SelectionSet : null;
            if (set == null || set.Count == 0) return;
            ICursor cursor = null;
            set.Search(null, false, ref cursor);
            display.SetSymbol(new SimpleFillSymbol { Style = esriSimpleFillStyle.esriSFSHollow, Outline = new SimpleLineSymbol { Width = 2, Color = App.SelectionEnvironment.DefaultColor } });
            for (var f = cursor.NextRow() as IFeature; f != null; f = cursor.NextRow() as IFeature) display.DrawPolygon(f.Shape);
        }

        // The labels of the layer's first label class, when the layer shows labels.
        void DrawLabels(IGeoFeatureLayer layer)
        {
            if (!layer.DisplayAnnotation || layer.AnnotationProperties == null) return;
            IAnnotateLayerProperties props = null;
            object placed = null, unplaced = null;
            // Only class 0 is read, whereas ArcMap draws every label class of the layer.
            layer.AnnotationProperties.QueryItem(0, ref props, ref placed, ref unplaced);
            var label = props as ILabelEngineLayerProperties;
            if (label == null || !label.DisplayAnnotation || string.IsNullOrEmpty(label.Expression)) return;
            display.SetSymbol(label.Symbol);
            var cursor = Search(layer, new QueryFilter());
            for (IFeature f = cursor.NextFeature(); f != null; f = cursor.NextFeature())
                display.DrawText(f.Shape, label.IsExpressionSimple ? Value(label.Expression, f) : Function(label.Expression, f));
        }

        // A simple expression: its [field] values and "text" parts, joined.
        static string Value(string expression, IRow row)
        {
            var text = new System.Text.StringBuilder();
            foreach (Match m in Regex.Matches(expression, "\\[([^\\]]+)\\]|\"([^\"]*)\""))
            {
                if (!m.Groups[1].Success) { text.Append(m.Groups[2].Value); continue; }
                int i = row.Fields.FindField(m.Groups[1].Value);
                if (i < 0) throw new ArgumentException("No field " + m.Groups[1].Value);
                text.Append(Convert.ToString(row[i] is DBNull ? "" : row[i]));
            }
            return text.ToString();
        }

        // A label function: the value last given to its name, through If a = b Then ... End If blocks.
        static string Function(string code, IRow row)
        {
            // Only If a = b Then ... End If blocks and assignments to the function's name are
            // understood, whereas ArcMap runs the whole expression through its VBScript, JScript
            // or Python parser.
            var lines = code.Split('\n').Select(l => l.Trim()).Where(l => l.Length > 0).ToList();
            string name = Regex.Match(lines[0], "^Function\\s+(\\w+)", RegexOptions.IgnoreCase).Groups[1].Value, result = "";
            var skip = new Stack<bool>();
            foreach (var line in lines.Skip(1))
            {
                Match m;
                bool skipping = skip.Count > 0 && skip.Peek();
                if ((m = Regex.Match(line, "^If\\s+(.+?)\\s*=\\s*(.+?)\\s+Then$", RegexOptions.IgnoreCase)).Success)
                    skip.Push(skipping || Value(m.Groups[1].Value, row) != Value(m.Groups[2].Value, row));
                else if (Regex.IsMatch(line, "^End\\s+If$", RegexOptions.IgnoreCase)) skip.Pop();
                else if (!skipping && (m = Regex.Match(line, "^" + name + "\\s*=\\s*(.+)$", RegexOptions.IgnoreCase)).Success)
                    result = Value(m.Groups[1].Value, row);
            }
            return result;
        }
    }
}
