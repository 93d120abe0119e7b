// Stand-in for the host API namespace ESRI.ArcGIS.Display (colours, ramps, symbols, styles, displays and feedbacks).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geometry;
using NTS = NetTopologySuite.Geometries;
using Point = ESRI.ArcGIS.Geometry.Point;

namespace ESRI.ArcGIS.Display
{
    public enum esriLineCapStyle { esriLCSButt = 0, esriLCSRound = 1, esriLCSSquare = 2 }
    public enum esriLineJoinStyle { esriLJSMitre = 0, esriLJSRound = 1, esriLJSBevel = 2 }
    public enum esriSimpleFillStyle
    {
        esriSFSSolid = 0, esriSFSNull = 1, esriSFSHollow = 1, esriSFSHorizontal = 2, esriSFSVertical = 3,
        esriSFSForwardDiagonal = 4, esriSFSBackwardDiagonal = 5, esriSFSCross = 6, esriSFSDiagonalCross = 7
    }
    /// <summary>
    /// This stub lacks the dash-dot, dash-dot-dot and inside-frame line styles that ArcObjects
    /// defines.
    /// </summary>
    public enum esriSimpleLineStyle { esriSLSSolid = 0, esriSLSDash = 1, esriSLSDot = 2, esriSLSNull = 5 }

    public interface IColor
    {
        int RGB { get; set; }
    }

    public interface IRgbColor : IColor
    {
        int Red { get; set; }
        int Green { get; set; }
        int Blue { get; set; }
    }

    public class RgbColor : IRgbColor, IClone
    {
        public int Red { get; set; }
        public int Green { get; set; }
        public int Blue { get; set; }

        public int RGB
        {
            get { return Red | (Green << 8) | (Blue << 16); }
            set
            {
                Red = value & 0xFF;
                Green = (value >> 8) & 0xFF;
                Blue = (value >> 16) & 0xFF;
            }
        }

        public IClone Clone() { return new RgbColor { RGB = RGB }; }
    }

    public class RgbColorClass : RgbColor { }

    public interface IEnumColors
    {
        IColor Next();
        void Reset();
    }

    public class EnumColors : IEnumColors
    {
        private readonly List<IColor> m_colors;
        private int m_next;

        public EnumColors(List<IColor> colors) { m_colors = colors; }

        public IColor Next() { return m_next < m_colors.Count ? m_colors[m_next++] : null; }

        public void Reset() { m_next = 0; }
    }

    public interface IMultiPartColorRamp
    {
        int Size { get; set; }
        void CreateRamp(ref bool ok);
        IEnumColors Colors { get; }
    }

    public interface IRandomColorRamp
    {
        int StartHue { get; set; }
        int EndHue { get; set; }
        int MinSaturation { get; set; }
        int MaxSaturation { get; set; }
        int MinValue { get; set; }
        int MaxValue { get; set; }
        int Size { get; set; }
        void CreateRamp(ref bool ok);
        IEnumColors Colors { get; }
    }

    public class RandomColorRamp : IRandomColorRamp
    {
        private readonly List<IColor> m_colors = new List<IColor>();

        public int StartHue { get; set; } = 0;
        public int EndHue { get; set; } = 360;
        public int MinSaturation { get; set; } = 15;
        public int MaxSaturation { get; set; } = 30;
        public int MinValue { get; set; } = 99;
        public int MaxValue { get; set; } = 100;
        public int Size { get; set; }
        public IEnumColors Colors { get { return new EnumColors(m_colors); } }

        public void CreateRamp(ref bool ok)
        {
            // Each call uses a new unseeded Random, so no two ramps match. The ArcObjects ramp has
            // Seed and UseSeed to repeat a ramp, and this stub has neither.
            var random = new Random();
            m_colors.Clear();
            for (int i = 0; i < Size; i++)
            {
                double h = random.Next(Math.Min(StartHue, EndHue), Math.Max(StartHue, EndHue) + 1) % 360;
                double s = random.Next(MinSaturation, MaxSaturation + 1) / 100.0;
                double v = random.Next(MinValue, MaxValue + 1) / 100.0;
                m_colors.Add(FromHsv(h, s, v));
            }
            ok = Size > 0;
        }

