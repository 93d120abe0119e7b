// Stand-in for the host API namespace ESRI.ArcGIS.CartoUI (graphs, histograms, renderer property pages).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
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

        // Draws the series as bars, one a row of the series' table, labelled by its label field, into a bitmap file.
        public void ExportToFile(string FileName)
        {
            var bars = new List<KeyValuePair<string, double>>();
            foreach (var s in m_series)
            {
                var table = s.SourceData as ITable;
                string field;
                if (table == null || !s.Fields.TryGetValue(1, out field)) continue;
                int valueIndex = table.FindField(field), labelIndex = string.IsNullOrEmpty(s.LabelField) ? -1 : table.FindField(s.LabelField);
                if (valueIndex < 0) continue;
                ICursor cursor = table.Search(null, false);
                for (IRow row = cursor.NextRow(); row != null; row = cursor.NextRow())
                {
                    object v = row[valueIndex];
                    bars.Add(new KeyValuePair<string, double>(labelIndex < 0 ? "" : Convert.ToString(row[labelIndex]), v is DBNull || v == null ? 0 : Convert.ToDouble(v)));
                }
            }
            using (var bmp = new Bitmap(480, 320))
            using (var g = Graphics.FromImage(bmp))
            using (var font = new Font(FontFamily.GenericSansSerif, 8))
            {
                g.Clear(Color.White);
                g.DrawString(GeneralProperties.Title ?? "", font, Brushes.Black, 4, 4);
                double max = 0;
                foreach (var b in bars) max = Math.Max(max, b.Value);
                float left = 40, bottom = bmp.Height - 24, height = bottom - 24, width = (bmp.Width - left - 8) / Math.Max(1, bars.Count);
                g.DrawLine(Pens.Black, left, bottom, bmp.Width - 8, bottom);
                g.DrawString(max.ToString("0"), font, Brushes.Black, 2, 20);
                for (int i = 0; i < bars.Count; i++)
                {
                    float h = max > 0 ? (float)(bars[i].Value / max * height) : 0, x = left + i * width;
                    g.FillRectangle(new SolidBrush(Palette[i % Palette.Length]), x + width * 0.1f, bottom - h, width * 0.8f, h);
                    g.DrawString(bars[i].Key, font, Brushes.Black, x + width * 0.1f, bottom + 4);
                }
                bmp.Save(FileName, ImageFormat.Bmp);
            }
        }

        private static readonly Color[] Palette = { Color.SteelBlue, Color.IndianRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.Teal };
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
        internal readonly Dictionary<int, string> Fields = new Dictionary<int, string>();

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

        public void SetField(int Index, string FieldName) { Fields[Index] = FieldName; }
    }
}
