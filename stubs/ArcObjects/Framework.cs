// Stands in for the host's application framework (ESRI.ArcGIS.Framework): the application, AppRef, command bars, dockable windows, dialogs.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.SystemUI;

namespace ESRI.ArcGIS.Framework
{
    public interface ITemplates
    {
        int Count { get; }
        string this[int index] { get; }
    }

    public interface IDocument
    {
        ICommandBars CommandBars { get; }
    }

    public interface IApplication
    {
        string Caption { get; set; }
        IDocument Document { get; }
        int hWnd { get; }
        /// <summary>
        /// Here the name is the entry assembly's name, while in ArcMap it is the application's own
        /// name.
        /// </summary>
        string Name { get; }
        ITemplates Templates { get; }
        IExtension FindExtensionByName(string extensionName);
        void OpenDocument(string path = "");
        void Shutdown();
    }

    public enum esriDockFlags { esriDockShow = 0, esriDockHide = 1, esriDockFloat = 2 }

    public interface ICommandItem
    {
        bool Group { get; set; }
    }

    public interface ICommandBar
    {
        ICommandItem Add(object identifier, object index = null);
        void Dock(esriDockFlags dockFlags, object referenceBar = null);
        bool IsVisible();
        void Popup(int x = 0, int y = 0);
    }

    public interface ICommandBars
    {
        ICommandBar Find(object identifier, bool noRecurse = false, bool noCreate = false);
    }

    public interface IRootLevelMenu { }
    public interface IShortcutMenu { }

    public interface IDockableWindowDef
    {
        string Caption { get; }
        int ChildHWND { get; }
        string Name { get; }
        object UserData { get; }
        void OnCreate(object hook);
        void OnDestroy();
    }

    public interface IDockableWindow
    {
        bool IsVisible();
        void Show(bool Show);
    }

    public interface IDockableWindowManager
    {
        IDockableWindow GetDockableWindow(UID guid);
    }

    public interface IAppROT
    {
        int Count { get; }
        IApplication Item(int index);
    }

    public interface IComPropertyPageSite
    {
        void PageChanged();
    }

    public interface IComPropertyPage
    {
        int Activate();
        bool Applies(ISet Objects);
        void Apply();
        void Cancel();
        void Deactivate();
        int Height { get; }
        [IndexerName("HelpContextID")] int this[int controlID] { get; }
        string HelpFile { get; }
        void Hide();
        bool IsPageDirty { get; }
        IComPropertyPageSite PageSite { set; }
        int Priority { get; set; }
        void SetObjects(ISet Objects);
        void Show();
        string Title { get; set; }
        int Width { get; }
    }

    public interface IPropertyPageContext
    {
        bool Applies(object unkArray);
        void Cancel();
        object CreateCompatibleObject(object kind);
        string GetHelpFile(int controlID);
        int GetHelpId(int controlID);
        int Priority { get; }
        void QueryObject(object theObject);
    }

    public interface IColorBrowser
    {
        IColor Color { get; set; }
        bool DoModal(int hWnd);
    }

    public interface IMouseCursor
    {
        void SetCursor(object cursor);
    }

    public enum esriProgressAnimationTypes { esriProgressSpiral = 0, esriProgressGlobe = 1 }

    public interface IProgressDialog2
    {
        esriProgressAnimationTypes Animation { get; set; }
        bool CancelEnabled { get; set; }
        string Description { get; set; }
        string Title { get; set; }
        void HideDialog();
        void ShowDialog();
    }

    public interface IProgressDialogFactory
    {
        IStepProgressor Create(ITrackCancel trackCancel, int parentHWND);
    }

    // The application's state, shared by the application object and every AppRef made while it runs.
    internal class AppState
    {
        internal static readonly List<AppState> Running = new List<AppState>();
        internal static AppState Current;
        internal Form MainWindow;
        internal string Caption = "";
        internal MxDocument Document;
        internal readonly List<IExtension> Extensions = new List<IExtension>();
        internal readonly List<string> Templates = new List<string>();
        internal readonly Dictionary<Type, object> Commands = new Dictionary<Type, object>();
        internal readonly List<DockableWindow> DockableWindows = new List<DockableWindow>();
        internal ICommand CurrentTool;
        internal ISelectionEnvironment SelectionEnvironment;
        internal EventHandler ShutdownRequested;
    }