        private static IColor FromHsv(double h, double s, double v)
        {
            double c = v * s, x = c * (1 - Math.Abs(h / 60 % 2 - 1)), m = v - c;
            double r = 0, g = 0, b = 0;
            if (h < 60) { r = c; g = x; }
            else if (h < 120) { r = x; g = c; }
            else if (h < 180) { g = c; b = x; }
            else if (h < 240) { g = x; b = c; }
            else if (h < 300) { r = x; b = c; }
            else { r = c; b = x; }
            return new RgbColor { Red = (int)Math.Round((r + m) * 255), Green = (int)Math.Round((g + m) * 255), Blue = (int)Math.Round((b + m) * 255) };
        }
    }

    public interface IPresetColorRamp
    {
        [IndexerName("PresetColor")] IColor this[int Index] { get; set; }
    }

    public class PresetColorRamp : IPresetColorRamp
    {
        private readonly Dictionary<int, IColor> m_colors = new Dictionary<int, IColor>();

        [IndexerName("PresetColor")]
        public IColor this[int Index]
        {
            get { return m_colors.TryGetValue(Index, out var color) ? color : null; }
            set { m_colors[Index] = value; }
        }
    }

    public class PresetColorRampClass : PresetColorRamp { }

    public interface ISymbol { }

    public interface ILineSymbol : ISymbol
    {
        IColor Color { get; set; }
        double Width { get; set; }
    }

    public interface ISimpleLineSymbol : ILineSymbol
    {
        esriSimpleLineStyle Style { get; set; }
    }

    public interface ICartographicLineSymbol : ILineSymbol
    {
        esriLineCapStyle Cap { get; set; }
        esriLineJoinStyle Join { get; set; }
    }

    public interface ILineProperties
    {
        double Offset { get; set; }
    }

    public interface IFillSymbol : ISymbol
    {
        IColor Color { get; set; }
        ILineSymbol Outline { get; set; }
    }

    public interface ISimpleFillSymbol : IFillSymbol
    {
        esriSimpleFillStyle Style { get; set; }
    }

    public interface ITextSymbol : ISymbol
    {
        stdole.IFontDisp Font { get; set; }
        IColor Color { get; set; }
    }

    public class SimpleLineSymbol : ISimpleLineSymbol, IClone
    {
        public IColor Color { get; set; } = new RgbColor();
        public double Width { get; set; } = 1;
        public esriSimpleLineStyle Style { get; set; }

        public IClone Clone() { return new SimpleLineSymbol { Color = Color, Width = Width, Style = Style }; }
    }

    public class SimpleLineSymbolClass : SimpleLineSymbol { }

    public class CartographicLineSymbol : ICartographicLineSymbol, ILineProperties
    {
        public IColor Color { get; set; } = new RgbColor();
        public double Width { get; set; } = 1;
        public esriLineCapStyle Cap { get; set; }
        public esriLineJoinStyle Join { get; set; }
        public double Offset { get; set; }
    }

    public class SimpleFillSymbol : ISimpleFillSymbol, IClone
    {
        public IColor Color { get; set; } = new RgbColor { Red = 128, Green = 128, Blue = 128 };
        public ILineSymbol Outline { get; set; } = new SimpleLineSymbol();
        public esriSimpleFillStyle Style { get; set; }

        public IClone Clone() { return new SimpleFillSymbol { Color = Color, Outline = Outline, Style = Style }; }
    }

    public class SimpleFillSymbolClass : SimpleFillSymbol { }

    public class TextSymbol : ITextSymbol, IClone
    {
        public stdole.IFontDisp Font { get; set; } = new stdole.StdFont();
        public IColor Color { get; set; } = new RgbColor();

        public IClone Clone() { return new TextSymbol { Font = Font, Color = Color }; }
    }

    public class TextSymbolClass : TextSymbol { }

    public interface ILabelStyle
    {
        ITextSymbol Symbol { get; set; }
    }

