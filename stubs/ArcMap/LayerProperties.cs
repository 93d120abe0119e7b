// Stands in for the host's layer properties dialog: the renderer property pages registered for the layer's renderer, each on its own tab.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.CartoUI;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Framework;
using App = ESRI.ArcGIS.Framework.Application;

namespace HostStandIn
{
    public class LayerProperties : Form, IComPropertyPageSite
    {
        readonly App app;
        readonly IGeoFeatureLayer layer;
        readonly List<IComPropertyPage> pages = new List<IComPropertyPage>();
        readonly Button apply = new Button { Text = "Apply", Enabled = false };

        // The pages that can edit the layer's renderer get the renderer and show their window.
        public LayerProperties(App app, IGeoFeatureLayer layer)
        {
            this.app = app;
            this.layer = layer;
            Text = "Layer Properties";
            var tabs = new TabControl { Dock = DockStyle.Fill };
            // Each renderer page gets its own tab here, whereas ArcMap lists them under one
            // Symbology tab beside General, Source, Labels and its other tabs.
            foreach (Type t in RendererPropertyPages.Category.Classes)
            {
                var page = Activator.CreateInstance(t) as IComPropertyPage;
                if (!(page is IRendererPropertyPage) || !((IRendererPropertyPage)page).CanEdit(layer.Renderer)) continue;
                page.PageSite = this;
                var context = page as IPropertyPageContext;
                page.SetObjects(new ObjectSet(context != null ? context.CreateCompatibleObject(layer.Renderer) : layer.Renderer));
                var tab = new TabPage(((IRendererPropertyPage)page).Name);
                tab.Controls.Add(Control.FromHandle(new IntPtr(page.Activate())));
                page.Show();
                tabs.TabPages.Add(tab);
                pages.Add(page);
            }
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.Click += (s, e) => Apply();
            apply.Click += (s, e) => Apply();
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            buttons.Controls.AddRange(new Control[] { apply, cancel, ok });
            Controls.Add(tabs);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
            ClientSize = new Size(420, 360);
            FormClosed += (s, e) => { foreach (var p in pages) { p.Hide(); p.Deactivate(); } };
        }

        public void PageChanged() { apply.Enabled = true; }

        // Each page applies its changes to the layer's renderer, and the map is drawn again.
        public void Apply()
        {
            foreach (var p in pages) p.Apply();
            var doc = (IMxDocument)app.Document;
            doc.ActiveView.Refresh();
            doc.UpdateContents();
            apply.Enabled = false;
        }

        class ObjectSet : ISet
        {
            readonly object item;
            int next;
            public ObjectSet(object item) { this.item = item; }
            public int Count { get { return 1; } }
            public void Reset() { next = 0; }
            public object Next() { return next++ == 0 ? item : null; }
        }
    }
}