    // The running application: document, extensions, command bars, dockable windows, caption.
    public class Application : IApplication, IMxApplication, IDockableWindowManager
    {
        internal readonly AppState S;

        public Application()
        {
            S = new AppState();
            S.Templates.Add(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Normal.mxt"));
            S.Document = new MxDocument(this);
            AppState.Running.Add(S);
            AppState.Current = S;
        }

        internal Application(AppState state) { S = state; }

        public static Application Current { get { return AppState.Current == null ? null : new Application(AppState.Current); } }

        // Host side: the main window the caption and hWnd belong to.
        public Form MainWindow { get { return S.MainWindow; } set { S.MainWindow = value; if (value != null) value.Text = S.Caption; } }
        public IList<IExtension> Extensions { get { return S.Extensions; } }
        public IList<DockableWindow> DockableWindows { get { return S.DockableWindows; } }
        public event EventHandler ShutdownRequested { add { S.ShutdownRequested += value; } remove { S.ShutdownRequested -= value; } }

        public string Caption
        {
            get { return S.Caption; }
            set { S.Caption = value ?? ""; if (S.MainWindow != null) S.MainWindow.Text = S.Caption; }
        }

        public IDocument Document { get { return S.Document; } }
        public int hWnd { get { return S.MainWindow == null ? 0 : S.MainWindow.Handle.ToInt32(); } }
        public string Name { get { var a = Assembly.GetEntryAssembly(); return a == null ? "" : a.GetName().Name; } }
        public ITemplates Templates { get { return new TemplateList(S.Templates); } }

        public IExtension FindExtensionByName(string extensionName)
        {
            return S.Extensions.FirstOrDefault(e => string.Equals(e.Name, extensionName, StringComparison.OrdinalIgnoreCase));
        }

        // Closes the open document (events BeforeCloseDocument, CloseDocument) and opens the named one (OpenDocument); an empty path gives a new document.
        public void OpenDocument(string path = "")
        {
            // ArcMap shows its Open dialog when the path is empty, but this stub starts a new
            // untitled document instead. Given a path, the stub reads the file as plain text and
            // uses its first non-blank line as the title, rather than loading a map document.
            if (!string.IsNullOrEmpty(path) && !System.IO.File.Exists(path)) throw new System.IO.FileNotFoundException("Document not found", path);
            S.Document.Close();
            while (S.Templates.Count > 1) S.Templates.RemoveAt(1);
            if (string.IsNullOrEmpty(path))
            {
                S.Document.Reset("Untitled");
                Caption = "Untitled";
                S.Document.RaiseNewDocument();
                return;
            }
            path = System.IO.Path.GetFullPath(path);
            S.Templates.Add(path);
            string title = System.IO.File.ReadLines(path).Select(l => l.Trim()).FirstOrDefault(l => l.Length > 0);
            S.Document.Reset(string.IsNullOrEmpty(title) ? System.IO.Path.GetFileNameWithoutExtension(path) : title);
            Caption = S.Document.Title;
            S.Document.RaiseOpenDocument();
        }

        public void Shutdown()
        {
            if (S.ShutdownRequested != null) S.ShutdownRequested(this, EventArgs.Empty);
            else if (S.MainWindow != null) S.MainWindow.Close();
        }

        // Ends the session: the document closes, then each extension shuts down.
        public void Close()
        {
            S.Document.Close();
            foreach (var e in S.Extensions.ToArray()) { try { e.Shutdown(); } catch { } }
            S.Extensions.Clear();
            AppState.Running.Remove(S);
            if (AppState.Current == S) AppState.Current = null;
        }

        public IAppDisplay Display { get { return new AppDisplay(S.Document); } }
        public ISelectionEnvironment SelectionEnvironment { get { return S.SelectionEnvironment ?? (S.SelectionEnvironment = new SelectionEnvironmentClass()); } }

        public IDockableWindow GetDockableWindow(UID guid)
        {
            Type t = ComTypes.Resolve(guid == null ? null : Convert.ToString(guid.Value));
            // A registered window asked for before the host made its windows is made then.
            if (t != null && MxDockableWindows.Category.Classes.Contains(t)) CreateDockableWindows();
            return S.DockableWindows.FirstOrDefault(w => t != null && w.Def.GetType() == t);
        }

        // Host side: the one instance of a command class, created and hooked to this application on first use.
        public object GetCommand(Type t)
        {
            object o;
            if (S.Commands.TryGetValue(t, out o)) return o;
            o = Activator.CreateInstance(t);
            S.Commands[t] = o;
            var c = o as ICommand;
            if (c != null) c.OnCreate(this);
            return o;
        }

        // Host side: the tool that gets the map view's mouse and key events.
        public ICommand CurrentTool
        {
            get { return S.CurrentTool; }
            set
            {
                var old = S.CurrentTool as ITool;
                if (old != null && !ReferenceEquals(old, value) && !old.Deactivate()) return;
                S.CurrentTool = value;
            }
        }

        // Host side: creates each dockable window registered in MxDockableWindows.
        public void CreateDockableWindows()
        {
            foreach (Type t in MxDockableWindows.Category.Classes)
                if (!S.DockableWindows.Any(w => w.Def.GetType() == t))
                {
                    try
                    {
                        var def = (IDockableWindowDef)Activator.CreateInstance(t);
                        def.OnCreate(this);
                        S.DockableWindows.Add(new DockableWindow(def, S.MainWindow));
                    }
                    catch (Exception ex) { Console.Error.WriteLine("Dockable window " + t.FullName + ": " + ex.Message); }
                }
        }
    }