    public interface IStyleGalleryItem
    {
        string Name { get; set; }
        object Item { get; set; }
    }

    public interface IEnumStyleGalleryItem
    {
        IStyleGalleryItem Next();
        void Reset();
    }

    public interface IStyleGallery
    {
        IEnumStyleGalleryItem Items(string ClassName, string styleSet, string category);
    }

    public interface IStyleGalleryStorage
    {
        void AddFile(string Path);
    }

    public interface IDisplayTransformation
    {
        IPoint ToMapPoint(int x, int y);
        void FromMapPoint(IPoint mapPoint, out int x, out int y);
        IEnvelope VisibleBounds { get; set; }
    }

    // Map to window: the extent asked for fills the window about its centre, widened to the window's shape.
    public class DisplayTransformation : IDisplayTransformation
    {
        private readonly Envelope m_extent = new Envelope();
        private int m_width = 1, m_height = 1;

        internal void SetFrame(int width, int height) { m_width = Math.Max(1, width); m_height = Math.Max(1, height); }

        private double Scale
        {
            get
            {
                double s = Math.Max(m_extent.Width / m_width, m_extent.Height / m_height);
                return s > 0 ? s : 1;
            }
        }

        private double CX { get { return (m_extent.XMin + m_extent.XMax) / 2; } }
        private double CY { get { return (m_extent.YMin + m_extent.YMax) / 2; } }

        public IEnvelope VisibleBounds
        {
            get
            {
                var env = new Envelope();
                if (!m_extent.IsEmpty) env.PutCoords(CX - Scale * m_width / 2, CY - Scale * m_height / 2, CX + Scale * m_width / 2, CY + Scale * m_height / 2);
                return env;
            }
            set
            {
                if (value == null || value.IsEmpty) m_extent.PutCoords(double.NaN, double.NaN, double.NaN, double.NaN);
                else m_extent.PutCoords(value.XMin, value.YMin, value.XMax, value.YMax);
            }
        }

        public IPoint ToMapPoint(int x, int y) { return new Point { X = CX + (x - m_width / 2.0) * Scale, Y = CY - (y - m_height / 2.0) * Scale }; }

        public void FromMapPoint(IPoint mapPoint, out int x, out int y)
        {
            var p = ToScreen(mapPoint.X, mapPoint.Y);
            x = (int)Math.Round(p.X);
            y = (int)Math.Round(p.Y);
        }

        internal PointF ToScreen(double x, double y) { return new PointF((float)(m_width / 2.0 + (x - CX) / Scale), (float)(m_height / 2.0 - (y - CY) / Scale)); }
    }

    public interface IDisplay
    {
        IEnvelope ClipEnvelope { get; }
        void SetSymbol(ISymbol sym);
        void DrawPolygon(IGeometry polygon);
        void DrawText(IGeometry shape, string text);
    }

    public interface IScreenDisplay : IDisplay
    {
        IDisplayTransformation DisplayTransformation { get; }
    }

    // The map window's display: draws shapes with the symbol set, through System.Drawing, onto the graphics the host gives it.
    public class ScreenDisplay : IScreenDisplay
    {
        private readonly DisplayTransformation m_transform = new DisplayTransformation();
        internal readonly List<Feedback> Feedbacks = new List<Feedback>();
        private Graphics m_graphics;
        private ISymbol m_symbol;

        public IDisplayTransformation DisplayTransformation { get { return m_transform; } }
        public IEnvelope ClipEnvelope { get { return m_transform.VisibleBounds; } }

        // Host side: raised when the window must be drawn again; true when the layers are to be drawn anew, false for the feedbacks only.
        public event Action<bool> Invalidated;

        internal void Invalidate(bool layers) { Invalidated?.Invoke(layers); }

        // Host side: the window's size, and the graphics drawn on between StartDrawing and FinishDrawing.
        public void SetDeviceFrame(int width, int height) { m_transform.SetFrame(width, height); }

        public void StartDrawing(Graphics graphics)
        {
            m_graphics = graphics;
            m_graphics.SmoothingMode = SmoothingMode.AntiAlias;
        }

