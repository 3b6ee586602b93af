// Stand-in for the ArcGIS Mobile library (ESRI.ArcGIS.Mobile.Geometries): coordinates, points,
// polylines, polygons and envelopes. Written from the callers in NORMENIA. Lengths, areas,
// buffers and spatial relations are handed on to NetTopologySuite; ImportFromEsriShape and
// ExportToEsriShape read and write the Esri shapefile record layout (little-endian).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using Nts = NetTopologySuite.Geometries;

namespace ESRI.ArcGIS.Mobile.Geometries
{
    public enum GeometryType { None = 0, Point = 1, Multipoint = 2, Polyline = 3, Polygon = 4, Envelope = 5 }

    /// <summary>How a feature relates to the query geometry. Intersect, Intersection and Intersects
    /// are the same test under the names the callers use; Contain means the feature contains it.</summary>
    public enum GeometricRelationshipType { Intersect = 1, Intersection = 1, Intersects = 1, Contain = 2 }

    public class Coordinate : IComparable<Coordinate>, ICloneable
    {
        public Coordinate() { X = double.NaN; Y = double.NaN; }
        public Coordinate(double x, double y) { X = x; Y = y; }

        public double X { get; set; }
        public double Y { get; set; }
        public bool IsEmpty => double.IsNaN(X) || double.IsNaN(Y);

        public object Clone() => new Coordinate(X, Y);

        public int CompareTo(Coordinate other)
        {
            if (other is null) return 1;
            int c = X.CompareTo(other.X);
            return c != 0 ? c : Y.CompareTo(other.Y);
        }

        public double Distance(Coordinate other) => Math.Sqrt((X - other.X) * (X - other.X) + (Y - other.Y) * (Y - other.Y));

        public void Offset(double dx, double dy) { X += dx; Y += dy; }

        public override string ToString() => X.ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + Y.ToString(System.Globalization.CultureInfo.InvariantCulture);
    }

    public class CoordinateCollection : Collection<Coordinate>, ICloneable
    {
        public CoordinateCollection() { }
        public CoordinateCollection(IEnumerable<Coordinate> coordinates) { foreach (var c in coordinates) Add(c); }

        public CoordinateCollection Clone() => new CoordinateCollection(this.Select(c => (Coordinate)c.Clone()));
        object ICloneable.Clone() => Clone();
    }

    public interface IGeometry
    {
        GeometryType GeometryType { get; }
        Envelope Extent { get; }
    }

    public abstract class Geometry : IGeometry, ICloneable
    {
        internal readonly List<CoordinateCollection> parts = new List<CoordinateCollection>();

        public abstract GeometryType GeometryType { get; }

        /// <summary>The parts (rings or paths) of the geometry; a point has one part of one coordinate.</summary>
        public List<CoordinateCollection> Parts => parts;
        public int PartCount => parts.Count;

        public virtual bool IsEmpty => !parts.Any(p => p.Any(c => !c.IsEmpty));
        public virtual bool IsValid => !IsEmpty && ToNts().IsValid;

        public virtual Envelope Extent
        {
            get
            {
                var all = parts.SelectMany(p => p).Where(c => !c.IsEmpty).ToList();
                if (all.Count == 0) return new Envelope();
                return new Envelope(all.Min(c => c.X), all.Min(c => c.Y), all.Max(c => c.X), all.Max(c => c.Y));
            }
        }

        public virtual void AddCoordinate(Coordinate coordinate)
        {
            if (parts.Count == 0) parts.Add(new CoordinateCollection());
            parts[parts.Count - 1].Add(coordinate);
        }

        public virtual void Clear() => parts.Clear();

        public virtual object Clone()
        {
            var g = (Geometry)Activator.CreateInstance(GetType());
            foreach (var p in parts) g.parts.Add(p.Clone());
            return g;
        }

        /// <summary>Polygon made of the points within the given distance of this geometry.</summary>
        public Polygon BufferGeometry(double distance) => (Polygon)FromNts(ToNts().Buffer(distance), GeometryType.Polygon);

