// Stand-in for the host API namespace ESRI.ArcGIS.Geometry.

namespace ESRI.ArcGIS.Geometry
{
    public class Envelope { }
    public class EnvelopeClass : Envelope { }
    public class GeometryBag { }
    public interface IArea { }
    public interface ICircularArc { }
    public interface ICurve { }
    public interface IEnumGeometry { }
    public interface IEnvelope { }
    public interface IGeometry { }
    public interface IGeometryCollection { }
    public interface ILine { }
    public interface IMAware { }
    public interface IPoint { }
    public interface IPolycurve { }
    public interface IPolygon { }
    public interface IRelationalOperator { }
    public interface IRing { }
    public interface ISegment { }
    public interface ISegmentCollection { }
    public interface ISpatialReference { }
    public interface ITopologicalOperator { }
    public interface IZAware { }
    public class Line { }
    public class PointClass { }
    public class Polygon { }
    public class PolygonClass : Polygon { }
    public enum esriGeometryDimension { esriGeometry2Dimension }
    public enum esriGeometryType { esriGeometryPolygon }
}