        public void FinishDrawing()
        {
            m_graphics = null;
            m_symbol = null;
        }

        // Host side: the feedbacks being dragged, drawn over the map.
        public void DrawFeedbacks(Graphics graphics)
        {
            using (var pen = new Pen(Color.Black) { DashStyle = DashStyle.Dash })
                foreach (var f in Feedbacks) f.Draw(graphics, pen, m_transform);
        }

        public void SetSymbol(ISymbol sym) { m_symbol = sym; }

        // Draws any shape: areas filled and outlined with a fill symbol, lines with a line symbol or a fill symbol's outline.
        public void DrawPolygon(IGeometry polygon)
        {
            if (m_graphics == null || polygon == null || polygon.IsEmpty) return;
            var g = Nts.ToNts(polygon);
            using (var areas = new GraphicsPath(FillMode.Alternate))
            using (var lines = new GraphicsPath())
            {
                AddToPath(g, areas, lines);
                var fill = m_symbol as IFillSymbol;
                using (var brush = Gdi.Brush(fill)) if (brush != null) m_graphics.FillPath(brush, areas);
                using (var pen = Gdi.Pen(fill != null ? fill.Outline : m_symbol as ILineSymbol))
                    if (pen != null) { m_graphics.DrawPath(pen, areas); m_graphics.DrawPath(pen, lines); }
            }
        }

        // Text centred on a point, or on a point inside an area.
        public void DrawText(IGeometry shape, string text)
        {
            if (m_graphics == null || shape == null || shape.IsEmpty || string.IsNullOrEmpty(text)) return;
            var g = Nts.ToNts(shape);
            var at = g is NTS.Point p ? p.Coordinate : g.InteriorPoint.Coordinate;
            var sym = m_symbol as ITextSymbol ?? new TextSymbol();
            var font = sym.Font ?? new stdole.StdFont();
            // This stub builds the font from only its name, size and bold flag, so italic,
            // underline and strikethrough are dropped; ArcObjects draws with them.
            using (var f = new Font(font.Name, (float)font.Size, font.Bold ? FontStyle.Bold : FontStyle.Regular, GraphicsUnit.Point))
            using (var brush = new SolidBrush(Gdi.Color(sym.Color)))
            using (var format = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                m_graphics.DrawString(text, f, brush, m_transform.ToScreen(at.X, at.Y), format);
        }

        private void AddToPath(NTS.Geometry g, GraphicsPath areas, GraphicsPath lines)
        {
            if (g is NTS.Polygon poly)
            {
                if (poly.IsEmpty) return;
                areas.AddPolygon(Screen(poly.ExteriorRing.Coordinates));
                foreach (var hole in poly.InteriorRings) areas.AddPolygon(Screen(hole.Coordinates));
            }
            else if (g is NTS.LineString line)
            {
                if (line.NumPoints < 2) return;
                lines.StartFigure();
                lines.AddLines(Screen(line.Coordinates));
            }
            else if (g is NTS.GeometryCollection parts)
                for (int i = 0; i < parts.NumGeometries; i++) AddToPath(parts.GetGeometryN(i), areas, lines);
        }

        private PointF[] Screen(NTS.Coordinate[] coords) { return Array.ConvertAll(coords, c => m_transform.ToScreen(c.X, c.Y)); }
    }

    // Symbols and colours as System.Drawing brushes, pens and colours.
    internal static class Gdi
    {
        internal static Color Color(IColor color)
        {
            if (color == null) return System.Drawing.Color.Black;
            int rgb = color.RGB;
            return System.Drawing.Color.FromArgb(rgb & 0xFF, (rgb >> 8) & 0xFF, (rgb >> 16) & 0xFF);
        }