    // AppRef: the running application, as the parts reach it through CreateObject("esriFramework.AppRef").
    [ProgId("esriFramework.AppRef"), ComVisible(true)]
    public class AppRef : Application
    {
        public AppRef() : base(AppState.Current ?? throw new InvalidOperationException("No application is running")) { }
    }

    public class AppROT : IAppROT
    {
        /// <summary>
        /// Only the applications created in this process are counted, while the real AppROT lists
        /// the ArcGIS applications running anywhere on the machine.
        /// </summary>
        public int Count { get { return AppState.Running.Count; } }
        public IApplication Item(int index) { return new Application(AppState.Running[index]); }
    }

    internal class TemplateList : ITemplates
    {
        readonly List<string> items;
        internal TemplateList(List<string> items) { this.items = items; }
        public int Count { get { return items.Count; } }
        public string this[int index] { get { return items[index]; } }
    }

    // Resolves a command-bar item name ("{guid}" of a registered class, or a ProgId) to its class.
    public static class ComTypes
    {
        public static Type Resolve(string id)
        {
            if (string.IsNullOrEmpty(id)) return null;
            Guid g;
            if (id.StartsWith("{") && Guid.TryParse(id, out g))
                return g == Guid.Empty ? null : ComClasses.ByKey.Values.FirstOrDefault(t => t.GUID == g);
            return ComClasses.ByKey.Values.FirstOrDefault(t =>
            {
                var p = t.GetCustomAttribute<ProgIdAttribute>();
                return p != null && string.Equals(p.Value, id, StringComparison.OrdinalIgnoreCase);
            });
        }
    }

    // The document's command bars: toolbars, menus and shortcut menus built from their definitions.
    public class CommandBars : ICommandBars
    {
        readonly Application app;
        readonly List<CommandBar> bars = new List<CommandBar>();
        internal CommandBars(Application app) { this.app = app; }

        public IList<CommandBar> Bars { get { return bars; } }

