// Stand-in for the host API namespace ESRI.ArcGIS.CatalogUI (the catalog save dialog).
using System;
using ESRI.ArcGIS.Catalog;

namespace ESRI.ArcGIS.CatalogUI
{
    public interface IGxApplication { }

    public interface IGxDialog
    {
        bool AllowMultiSelect { get; set; }
        string ButtonCaption { get; set; }
        string Title { get; set; }
        string Name { get; set; }
        IGxObjectFilter ObjectFilter { get; set; }
        IGxObject FinalLocation { get; }
        bool DoModalSave(int parentWindow);
    }

    public class GxDialogClass : IGxDialog
    {
        public bool AllowMultiSelect { get; set; }
        public string ButtonCaption { get; set; }
        public string Title { get; set; }
        public string Name { get; set; }
        public IGxObjectFilter ObjectFilter { get; set; }
        public IGxObject FinalLocation { get; private set; }

        public bool DoModalSave(int parentWindow) { throw new NotImplementedException(); }
    }
}