        internal static Brush Brush(IFillSymbol fill)
        {
            if (fill == null || fill.Color == null) return null;
            var style = fill is ISimpleFillSymbol simple ? simple.Style : esriSimpleFillStyle.esriSFSSolid;
            switch (style)
            {
                case esriSimpleFillStyle.esriSFSSolid: return new SolidBrush(Color(fill.Color));
                case esriSimpleFillStyle.esriSFSNull: return null;
                case esriSimpleFillStyle.esriSFSHorizontal: return new HatchBrush(HatchStyle.Horizontal, Color(fill.Color), System.Drawing.Color.Transparent);
                case esriSimpleFillStyle.esriSFSVertical: return new HatchBrush(HatchStyle.Vertical, Color(fill.Color), System.Drawing.Color.Transparent);
                case esriSimpleFillStyle.esriSFSForwardDiagonal: return new HatchBrush(HatchStyle.ForwardDiagonal, Color(fill.Color), System.Drawing.Color.Transparent);
                case esriSimpleFillStyle.esriSFSBackwardDiagonal: return new HatchBrush(HatchStyle.BackwardDiagonal, Color(fill.Color), System.Drawing.Color.Transparent);
                case esriSimpleFillStyle.esriSFSCross: return new HatchBrush(HatchStyle.Cross, Color(fill.Color), System.Drawing.Color.Transparent);
                default: return new HatchBrush(HatchStyle.DiagonalCross, Color(fill.Color), System.Drawing.Color.Transparent);
            }
        }

        // Line widths are in points.
        internal static Pen Pen(ILineSymbol line)
        {
            if (line == null || line.Color == null) return null;
            var style = line is ISimpleLineSymbol simple ? simple.Style : esriSimpleLineStyle.esriSLSSolid;
            if (style == esriSimpleLineStyle.esriSLSNull) return null;
            var pen = new Pen(Color(line.Color), (float)Math.Max(1, line.Width * 96 / 72));
            if (style == esriSimpleLineStyle.esriSLSDash) pen.DashStyle = DashStyle.Dash;
            if (style == esriSimpleLineStyle.esriSLSDot) pen.DashStyle = DashStyle.Dot;
            // This stub carries over only the round join. Cap, the bevel join and
            // ILineProperties.Offset have no effect on the pen, though ArcObjects draws lines with
            // them.
            if (line is ICartographicLineSymbol cart && cart.Join == esriLineJoinStyle.esriLJSRound) pen.LineJoin = LineJoin.Round;
            return pen;
        }
    }

    public interface INewCircleFeedback
    {
        IScreenDisplay Display { get; set; }
        void Start(IPoint Point);
        void MoveTo(IPoint Point);
        ICircularArc Stop();
    }

    public interface INewEnvelopeFeedback
    {
        IScreenDisplay Display { get; set; }
        void Start(IPoint Point);
        void MoveTo(IPoint Point);
        IEnvelope Stop();
    }

    public interface INewLineFeedback
    {
        IScreenDisplay Display { get; set; }
        void Start(IPoint Point);
        void AddPoint(IPoint Point);
        void MoveTo(IPoint Point);
        IPolycurve Stop();
    }

    public interface INewPolygonFeedback
    {
        IScreenDisplay Display { get; set; }
        void Start(IPoint Point);
        void AddPoint(IPoint Point);
        void MoveTo(IPoint Point);
        IPolygon Stop();
    }

    // A shape dragged on the display: the points put down and the point the mouse is at, drawn over the map until Stop.
    public abstract class Feedback
    {
        internal readonly List<NTS.Coordinate> Points = new List<NTS.Coordinate>();
        internal NTS.Coordinate Current;

        public IScreenDisplay Display { get; set; }

        public void Start(IPoint Point)
        {
            Points.Clear();
            Points.Add(new NTS.Coordinate(Point.X, Point.Y));
            Current = null;
            if (Display is ScreenDisplay d && !d.Feedbacks.Contains(this)) d.Feedbacks.Add(this);
            Changed();
        }

        public void AddPoint(IPoint Point)
        {
            Points.Add(new NTS.Coordinate(Point.X, Point.Y));
            Changed();
        }

        public void MoveTo(IPoint Point)
        {
            Current = new NTS.Coordinate(Point.X, Point.Y);
            Changed();
        }

        internal void End()
        {
            if (Display is ScreenDisplay d && d.Feedbacks.Remove(this)) Changed();
        }

