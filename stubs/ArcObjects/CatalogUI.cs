// Stand-in for the host API namespace ESRI.ArcGIS.CatalogUI.

namespace ESRI.ArcGIS.CatalogUI
{
    public class GxDialogClass { }
    public interface IGxApplication { }
    public interface IGxDialog { }
}