        public ICommandBar Find(object identifier, bool noRecurse = false, bool noCreate = false)
        {
            // noRecurse is ignored, so only the top-level bars are searched. In ArcMap, passing
            // false for noRecurse also searches inside menus.
            string id = identifier is IUID ? Convert.ToString(((IUID)identifier).Value) : Convert.ToString(identifier);
            var bar = bars.FirstOrDefault(b => string.Equals(b.ID, id, StringComparison.OrdinalIgnoreCase));
            if (bar != null) return bar;
            Type t = ComTypes.Resolve(id);
            if (t == null) return null;
            bar = bars.FirstOrDefault(b => b.Def != null && b.Def.GetType() == t);
            if (bar != null || noCreate) return bar;
            object def = app.GetCommand(t);
            if (!(def is IToolBarDef) && !(def is IMenuDef)) return null;
            return Create(def, id);
        }

        // Host side: a bar for a definition (IToolBarDef, IMenuDef) or an empty host menu (def Nothing).
        public CommandBar Create(object def, string id, string caption = null)
        {
            var bar = new CommandBar(app, def, id, caption);
            bars.Add(bar);
            return bar;
        }
    }

    public class CommandItem : ICommandItem
    {
        public object Command { get; internal set; }
        public ToolStripItem UI { get; internal set; }
        internal ToolStripSeparator Separator;
        internal ToolStripItemCollection Owner;

        public bool Group
        {
            get { return Separator != null; }
            set
            {
                if (value == Group || Owner == null || UI == null) return;
                if (value) { Separator = new ToolStripSeparator(); Owner.Insert(Owner.IndexOf(UI), Separator); }
                else { Owner.Remove(Separator); Separator = null; }
            }
        }
    }

    // One command bar. A toolbar is a ToolStrip, a root-level menu a menu item, a shortcut menu a context menu.
    public class CommandBar : ICommandBar
    {
        readonly Application app;
        public object Def { get; private set; }
        public string ID { get; private set; }
        public string Caption { get; private set; }
        public ToolStrip Strip { get; private set; }
        public ToolStripMenuItem MenuItem { get; private set; }
        public readonly List<CommandItem> Items = new List<CommandItem>();
        bool visible;

        internal CommandBar(Application app, object def, string id, string caption)
        {
            this.app = app; Def = def; ID = id;
            var tb = def as IToolBarDef; var md = def as IMenuDef;
            Caption = caption ?? (tb != null ? tb.Caption : md != null ? md.Caption : id);
            if (tb != null) { Strip = new ToolStrip { Text = Caption, Visible = false }; }
            else if (def is IShortcutMenu) Strip = new ContextMenuStrip { Text = Caption };
            else { MenuItem = new ToolStripMenuItem(Caption); Strip = MenuItem.DropDown; }
            int n = tb != null ? tb.ItemCount : md != null ? md.ItemCount : 0;
            for (int i = 0; i < n; i++)
            {
                var d = new ItemDef();
                try { if (tb != null) tb.GetItemInfo(i, d); else md.GetItemInfo(i, d); }
                catch (Exception ex) { Console.Error.WriteLine(Caption + " item " + i + ": " + ex.Message); continue; }
                var item = AddItem(d.ID, -1);
                if (item != null && d.Group && Items.Count > 1) item.Group = true;
            }
        }

        ToolStripItemCollection Target { get { return Strip.Items; } }

        public ICommandItem Add(object identifier, object index = null)
        {
            string id = identifier is IUID ? Convert.ToString(((IUID)identifier).Value) : Convert.ToString(identifier);
            int pos = index == null || index is System.Reflection.Missing ? -1 : Convert.ToInt32(index);
            return AddItem(id, pos) ?? new CommandItem();
        }

