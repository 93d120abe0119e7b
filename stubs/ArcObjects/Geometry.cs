// Stand-in for the host API namespace ESRI.ArcGIS.Geometry (points, envelopes, polygons and their operators, on NetTopologySuite).
using System;
using System.Collections.Generic;
using ESRI.ArcGIS.esriSystem;
using NetTopologySuite.Geometries.Utilities;
using NetTopologySuite.Operation.Union;
using NTS = NetTopologySuite.Geometries;

namespace ESRI.ArcGIS.Geometry
{
    public enum esriGeometryType { esriGeometryNull = 0, esriGeometryPoint = 1, esriGeometryPolyline = 3, esriGeometryPolygon = 4, esriGeometryEnvelope = 5 }
    public enum esriGeometryDimension { esriGeometry0Dimension = 1, esriGeometry1Dimension = 2, esriGeometry2Dimension = 4 }

    public interface ISpatialReference { }

    public interface IGeometry
    {
        IEnvelope Envelope { get; }
        bool IsEmpty { get; }
        ISpatialReference SpatialReference { get; set; }
    }

    public interface IPoint : IGeometry
    {
        double X { get; set; }
        double Y { get; set; }
    }

    public interface IEnvelope : IGeometry
    {
        double XMin { get; set; }
        double YMin { get; set; }
        double XMax { get; set; }
        double YMax { get; set; }
        double Width { get; set; }
        double Height { get; set; }
        void PutCoords(double XMin, double YMin, double XMax, double YMax);
    }

    public interface ICurve : IGeometry { }
    public interface IPolycurve : ICurve { }

    public interface IPolygon : IPolycurve
    {
        void SimplifyPreserveFromTo();
    }

    public interface IRing : ICurve { bool IsExterior { get; } }
    public interface ISegment : ICurve { }
    public interface ICircularArc : ISegment { double Radius { get; } }

    public interface ILine : ISegment
    {
        double Length { get; }
        void PutCoords(IPoint from, IPoint to);
    }

    public interface IEnumGeometry
    {
        IGeometry Next();
        void Reset();
    }

    public interface IGeometryCollection
    {
        int GeometryCount { get; }
        IGeometry Geometry(int Index);
        void AddGeometry(IGeometry inGeometry, object before = null, object after = null);
    }

    public interface ISegmentCollection { void SetCircle(IPoint cPoint, double circleRadius); }

    public interface IArea
    {
        IPoint Centroid { get; }
        void QueryCentroid(IPoint Center);
        void QueryLabelPoint(IPoint labelPoint);
    }

    public interface IRelationalOperator
    {
        bool Contains(IGeometry other);
        bool Disjoint(IGeometry other);
        bool Overlaps(IGeometry other);
        bool Within(IGeometry other);
    }

    public interface ITopologicalOperator
    {
        void Clip(IEnvelope clipperEnvelope);
        void ConstructUnion(IEnumGeometry geometries);
        IGeometry Difference(IGeometry other);
        IGeometry Intersect(IGeometry other, esriGeometryDimension resultDimension);
        void Simplify();
        IGeometry SymmetricDifference(IGeometry other);
        IGeometry Union(IGeometry other);
    }

    public interface IZAware { bool ZAware { get; set; } }
    public interface IMAware { bool MAware { get; set; } }

    public class Point : IPoint, IClone, IRelationalOperator
    {
        public double X { get; set; } = double.NaN;
        public double Y { get; set; } = double.NaN;
        public ISpatialReference SpatialReference { get; set; }
        public bool IsEmpty { get { return double.IsNaN(X) || double.IsNaN(Y); } }

        public IEnvelope Envelope
        {
            get
            {
                var env = new Envelope { SpatialReference = SpatialReference };
                env.PutCoords(X, Y, X, Y);
                return env;
            }
        }

        public IClone Clone() { return new Point { X = X, Y = Y, SpatialReference = SpatialReference }; }

        public bool Contains(IGeometry other) { return Nts.ToNts(this).Contains(Nts.ToNts(other)); }
        public bool Disjoint(IGeometry other) { return Nts.ToNts(this).Disjoint(Nts.ToNts(other)); }
        public bool Overlaps(IGeometry other) { return Nts.ToNts(this).Overlaps(Nts.ToNts(other)); }
        public bool Within(IGeometry other) { return Nts.ToNts(this).Within(Nts.ToNts(other)); }
    }

    public class PointClass : Point { }

