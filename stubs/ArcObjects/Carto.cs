// Stand-in for the host API namespace ESRI.ArcGIS.Carto (maps, layers, renderers, legends, layout elements, graphs).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;

namespace ESRI.ArcGIS.Carto
{
    public enum esriViewDrawPhase { esriViewNone = 0, esriViewBackground = 1, esriViewGeography = 2, esriViewGeoSelection = 4, esriViewGraphics = 8 }
    public enum esriSelectionResultEnum { esriSelectionResultNew = 0, esriSelectionResultAdd = 1, esriSelectionResultSubtract = 2, esriSelectionResultAnd = 3, esriSelectionResultXOR = 4 }
    public enum esriChartType { esriBarChart = 0 }
    public enum esriGraphColorType { esriGraphColorCustomAll = 0, esriGraphColorByCategory = 1, esriGraphColorByPalette = 2 }
    public enum esriMultiBarType
    {
        esriNoBar = 0, esriSideMultiBar = 1, esriStackedMultiBar = 2, esriStacked100MultiBar = 3,
        esriSideSameMultiBar = 4, esriSelfStackMultiBar = 5, esriMultiBarSeparate = 6
    }
    public enum esriMultiAreaType { esriNoArea = 0, esriStackedArea = 1, esriStacked100Area = 2 }
    public enum esriBarStyle
    {
        esriBarStyleRectangleBar = 0, esriBarStylePyramidBar = 1, esriBarStyleInvPyramidBar = 2, esriBarStyleCylinderBar = 3,
        esriBarStyleEllipseBar = 4, esriBarStyleConeBar = 5, esriBarStyleInvConeBar = 6, esriBarStyleArrowBar = 7,
        esriBarStyleInvArrowBar = 8, esriBarStyleDiamondBar = 9, esriBarStyleBevelBar = 10, esriBarStyleSlantCubeBar = 11,
        esriBarStyleRectangleGradientEdgeBar = 12, esriLeftSquared = 13
    }
    public enum esriDataGraphTPenType { None_ = 0 }
    public enum esriDataGraphTSymbolType
    {
        esriDataGraphTSymbolRectangle = 0, esriDataGraphTSymbolCircle = 1, esriDataGraphTSymbolTriangle = 2,
        esriDataGraphTSymbolDown = 3, esriDataGraphTSymbolCross = 4, esriDataGraphTSymbolDiagCross = 5,
        esriDataGraphTSymbolStar = 6, esriDataGraphTSymbolDiamond = 7, esriDataGraphTSymbolSmallDot = 8,
        esriDataGraphTSymbolNone = 9, esriDataGraphTSymbolLeft = 10, esriDataGraphTSymbolRight = 11
    }

    // C# gives an interface one indexer name only, so a second parameterised property sits in a base interface.

    public interface ILayer
    {
        string Name { get; set; }
        bool Selectable { get; set; }
        IEnvelope AreaOfInterest { get; }
    }

    public interface ICompositeLayer
    {
        int Count { get; }
        ILayer Layer(int Index);
    }

    public interface IGroupLayer : ILayer, ICompositeLayer { }

    public interface IEnumLayer
    {
        ILayer Next();
        void Reset();
    }

    public interface IFeatureLayer : ILayer
    {
        IFeatureClass FeatureClass { get; set; }
        bool Cached { get; set; }
        IFeatureCursor Search(IQueryFilter QueryFilter, bool Recycling);
    }

    public interface IFeatureIDSet { }
    public interface ILegendItem { }

    public interface IFeatureRendererSymbol
    {
        [IndexerName("SymbolByFeature")] ISymbol this[IFeature Feature] { get; }
    }

    public interface IFeatureRenderer : IFeatureRendererSymbol
    {
        bool CanRender(IFeatureClass featClass, IDisplay Display);
        void PrepareFilter(IFeatureClass fc, IQueryFilter QueryFilter);
        void Draw(IFeatureCursor Cursor, esriDrawPhase drawPhase, IDisplay Display, ITrackCancel trackCancel);
        IFeatureIDSet ExclusionSet { set; }
        [IndexerName("RenderPhase")] bool this[esriDrawPhase drawPhase] { get; }
    }

    public interface IAnnotateLayerProperties
    {
        bool DisplayAnnotation { get; set; }
    }

    public interface ILabelEngineLayerProperties : IAnnotateLayerProperties
    {
        string Expression { get; set; }
        bool IsExpressionSimple { get; set; }
        ITextSymbol Symbol { get; set; }
    }

