// Stands in for the host program: loads the parts beside it, registers its own commands and their classes, starts their extensions, opens the document named on the command line.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.esriSystem;
using App = ESRI.ArcGIS.Framework.Application;

namespace HostStandIn
{
    public static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            System.Windows.Forms.Application.EnableVisualStyles();
            var app = new App();
            var form = new MainForm(app);
            app.MainWindow = form;
            RegisterParts();
            StartExtensions(app);
            form.BuildCommandBars();
            app.CreateDockableWindows();
            string doc = args.FirstOrDefault();
            form.Shown += (s, e) =>
            {
                try { app.OpenDocument(doc ?? ""); }
                catch (Exception ex) { MessageBox.Show(form, ex.Message, "Open Document"); app.OpenDocument(""); }
            };
            System.Windows.Forms.Application.Run(form);
        }

        // The part assemblies are the ones beside the host that use the host's API.
        static IEnumerable<Assembly> LoadParts()
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            foreach (string f in Directory.GetFiles(dir, "*.dll").OrderBy(f => f))
            {
                Assembly a;
                try { a = Assembly.LoadFrom(f); } catch { continue; }
                if (a.GetReferencedAssemblies().Any(n => n.Name == "ArcObjects")) yield return a;
            }
        }

        static Type[] TypesOf(Assembly a)
        {
            try { return a.GetTypes(); }
            catch (ReflectionTypeLoadException ex) { return ex.Types.Where(t => t != null).ToArray(); }
        }

        // As registration does: each public class is entered in the class registry, then its ComRegisterFunction runs with its key.
        public static void RegisterParts()
        {
            ComClasses.Register(typeof(ESRI.ArcGIS.ArcMapUI.ZoomToSelectedCommand));
            foreach (Assembly a in LoadParts())
                foreach (Type t in TypesOf(a).Where(t => t.IsClass && t.IsPublic && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null))
                {
                    string key = ComClasses.Register(t);
                    foreach (MethodInfo m in t.GetMethods(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic))
                    {
                        if (!m.IsDefined(typeof(ComRegisterFunctionAttribute), false)) continue;
                        try { m.Invoke(null, new object[] { m.GetParameters()[0].ParameterType == typeof(Type) ? (object)t : key }); }
                        catch (Exception ex) { Console.Error.WriteLine("Register " + t.FullName + ": " + (ex.InnerException ?? ex).Message); }
                    }
                }
        }

        // Each class registered under MxExtension is made and started with the application.
        public static void StartExtensions(App app)
        {
            foreach (Type t in MxExtension.Category.Classes)
            {
                try
                {
                    var ext = (IExtension)Activator.CreateInstance(t);
                    app.Extensions.Add(ext);
                    MethodInfo startup = typeof(IExtension).GetMethod("Startup");
                    if (startup == null) { Console.Error.WriteLine("IExtension has no Startup; " + t.FullName + " not started"); continue; }
                    startup.Invoke(ext, new object[] { app });
                }
                catch (Exception ex) { Console.Error.WriteLine("Extension " + t.FullName + ": " + (ex.InnerException ?? ex).Message); }
            }
        }
    }
}