    public class Envelope : IEnvelope, IClone
    {
        public double XMin { get; set; } = double.NaN;
        public double YMin { get; set; } = double.NaN;
        public double XMax { get; set; } = double.NaN;
        public double YMax { get; set; } = double.NaN;
        public ISpatialReference SpatialReference { get; set; }
        public bool IsEmpty { get { return double.IsNaN(XMin) || double.IsNaN(YMin) || double.IsNaN(XMax) || double.IsNaN(YMax); } }
        IEnvelope IGeometry.Envelope { get { return (IEnvelope)Clone(); } }

        public double Width
        {
            get { return XMax - XMin; }
            set { XMax = XMin + value; }
        }

        public double Height
        {
            get { return YMax - YMin; }
            set { YMax = YMin + value; }
        }

        public void PutCoords(double XMin, double YMin, double XMax, double YMax)
        {
            this.XMin = Math.Min(XMin, XMax);
            this.XMax = Math.Max(XMin, XMax);
            this.YMin = Math.Min(YMin, YMax);
            this.YMax = Math.Max(YMin, YMax);
        }

        public IClone Clone()
        {
            return new Envelope { XMin = XMin, YMin = YMin, XMax = XMax, YMax = YMax, SpatialReference = SpatialReference };
        }
    }

    public class EnvelopeClass : Envelope { }

    public class Line : ILine
    {
        private IPoint m_from;
        private IPoint m_to;

        public ISpatialReference SpatialReference { get; set; }
        public bool IsEmpty { get { return m_from == null || m_to == null; } }

        public IEnvelope Envelope
        {
            get
            {
                var env = new Envelope { SpatialReference = SpatialReference };
                env.PutCoords(m_from.X, m_from.Y, m_to.X, m_to.Y);
                return env;
            }
        }

        public double Length
        {
            get
            {
                double dx = m_to.X - m_from.X, dy = m_to.Y - m_from.Y;
                return Math.Sqrt(dx * dx + dy * dy);
            }
        }

        public void PutCoords(IPoint from, IPoint to)
        {
            m_from = from;
            m_to = to;
        }
    }

    public class GeometryBag : IGeometry, IGeometryCollection, IEnumGeometry
    {
        private readonly List<IGeometry> m_parts = new List<IGeometry>();
        private int m_next;

        public ISpatialReference SpatialReference { get; set; }
        public bool IsEmpty { get { return m_parts.Count == 0; } }
        public IEnvelope Envelope { get { return Nts.EnvelopeOf(Nts.ToNts(this), SpatialReference); } }
        public int GeometryCount { get { return m_parts.Count; } }

        public IGeometry Geometry(int Index) { return m_parts[Index]; }

        /// <summary>
        /// before and after are ignored and the geometry is always appended, whereas ArcObjects
        /// inserts it at the position they give.
        /// </summary>
        public void AddGeometry(IGeometry inGeometry, object before = null, object after = null) { m_parts.Add(inGeometry); }

        public IGeometry Next() { return m_next < m_parts.Count ? m_parts[m_next++] : null; }

        public void Reset() { m_next = 0; }
    }

    // One ring of a polygon: its closed coordinates and whether it bounds the outside of a part.
    public class Ring : IRing
    {
        internal NTS.Coordinate[] Coordinates;

        /// <summary>
        /// Set when the ring is built and true by default, whereas ArcObjects works this out from
        /// the ring's orientation.
        /// </summary>
        public bool IsExterior { get; internal set; } = true;
        public ISpatialReference SpatialReference { get; set; }
        public bool IsEmpty { get { return Coordinates == null || Coordinates.Length == 0; } }
        public IEnvelope Envelope { get { return Nts.EnvelopeOf(Nts.Factory.CreateLineString(Coordinates), SpatialReference); } }
    }

    // A polygon or a polyline: the shape is a NetTopologySuite geometry, the operators run on it.
    public abstract class Shape : IGeometry, IRelationalOperator, ITopologicalOperator, IZAware, IMAware, IClone
    {
        internal NTS.Geometry Geom;

        public ISpatialReference SpatialReference { get; set; }
        /// <summary>
        /// In this stub these are only flags. The NetTopologySuite shape carries no Z or M values,
        /// and setting them changes nothing about its coordinates.
        /// </summary>
        public bool ZAware { get; set; }
        public bool MAware { get; set; }
        public bool IsEmpty { get { return Geom.IsEmpty; } }
        public IEnvelope Envelope { get { return Nts.EnvelopeOf(Geom, SpatialReference); } }

        public bool Contains(IGeometry other) { return Geom.Contains(Nts.ToNts(other)); }
        public bool Disjoint(IGeometry other) { return Geom.Disjoint(Nts.ToNts(other)); }
        public bool Overlaps(IGeometry other) { return Geom.Overlaps(Nts.ToNts(other)); }
        public bool Within(IGeometry other) { return Geom.Within(Nts.ToNts(other)); }

