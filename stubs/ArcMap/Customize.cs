// Stands in for the host's Customize dialog: the commands and menus of the loaded parts' classes, by category and caption; Add puts the one chosen on a toolbar.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.SystemUI;
using App = ESRI.ArcGIS.Framework.Application;

namespace HostStandIn
{
    public class Customize : Form
    {
        // Every class the host registered (those of the MxCommands and MxCommandBars categories among them, as "Add from file" lists a part's classes)
        // that is a command or a menu and that a bar can name, by its GUID or its ProgId.
        public Customize(App app, IList<CommandBar> toolbars)
        {
            Text = "Customize";
            var list = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, MultiSelect = false, HideSelection = false };
            list.Columns.Add("Category", 170);
            list.Columns.Add("Caption", 230);
            var rows = new List<string[]>();
            foreach (Type t in ComClasses.ByKey.Values.Distinct().Where(t => typeof(ICommand).IsAssignableFrom(t) || typeof(IMenuDef).IsAssignableFrom(t)))
            {
                var progId = t.GetCustomAttribute<ProgIdAttribute>();
                string id = t.GUID != Guid.Empty ? t.GUID.ToString("B") : progId != null ? progId.Value : null;
                if (id == null) continue;
                try
                {
                    object o = app.GetCommand(t);
                    var menu = o as IMenuDef;
                    rows.Add(menu != null ? new[] { "Menus", menu.Caption, id } : new[] { ((ICommand)o).Category ?? "", ((ICommand)o).Caption ?? t.Name, id });
                }
                catch (Exception ex) { Console.Error.WriteLine("Customize " + t.FullName + ": " + (ex.InnerException ?? ex).Message); }
            }
            foreach (var r in rows.OrderBy(r => r[0]).ThenBy(r => r[1])) list.Items.Add(new ListViewItem(new[] { r[0], r[1] }) { Tag = r[2] });
            var bars = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 180 };
            foreach (var b in toolbars) bars.Items.Add(b.Caption);
            if (bars.Items.Count > 0) bars.SelectedIndex = 0;
            var add = new Button { Text = "Add to toolbar", AutoSize = true };
            add.Click += (s, e) => { if (list.SelectedItems.Count == 1 && bars.SelectedIndex >= 0) toolbars[bars.SelectedIndex].Add(list.SelectedItems[0].Tag); };
            var close = new Button { Text = "Close", DialogResult = DialogResult.Cancel };
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true };
            buttons.Controls.AddRange(new Control[] { bars, add, close });
            Controls.Add(list);
            Controls.Add(buttons);
            CancelButton = close;
            ClientSize = new Size(440, 480);
        }
    }
}