        public byte[] ExportToEsriShape() => ShapeIO.Write(this);

        public void ImportFromEsriShape(object shape)
        {
            parts.Clear();
            foreach (var p in ShapeIO.Read((byte[])shape)) parts.Add(p);
        }

        // ---- hand-over to NetTopologySuite ----
        internal static readonly Nts.GeometryFactory Factory = new Nts.GeometryFactory();

        internal static Nts.Coordinate N(Coordinate c) => new Nts.Coordinate(c.X, c.Y);

        internal abstract Nts.Geometry ToNts();

        internal static Geometry FromNts(Nts.Geometry g, GeometryType wanted)
        {
            Geometry result;
            switch (wanted)
            {
                case GeometryType.Point: result = new Point(); break;
                case GeometryType.Polyline: result = new Polyline(); break;
                default: result = new Polygon(); break;
            }
            for (int i = 0; i < g.NumGeometries; i++)
            {
                var part = g.GetGeometryN(i);
                if (part is Nts.Polygon poly)
                {
                    result.parts.Add(Ring(poly.ExteriorRing.Coordinates, clockwise: true));
                    foreach (var hole in poly.InteriorRings) result.parts.Add(Ring(hole.Coordinates, clockwise: false));
                }
                else result.parts.Add(new CoordinateCollection(part.Coordinates.Select(c => new Coordinate(c.X, c.Y))));
            }
            return result;
        }

        static CoordinateCollection Ring(Nts.Coordinate[] coords, bool clockwise)
        {
            bool ccw = NetTopologySuite.Algorithm.Orientation.IsCCW(coords);
            var list = coords.Select(c => new Coordinate(c.X, c.Y)).ToList();
            if (ccw == clockwise) list.Reverse();
            return new CoordinateCollection(list);
        }

        /// <summary>The spatial test used by queries and selections.</summary>
        internal bool Relates(Geometry query, GeometricRelationshipType relation)
        {
            var a = ToNts();
            var b = query.ToNts();
            return relation == GeometricRelationshipType.Contain ? a.Covers(b) : a.Intersects(b);
        }
    }

    public class Point : Geometry
    {
        public Point() { }
        public Point(Coordinate coordinate) { AddCoordinate(coordinate); }

        public static Point Empty => new Point();
        public override GeometryType GeometryType => GeometryType.Point;

        public Coordinate Coordinate => parts.Count > 0 && parts[0].Count > 0 ? parts[0][0] : null;

        public override void AddCoordinate(Coordinate coordinate)
        {
            parts.Clear();
            parts.Add(new CoordinateCollection { coordinate });
        }

        internal override Nts.Geometry ToNts() =>
            IsEmpty ? (Nts.Geometry)Factory.CreatePoint() : Factory.CreatePoint(N(Coordinate));
    }

    public class Polyline : Geometry
    {
        public Polyline() { }
        public Polyline(CoordinateCollection coordinates) { parts.Add(new CoordinateCollection(coordinates)); }

        public override GeometryType GeometryType => GeometryType.Polyline;

        public double Length => IsEmpty ? 0 : ToNts().Length;

        internal override Nts.Geometry ToNts() =>
            Factory.CreateMultiLineString(parts.Where(p => p.Count >= 2)
                .Select(p => Factory.CreateLineString(p.Select(N).ToArray())).ToArray());
    }

    public class Polygon : Geometry
    {
        public Polygon() { }
        public Polygon(CoordinateCollection coordinates) { parts.Add(new CoordinateCollection(coordinates)); }

        public override GeometryType GeometryType => GeometryType.Polygon;

        public double Area => IsEmpty ? 0 : ToNts().Area;