        private void Changed() { (Display as ScreenDisplay)?.Invalidate(false); }

        internal abstract void Draw(Graphics g, Pen pen, DisplayTransformation t);
    }

    public class NewCircleFeedback : Feedback, INewCircleFeedback
    {
        internal double Radius { get { return Current == null || Points.Count == 0 ? 0 : Points[0].Distance(Current); } }

        public ICircularArc Stop()
        {
            End();
            return new CircleArc { Center = Points.Count == 0 ? null : Points[0], Radius = Radius };
        }

        internal override void Draw(Graphics g, Pen pen, DisplayTransformation t)
        {
            if (Points.Count == 0) return;
            var a = t.ToScreen(Points[0].X - Radius, Points[0].Y + Radius);
            var b = t.ToScreen(Points[0].X + Radius, Points[0].Y - Radius);
            g.DrawEllipse(pen, a.X, a.Y, b.X - a.X, b.Y - a.Y);
        }
    }

    // The envelope from the start point to the point moved to; empty when the mouse did not move.
    public class NewEnvelopeFeedback : Feedback, INewEnvelopeFeedback
    {
        public IEnvelope Stop()
        {
            End();
            var env = new Envelope();
            if (Current != null && Points.Count > 0 && !Current.Equals2D(Points[0])) env.PutCoords(Points[0].X, Points[0].Y, Current.X, Current.Y);
            return env;
        }

        internal override void Draw(Graphics g, Pen pen, DisplayTransformation t)
        {
            if (Current == null || Points.Count == 0) return;
            var a = t.ToScreen(Points[0].X, Points[0].Y);
            var b = t.ToScreen(Current.X, Current.Y);
            g.DrawRectangle(pen, Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Abs(b.X - a.X), Math.Abs(b.Y - a.Y));
        }
    }

    // The line through the points put down.
    public class NewLineFeedback : Feedback, INewLineFeedback
    {
        public IPolycurve Stop()
        {
            End();
            return new Polyline { Geom = Points.Count < 2 ? Nts.Factory.CreateLineString() : Nts.Factory.CreateLineString(Points.ToArray()) };
        }

        internal override void Draw(Graphics g, Pen pen, DisplayTransformation t)
        {
            var pts = Points.ConvertAll(c => t.ToScreen(c.X, c.Y));
            if (Current != null) pts.Add(t.ToScreen(Current.X, Current.Y));
            if (pts.Count > 1) g.DrawLines(pen, pts.ToArray());
        }
    }

    // The area inside the points put down.
    public class NewPolygonFeedback : Feedback, INewPolygonFeedback
    {
        public IPolygon Stop()
        {
            End();
            var ring = new List<NTS.Coordinate>(Points);
            if (ring.Count > 0) ring.Add(ring[0]);
            return new Polygon { Geom = ring.Count < 4 ? Nts.Factory.CreatePolygon() : Nts.Factory.CreatePolygon(ring.ToArray()) };
        }

        internal override void Draw(Graphics g, Pen pen, DisplayTransformation t)
        {
            var pts = Points.ConvertAll(c => t.ToScreen(c.X, c.Y));
            if (Current != null) pts.Add(t.ToScreen(Current.X, Current.Y));
            if (pts.Count > 1) g.DrawPolygon(pen, pts.ToArray());
        }
    }

    // The circle a circle feedback gives: its centre and radius.
    internal class CircleArc : ICircularArc
    {
        internal NTS.Coordinate Center;

        public double Radius { get; internal set; }
        public ISpatialReference SpatialReference { get; set; }
        public bool IsEmpty { get { return Center == null; } }

        public IEnvelope Envelope
        {
            get
            {
                var env = new Envelope { SpatialReference = SpatialReference };
                if (Center != null) env.PutCoords(Center.X - Radius, Center.Y - Radius, Center.X + Radius, Center.Y + Radius);
                return env;
            }
        }
    }

    public class CancelTracker : ITrackCancel { }

    public class CancelTrackerClass : CancelTracker { }
}
