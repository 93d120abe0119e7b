// Stand-in for the host API namespace ESRI.ArcGIS.CartoUI (graphs, histograms, renderer property pages).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Linq;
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

        /// <summary>
        /// In this stub GetHistogram always throws NotImplementedException, whereas the ArcObjects
        /// TableHistogram fills the two arrays with the values and frequencies of its field in its
        /// table.
        /// </summary>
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

        /// <summary>
        /// Update does nothing in this stub, whereas ArcObjects reads the series data from their
        /// sources here; this stub reads the table only inside ExportToFile.
        /// </summary>
        public void Update(ITrackCancel trackCancel) { }

        // Draws the last series added into a bitmap file, one value a row of its table, labelled by its label field: bars
        // (vertical, horizontal, histogram), a line or an area (vertical or horizontal), or a pie; with its palette, legend,
        // marks, bar size, transparency, stairs and pie angles.
        public void ExportToFile(string FileName)
        {
            // This stub draws only the last series added, whereas an ArcObjects graph draws all of
            // its series; with no series, an empty default series gives a chart with no data.
            var s = m_series.Count == 0 ? new SeriesProperties() : m_series[m_series.Count - 1];
            var labels = new List<string>();
            var values = new List<double>();
            var table = s.SourceData as ITable;
            int valueIndex = table == null || s.Fields.Count == 0 ? -1 : table.FindField(s.Fields.Values.First());
            if (valueIndex >= 0)
            {
                int labelIndex = string.IsNullOrEmpty(s.LabelField) ? -1 : table.FindField(s.LabelField);
                ICursor cursor = table.Search(null, false);
                for (IRow row = cursor.NextRow(); row != null; row = cursor.NextRow())
                {
                    object v = row[valueIndex];
                    labels.Add(labelIndex < 0 ? "" : Convert.ToString(row[labelIndex]));
                    values.Add(v is DBNull || v == null ? 0 : Convert.ToDouble(v));
                }
            }
            string type = s.SeriesType ?? "bar:vertical";
            Color[] palette;
            if (!Palettes.TryGetValue(s.ColorPalette ?? "", out palette)) palette = Palettes["Classic"];
            int alpha = 255 * (100 - Math.Max(0, Math.Min(100, s.Transparency))) / 100;
            Func<int, Color> colour = i => Color.FromArgb(type.StartsWith("area:") || type == "bar:histogram" ? alpha : 255,
                palette[s.ColorType == esriGraphColorType.esriGraphColorCustomAll ? 0 : i % palette.Length]);
            using (var bmp = new Bitmap(480, 320))
            using (var g = Graphics.FromImage(bmp))
            using (var font = new Font(FontFamily.GenericSansSerif, 8))
            {
                g.Clear(Color.White);
                g.DrawString(GeneralProperties.Title ?? "", font, Brushes.Black, 4, 4);
                bool horizontal = type.EndsWith(":horizontal");
                float left = horizontal ? 80 : 40, top = 24, right = bmp.Width - (LegendProperties.Visible ? 120 : 8), bottom = bmp.Height - 24;
                if (LegendProperties.Visible)
                    for (int i = 0; i < labels.Count; i++)
                    {
                        g.FillRectangle(new SolidBrush(colour(i)), right + 12, top + i * 14, 10, 10);
                        g.DrawString(labels[i], font, Brushes.Black, right + 26, top + i * 14 - 2);
                    }
                double max = 0, sum = 0;
                foreach (var v in values) { max = Math.Max(max, v); sum += Math.Max(0, v); }
                int n = Math.Max(1, values.Count);
                if (type == "pie")
                {
                    float size = Math.Min(right - left, bottom - top), angle = s.RotatePie - 90;
                    int biggest = values.IndexOf(max);
                    for (int i = 0; i < values.Count && sum > 0; i++)
                    {
                        float sweep = (float)(Math.Max(0, values[i]) / sum * s.TotalPieAngle), mid = (float)((angle + sweep / 2) * Math.PI / 180);
                        float shift = i == biggest ? size / 2 * s.ExplodeBiggestSlice / 100f : 0;
                        var box = new RectangleF(left + (right - left - size) / 2 + shift * (float)Math.Cos(mid), top + shift * (float)Math.Sin(mid), size, size);
                        g.FillPie(new SolidBrush(colour(i)), box.X, box.Y, box.Width, box.Height, angle, sweep);
                        if (s.Marks) g.DrawString(values[i].ToString("0"), font, Brushes.Black, box.X + size / 2 + size / 3 * (float)Math.Cos(mid), box.Y + size / 2 + size / 3 * (float)Math.Sin(mid));
                        angle += sweep;
                    }
                    bmp.Save(FileName, ImageFormat.Bmp);
                    return;
                }
                // A point at a position along the category axis (in slots) and a value along the value axis.
                Func<double, double, PointF> at = (slot, v) => horizontal
                    ? new PointF(left + (float)(max > 0 ? v / max * (right - left) : 0), top + (float)(slot / n * (bottom - top)))
                    : new PointF(left + (float)(slot / n * (right - left)), bottom - (float)(max > 0 ? v / max * (bottom - top) : 0));
                g.DrawLine(Pens.Black, at(0, 0), horizontal ? at(n, 0) : new PointF(right, bottom));
                g.DrawString(max.ToString("0"), font, Brushes.Black, horizontal ? right - 24 : 2, horizontal ? bottom + 4 : top - 4);
                var points = new List<PointF>();
                for (int i = 0; i < values.Count; i++)
                {
                    PointF axis = at(i + 0.5, 0), p = at(i + 0.5, values[i]);
                    if (horizontal) g.DrawString(labels[i], font, Brushes.Black, 2, axis.Y - 6);
                    else g.DrawString(labels[i], font, Brushes.Black, axis.X - (right - left) / n / 2, bottom + 4);
                    if (type.StartsWith("bar:"))
                    {
                        // A histogram series here draws one full-width bar per table row and
                        // ignores BinCount, unlike ArcObjects, which groups the field's values
                        // into bins before drawing.
                        float f = type == "bar:histogram" ? 1 : s.BarSize / 100f;
                        PointF a = at(i + 0.5 - f / 2, 0), b = at(i + 0.5 + f / 2, values[i]);
                        g.FillRectangle(new SolidBrush(colour(i)), Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Abs(b.X - a.X), Math.Abs(b.Y - a.Y));
                    }
                    if (points.Count > 0 && s.Stairs) points.Add(s.StairsInvert ? at(i - 0.5, values[i]) : at(i + 0.5, values[i - 1]));
                    points.Add(p);
                    if (s.Marks) g.DrawString(values[i].ToString("0"), font, Brushes.Black, p.X + 2, p.Y - 14);
                }
                if (type.StartsWith("area:") && points.Count > 0)
                    g.FillPolygon(new SolidBrush(colour(0)), points.Concat(new[] { at(values.Count - 0.5, 0), at(0.5, 0) }).ToArray());
                if (type.StartsWith("line:"))
                {
                    if (points.Count > 1) g.DrawLines(new Pen(colour(0), 2), points.ToArray());
                    var sym = s.SymbolProperties;
                    for (int i = 0; sym.Visible && sym.Style != esriDataGraphTSymbolType.esriDataGraphTSymbolNone && i < values.Count; i++)
                    {
                        PointF p = at(i + 0.5, values[i]);
                        g.FillEllipse(new SolidBrush(colour(i)), p.X - sym.Width / 2f, p.Y - sym.Height / 2f, sym.Width, sym.Height);
                    }
                }
                bmp.Save(FileName, ImageFormat.Bmp);
            }
        }

        private static readonly Dictionary<string, Color[]> Palettes = new Dictionary<string, Color[]>
        {
            { "Classic", new[] { Color.SteelBlue, Color.IndianRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.Teal } },
            { "Default", new[] { Color.Red, Color.Green, Color.Yellow, Color.Blue, Color.White, Color.Gray } },
            { "Excel", new[] { Color.FromArgb(153, 153, 255), Color.FromArgb(153, 51, 102), Color.FromArgb(255, 255, 204), Color.FromArgb(204, 255, 255) } },
            { "Modern", new[] { Color.FromArgb(255, 102, 102), Color.FromArgb(102, 102, 255), Color.FromArgb(102, 204, 102), Color.FromArgb(255, 204, 102) } },
            { "Pastel", new[] { Color.LightPink, Color.LightBlue, Color.PaleGreen, Color.LightYellow, Color.Thistle, Color.PeachPuff } },
            { "Rainbow", new[] { Color.Red, Color.Orange, Color.Yellow, Color.Green, Color.Blue, Color.Indigo, Color.Violet } },
            { "Solid", new[] { Color.RoyalBlue } },
            { "Tee Chart", new[] { Color.Red, Color.Green, Color.Yellow, Color.Blue, Color.Magenta, Color.Cyan } },
            { "Victorian", new[] { Color.FromArgb(128, 0, 0), Color.FromArgb(0, 64, 64), Color.FromArgb(128, 128, 64), Color.FromArgb(64, 0, 64) } },
            { "Web", new[] { Color.FromArgb(0, 102, 204), Color.FromArgb(255, 153, 0), Color.FromArgb(0, 153, 51), Color.FromArgb(204, 0, 0) } },
            { "Windows XP", new[] { Color.FromArgb(0, 84, 227), Color.FromArgb(61, 149, 255), Color.FromArgb(255, 140, 0), Color.FromArgb(113, 173, 51) } },
        };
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
