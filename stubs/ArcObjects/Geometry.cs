// Stand-in for the host API namespace ESRI.ArcGIS.Geometry (points, envelopes, polygons and their operators).
using System;
using System.Collections.Generic;
using ESRI.ArcGIS.esriSystem;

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

    public class Point : IPoint, IClone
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
        public IEnvelope Envelope { get { throw new NotImplementedException(); } }
        public int GeometryCount { get { return m_parts.Count; } }

        public IGeometry Geometry(int Index) { return m_parts[Index]; }

        public void AddGeometry(IGeometry inGeometry, object before = null, object after = null) { m_parts.Add(inGeometry); }

        public IGeometry Next() { return m_next < m_parts.Count ? m_parts[m_next++] : null; }

        public void Reset() { m_next = 0; }
    }

    public class Polygon : IPolygon, IGeometryCollection, ISegmentCollection, IArea, IRelationalOperator, ITopologicalOperator, IZAware, IMAware, IClone
    {
        private readonly List<IGeometry> m_rings = new List<IGeometry>();

        public ISpatialReference SpatialReference { get; set; }
        public bool ZAware { get; set; }
        public bool MAware { get; set; }
        public bool IsEmpty { get { return m_rings.Count == 0; } }
        public IEnvelope Envelope { get { throw new NotImplementedException(); } }
        public int GeometryCount { get { return m_rings.Count; } }
        public IPoint Centroid { get { throw new NotImplementedException(); } }

        public IGeometry Geometry(int Index) { return m_rings[Index]; }

        public void AddGeometry(IGeometry inGeometry, object before = null, object after = null) { m_rings.Add(inGeometry); }

        public void SetCircle(IPoint cPoint, double circleRadius) { throw new NotImplementedException(); }
        public void SimplifyPreserveFromTo() { throw new NotImplementedException(); }
        public void QueryCentroid(IPoint Center) { throw new NotImplementedException(); }
        public void QueryLabelPoint(IPoint labelPoint) { throw new NotImplementedException(); }
        public bool Contains(IGeometry other) { throw new NotImplementedException(); }
        public bool Disjoint(IGeometry other) { throw new NotImplementedException(); }
        public bool Overlaps(IGeometry other) { throw new NotImplementedException(); }
        public bool Within(IGeometry other) { throw new NotImplementedException(); }
        public void Clip(IEnvelope clipperEnvelope) { throw new NotImplementedException(); }
        public void ConstructUnion(IEnumGeometry geometries) { throw new NotImplementedException(); }
        public IGeometry Difference(IGeometry other) { throw new NotImplementedException(); }
        public IGeometry Intersect(IGeometry other, esriGeometryDimension resultDimension) { throw new NotImplementedException(); }
        public void Simplify() { throw new NotImplementedException(); }
        public IGeometry SymmetricDifference(IGeometry other) { throw new NotImplementedException(); }
        public IGeometry Union(IGeometry other) { throw new NotImplementedException(); }
        public IClone Clone() { throw new NotImplementedException(); }
    }

    public class PolygonClass : Polygon { }
}