    public interface IAnnotateLayerPropertiesCollection
    {
        void QueryItem(int Index, ref IAnnotateLayerProperties Properties, ref object placedElements, ref object unplacedElements);
    }

    public class LabelEngineLayerProperties : ILabelEngineLayerProperties
    {
        public bool DisplayAnnotation { get; set; } = true;
        public string Expression { get; set; } = "";
        public bool IsExpressionSimple { get; set; } = true;
        public ITextSymbol Symbol { get; set; } = new TextSymbol();
    }

    // A layer's label classes; a layer starts with one.
    public class AnnotateLayerPropertiesCollection : IAnnotateLayerPropertiesCollection
    {
        private readonly List<IAnnotateLayerProperties> m_items = new List<IAnnotateLayerProperties> { new LabelEngineLayerProperties() };

        /// <summary>
        /// Only Properties is set here, and placedElements and unplacedElements are left as they
        /// were passed in. ArcObjects fills those two with element collections.
        /// </summary>
        public void QueryItem(int Index, ref IAnnotateLayerProperties Properties, ref object placedElements, ref object unplacedElements) { Properties = m_items[Index]; }
    }

    public interface IGeoFeatureLayer : IFeatureLayer
    {
        IFeatureRenderer Renderer { get; set; }
        bool DisplayAnnotation { get; set; }
        IAnnotateLayerPropertiesCollection AnnotationProperties { get; set; }
    }

    public interface IFeatureSelection
    {
        esriSelectionResultEnum CombinationMethod { get; set; }
        ISelectionSet SelectionSet { get; set; }
        void Add(IFeature Feature);
        void Clear();
        void SelectFeatures(IQueryFilter Filter, esriSelectionResultEnum Method, bool justOne);
    }

    public interface IDisplayTable
    {
        ITable DisplayTable { get; }
        ICursor SearchDisplayTable(IQueryFilter pQueryFilter, bool Recycling);
        ISelectionSet SelectDisplayTable(IQueryFilter pQueryFilter, esriSelectionType selType, esriSelectionOption selOption, IWorkspace pSelWorkspace);
    }

    public interface IDisplayRelationshipClass
    {
        void DisplayRelationshipClass(IRelationshipClass relClass, esriJoinType JoinType);
    }

    public interface ILayerGeneralProperties
    {
        string LayerDescription { get; set; }
    }

    public class FeatureLayer : IGeoFeatureLayer, IFeatureSelection, IDisplayTable, IDisplayRelationshipClass, ILayerGeneralProperties, IGeoDataset, ILegendInfo
    {
        private RelQueryTable m_join;
        private ISelectionSet m_selection;

        public string Name { get; set; }
        public bool Selectable { get; set; } = true;
        public bool Cached { get; set; }
        public IFeatureClass FeatureClass { get; set; }
        public IFeatureRenderer Renderer { get; set; }
        public bool DisplayAnnotation { get; set; }
        public IAnnotateLayerPropertiesCollection AnnotationProperties { get; set; } = new AnnotateLayerPropertiesCollection();
        public string LayerDescription { get; set; }
        public esriSelectionResultEnum CombinationMethod { get; set; }
        public ISpatialReference SpatialReference { get { return ((IGeoDataset)FeatureClass).SpatialReference; } }

        // The whole extent of the layer's features.
        public IEnvelope AreaOfInterest
        {
            get
            {
                var bag = new GeometryBag();
                var cursor = FeatureClass.Search(null, false);
                for (IFeature f = cursor.NextFeature(); f != null; f = cursor.NextFeature())
                    if (f.Shape != null) bag.AddGeometry(f.Shape);
                return bag.Envelope;
            }
        }

        // The feature class, or the feature class with the joined table while a join is shown.
        public ITable DisplayTable { get { return m_join ?? (ITable)FeatureClass; } }

        // The selection holds OIDs of the layer's feature class.
        public ISelectionSet SelectionSet
        {
            get { return m_selection ?? (m_selection = new SelectionSet((GdbTable)FeatureClass, new int[0])); }
            set { m_selection = value; }
        }

        public IFeatureCursor Search(IQueryFilter QueryFilter, bool Recycling) { return FeatureClass.Search(QueryFilter, Recycling); }

        public void Add(IFeature Feature) { ((SelectionSet)SelectionSet).Add(((GdbRow)Feature).Oid); }
        public void Clear() { m_selection = null; }