        public void Clip(IEnvelope clipperEnvelope) { Geom = Nts.Keep(Geom.Intersection(Nts.ToNts(clipperEnvelope)), Geom.Dimension); }

        public void ConstructUnion(IEnumGeometry geometries)
        {
            var parts = new List<NTS.Geometry>();
            geometries.Reset();
            for (IGeometry g = geometries.Next(); g != null; g = geometries.Next())
                if (!g.IsEmpty) parts.Add(Nts.ToNts(g));
            Geom = parts.Count == 0 ? Nts.Empty(Geom.Dimension) : Nts.Keep(UnaryUnionOp.Union(parts), Geom.Dimension);
        }

        public IGeometry Difference(IGeometry other) { return Nts.FromNts(Geom.Difference(Nts.ToNts(other)), SpatialReference); }
        public IGeometry SymmetricDifference(IGeometry other) { return Nts.FromNts(Geom.SymmetricDifference(Nts.ToNts(other)), SpatialReference); }
        public IGeometry Union(IGeometry other) { return Nts.FromNts(Geom.Union(Nts.ToNts(other)), SpatialReference); }

        public IGeometry Intersect(IGeometry other, esriGeometryDimension resultDimension)
        {
            var dim = resultDimension == esriGeometryDimension.esriGeometry2Dimension ? NTS.Dimension.Surface
                : resultDimension == esriGeometryDimension.esriGeometry1Dimension ? NTS.Dimension.Curve : NTS.Dimension.Point;
            return Nts.FromNts(Nts.Keep(Geom.Intersection(Nts.ToNts(other)), dim), SpatialReference);
        }

        public void Simplify() { if (!Geom.IsEmpty) Geom = Nts.Keep(GeometryFixer.Fix(Geom), Geom.Dimension); }

        public IClone Clone()
        {
            var copy = (Shape)MemberwiseClone();
            copy.Geom = Geom.Copy();
            return copy;
        }
    }

    public class Polygon : Shape, IPolygon, IGeometryCollection, ISegmentCollection, IArea
    {
        public Polygon() { Geom = Nts.Factory.CreatePolygon(); }

        public int GeometryCount { get { return Rings().Count; } }
        public IPoint Centroid { get { return Nts.ToPoint(Geom.Centroid, SpatialReference); } }

        public IGeometry Geometry(int Index) { return Rings()[Index]; }

        // A ring added as exterior starts a new part; an interior ring becomes a hole of the part around it.
        public void AddGeometry(IGeometry inGeometry, object before = null, object after = null)
        {
            // Every ring is rebuilt from Geom on each call. An interior ring that lies in no
            // exterior ring is dropped, and before and after are ignored, whereas the ArcObjects
            // polygon keeps each ring as added, at the position asked.
            var rings = Rings();
            rings.Add((Ring)inGeometry);
            var shells = new List<NTS.LinearRing>();
            var holes = new List<List<NTS.LinearRing>>();
            foreach (var r in rings.FindAll(r => r.IsExterior)) { shells.Add(Nts.Factory.CreateLinearRing(r.Coordinates)); holes.Add(new List<NTS.LinearRing>()); }
            foreach (var r in rings.FindAll(r => !r.IsExterior))
            {
                var hole = Nts.Factory.CreateLinearRing(r.Coordinates);
                int i = shells.FindIndex(s => Nts.Factory.CreatePolygon(s).Contains(hole));
                if (i >= 0) holes[i].Add(hole);
            }
            var polys = new NTS.Polygon[shells.Count];
            for (int i = 0; i < polys.Length; i++) polys[i] = Nts.Factory.CreatePolygon(shells[i], holes[i].ToArray());
            Geom = polys.Length == 1 ? (NTS.Geometry)polys[0] : Nts.Factory.CreateMultiPolygon(polys);
        }

        public void SetCircle(IPoint cPoint, double circleRadius)
        {
            // The circle is a buffered point, a polygon of straight segments (32 per quarter
            // circle), rather than the true circular arc that ArcObjects builds.
            Geom = Nts.Factory.CreatePoint(new NTS.Coordinate(cPoint.X, cPoint.Y)).Buffer(circleRadius, 32);
        }

        public void SimplifyPreserveFromTo() { Simplify(); }
        public void QueryCentroid(IPoint Center) { Nts.Put(Geom.Centroid, Center); }
        public void QueryLabelPoint(IPoint labelPoint) { Nts.Put(Geom.InteriorPoint, labelPoint); }