        /// <summary>Rings follow the Esri rule: clockwise rings are outer rings, counter-clockwise
        /// rings are holes (when every ring turns the same way, all are outer rings).</summary>
        internal override Nts.Geometry ToNts()
        {
            var rings = new List<Nts.LinearRing>();
            foreach (var p in parts)
            {
                var pts = p.Where(c => !c.IsEmpty).Select(N).ToList();
                if (pts.Count < 3) continue;
                if (!pts[0].Equals2D(pts[pts.Count - 1])) pts.Add(pts[0].Copy());
                if (pts.Count < 4) continue;
                rings.Add(Factory.CreateLinearRing(pts.ToArray()));
            }
            if (rings.Count == 0) return Factory.CreatePolygon();
            var shells = rings.Where(r => !NetTopologySuite.Algorithm.Orientation.IsCCW(r.Coordinates)).ToList();
            var holes = rings.Except(shells).ToList();
            if (shells.Count == 0) { shells = holes; holes = new List<Nts.LinearRing>(); }
            var polys = shells.Select(s =>
            {
                var shellPoly = Factory.CreatePolygon(s);
                var inner = holes.Where(h => shellPoly.Contains(h.StartPoint)).ToArray();
                return Factory.CreatePolygon(s, inner);
            }).ToArray();
            return polys.Length == 1 ? (Nts.Geometry)polys[0] : Factory.CreateMultiPolygon(polys);
        }
    }

    public class Envelope : Geometry
    {
        public Envelope() { XMin = YMin = XMax = YMax = double.NaN; }
        public Envelope(double xMin, double yMin, double xMax, double yMax)
        {
            XMin = Math.Min(xMin, xMax); XMax = Math.Max(xMin, xMax);
            YMin = Math.Min(yMin, yMax); YMax = Math.Max(yMin, yMax);
        }
        public Envelope(Coordinate center, double width, double height)
            : this(center.X - width / 2, center.Y - height / 2, center.X + width / 2, center.Y + height / 2) { }

        public double XMin { get; set; }
        public double YMin { get; set; }
        public double XMax { get; set; }
        public double YMax { get; set; }

        public override GeometryType GeometryType => GeometryType.Envelope;
        public override bool IsEmpty => double.IsNaN(XMin) || double.IsNaN(YMin) || double.IsNaN(XMax) || double.IsNaN(YMax);
        public override bool IsValid => !IsEmpty;
        public override Envelope Extent => new Envelope(XMin, YMin, XMax, YMax);

        public double Width => IsEmpty ? 0 : XMax - XMin;
        public double Height => IsEmpty ? 0 : YMax - YMin;
        public double Area => Width * Height;
        public Coordinate Center => IsEmpty ? new Coordinate() : new Coordinate((XMin + XMax) / 2, (YMin + YMax) / 2);

        /// <summary>A copy of this envelope, of the same size, centred on the coordinate.</summary>
        public Envelope CenterAt(Coordinate center) => new Envelope(center, Width, Height);

        /// <summary>A copy of this envelope scaled about its centre by the factor.</summary>
        public Envelope Resize(double factor) => IsEmpty ? new Envelope() : new Envelope(Center, Width * factor, Height * factor);

        public Envelope Union(Envelope other)
        {
            if (other == null || other.IsEmpty) return Extent;
            if (IsEmpty) return other.Extent;
            return new Envelope(Math.Min(XMin, other.XMin), Math.Min(YMin, other.YMin), Math.Max(XMax, other.XMax), Math.Max(YMax, other.YMax));
        }

        public bool Contains(Coordinate c) => !IsEmpty && c != null && c.X >= XMin && c.X <= XMax && c.Y >= YMin && c.Y <= YMax;

        internal bool Intersects(Envelope o) => !IsEmpty && o != null && !o.IsEmpty && o.XMin <= XMax && o.XMax >= XMin && o.YMin <= YMax && o.YMax >= YMin;

        public override object Clone() => Extent;

        internal override Nts.Geometry ToNts() =>
            IsEmpty ? (Nts.Geometry)Factory.CreatePolygon() : Factory.ToGeometry(new Nts.Envelope(XMin, XMax, YMin, YMax));
    }

