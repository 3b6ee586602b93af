// Stand-in for the MapWinGIS COM library (namespace MapWinGIS): Shape, Point and the shape types.
// Written from the callers in NORMENIA (FrmImportData.importSHP/ImportShape, MobileExporter.ExportShp).
// A Shape holds one NetTopologySuite geometry; its Esri shape binary (ExportToBinary/ImportFromBinary) is
// written and read by NetTopologySuite.IO.Esri.Shapefile.
namespace MapWinGIS
{
    using System;
    using System.IO;
    using NetTopologySuite.IO.Esri;
    using NetTopologySuite.IO.Esri.Shp;
    using NetTopologySuite.IO.Esri.Shp.Writers;
    using Nts = NetTopologySuite.Geometries;

    // Numeric values are the Esri shape type codes (1, 3 and 5, as FrmImportData's comments say). A file of
    // another type keeps its own code, which has no name here.
    public enum ShpfileType
    {
        SHP_POINT = 1,
        SHP_POLYLINE = 3,
        SHP_POLYGON = 5,
    }

    public class Point
    {
        public double x { get; set; }
        public double y { get; set; }
    }

    public class Shape
    {
        internal ShpfileType Type;
        internal Nts.Geometry Geometry;

        internal Shape(ShpfileType type, Nts.Geometry geometry)
        {
            Type = type;
            Geometry = geometry;
        }

        public Shape()
        {
        }

        public int numPoints
        {
            get { return Geometry == null ? 0 : Geometry.NumPoints; }
        }

        // Points in record order: parts one after the other, rings closed.
        public Point Point(int pointIndex)
        {
            if (Geometry == null || pointIndex < 0 || pointIndex >= Geometry.NumPoints) return null;
            Nts.Coordinate c = Geometry.Coordinates[pointIndex];
            return new Point { x = c.X, y = c.Y };
        }

        // Middle of the bounding box.
        public Point Center
        {
            get
            {
                if (Geometry == null || Geometry.IsEmpty) return null;
                Nts.Coordinate c = Geometry.EnvelopeInternal.Centre;
                return new Point { x = c.X, y = c.Y };
            }
        }

        public Point Centroid
        {
            get
            {
                if (Geometry == null || Geometry.IsEmpty) return null;
                Nts.Point c = Geometry.Centroid;
                return new Point { x = c.X, y = c.Y };
            }
        }

        // Fills bytesArray with the Esri shape record content (the form ESRI's ImportFromEsriShape reads).
        public bool ExportToBinary(ref object bytesArray)
        {
            bytesArray = null;
            if (Geometry == null) return false;
            bytesArray = EsriShapeBinary.FromGeometry(Geometry, (ShapeType)(int)Type);
            return true;
        }

        // Reads an Esri shape record content (Byte()), as ESRI's ExportToEsriShape gives it.
        public bool ImportFromBinary(object bytesArray)
        {
            byte[] bytes = bytesArray as byte[];
            if (bytes == null || bytes.Length < 4) return false;
            try
            {
                ShapeType type;
                Geometry = EsriShapeBinary.ToGeometry(bytes, out type);
                Type = (ShpfileType)(int)type;
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }

    // Converts between an Esri shape record content and a geometry through the package's .shp writer and
    // reader, on a one-record .shp kept in memory.
    internal static class EsriShapeBinary
    {
        private const int HeaderLength = 100;
        private const int RecordHeaderLength = 8;

        public static byte[] FromGeometry(Nts.Geometry geometry, ShapeType type)
        {
            var shp = new MemoryStream();
            var shx = new MemoryStream();
            if (type.IsPoint())
            {
                using (var w = new ShpPointWriter(shp, shx, type)) w.Write((Nts.Point)geometry);
            }
            else if (type.IsMultiPoint())
            {
                using (var w = new ShpMultiPointWriter(shp, shx, type)) w.Write(AsMultiPoint(geometry));
            }
            else if (type.IsPolyLine())
            {
                using (var w = new ShpPolyLineWriter(shp, shx, type)) w.Write(AsMultiLineString(geometry));
            }
            else if (type.IsPolygon())
            {
                using (var w = new ShpPolygonWriter(shp, shx, type)) w.Write(AsMultiPolygon(geometry));
            }
            else
            {
                throw new NotSupportedException("Shape type " + type + " cannot be written.");
            }
            byte[] file = shp.ToArray();
            var content = new byte[file.Length - HeaderLength - RecordHeaderLength];
            Array.Copy(file, HeaderLength + RecordHeaderLength, content, 0, content.Length);
            return content;
        }

        public static Nts.Geometry ToGeometry(byte[] content, out ShapeType type)
        {
            type = (ShapeType)BitConverter.ToInt32(content, 0);
            if (type == ShapeType.NullShape) return null;
            int fileLength = HeaderLength + RecordHeaderLength + content.Length;
            var file = new byte[fileLength];
            WriteBigEndian(file, 0, 9994);
            WriteBigEndian(file, 24, fileLength / 2);
            BitConverter.GetBytes(1000).CopyTo(file, 28);
            BitConverter.GetBytes((int)type).CopyTo(file, 32);
            WriteBigEndian(file, HeaderLength, 1);
            WriteBigEndian(file, HeaderLength + 4, content.Length / 2);
            content.CopyTo(file, HeaderLength + RecordHeaderLength);
            using (var reader = Shp.OpenRead(new MemoryStream(file), null))
            {
                return reader.Read() ? reader.Geometry : null;
            }
        }

        internal static Nts.MultiPoint AsMultiPoint(Nts.Geometry g)
        {
            if (g is Nts.MultiPoint mp) return mp;
            if (g is Nts.Point p) return g.Factory.CreateMultiPoint(new[] { p });
            throw new ArgumentException("A multipoint shape needs points.");
        }

        internal static Nts.MultiLineString AsMultiLineString(Nts.Geometry g)
        {
            if (g is Nts.MultiLineString ml) return ml;
            if (g is Nts.LineString l) return g.Factory.CreateMultiLineString(new[] { l });
            throw new ArgumentException("A polyline shape needs lines.");
        }

        internal static Nts.MultiPolygon AsMultiPolygon(Nts.Geometry g)
        {
            if (g is Nts.MultiPolygon mp) return mp;
            if (g is Nts.Polygon p) return g.Factory.CreateMultiPolygon(new[] { p });
            throw new ArgumentException("A polygon shape needs polygons.");
        }

        private static void WriteBigEndian(byte[] buffer, int offset, int value)
        {
            buffer[offset] = (byte)(value >> 24);
            buffer[offset + 1] = (byte)(value >> 16);
            buffer[offset + 2] = (byte)(value >> 8);
            buffer[offset + 3] = (byte)value;
        }
    }
}