        // The filter runs on the display table, so it may name joined fields.
        public void SelectFeatures(IQueryFilter Filter, esriSelectionResultEnum Method, bool justOne)
        {
            var found = ((SelectionSet)SelectDisplayTable(Filter, esriSelectionType.esriSelectionTypeIDSet, esriSelectionOption.esriSelectionOptionNormal, null)).Oids;
            if (justOne && found.Count > 1) found = found.GetRange(0, 1);
            var old = (SelectionSet)SelectionSet;
            var hits = new HashSet<int>(found);
            IEnumerable<int> oids;
            switch (Method)
            {
                case esriSelectionResultEnum.esriSelectionResultAdd: oids = old.Oids.Concat(found); break;
                case esriSelectionResultEnum.esriSelectionResultSubtract: oids = old.Oids.Where(o => !hits.Contains(o)); break;
                case esriSelectionResultEnum.esriSelectionResultAnd: oids = old.Oids.Where(hits.Contains); break;
                case esriSelectionResultEnum.esriSelectionResultXOR: oids = old.Oids.Where(o => !hits.Contains(o)).Concat(found.Where(o => !old.Contains(o))); break;
                default: oids = found; break;
            }
            m_selection = new SelectionSet((GdbTable)FeatureClass, oids.ToList());
        }

        public ICursor SearchDisplayTable(IQueryFilter pQueryFilter, bool Recycling) { return DisplayTable.Search(pQueryFilter, Recycling); }

        /// <summary>
        /// selType, selOption and pSelWorkspace are ignored here, so every matching row is selected
        /// by ID into an in-memory set. ArcObjects honours them; for example,
        /// esriSelectionOptionOnlyOne keeps a single row.
        /// </summary>
        public ISelectionSet SelectDisplayTable(IQueryFilter pQueryFilter, esriSelectionType selType, esriSelectionOption selOption, IWorkspace pSelWorkspace)
        {
            var table = (GdbTable)DisplayTable;
            return new SelectionSet(table, table.Rows(pQueryFilter).Select(r => r.Oid));
        }

        public void DisplayRelationshipClass(IRelationshipClass relClass, esriJoinType JoinType)
        {
            // Only a MemoryRelationshipClass can be joined here, and any other relationship class
            // fails the cast. ArcObjects accepts any IRelationshipClass. Null removes the join in
            // both.
            m_join = relClass == null ? null : new RelQueryTable((MemoryRelationshipClass)relClass, JoinType);
        }

        // The layer's legend is its renderer's.
        public ILegendGroup this[int Index] { get { return ((ILegendInfo)Renderer)[Index]; } }
        public int LegendGroupCount { get { return (Renderer as ILegendInfo)?.LegendGroupCount ?? 0; } }
        public ILegendItem LegendItem { get { return (Renderer as ILegendInfo)?.LegendItem; } }
        public bool SymbolsAreGraduated { get { return (Renderer as ILegendInfo)?.SymbolsAreGraduated ?? false; } set { } }
    }

    public class FeatureLayerClass : FeatureLayer { }

    public interface IStandaloneTable
    {
        string Name { get; set; }
        ITable Table { get; set; }
    }

    public class StandaloneTable : IStandaloneTable, IDisplayTable, IDisplayRelationshipClass
    {
        private RelQueryTable m_join;
        private string m_name;

        // Named after its table until given a name.
        public string Name { get { return m_name ?? (Table as IDataset)?.Name; } set { m_name = value; } }
        public ITable Table { get; set; }
        public ITable DisplayTable { get { return m_join ?? Table; } }

        public ICursor SearchDisplayTable(IQueryFilter pQueryFilter, bool Recycling) { return DisplayTable.Search(pQueryFilter, Recycling); }

        /// <summary>
        /// As with FeatureLayer, the selection type, option and workspace are ignored here, unlike
        /// in ArcObjects.
        /// </summary>
        public ISelectionSet SelectDisplayTable(IQueryFilter pQueryFilter, esriSelectionType selType, esriSelectionOption selOption, IWorkspace pSelWorkspace)
        {
            var table = (GdbTable)DisplayTable;
            return new SelectionSet(table, table.Rows(pQueryFilter).Select(r => r.Oid));
        }

        /// <summary>
        /// Only a MemoryRelationshipClass can be joined here. ArcObjects takes any relationship
        /// class.
        /// </summary>
        public void DisplayRelationshipClass(IRelationshipClass relClass, esriJoinType JoinType)
        {
            m_join = relClass == null ? null : new RelQueryTable((MemoryRelationshipClass)relClass, JoinType);
        }
    }

    public class StandaloneTableClass : StandaloneTable { }

    public interface IStandaloneTableCollection
    {
        int StandaloneTableCount { get; }
        IStandaloneTable StandaloneTable(int Index);
        void AddStandaloneTable(IStandaloneTable table);
        void RemoveAllStandaloneTables();
    }