    /// <summary>Esri shapefile record content: Null (0), Point (1), PolyLine (3), Polygon (5),
    /// MultiPoint (8) and their Z/M variants on reading (Z and M are dropped).</summary>
    internal static class ShapeIO
    {
        internal static List<CoordinateCollection> Read(byte[] data)
        {
            var result = new List<CoordinateCollection>();
            if (data == null || data.Length < 4) return result;
            using (var r = new BinaryReader(new MemoryStream(data)))
            {
                int type = r.ReadInt32();
                switch (type % 10)
                {
                    case 0: return result;
                    case 1:
                        result.Add(new CoordinateCollection { new Coordinate(r.ReadDouble(), r.ReadDouble()) });
                        return result;
                    case 8:
                        {
                            r.ReadBytes(32);
                            int n = r.ReadInt32();
                            var cc = new CoordinateCollection();
                            for (int i = 0; i < n; i++) cc.Add(new Coordinate(r.ReadDouble(), r.ReadDouble()));
                            result.Add(cc);
                            return result;
                        }
                    case 3:
                    case 5:
                        {
                            r.ReadBytes(32);
                            int numParts = r.ReadInt32(), numPoints = r.ReadInt32();
                            var starts = new int[numParts];
                            for (int i = 0; i < numParts; i++) starts[i] = r.ReadInt32();
                            var pts = new Coordinate[numPoints];
                            for (int i = 0; i < numPoints; i++) pts[i] = new Coordinate(r.ReadDouble(), r.ReadDouble());
                            for (int i = 0; i < numParts; i++)
                            {
                                int end = i + 1 < numParts ? starts[i + 1] : numPoints;
                                result.Add(new CoordinateCollection(pts.Skip(starts[i]).Take(end - starts[i])));
                            }
                            return result;
                        }
                    default: throw new NotSupportedException("Esri shape type " + type + " is not supported.");
                }
            }
        }

        internal static byte[] Write(Geometry g)
        {
            var ms = new MemoryStream();
            using (var w = new BinaryWriter(ms))
            {
                if (g.IsEmpty) { w.Write(0); w.Flush(); return ms.ToArray(); }
                var e = g.Extent;
                switch (g.GeometryType)
                {
                    case GeometryType.Point:
                        var c = ((Point)g).Coordinate;
                        w.Write(1); w.Write(c.X); w.Write(c.Y);
                        break;
                    case GeometryType.Multipoint:
                        var all = g.parts.SelectMany(p => p).ToList();
                        w.Write(8); w.Write(e.XMin); w.Write(e.YMin); w.Write(e.XMax); w.Write(e.YMax);
                        w.Write(all.Count);
                        foreach (var p in all) { w.Write(p.X); w.Write(p.Y); }
                        break;
                    default:
                        List<CoordinateCollection> parts = g.parts;
                        if (g is Envelope env)
                            parts = new List<CoordinateCollection> { new CoordinateCollection { new Coordinate(env.XMin, env.YMin), new Coordinate(env.XMin, env.YMax), new Coordinate(env.XMax, env.YMax), new Coordinate(env.XMax, env.YMin), new Coordinate(env.XMin, env.YMin) } };
                        w.Write(g.GeometryType == GeometryType.Polyline ? 3 : 5);
                        w.Write(e.XMin); w.Write(e.YMin); w.Write(e.XMax); w.Write(e.YMax);
                        w.Write(parts.Count); w.Write(parts.Sum(p => p.Count));
                        int start = 0;
                        foreach (var p in parts) { w.Write(start); start += p.Count; }
                        foreach (var p in parts) foreach (var pt in p) { w.Write(pt.X); w.Write(pt.Y); }
                        break;
                }
                w.Flush();
                return ms.ToArray();
            }
        }

        internal static Geometry Create(byte[] data)
        {
            if (data == null || data.Length < 4) return null;
            int type = BitConverter.ToInt32(data, 0) % 10;
            Geometry g;
            switch (type)
            {
                case 1: case 8: g = new Point(); break;
                case 3: g = new Polyline(); break;
                case 5: g = new Polygon(); break;
                default: return null;
            }
            g.ImportFromEsriShape(data);
            return g;
        }
    }
}
