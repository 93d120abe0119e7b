// Stand-in for the host API namespace ESRI.ArcGIS.CartoUI (graphs, histograms, renderer property pages).
using System;
using System.Collections.Generic;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.CartoUI
{
    public interface IHistogram
    {
        void GetHistogram(ref object doubleArrayValues, ref object longArrayFrequencies);
    }

    public class TableHistogram : ITableHistogram, IHistogram
    {
        public ITable Table { get; set; }
        public string Field { get; set; }

        public void GetHistogram(ref object doubleArrayValues, ref object longArrayFrequencies) { throw new NotImplementedException(); }
    }

    public interface IRendererPropertyPage
    {
        bool CanEdit(IFeatureRenderer obj);
        UID ClassID { get; }
        string Description { get; }
        string Name { get; }
        int PreviewImage { get; }
        UID RendererClassID { get; }
        string Type { get; }
    }

    public class DataGraphTClass : IDataGraphT
    {
        private readonly List<SeriesProperties> m_series = new List<SeriesProperties>();

        public IDataGraphTGeneralProperties GeneralProperties { get; } = new GraphProperties();
        public IDataGraphTLegendProperties LegendProperties { get; } = new GraphProperties();

        public ISeriesProperties AddSeries(string seriesType)
        {
            var series = new SeriesProperties { SeriesType = seriesType };
            m_series.Add(series);
            return series;
        }

        public void Update(ITrackCancel trackCancel) { }

        public void ExportToFile(string FileName) { throw new NotImplementedException(); }
    }

    public class GraphProperties : IDataGraphTGeneralProperties, IDataGraphTLegendProperties
    {
        public string Title { get; set; }
        public bool Visible { get; set; } = true;
    }

    public class PenProperties : IDataGraphTPenProperties
    {
        public int Color { get; set; }
        public esriDataGraphTPenType Style { get; set; }
        public bool Visible { get; set; } = true;
        public int Width { get; set; } = 1;
    }

    public class SymbolProperties : IDataGraphTSymbolProperties
    {
        public IDataGraphTPenProperties BorderProperties { get; } = new PenProperties();
        public int Color { get; set; }
        public int Height { get; set; } = 5;
        public esriDataGraphTSymbolType Style { get; set; }
        public bool Visible { get; set; } = true;
        public int Width { get; set; } = 5;
    }

    public class SeriesProperties : ISeriesProperties, IBarSeriesProperties, IHistogramSeriesProperties, ILineSeriesProperties,
        IAreaSeriesProperties, IPieSeriesProperties, IBoxPlotSeriesProperties
    {
        private readonly Dictionary<int, string> m_fields = new Dictionary<int, string>();

        public string SeriesType { get; set; }
        public object SourceData { get; set; }
        public string LabelField { get; set; }
        public esriGraphColorType ColorType { get; set; }
        public string ColorPalette { get; set; }
        public bool Marks { get; set; }
        public int BarSize { get; set; } = 100;
        public esriBarStyle BarStyle { get; set; }
        public esriMultiBarType MultipleBarType { get; set; }
        public int BinCount { get; set; }
        public IDataGraphTPenProperties LinesPenProperties { get; } = new PenProperties();
        public int Transparency { get; set; }
        public bool Stairs { get; set; }
        public bool StairsInvert { get; set; }
        public IDataGraphTSymbolProperties SymbolProperties { get; } = new SymbolProperties();
        public esriMultiAreaType MultipleAreaType { get; set; }
        public int ExplodeBiggestSlice { get; set; }
        public int RotatePie { get; set; }
        public int TotalPieAngle { get; set; } = 360;

        public void SetField(int Index, string FieldName) { m_fields[Index] = FieldName; }
    }
}