        CommandItem AddItem(string id, int pos)
        {
            Type t = ComTypes.Resolve(id);
            if (t == null) { Console.Error.WriteLine(Caption + ": no registered class for item " + id); return null; }
            var existing = Items.FirstOrDefault(i => i.Command != null && i.Command.GetType() == t);
            if (existing != null) return existing;
            object cmd;
            try { cmd = app.GetCommand(t); }
            catch (Exception ex) { Console.Error.WriteLine(Caption + ": cannot create " + t.FullName + ": " + (ex.InnerException ?? ex).Message); return null; }
            var item = new CommandItem { Command = cmd, Owner = Target };
            bool onToolbar = Def is IToolBarDef;
            if (cmd is IMenuDef)
            {
                var sub = new CommandBar(app, cmd, id, null);
                ToolStripDropDownItem dd = onToolbar ? (ToolStripDropDownItem)new ToolStripDropDownButton(sub.Caption) : new ToolStripMenuItem(sub.Caption);
                foreach (var it in sub.Strip.Items.Cast<ToolStripItem>().ToArray()) dd.DropDownItems.Add(it);
                dd.DropDownOpening += (s, e) => sub.UpdateItems();
                item.UI = dd;
            }
            else if (cmd is IToolControl && onToolbar)
            {
                var tc = (IToolControl)cmd;
                Control c = null;
                try { if (tc.OnDrop(esriCmdBarType.esriCmdBarTypeToolbar)) c = Control.FromHandle(new IntPtr(tc.hWnd)); } catch { }
                if (c == null) return null;
                item.UI = new ToolStripControlHost(c) { AutoSize = false, Size = c.Size };
            }
            else if (cmd is ICommand)
            {
                var c = (ICommand)cmd;
                ToolStripItem b = onToolbar ? (ToolStripItem)new ToolStripButton() : new ToolStripMenuItem();
                string caption = Safe(() => c.Caption), tip = Safe(() => c.Tooltip);
                b.Text = caption ?? tip ?? Safe(() => c.Name) ?? t.Name;
                b.ToolTipText = tip ?? caption;
                // The Bitmap handle is a 32-bit cut of a native pointer here, so the button shows its caption.
                if (onToolbar) b.DisplayStyle = ToolStripItemDisplayStyle.Text;
                b.Click += (s, e) => Click(c);
                item.UI = b;
            }
            else return null;
            if (pos < 0 || pos > Target.Count) Target.Add(item.UI); else Target.Insert(pos, item.UI);
            Items.Add(item);
            return item;
        }

        void Click(ICommand c)
        {
            var enabled = System.Windows.Forms.Application.OpenForms.Cast<Form>().Where(f => f.Enabled).ToList();
            try
            {
                if (!c.Enabled) return;
                if (c is ITool) app.CurrentTool = c;
                c.OnClick();
            }
            catch (Exception ex) { MessageBox.Show(ex.Message, Safe(() => c.Caption) ?? "Command"); }
            // Mono leaves the other windows disabled when a modal dialog is hidden rather than closed.
            foreach (var f in enabled) f.Enabled = true;
        }

        static string Safe(Func<string> f) { try { var s = f(); return string.IsNullOrEmpty(s) ? null : s; } catch { return null; } }

        // Host side: reads each command's Enabled and Checked again, as the host does while idle.
        public void UpdateItems()
        {
            foreach (var it in Items)
            {
                var c = it.Command as ICommand;
                if (c == null || it.UI == null) continue;
                bool en = false, ch = false;
                try { en = c.Enabled; } catch { }
                try { ch = c.Checked || ReferenceEquals(app.CurrentTool, c); } catch { }
                if (it.UI.Enabled != en) it.UI.Enabled = en;
                var b = it.UI as ToolStripButton; if (b != null && b.Checked != ch) b.Checked = ch;
                var m = it.UI as ToolStripMenuItem; if (m != null && m.Checked != ch) m.Checked = ch;
            }
        }

        public void Dock(esriDockFlags dockFlags, object referenceBar = null)
        {
            // referenceBar is ignored, and esriDockFloat only shows the bar. ArcMap would float
            // the bar, or dock it next to the reference bar.
            visible = dockFlags != esriDockFlags.esriDockHide;
            if (Def is IToolBarDef) Strip.Visible = visible;
        }

        public bool IsVisible() { return Def is IToolBarDef ? visible : Strip.Visible; }

        public void Popup(int x = 0, int y = 0)
        {
            var cm = Strip as ContextMenuStrip;
            if (cm == null) return;
            UpdateItems();
            cm.Show(x == 0 && y == 0 ? Control.MousePosition : new Point(x, y));
        }
    }

    internal class ItemDef : IItemDef
    {
        public bool Group { get; set; }
        public string ID { get; set; }
    }

