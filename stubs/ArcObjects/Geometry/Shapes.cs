// Stand-in for ArcObjects (ESRI.ArcGIS.Geometry): points, polylines, polygons and envelopes kept as
// NetTopologySuite geometries; relational operators are handed on to NetTopologySuite.
using System.Collections.Generic;
using System.Linq;
using NetTopologySuite.Geometries;
using Nts = NetTopologySuite.Geometries.Geometry;

namespace ESRI.ArcGIS.Geometry
{
    /// <summary>Conversions between these shapes and NetTopologySuite geometries (used by the data classes and the host).</summary>
    public static class Shapes
    {
        public static readonly GeometryFactory Factory = new GeometryFactory();

        public static IGeometry FromWkt(string wkt) { return FromNts(new NetTopologySuite.IO.WKTReader().Read(wkt)); }

        public static IGeometry FromNts(Nts g)
        {
            if (g == null) return null;
            if (g is NetTopologySuite.Geometries.Point p) return new Point(p.X, p.Y, double.IsNaN(p.Coordinate.Z) ? 0 : p.Coordinate.Z);
            if (g is LineString || g is MultiLineString) return new Polyline(g);
            if (g is NetTopologySuite.Geometries.Polygon || g is MultiPolygon) return new Polygon(g);
            throw new System.NotSupportedException("Geometry type " + g.GeometryType);
        }

        public static Nts ToNts(IGeometry g) { return g == null ? null : ((GeometryBase)g).ToNts(); }
    }

    public abstract class GeometryBase : IGeometry, IRelationalOperator, IZAware
    {
        public abstract esriGeometryType GeometryType { get; }
        public abstract Nts ToNts();
        public bool ZAware { get; set; }
        public virtual bool IsEmpty { get { return ToNts().IsEmpty; } }
        public IEnvelope Envelope { get { var e = ToNts().EnvelopeInternal; return new Envelope(e.MinX, e.MinY, e.MaxX, e.MaxY); } }

        public bool Within(IGeometry other) { return ToNts().Within(Shapes.ToNts(other)); }
        public bool Contains(IGeometry other) { return ToNts().Contains(Shapes.ToNts(other)); }
        public bool Disjoint(IGeometry other) { return ToNts().Disjoint(Shapes.ToNts(other)); }
        public bool Touches(IGeometry other) { return ToNts().Touches(Shapes.ToNts(other)); }
        public bool Crosses(IGeometry other) { return ToNts().Crosses(Shapes.ToNts(other)); }
        public bool Overlaps(IGeometry other) { return ToNts().Overlaps(Shapes.ToNts(other)); }
        public bool Equals(IGeometry other) { return other != null && ToNts().EqualsTopologically(Shapes.ToNts(other)); }
        public override string ToString() { return ToNts().AsText(); }
    }

    public class Point : GeometryBase, IPoint
    {
        /// <summary>
        /// A point made with no coordinates sits at (0, 0, 0) and is not empty in this stub, unlike
        /// ArcObjects, where a new point has NaN coordinates and IsEmpty is true until X and Y are
        /// set.
        /// </summary>
        public Point() { }
        public Point(double x, double y, double z = 0) { X = x; Y = y; Z = z; }
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
        public override esriGeometryType GeometryType { get { return esriGeometryType.esriGeometryPoint; } }
        public override Nts ToNts() { return Shapes.Factory.CreatePoint(new CoordinateZ(X, Y, Z)); }
    }

    public class Envelope : GeometryBase, IEnvelope
    {
        public Envelope() : this(double.NaN, double.NaN, double.NaN, double.NaN) { }
        public Envelope(double xmin, double ymin, double xmax, double ymax) { XMin = xmin; YMin = ymin; XMax = xmax; YMax = ymax; }
        public double XMin { get; set; }
        public double YMin { get; set; }
        public double XMax { get; set; }
        public double YMax { get; set; }
        public override bool IsEmpty { get { return !(XMin <= XMax && YMin <= YMax); } }
        public override esriGeometryType GeometryType { get { return esriGeometryType.esriGeometryEnvelope; } }
        public override Nts ToNts() { return Shapes.Factory.ToGeometry(new NetTopologySuite.Geometries.Envelope(XMin, XMax, YMin, YMax)); }
    }