    public interface ISelectionEnvironment
    {
        esriSelectionResultEnum CombinationMethod { get; set; }
        IColor DefaultColor { get; set; }
    }

    public class SelectionEnvironment : ISelectionEnvironment
    {
        public esriSelectionResultEnum CombinationMethod { get; set; }
        public IColor DefaultColor { get; set; } = new RgbColor { Green = 255, Blue = 255 };
    }

    public class SelectionEnvironmentClass : SelectionEnvironment { }

    public interface IActiveView
    {
        IEnvelope Extent { get; set; }
        IScreenDisplay ScreenDisplay { get; }
        void Refresh();
        void PartialRefresh(esriViewDrawPhase phase, object Data, IEnvelope envelope);
    }

    public interface IMap
    {
        string Name { get; set; }
        int LayerCount { get; }
        ILayer Layer(int Index);
        IEnumLayer Layers(UID uid, bool recursive);
        void AddLayer(ILayer Layer);
        void DeleteLayer(ILayer Layer);
        void MoveLayer(ILayer Layer, int toIndex);
        void ClearSelection();
        int SelectionCount { get; }
        ISpatialReference SpatialReference { get; set; }
    }

    public interface IMaps
    {
        int Count { get; }
        [IndexerName("Item")] IMap this[int Index] { get; }
    }

    public class Map : IMap, IActiveView, IStandaloneTableCollection
    {
        private readonly List<ILayer> m_layers = new List<ILayer>();
        private readonly List<IStandaloneTable> m_tables = new List<IStandaloneTable>();

        public event Action ContentsChanged;
        public event Action<object> ItemAdded;
        public event Action<object> ItemDeleted;
        public event Action SelectionChanged;
        // Host side: raised after a layer is added, moved or removed, once the map's own events have run.
        public event Action LayersChanged;

        public string Name { get; set; } = "Layers";
        public ISpatialReference SpatialReference { get; set; }
        public IEnvelope Extent { get { return ScreenDisplay.DisplayTransformation.VisibleBounds; } set { ScreenDisplay.DisplayTransformation.VisibleBounds = value; } }
        public IScreenDisplay ScreenDisplay { get; set; } = new ScreenDisplay();
        public int LayerCount { get { return m_layers.Count; } }
        public int SelectionCount { get { return FeatureLayers(m_layers).Sum(l => l.SelectionSet.Count); } }
        public int StandaloneTableCount { get { return m_tables.Count; } }

        public ILayer Layer(int Index) { return m_layers[Index]; }

        /// <summary>
        /// This always throws here. ArcObjects returns an enumerator over the map's layers that
        /// implement the interface the UID names, descending into group layers when recursive is
        /// true.
        /// </summary>
        public IEnumLayer Layers(UID uid, bool recursive) { throw new NotImplementedException(); }

        public void AddLayer(ILayer Layer)
        {
            m_layers.Insert(0, Layer);
            ItemAdded?.Invoke(Layer);
            LayersChanged?.Invoke();
        }

        public void DeleteLayer(ILayer Layer)
        {
            if (!m_layers.Remove(Layer)) return;
            ItemDeleted?.Invoke(Layer);
            LayersChanged?.Invoke();
        }

        public void MoveLayer(ILayer Layer, int toIndex)
        {
            if (!m_layers.Remove(Layer)) return;
            m_layers.Insert(Math.Max(0, Math.Min(toIndex, m_layers.Count)), Layer);
            LayersChanged?.Invoke();
        }

        // Raised when the document's contents are brought up to date, not by each layer change.
        internal void RaiseContentsChanged() { ContentsChanged?.Invoke(); }

        public void ClearSelection()
        {
            foreach (var layer in FeatureLayers(m_layers)) layer.Clear();
            SelectionChanged?.Invoke();
        }

        private static IEnumerable<IFeatureSelection> FeatureLayers(IEnumerable<ILayer> layers)
        {
            foreach (var layer in layers)
            {
                if (layer is IFeatureSelection selection) yield return selection;
                if (layer is ICompositeLayer group)
                    foreach (var inner in FeatureLayers(Enumerable.Range(0, group.Count).Select(group.Layer))) yield return inner;
            }
        }

        public void Refresh() { (ScreenDisplay as ScreenDisplay)?.Invalidate(true); }

        /// <summary>
        /// The phase, data and envelope are ignored and the whole view is redrawn. ArcObjects
        /// redraws only the given phase within the envelope.
        /// </summary>
        public void PartialRefresh(esriViewDrawPhase phase, object Data, IEnvelope envelope) { Refresh(); }