    // A dockable window: the definition's child control in a tool window beside the main window.
    public class DockableWindow : IDockableWindow
    {
        public IDockableWindowDef Def { get; private set; }
        public Form Window { get; private set; }
        readonly Control child;

        internal DockableWindow(IDockableWindowDef def, Form owner)
        {
            Def = def;
            Window = new Form { Text = def.Caption, FormBorderStyle = FormBorderStyle.SizableToolWindow, ShowInTaskbar = false, Size = new Size(360, 420), StartPosition = FormStartPosition.Manual };
            if (owner != null) { Window.Owner = owner; Window.Location = new Point(owner.Right - 380, owner.Top + 120); }
            child = def.ChildHWND == 0 ? null : Control.FromHandle(new IntPtr(def.ChildHWND));
            Window.FormClosing += (s, e) => { if (e.CloseReason == CloseReason.UserClosing) { e.Cancel = true; Window.Hide(); } };
        }

        public bool IsVisible() { return Window.Visible; }

        // The child goes into the window when it is first shown: put in a window not yet shown, its handles are let go,
        // and a tab it selects meanwhile opens with the page it had drawn over the selected one.
        public void Show(bool Show)
        {
            if (Show && child != null && child.Parent != Window)
            {
                var f = child as Form;
                if (f != null) { f.TopLevel = false; f.FormBorderStyle = FormBorderStyle.None; f.Visible = true; }
                child.Dock = DockStyle.Fill;
                Window.Controls.Add(child);
            }
            if (Show) Window.Show(); else Window.Hide();
        }
    }

    public class MouseCursor : IMouseCursor
    {
        // 2 is the busy cursor; anything else gives the normal one back.
        public void SetCursor(object cursor)
        {
            // Only the value 2 is honoured. Any other cursor id gives the default arrow, while the
            // real class shows the cursor that the id names.
            System.Windows.Forms.Cursor.Current = Convert.ToInt32(cursor) == 2 ? Cursors.WaitCursor : Cursors.Default;
        }
    }

    public class MouseCursorClass : MouseCursor { }

    public class ColorBrowser : IColorBrowser
    {
        public IColor Color { get; set; }

        public bool DoModal(int hWnd)
        {
            // hWnd is ignored, so the colour dialog has no owner window. The real browser opens
            // over the given window.
            using (var d = new ColorDialog { FullOpen = true })
            {
                if (Color != null) d.Color = ColorTranslator.FromWin32(Color.RGB);
                if (d.ShowDialog() != DialogResult.OK) return false;
                Color = new RgbColor { RGB = ColorTranslator.ToWin32(d.Color) };
                return true;
            }
        }
    }

    public class ColorBrowserClass : ColorBrowser { }

    public class ProgressDialogFactory : IProgressDialogFactory
    {
        /// <summary>
        /// trackCancel and parentHWND are ignored, and the dialog has no cancel button, so
        /// trackCancel is never told to cancel. The real factory's dialog reports cancelling
        /// through it.
        /// </summary>
        public IStepProgressor Create(ITrackCancel trackCancel, int parentHWND) { return new ProgressDialog(); }
    }

    public class ProgressDialogFactoryClass : ProgressDialogFactory { }

    // A progress window with a title, a message and a bar.
    internal class ProgressDialog : IStepProgressor, IProgressDialog2
    {
        readonly Form form = new Form { Width = 360, Height = 120, FormBorderStyle = FormBorderStyle.FixedToolWindow, StartPosition = FormStartPosition.CenterScreen, ShowInTaskbar = false, TopMost = true };
        readonly Label label = new Label { Dock = DockStyle.Top, Height = 30 };
        readonly ProgressBar bar = new ProgressBar { Dock = DockStyle.Top, Minimum = 0, Maximum = 100 };

        public ProgressDialog() { form.Controls.Add(bar); form.Controls.Add(label); StepValue = 1; }

