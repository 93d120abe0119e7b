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

        // The system's save dialog; the chosen folder becomes FinalLocation and the file name Name.
        public bool DoModalSave(int parentWindow)
        {
            // This stub shows the Windows save-file dialog and ignores parentWindow, whereas
            // ArcObjects shows its own catalog browser, modal to that window.
            using (var d = new System.Windows.Forms.SaveFileDialog { Title = Title, FileName = Name })
            {
                if (ObjectFilter is GxFilterShapefilesClass) d.Filter = "Shapefiles (*.shp)|*.shp";
                if (d.ShowDialog() != System.Windows.Forms.DialogResult.OK) return false;
                Name = System.IO.Path.GetFileName(d.FileName);
                FinalLocation = new GxFolder(System.IO.Path.GetDirectoryName(d.FileName));
                return true;
            }
        }
    }

    internal class GxFolder : IGxObject
    {
        public GxFolder(string path) { FullName = path; }
        public string FullName { get; private set; }
    }
}
