// Stand-in for the host API namespace ESRI.ArcGIS.esriSystem.

namespace ESRI.ArcGIS.esriSystem
{
    public interface IClone { }
    public interface IEnumVariantSimple { }
    public interface IExtension { }
    public interface IExtensionConfig { }
    public interface IMemoryBlobStream { }
    public interface IName { }
    public interface IPersistVariant { }
    public interface IPropertySet { }
    public interface IPropertySet2 { }
    public interface ISet { }
    public interface IStepProgressor { }
    public interface ITrackCancel { }
    public interface IUID { }
    public interface IVariantStream { }
    public class MemoryBlobStream { }
    public class PropertySet { }
    public class UID { }
    public class UIDClass : UID { }
    public enum esriDrawPhase { esriDPGeography, esriDPSelection }
    public enum esriExtensionState { esriESDisabled, esriESEnabled }
    public struct tagRECT { public int bottom; public int left; public int right; public int top; }
}