        public int MaxRange { get { return bar.Maximum; } set { bar.Maximum = Math.Max(value, bar.Minimum); } }
        public int StepValue { get; set; }
        public int Position { get { return bar.Value; } set { bar.Value = Math.Max(bar.Minimum, Math.Min(bar.Maximum, value)); Pump(); } }
        public string Message { get { return label.Text; } set { label.Text = value; Pump(); } }
        public void Step() { Position = Position + StepValue; }
        public void Show() { ShowDialog(); }
        /// <summary>
        /// Animation and CancelEnabled are only stored here, so no animation or cancel button ever
        /// appears.
        /// </summary>
        public esriProgressAnimationTypes Animation { get; set; }
        public bool CancelEnabled { get; set; }
        public string Description { get { return Message; } set { Message = value; } }
        public string Title { get { return form.Text; } set { form.Text = value; } }
        public void HideDialog() { form.Hide(); }
        public void ShowDialog() { if (!form.Visible) form.Show(); Pump(); }
        void Pump() { if (form.Visible) form.Refresh(); }
    }

    // The style gallery: the host's own default fill symbols and the items of each style file added to it.
    public partial class StyleGallery : IStyleGallery, IStyleGalleryStorage
    {
        readonly List<string[]> keys = new List<string[]>();
        readonly List<IStyleGalleryItem> items = new List<IStyleGalleryItem>();

        public StyleGallery()
        {
            // These two fill symbols are all that stands in for the much larger ESRI.style that
            // ArcMap ships with.
            Add("ESRI.style", "Fill Symbols", "Default", "Hollow", new SimpleFillSymbol { Style = esriSimpleFillStyle.esriSFSHollow });
            Add("ESRI.style", "Fill Symbols", "Default", "10% Simple hatch", new SimpleFillSymbol { Style = esriSimpleFillStyle.esriSFSForwardDiagonal });
        }

        void Add(string style, string cls, string category, string name, object item)
        {
            keys.Add(new[] { style, cls, category });
            items.Add(new GalleryItem { Name = name, Item = item });
        }

        // A style file in plain text: per line "class|category|name|fill or label|red,green,blue[|size]"; "#" begins a comment.
        public void AddFile(string Path)
        {
            // ArcMap reads style files as databases. This stub parses any file as the text format
            // described above, and a single bad colour or size value throws out of the whole call.
            string file = Path.Replace('\\', System.IO.Path.DirectorySeparatorChar);
            foreach (string line in System.IO.File.ReadAllLines(file))
            {
                string[] f = line.Split('|');
                if (f.Length < 5 || line.TrimStart().StartsWith("#")) continue;
                int[] rgb = f[4].Split(',').Select(v => int.Parse(v.Trim())).ToArray();
                var color = new RgbColor { Red = rgb[0], Green = rgb[1], Blue = rgb[2] };
                object item = f[3].Trim() == "label"
                    ? (object)new GalleryLabel { Symbol = new TextSymbol { Color = color, Font = new stdole.StdFont { Size = f.Length > 5 ? decimal.Parse(f[5], System.Globalization.CultureInfo.InvariantCulture) : 8 } } }
                    : new SimpleFillSymbol { Color = color };
                Add(System.IO.Path.GetFileName(file), f[0].Trim(), f[1].Trim(), f[2].Trim(), item);
            }
        }

        // An empty style set means every style in the gallery.
        public IEnumStyleGalleryItem Items(string ClassName, string styleSet, string category)
        {
            var found = Enumerable.Range(0, items.Count).Where(i => keys[i][1] == ClassName && keys[i][2] == category &&
                (string.IsNullOrEmpty(styleSet) || string.Equals(keys[i][0], styleSet, StringComparison.OrdinalIgnoreCase)));
            return new GalleryItems(found.Select(i => items[i]).ToList());
        }
    }

    internal class GalleryItem : IStyleGalleryItem
    {
        public string Name { get; set; }
        public object Item { get; set; }
    }

    internal class GalleryLabel : ILabelStyle
    {
        public ITextSymbol Symbol { get; set; }
    }

    internal class GalleryItems : IEnumStyleGalleryItem
    {
        readonly List<IStyleGalleryItem> items;
        int next;
        internal GalleryItems(List<IStyleGalleryItem> items) { this.items = items; }
        public IStyleGalleryItem Next() { return next < items.Count ? items[next++] : null; }
        public void Reset() { next = 0; }
    }
}