        public IStandaloneTable StandaloneTable(int Index) { return m_tables[Index]; }

        public void AddStandaloneTable(IStandaloneTable table)
        {
            m_tables.Add(table);
            ItemAdded?.Invoke(table);
        }

        public void RemoveAllStandaloneTables() { m_tables.Clear(); }
    }

    public interface IElement
    {
        IGeometry Geometry { get; set; }
    }

    public interface IElementProperties
    {
        string Name { get; set; }
        string Type { get; set; }
    }

    public interface ITextElement
    {
        string Text { get; set; }
        ITextSymbol Symbol { get; set; }
    }

    public class TextElement : IElement, IElementProperties, ITextElement
    {
        public IGeometry Geometry { get; set; }
        public string Name { get; set; }
        public string Type { get; set; } = "Text";
        public string Text { get; set; }
        public ITextSymbol Symbol { get; set; } = new TextSymbol();
    }

    public class TextElementClass : TextElement { }

    public interface IOlePictureElement
    {
        void ImportPicture(stdole.IPictureDisp picture);
    }

    public class BmpPictureElement : IElement, IElementProperties, IOlePictureElement
    {
        public IGeometry Geometry { get; set; }
        public string Name { get; set; }
        public string Type { get; set; } = "Picture";
        public stdole.IPictureDisp Picture { get; private set; }

        public void ImportPicture(stdole.IPictureDisp picture) { Picture = picture; }
    }

    public interface IRasterPicture
    {
        stdole.IPictureDisp LoadPicture(string FileName);
    }

    public class BasicRasterPicture : IRasterPicture
    {
        public stdole.IPictureDisp LoadPicture(string FileName)
        {
            using (var image = System.Drawing.Image.FromFile(FileName))
                return new stdole.StdPicture(new System.Drawing.Bitmap(image));
        }
    }

    public interface IGraphicsContainer
    {
        void AddElement(IElement Element, int zorder);
        void DeleteElement(IElement Element);
        void UpdateElement(IElement Element);
        void Reset();
        IElement Next();
    }

    public interface IPage
    {
        short Orientation { get; set; }
    }

    public class Page : IPage
    {
        private short m_orientation = 1;

        public event Action PageSizeChanged;

        public short Orientation
        {
            get { return m_orientation; }
            set
            {
                m_orientation = value;
                PageSizeChanged?.Invoke();
            }
        }
    }

    public interface IPageLayout
    {
        IPage Page { get; }
    }

    // A data frame on the page, showing its map.
    public class MapFrame : IElement, IElementProperties
    {
        public IGeometry Geometry { get; set; }
        public string Name { get; set; }
        public string Type { get; set; } = "Data Frame";
        public IMap Map { get; set; }
    }

    public class PageLayout : IPageLayout, IGraphicsContainer, IActiveView
    {
        private readonly List<IElement> m_elements = new List<IElement>();
        private int m_next;

        public event Action FocusMapChanged;

        // A new page holds a data frame for the document's map, in inches on a letter page.
        public PageLayout(IMap map)
        {
            var frame = new Envelope();
            frame.PutCoords(0.5, 0.5, 8.0, 10.5);
            m_elements.Add(new MapFrame { Map = map, Name = map.Name, Geometry = frame });
        }

        public IPage Page { get; } = new Page();
        /// <summary>
        /// Extent is only stored here and does not touch the screen display's visible bounds,
        /// unlike Map's Extent. In ArcObjects, setting a page layout's extent changes what the view
        /// shows.
        /// </summary>
        public IEnvelope Extent { get; set; }
        public IScreenDisplay ScreenDisplay { get; } = new ScreenDisplay();

        // Host side: the page's elements, bottom to top.
        public IEnumerable<IElement> Elements { get { return m_elements; } }

        public void Refresh() { ((ScreenDisplay)ScreenDisplay).Invalidate(true); }

        /// <summary>
        /// As in Map, the phase and envelope are ignored and the whole page is redrawn. ArcObjects
        /// limits the redraw to them.
        /// </summary>
        public void PartialRefresh(esriViewDrawPhase phase, object Data, IEnvelope envelope) { Refresh(); }

        public void AddElement(IElement Element, int zorder) { m_elements.Add(Element); }

        public void DeleteElement(IElement Element) { m_elements.Remove(Element); }

        /// <summary>
        /// This does nothing here. In ArcObjects it tells the container and its view that the
        /// element changed, so the change is drawn and events fire.
        /// </summary>
        public void UpdateElement(IElement Element) { }

        public void Reset() { m_next = 0; }

        public IElement Next() { return m_next < m_elements.Count ? m_elements[m_next++] : null; }
    }

