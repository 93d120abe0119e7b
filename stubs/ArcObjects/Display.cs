// Stand-in for the host API namespace ESRI.ArcGIS.Display.

namespace ESRI.ArcGIS.Display
{
    public class CancelTracker { }
    public class CancelTrackerClass : CancelTracker { }
    public class CartographicLineSymbol { }
    public interface ICartographicLineSymbol { }
    public interface IColor { }
    public interface IDisplay { }
    public interface IDisplayTransformation { }
    public interface IEnumColors { }
    public interface IEnumStyleGalleryItem { }
    public interface IFillSymbol { }
    public interface ILabelStyle { }
    public interface ILineProperties { }
    public interface ILineSymbol { }
    public interface IMultiPartColorRamp { }
    public interface INewCircleFeedback { }
    public interface INewEnvelopeFeedback { }
    public interface INewLineFeedback { }
    public interface INewPolygonFeedback { }
    public interface IPresetColorRamp { }
    public interface IRandomColorRamp { }
    public interface IRgbColor { }
    public interface IScreenDisplay { }
    public interface ISimpleFillSymbol { }
    public interface ISimpleLineSymbol { }
    public interface IStyleGallery { }
    public interface IStyleGalleryItem { }
    public interface IStyleGalleryStorage { }
    public interface ISymbol { }
    public interface ITextSymbol { }
    public class NewCircleFeedback { }
    public class NewEnvelopeFeedback { }
    public class NewLineFeedback { }
    public class NewPolygonFeedback { }
    public class PresetColorRampClass { }
    public class RandomColorRamp { }
    public class RgbColor { }
    public class RgbColorClass : RgbColor { }
    public class SimpleFillSymbol { }
    public class SimpleFillSymbolClass : SimpleFillSymbol { }
    public class SimpleLineSymbol { }
    public class SimpleLineSymbolClass : SimpleLineSymbol { }
    public class TextSymbol { }
    public class TextSymbolClass : TextSymbol { }
    public enum esriLineCapStyle { esriLCSRound }
    public enum esriLineJoinStyle { esriLJSRound }
    public enum esriSimpleFillStyle { esriSFSBackwardDiagonal, esriSFSCross, esriSFSDiagonalCross, esriSFSForwardDiagonal, esriSFSHollow, esriSFSHorizontal, esriSFSNull, esriSFSSolid, esriSFSVertical }
    public enum esriSimpleLineStyle { esriSLSSolid }
}