    /// <summary>Polylines and polygons: an NTS geometry whose vertices are reached part by part.</summary>
    public abstract class PathGeometry : GeometryBase, ICurve, IPointCollection
    {
        internal Nts Geom;
        protected PathGeometry(Nts g) { Geom = g; }
        public override Nts ToNts() { return Geom; }

        // Parts: the line strings of a polyline, the rings of a polygon (exterior first).
        List<LineString> Parts()
        {
            var parts = new List<LineString>();
            for (int i = 0; i < Geom.NumGeometries; i++)
            {
                var g = Geom.GetGeometryN(i);
                if (g is NetTopologySuite.Geometries.Polygon p) { parts.Add(p.ExteriorRing); parts.AddRange(p.InteriorRings); }
                else parts.Add((LineString)g);
            }
            return parts;
        }
        static IPoint Pt(Coordinate c) { return new Point(c.X, c.Y, double.IsNaN(c.Z) ? 0 : c.Z); }

        public IPoint FromPoint { get { var c = Parts().First().Coordinates; return Pt(c[0]); } }
        public IPoint ToPoint { get { var c = Parts().Last().Coordinates; return Pt(c[c.Length - 1]); } }

        public void UpdatePoint(int i, IPoint p)
        {
            foreach (var part in Parts())
            {
                var seq = part.CoordinateSequence;
                if (i < seq.Count)
                {
                    bool closing = part is LinearRing && (i == 0 || i == seq.Count - 1);
                    foreach (int k in closing ? new[] { 0, seq.Count - 1 } : new[] { i })
                    {
                        seq.SetX(k, p.X); seq.SetY(k, p.Y);
                        if (seq.HasZ) seq.SetZ(k, p.Z);
                    }
                    Geom.GeometryChanged();
                    return;
                }
                i -= seq.Count;
            }
            throw new System.ArgumentOutOfRangeException("i");
        }

        public IEnumVertex EnumVertices { get { return new VertexEnum(Parts()); } }

        sealed class VertexEnum : IEnumVertex
        {
            readonly List<LineString> parts; int part, vertex;
            public VertexEnum(List<LineString> parts) { this.parts = parts; }
            public void Reset() { part = 0; vertex = 0; }
            public void Next(out IPoint outVertex, out int partIndex, out int vertexIndex)
            {
                while (part < parts.Count && vertex >= parts[part].NumPoints) { part++; vertex = 0; }
                if (part >= parts.Count) { outVertex = null; partIndex = -1; vertexIndex = -1; return; }
                outVertex = Pt(parts[part].GetCoordinateN(vertex));
                partIndex = part; vertexIndex = vertex++;
            }
        }
    }

    public class Polyline : PathGeometry, IPolyline
    {
        public Polyline() : base(Shapes.Factory.CreateMultiLineString()) { }
        public Polyline(Nts g) : base(g) { }
        public override esriGeometryType GeometryType { get { return esriGeometryType.esriGeometryPolyline; } }
    }

    public class Polygon : PathGeometry, IPolygon
    {
        public Polygon() : base(Shapes.Factory.CreateMultiPolygon()) { }
        public Polygon(Nts g) : base(g) { }
        public override esriGeometryType GeometryType { get { return esriGeometryType.esriGeometryPolygon; } }
    }

    // Spatial references are plain values: a factory code and a name.
    public class UnknownCoordinateSystem : IUnknownCoordinateSystem
    {
        public int FactoryCode { get { return 0; } }
    }
    public class ProjectedCoordinateSystem : IProjectedCoordinateSystem
    {
        public ProjectedCoordinateSystem(int code) { FactoryCode = code; }
        public int FactoryCode { get; private set; }
    }
    public class GeographicCoordinateSystem : IGeographicCoordinateSystem
    {
        public GeographicCoordinateSystem(int code) { FactoryCode = code; }
        public int FactoryCode { get; private set; }
    }
    public class SpatialReferenceEnvironment : ISpatialReferenceFactory2
    {
        /// <summary>
        /// Any code gives a coordinate system here, holding only that code and no name or
        /// parameters; ArcObjects raises an error for a factory code it does not know.
        /// </summary>
        public IProjectedCoordinateSystem CreateProjectedCoordinateSystem(int code) { return new ProjectedCoordinateSystem(code); }
        public IGeographicCoordinateSystem CreateGeographicCoordinateSystem(int code) { return new GeographicCoordinateSystem(code); }
    }
}