        private List<Ring> Rings()
        {
            var rings = new List<Ring>();
            for (int i = 0; i < Geom.NumGeometries; i++)
            {
                var p = (NTS.Polygon)Geom.GetGeometryN(i);
                if (p.IsEmpty) continue;
                rings.Add(new Ring { Coordinates = p.ExteriorRing.Coordinates, SpatialReference = SpatialReference });
                foreach (var h in p.InteriorRings)
                    rings.Add(new Ring { Coordinates = h.Coordinates, IsExterior = false, SpatialReference = SpatialReference });
            }
            return rings;
        }
    }

    public class Polyline : Shape, IPolycurve
    {
        public Polyline() { Geom = Nts.Factory.CreateLineString(); }
    }

    // Turns the stand-in's shapes into NetTopologySuite geometries and back (also used to store them as WKB).
    public static class Nts
    {
        public static readonly NTS.GeometryFactory Factory = new NTS.GeometryFactory();

        public static NTS.Geometry ToNts(IGeometry g)
        {
            switch (g)
            {
                case null: return Factory.CreateGeometryCollection();
                case Shape s: return s.Geom;
                case IPoint p: return p.IsEmpty ? Factory.CreatePoint() : (NTS.Geometry)Factory.CreatePoint(new NTS.Coordinate(p.X, p.Y));
                case IEnvelope e: return e.IsEmpty ? Factory.CreatePolygon() : Factory.ToGeometry(new NTS.Envelope(e.XMin, e.XMax, e.YMin, e.YMax));
                case Ring r: return Factory.CreatePolygon(r.Coordinates);
                case GeometryBag b:
                    var parts = new NTS.Geometry[b.GeometryCount];
                    for (int i = 0; i < parts.Length; i++) parts[i] = ToNts(b.Geometry(i));
                    return Factory.BuildGeometry(parts);
                default: throw new ArgumentException("Unsupported geometry: " + g.GetType().Name);
            }
        }

        public static IGeometry FromNts(NTS.Geometry g, ISpatialReference sr)
        {
            if (g is NTS.Point pt) return ToPoint(pt, sr);
            Shape s;
            if (g is NTS.IPolygonal || g.Dimension == NTS.Dimension.Surface || g.IsEmpty) s = new Polygon();
            else if (g is NTS.ILineal || g.Dimension == NTS.Dimension.Curve) s = new Polyline();
            else throw new ArgumentException("Unsupported geometry: " + g.GeometryType);
            s.Geom = Keep(g, s is Polygon ? NTS.Dimension.Surface : NTS.Dimension.Curve);
            s.SpatialReference = sr;
            return s;
        }

        public static byte[] ToWkb(IGeometry g) { return g == null ? null : new NetTopologySuite.IO.WKBWriter().Write(ToNts(g)); }

        public static IGeometry FromWkb(byte[] wkb, ISpatialReference sr)
        {
            return wkb == null || wkb.Length == 0 ? null : FromNts(new NetTopologySuite.IO.WKBReader().Read(wkb), sr);
        }

        // Keeps only the parts of the given dimension (a union or cut may leave stray points or lines).
        internal static NTS.Geometry Keep(NTS.Geometry g, NTS.Dimension dim)
        {
            if (g.Dimension == dim && !(g is NTS.GeometryCollection && g.GetType() == typeof(NTS.GeometryCollection))) return g;
            var keep = new List<NTS.Geometry>();
            for (int i = 0; i < g.NumGeometries; i++)
                if (g.GetGeometryN(i).Dimension == dim) keep.Add(g.GetGeometryN(i));
            return keep.Count == 0 ? Empty(dim) : Factory.BuildGeometry(keep).Union();
        }

        internal static NTS.Geometry Empty(NTS.Dimension dim)
        {
            return dim == NTS.Dimension.Surface ? Factory.CreatePolygon() : dim == NTS.Dimension.Curve ? (NTS.Geometry)Factory.CreateLineString() : Factory.CreatePoint();
        }

        internal static IEnvelope EnvelopeOf(NTS.Geometry g, ISpatialReference sr)
        {
            var env = new Envelope { SpatialReference = sr };
            var e = g.EnvelopeInternal;
            if (!e.IsNull) env.PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY);
            return env;
        }

        internal static IPoint ToPoint(NTS.Point p, ISpatialReference sr)
        {
            var pt = new Point { SpatialReference = sr };
            Put(p, pt);
            return pt;
        }

        internal static void Put(NTS.Point p, IPoint target)
        {
            target.X = p.IsEmpty ? double.NaN : p.X;
            target.Y = p.IsEmpty ? double.NaN : p.Y;
        }
    }

    public class PolygonClass : Polygon { }
}