    public interface ILegendClass
    {
        string Label { get; set; }
        ISymbol Symbol { get; set; }
    }

    public class LegendClass : ILegendClass
    {
        public string Label { get; set; }
        public ISymbol Symbol { get; set; }
    }

    public class LegendClassClass : LegendClass { }

    public interface ILegendGroup
    {
        string Heading { get; set; }
        bool Editable { get; set; }
        int ClassCount { get; }
        ILegendClass Class(int Index);
        void AddClass(ILegendClass LegendClass);
    }

    public class LegendGroup : ILegendGroup
    {
        private readonly List<ILegendClass> m_classes = new List<ILegendClass>();

        public string Heading { get; set; }
        public bool Editable { get; set; } = true;
        public int ClassCount { get { return m_classes.Count; } }

        public ILegendClass Class(int Index) { return m_classes[Index]; }

        public void AddClass(ILegendClass LegendClass) { m_classes.Add(LegendClass); }
    }

    public class LegendGroupClass : LegendGroup { }

    public interface ILegendInfo
    {
        [IndexerName("LegendGroup")] ILegendGroup this[int Index] { get; }
        int LegendGroupCount { get; }
        ILegendItem LegendItem { get; }
        bool SymbolsAreGraduated { get; set; }
    }

    public interface IClassBreaksBreak
    {
        [IndexerName("Break")] double this[int Index] { get; set; }
    }

    public interface IClassBreaksLabel
    {
        [IndexerName("Label")] string this[int Index] { get; set; }
    }

    public interface IClassBreaksRenderer : IClassBreaksBreak, IClassBreaksLabel
    {
        string Field { get; set; }
        int BreakCount { get; set; }
        double MinimumBreak { get; set; }
        bool SortClassesAscending { get; set; }
        [IndexerName("Symbol")] ISymbol this[int Index] { get; set; }
    }

    public interface IClassBreaksUIProperties
    {
        string ColorRamp { get; set; }
        UID Method { get; set; }
        [IndexerName("LowBreak")] double this[int Index] { get; set; }
    }

    public interface IDataExclusion
    {
        string ExclusionClause { get; set; }
        string ExclusionLabel { get; set; }
        ISymbol ExclusionSymbol { get; set; }
        bool ShowExclusionClass { get; set; }
    }

    public class ClassBreaksRenderer : IClassBreaksRenderer, IClassBreaksUIProperties, IDataExclusion, IFeatureRenderer, ILegendInfo
    {
        private readonly List<double> m_breaks = new List<double>();
        private readonly List<double> m_lowBreaks = new List<double>();
        private readonly LegendGroup m_group = new LegendGroup();

        public string Field { get; set; }
        public double MinimumBreak { get; set; }
        public bool SortClassesAscending { get; set; } = true;
        public string ColorRamp { get; set; }
        public UID Method { get; set; }
        public string ExclusionClause { get; set; }
        public string ExclusionLabel { get; set; }
        public ISymbol ExclusionSymbol { get; set; }
        public bool ShowExclusionClass { get; set; }
        /// <summary>
        /// The set is discarded here, so no feature is left out of drawing. ArcObjects skips the
        /// features in the exclusion set when it draws.
        /// </summary>
        public IFeatureIDSet ExclusionSet { set { } }
        public int LegendGroupCount { get { return 1; } }
        public ILegendItem LegendItem { get { return null; } }
        public bool SymbolsAreGraduated { get; set; }

        public int BreakCount
        {
            get { return m_breaks.Count; }
            // Setting a count only grows the break, low-break and legend lists here, and a smaller
            // value leaves them as they are. ArcObjects resizes the renderer to the count given.
            set
            {
                while (m_breaks.Count < value) { m_breaks.Add(0); m_lowBreaks.Add(0); m_group.AddClass(new LegendClass()); }
            }
        }

        double IClassBreaksBreak.this[int Index] { get { return m_breaks[Index]; } set { m_breaks[Index] = value; } }
        string IClassBreaksLabel.this[int Index] { get { return m_group.Class(Index).Label; } set { m_group.Class(Index).Label = value; } }
        ISymbol IClassBreaksRenderer.this[int Index] { get { return m_group.Class(Index).Symbol; } set { m_group.Class(Index).Symbol = value; } }
        double IClassBreaksUIProperties.this[int Index] { get { return m_lowBreaks[Index]; } set { m_lowBreaks[Index] = value; } }
        ILegendGroup ILegendInfo.this[int Index] { get { return m_group; } }
        bool IFeatureRenderer.this[esriDrawPhase drawPhase] { get { return drawPhase == esriDrawPhase.esriDPGeography; } }

