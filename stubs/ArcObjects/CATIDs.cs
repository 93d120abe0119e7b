// Stands in for the host's component categories (ESRI.ArcGIS.ADF.CATIDs) that each class's ComRegisterFunction joins.
using System;
using System.Collections.Generic;

namespace ESRI.ArcGIS.ADF.CATIDs
{
    // The host's class registry: the host records each class under its key ("HKEY_CLASSES_ROOT\CLSID\{guid}") before it calls the class's ComRegisterFunction.
    public static class ComClasses
    {
        public static readonly Dictionary<string, Type> ByKey = new Dictionary<string, Type>(StringComparer.OrdinalIgnoreCase);

        public static string KeyOf(Type t)
        {
            string id = t.GUID != Guid.Empty ? t.GUID.ToString("B") : t.FullName;
            return @"HKEY_CLASSES_ROOT\CLSID\" + id;
        }

        public static string Register(Type t) { string k = KeyOf(t); ByKey[k] = t; return k; }
    }

    public class ComCategory
    {
        readonly List<Type> classes = new List<Type>();
        public IList<Type> Classes { get { return classes; } }

        /// <summary>
        /// Registration is kept in memory here, and a key that ComClasses does not hold throws
        /// ArgumentException. The ADF helpers instead write an Implemented Categories subkey under
        /// that key in the registry.
        /// </summary>
        internal void Add(string regKey)
        {
            Type t;
            if (!ComClasses.ByKey.TryGetValue(regKey, out t)) throw new ArgumentException("Class not registered: " + regKey);
            if (!classes.Contains(t)) classes.Add(t);
        }

        internal void Remove(string regKey)
        {
            Type t;
            if (ComClasses.ByKey.TryGetValue(regKey, out t)) classes.Remove(t);
        }
    }

    public static class MxExtension
    {
        public static readonly ComCategory Category = new ComCategory();
        public static void Register(string regKey) { Category.Add(regKey); }
        public static void Unregister(string regKey) { Category.Remove(regKey); }
    }

    public static class MxCommands
    {
        public static readonly ComCategory Category = new ComCategory();
        public static void Register(string regKey) { Category.Add(regKey); }
        public static void Unregister(string regKey) { Category.Remove(regKey); }
    }

    public static class MxCommandBars
    {
        public static readonly ComCategory Category = new ComCategory();
        public static void Register(string regKey) { Category.Add(regKey); }
        public static void Unregister(string regKey) { Category.Remove(regKey); }
    }

    public static class MxDockableWindows
    {
        public static readonly ComCategory Category = new ComCategory();
        public static void Register(string regKey) { Category.Add(regKey); }
        public static void Unregister(string regKey) { Category.Remove(regKey); }
    }

    public static class RendererPropertyPages
    {
        public static readonly ComCategory Category = new ComCategory();
        public static void Register(string regKey) { Category.Add(regKey); }
        public static void Unregister(string regKey) { Category.Remove(regKey); }
    }
}
