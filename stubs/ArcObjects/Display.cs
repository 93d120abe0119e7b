// Stand-in for the host API namespace ESRI.ArcGIS.Display (colours, ramps, symbols, styles, displays and feedbacks).
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geometry;

namespace ESRI.ArcGIS.Display
{
    public enum esriLineCapStyle { esriLCSButt = 0, esriLCSRound = 1, esriLCSSquare = 2 }
    public enum esriLineJoinStyle { esriLJSMitre = 0, esriLJSRound = 1, esriLJSBevel = 2 }
    public enum esriSimpleFillStyle
    {
        esriSFSSolid = 0, esriSFSNull = 1, esriSFSHollow = 1, esriSFSHorizontal = 2, esriSFSVertical = 3,
        esriSFSForwardDiagonal = 4, esriSFSBackwardDiagonal = 5, esriSFSCross = 6, esriSFSDiagonalCross = 7
    }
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

    public class NewCircleFeedback : INewCircleFeedback
    {
        public IScreenDisplay Display { get; set; }
        public void Start(IPoint Point) { throw new NotImplementedException(); }
        public void MoveTo(IPoint Point) { throw new NotImplementedException(); }
        public ICircularArc Stop() { throw new NotImplementedException(); }
    }

    public class NewEnvelopeFeedback : INewEnvelopeFeedback
    {
        public IScreenDisplay Display { get; set; }
        public void Start(IPoint Point) { throw new NotImplementedException(); }
        public void MoveTo(IPoint Point) { throw new NotImplementedException(); }
        public IEnvelope Stop() { throw new NotImplementedException(); }
    }

    public class NewLineFeedback : INewLineFeedback
    {
        public IScreenDisplay Display { get; set; }
        public void Start(IPoint Point) { throw new NotImplementedException(); }
        public void AddPoint(IPoint Point) { throw new NotImplementedException(); }
        public void MoveTo(IPoint Point) { throw new NotImplementedException(); }
        public IPolycurve Stop() { throw new NotImplementedException(); }
    }

    public class NewPolygonFeedback : INewPolygonFeedback
    {
        public IScreenDisplay Display { get; set; }
        public void Start(IPoint Point) { throw new NotImplementedException(); }
        public void AddPoint(IPoint Point) { throw new NotImplementedException(); }
        public void MoveTo(IPoint Point) { throw new NotImplementedException(); }
        public IPolygon Stop() { throw new NotImplementedException(); }
    }

    public class CancelTracker : ITrackCancel { }

    public class CancelTrackerClass : CancelTracker { }
}