        // The class of the first break at or above the field's value.
        ISymbol IFeatureRendererSymbol.this[IFeature Feature]
        {
            // ExclusionClause and ShowExclusionClass take no part in the lookup here, so an
            // excluded feature still gets a class symbol. ArcObjects leaves features matching the
            // clause out of the classes.
            get
            {
                object v = Feature[Feature.Fields.FindField(Field)];
                if (v == null || v is DBNull) return null;
                int i = m_breaks.FindIndex(b => Convert.ToDouble(v) <= b);
                return i < 0 ? null : m_group.Class(i).Symbol;
            }
        }

        public bool CanRender(IFeatureClass featClass, IDisplay Display) { return featClass != null; }
        public void PrepareFilter(IFeatureClass fc, IQueryFilter QueryFilter) { }
        public void Draw(IFeatureCursor Cursor, esriDrawPhase drawPhase, IDisplay Display, ITrackCancel trackCancel) { Renderers.Draw(this, Cursor, Display); }
    }

    internal static class Renderers
    {
        // Each feature with the symbol the renderer gives it; a feature without one is not drawn.
        internal static void Draw(IFeatureRendererSymbol renderer, IFeatureCursor cursor, IDisplay display)
        {
            // Every shape is drawn as a polygon here, whatever its geometry type, and trackCancel
            // is never checked. ArcObjects draws points and lines with the matching display calls
            // and can be cancelled.
            for (IFeature f = cursor.NextFeature(); f != null; f = cursor.NextFeature())
            {
                var symbol = renderer[f];
                if (symbol == null) continue;
                display.SetSymbol(symbol);
                display.DrawPolygon(f.Shape);
            }
        }
    }

    public interface IUniqueValueField
    {
        [IndexerName("Field")] string this[int Index] { get; set; }
    }

    public interface IUniqueValueLabel
    {
        [IndexerName("Label")] string this[string Value] { get; set; }
    }

    public interface IUniqueValueRenderer : IUniqueValueField, IUniqueValueLabel
    {
        int FieldCount { get; set; }
        void AddValue(string Value, string Heading, ISymbol Symbol);
        [IndexerName("Symbol")] ISymbol this[string Value] { get; set; }
    }

    public interface IBivariateRenderer
    {
        void CreateLegend();
    }

    public class UniqueValueRenderer : IUniqueValueRenderer, IFeatureRenderer, ILegendInfo
    {
        private readonly List<string> m_fields = new List<string>();
        private readonly Dictionary<string, LegendClass> m_values = new Dictionary<string, LegendClass>();
        private readonly LegendGroup m_group = new LegendGroup();

        /// <summary>
        /// The set is discarded here, unlike ArcObjects, which skips excluded features when
        /// drawing.
        /// </summary>
        public IFeatureIDSet ExclusionSet { set { } }
        public int LegendGroupCount { get { return 1; } }
        public ILegendItem LegendItem { get { return null; } }
        public bool SymbolsAreGraduated { get; set; }

        public int FieldCount
        {
            get { return m_fields.Count; }
            set { while (m_fields.Count < value) m_fields.Add(null); }
        }

        public void AddValue(string Value, string Heading, ISymbol Symbol)
        {
            var legendClass = new LegendClass { Label = Value, Symbol = Symbol };
            m_values[Value] = legendClass;
            m_group.AddClass(legendClass);
        }

        string IUniqueValueField.this[int Index] { get { return m_fields[Index]; } set { m_fields[Index] = value; } }
        string IUniqueValueLabel.this[string Value] { get { return m_values[Value].Label; } set { m_values[Value].Label = value; } }
        ISymbol IUniqueValueRenderer.this[string Value] { get { return m_values[Value].Symbol; } set { m_values[Value].Symbol = value; } }
        ILegendGroup ILegendInfo.this[int Index] { get { return m_group; } }
        bool IFeatureRenderer.this[esriDrawPhase drawPhase] { get { return drawPhase == esriDrawPhase.esriDPGeography; } }

        // The symbol of the feature's value (the fields' values joined by commas).
        ISymbol IFeatureRendererSymbol.this[IFeature Feature]
        {
            get
            {
                var values = m_fields.Select(name => Feature[Feature.Fields.FindField(name)]);
                return m_values.TryGetValue(string.Join(",", values.Select(v => Convert.ToString(v))), out var c) ? c.Symbol : null;
            }
        }

