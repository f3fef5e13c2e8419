// Stand-in for ArcObjects (ESRI.ArcGIS.Geometry): the interfaces and enums the add-in uses.
// Host helper: Geometry.Shapes.FromWkt("POLYGON ((...))") builds a Point/Polyline/Polygon from WKT.
using System.Runtime.InteropServices;

namespace ESRI.ArcGIS.Geometry
{
    /// <summary>
    /// Only some ArcObjects geometry types are declared: path, ring, multipatch and "any" are
    /// absent. The values that are given match ArcObjects.
    /// </summary>
    public enum esriGeometryType
    {
        esriGeometryNull = 0, esriGeometryPoint = 1, esriGeometryMultipoint = 2, esriGeometryPolyline = 3,
        esriGeometryPolygon = 4, esriGeometryEnvelope = 5, esriGeometryLine = 13
    }

    public interface IGeometry
    {
        esriGeometryType GeometryType { get; }
        IEnvelope Envelope { get; }
        bool IsEmpty { get; }
    }

    public interface IEnvelope : IGeometry
    {
        double XMin { get; set; }
        double YMin { get; set; }
        double XMax { get; set; }
        double YMax { get; set; }
    }

    public interface IPoint : IGeometry
    {
        double X { get; set; }
        double Y { get; set; }
        double Z { get; set; }
    }

    public interface ICurve : IGeometry
    {
        IPoint FromPoint { get; }
        IPoint ToPoint { get; }
    }

    public interface IPolyline : ICurve { }
    public interface IPolygon : ICurve { }

    public interface IEnumVertex
    {
        void Next(out IPoint outVertex, out int partIndex, out int vertexIndex);
        void Reset();
    }

    public interface IPointCollection
    {
        void UpdatePoint(int i, IPoint p);
        IEnumVertex EnumVertices { get; }
    }

    public interface IZAware { bool ZAware { get; set; } }

    public interface IRelationalOperator
    {
        bool Within(IGeometry other);
        bool Contains(IGeometry other);
        bool Disjoint(IGeometry other);
        bool Touches(IGeometry other);
        bool Crosses(IGeometry other);
        bool Overlaps(IGeometry other);
        bool Equals(IGeometry other);
    }

    public interface ISpatialReference
    {
        int FactoryCode { get; }
    }
    public interface IProjectedCoordinateSystem : ISpatialReference { }
    public interface IGeographicCoordinateSystem : ISpatialReference { }
    public interface IUnknownCoordinateSystem : ISpatialReference { }

    public interface ISpatialReferenceFactory2
    {
        IProjectedCoordinateSystem CreateProjectedCoordinateSystem(int code);
        IGeographicCoordinateSystem CreateGeographicCoordinateSystem(int code);
    }
}
