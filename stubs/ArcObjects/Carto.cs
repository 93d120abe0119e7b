// Stand-in for the host API namespace ESRI.ArcGIS.Carto.

namespace ESRI.ArcGIS.Carto
{
    public class BasicOverposterLayerProperties { }
    public class BasicRasterPicture { }
    public class BmpPictureElement { }
    public class ClassBreaksRenderer { }
    public class FeatureLayer { }
    public class FeatureLayerClass : FeatureLayer { }
    public interface IActiveView { }
    public interface IAnnotateLayerProperties { }
    public interface IAnnotateLayerPropertiesCollection { }
    public interface IAreaSeriesProperties { }
    public interface IBarSeriesProperties { }
    public interface IBasicOverposterLayerProperties { }
    public interface IBivariateRenderer { }
    public interface IBoxPlotSeriesProperties { }
    public interface IClassBreaksRenderer { }
    public interface IClassBreaksUIProperties { }
    public interface IClassify { }
    public interface ICompositeLayer { }
    public interface IDataExclusion { }
    public interface IDataGraphT { }
    public interface IDataGraphTGeneralProperties { }
    public interface IDataGraphTLegendProperties { }
    public interface IDataGraphTPenProperties { }
    public interface IDataGraphTSymbolProperties { }
    public interface IDisplayRelationshipClass { }
    public interface IDisplayTable { }
    public interface IElement { }
    public interface IElementProperties { }
    public interface IEnumLayer { }
    public interface IFeatureIDSet { }
    public interface IFeatureLayer { }
    public interface IFeatureRenderer { }
    public interface IFeatureSelection { }
    public interface IGeoFeatureLayer { }
    public interface IGraphicsContainer { }
    public interface IGroupLayer { }
    public interface IHistogramSeriesProperties { }
    public interface ILabelEngineLayerProperties { }
    public interface ILayer { }
    public interface ILayerFile { }
    public interface ILayerGeneralProperties { }
    public interface ILegendClass { }
    public interface ILegendGroup { }
    public interface ILegendInfo { }
    public interface ILegendItem { }
    public interface ILineSeriesProperties { }
    public interface IMap { }
    public interface IMaps { }
    public interface IOlePictureElement { }
    public interface IPage { }
    public interface IPageLayout { }
    public interface IPieSeriesProperties { }
    public interface IRasterPicture { }
    public interface ISelectionEnvironment { }
    public interface ISeriesProperties { }
    public interface IStandaloneTable { }
    public interface IStandaloneTableCollection { }
    public interface ITableHistogram { }
    public interface ITextElement { }
    public interface IUniqueValueRenderer { }
    public class LayerFile { }
    public class LegendClassClass { }
    public class LegendGroupClass { }
    public class Map { }
    public class NaturalBreaks { }
    public class Page { }
    public class PageLayout { }
    public class ScatterPlotMatrixSeriesProperties { }
    public class SelectionEnvironmentClass { }
    public class StandaloneTableClass { }
    public class TextElement { }
    public class TextElementClass : TextElement { }
    public class UniqueValueRenderer { }
    public enum esriBarStyle { esriBarStyleArrowBar, esriBarStyleBevelBar, esriBarStyleConeBar, esriBarStyleCylinderBar, esriBarStyleDiamondBar, esriBarStyleEllipseBar, esriBarStyleInvArrowBar, esriBarStyleInvConeBar, esriBarStyleInvPyramidBar, esriBarStylePyramidBar, esriBarStyleRectangleBar, esriBarStyleRectangleGradientEdgeBar, esriBarStyleSlantCubeBar, esriLeftSquared }
    public enum esriChartType { esriBarChart }
    public enum esriDataGraphTPenType { None_ }
    public enum esriDataGraphTSymbolType { esriDataGraphTSymbolCircle, esriDataGraphTSymbolCross, esriDataGraphTSymbolDiagCross, esriDataGraphTSymbolDiamond, esriDataGraphTSymbolDown, esriDataGraphTSymbolLeft, esriDataGraphTSymbolNone, esriDataGraphTSymbolRectangle, esriDataGraphTSymbolRight, esriDataGraphTSymbolSmallDot, esriDataGraphTSymbolStar, esriDataGraphTSymbolTriangle }
    public enum esriGraphColorType { esriGraphColorByCategory }
    public enum esriMultiAreaType { esriNoArea, esriStacked100Area, esriStackedArea }
    public enum esriMultiBarType { esriMultiBarSeparate, esriNoBar, esriSelfStackMultiBar, esriSideMultiBar, esriSideSameMultiBar, esriStacked100MultiBar, esriStackedMultiBar }
    public enum esriSelectionResultEnum { esriSelectionResultXOR }
    public enum esriViewDrawPhase { esriViewGeography, esriViewGeoSelection, esriViewGraphics }
}