        public bool CanRender(IFeatureClass featClass, IDisplay Display) { return featClass != null; }
        public void PrepareFilter(IFeatureClass fc, IQueryFilter QueryFilter) { }
        public void Draw(IFeatureCursor Cursor, esriDrawPhase drawPhase, IDisplay Display, ITrackCancel trackCancel) { Renderers.Draw(this, Cursor, Display); }
    }

    public interface IClassify
    {
        UID ClassID { get; }
        object ClassBreaks { get; }
        void SetHistogramData(object doubleArrayValues, object longArrayFrequencies);
        void Classify(ref int numClasses);
    }

    public class NaturalBreaks : IClassify
    {
        public UID ClassID { get; } = new UID { Value = "NaturalBreaks" };
        /// <summary>
        /// Every member but ClassID throws NotImplementedException here. The library's
        /// NaturalBreaks takes histogram data and computes class breaks with the natural breaks
        /// (Jenks) method.
        /// </summary>
        public object ClassBreaks { get { throw new NotImplementedException(); } }

        public void SetHistogramData(object doubleArrayValues, object longArrayFrequencies) { throw new NotImplementedException(); }
        public void Classify(ref int numClasses) { throw new NotImplementedException(); }
    }

    public interface ITableHistogram
    {
        ITable Table { get; set; }
        string Field { get; set; }
    }

    public interface ILayerFile
    {
        void New(string Filename);
        void ReplaceContents(ILayer Layer);
        void Save();
    }

    public class LayerFile : ILayerFile
    {
        public string Filename { get; private set; }
        public ILayer Layer { get; private set; }

        public void New(string Filename) { this.Filename = Filename; }
        public void ReplaceContents(ILayer Layer) { this.Layer = Layer; }
        // The stand-in's plain layer file: name, description and the data source (workspace path, dataset name), one per line.
        public void Save()
        {
            var data = (Layer as IFeatureLayer)?.FeatureClass as IDataset;
            System.IO.File.WriteAllLines(Workspace.FullPath(Filename), new[] { "name=" + Layer.Name, "description=" + (Layer as ILayerGeneralProperties)?.LayerDescription,
                "workspace=" + data?.Workspace.PathName, "dataset=" + data?.Name });
        }
    }

    public interface IBasicOverposterLayerProperties { }

    public class BasicOverposterLayerProperties : IBasicOverposterLayerProperties { }

    public interface IDataGraphTGeneralProperties
    {
        string Title { get; set; }
    }

    public interface IDataGraphTLegendProperties
    {
        bool Visible { get; set; }
    }

    public interface IDataGraphTPenProperties
    {
        int Color { get; set; }
        esriDataGraphTPenType Style { get; set; }
        bool Visible { get; set; }
        int Width { get; set; }
    }

    public interface IDataGraphTSymbolProperties
    {
        IDataGraphTPenProperties BorderProperties { get; }
        int Color { get; set; }
        int Height { get; set; }
        esriDataGraphTSymbolType Style { get; set; }
        bool Visible { get; set; }
        int Width { get; set; }
    }

    public interface ISeriesProperties
    {
        object SourceData { get; set; }
        string LabelField { get; set; }
        esriGraphColorType ColorType { get; set; }
        string ColorPalette { get; set; }
        bool Marks { get; set; }
        void SetField(int Index, string FieldName);
    }

    public interface IBarSeriesProperties
    {
        int BarSize { get; set; }
        esriBarStyle BarStyle { get; set; }
        esriMultiBarType MultipleBarType { get; set; }
    }

    public interface IHistogramSeriesProperties
    {
        int BinCount { get; set; }
        IDataGraphTPenProperties LinesPenProperties { get; }
        int Transparency { get; set; }
    }

    public interface ILineSeriesProperties
    {
        bool Stairs { get; set; }
        bool StairsInvert { get; set; }
        IDataGraphTSymbolProperties SymbolProperties { get; }
    }

    public interface IAreaSeriesProperties
    {
        esriMultiAreaType MultipleAreaType { get; set; }
        bool Stairs { get; set; }
        bool StairsInvert { get; set; }
        int Transparency { get; set; }
    }

    public interface IPieSeriesProperties
    {
        int ExplodeBiggestSlice { get; set; }
        int RotatePie { get; set; }
        int TotalPieAngle { get; set; }
    }

    public interface IBoxPlotSeriesProperties { }

    public class ScatterPlotMatrixSeriesProperties { }

    public interface IDataGraphT
    {
        IDataGraphTGeneralProperties GeneralProperties { get; }
        IDataGraphTLegendProperties LegendProperties { get; }
        ISeriesProperties AddSeries(string seriesType);
        void Update(ITrackCancel trackCancel);
        void ExportToFile(string FileName);
    }
}
