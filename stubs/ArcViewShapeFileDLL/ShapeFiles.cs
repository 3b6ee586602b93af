// Stand-in for ArcViewShapeFileDLL (namespace ArcViewShapeFileDLL): ShapeFiles, ShapeField and the
// collections they return. Written from the callers in NORMENIA (MobileExporter.ExportArcViewShp and
// CreateSchema write shapefiles; FrmImportData.importSHP1 reads them). Shapefiles are read and written for
// real by NetTopologySuite.IO.Esri.Shapefile. The callers never close a file, so every CreateShape
// rewrites the whole file set (.shp, .shx, .dbf) and it is complete after each record.
namespace ArcViewShapeFileDLL
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using NetTopologySuite.IO.Esri;
    using NetTopologySuite.IO.Esri.Dbf;
    using NetTopologySuite.IO.Esri.Dbf.Fields;
    using NetTopologySuite.IO.Esri.Shapefiles.Readers;
    using NetTopologySuite.IO.Esri.Shapefiles.Writers;
    using Nts = NetTopologySuite.Geometries;

    public class ShapeFiles
    {
        // Any other value (the readers pass 0) opens an existing file.
        public enum eNew
        {
            shpCreate = 1,
        }

        // Esri shape type codes; 0 (as the readers pass it) means the type of the file opened.
        public enum eShapeType
        {
            shpPoint = 1,
            shpPolyLine = 3,
            shpPolygon = 5,
        }

        public enum eFieldType
        {
            eFieldCharacter,
            eFieldNumeric,
            eFieldDate,
        }

        private string _fileName;
        private ShapeType _shapeType;
        private readonly List<Nts.Geometry> _geometries = new List<Nts.Geometry>();
        private readonly List<object[]> _values = new List<object[]>();
        private readonly Nts.GeometryFactory _factory = new Nts.GeometryFactory();
        private int _current;

        public ShapeFiles()
        {
            ShapeFields = new ShapeFieldsCollection();
            Vertices = new VerticesCollection();
            Parts = new PartsCollection();
        }

        // When true, moving to a record also loads its field values into ShapeFields.
        public bool ReadDataOnMove { get; set; }

        public ShapeFieldsCollection ShapeFields { get; private set; }

        // The current record's vertices when reading (index 0 to Count - 1); the next record's when writing.
        public VerticesCollection Vertices { get; private set; }

        // The current record's parts (Item 1 to Count), each with its first and last vertex index.
        public PartsCollection Parts { get; private set; }

        public int RecordCount
        {
            get { return _geometries.Count; }
        }

        public void OpenShape(string fileName, eNew createMode, eShapeType shapeType)
        {
            _fileName = fileName;
            _geometries.Clear();
            _values.Clear();
            ShapeFields.Clear();
            Vertices.Clear();
            Parts.Clear();
            _current = 0;
            if (createMode == eNew.shpCreate)
            {
                _shapeType = (ShapeType)(int)shapeType;
                return;
            }
            var options = new ShapefileReaderOptions { GeometryBuilderMode = GeometryBuilderMode.IgnoreInvalidShapes };
            using (ShapefileReader reader = Shapefile.OpenRead(fileName, options))
            {
                _shapeType = reader.ShapeType;
                foreach (DbfField f in reader.Fields)
                    ShapeFields.Add(new ShapeField(f.Name, TypeOf(f.FieldType), f.Length, f.NumericScale));
                bool deleted;
                while (reader.Read(out deleted))
                {
                    _geometries.Add(reader.Geometry);
                    _values.Add(reader.Fields.GetValues());
                }
            }
            LoadRecord();
        }

        // The fields made by ShapeFields.CreateField are written with the next record; nothing to do here.
        public void AppendFieldDefs()
        {
        }

        // Adds a record from Vertices and the ShapeFields values, writes the files, then clears both.
        public void CreateShape()
        {
            _geometries.Add(GeometryOfVertices());
            _values.Add(ShapeFields.Select(f => f.Value).ToArray());
            Vertices.Clear();
            foreach (ShapeField f in ShapeFields) f.Value = null;
            Write();
        }

        public void MoveNext()
        {
            _current++;
            LoadRecord();
        }

        private void LoadRecord()
        {
            Vertices.Clear();
            Parts.Clear();
            if (_current >= _geometries.Count) return;
            Nts.Geometry g = _geometries[_current];
            if (g != null)
            {
                for (int i = 0; i < g.NumGeometries; i++)
                {
                    var polygon = g.GetGeometryN(i) as Nts.Polygon;
                    if (polygon != null)
                    {
                        AddPart(polygon.ExteriorRing.Coordinates);
                        foreach (Nts.LinearRing hole in polygon.InteriorRings) AddPart(hole.Coordinates);
                    }
                    else
                    {
                        AddPart(g.GetGeometryN(i).Coordinates);
                    }
                }
            }
            if (ReadDataOnMove)
            {
                for (int i = 0; i < ShapeFields.Count; i++) ShapeFields[i + 1].Value = _values[_current][i];
            }
        }

        private void AddPart(Nts.Coordinate[] coordinates)
        {
            if (coordinates.Length == 0) return;
            int begins = Vertices.Count;
            foreach (Nts.Coordinate c in coordinates) Vertices.AddVertice(c.X, c.Y);
            Parts.Add(new Part(begins, Vertices.Count - 1));
        }

        private Nts.Geometry GeometryOfVertices()
        {
            Nts.Coordinate[] cs = Vertices.Select(v => new Nts.Coordinate(v.X_Cord, v.Y_Cord)).ToArray();
            if (_shapeType.IsPoint()) return cs.Length > 0 ? (Nts.Geometry)_factory.CreatePoint(cs[0]) : Nts.Point.Empty;
            if (_shapeType.IsMultiPoint()) return _factory.CreateMultiPointFromCoords(cs);
            if (_shapeType.IsPolyLine()) return cs.Length >= 2 ? (Nts.Geometry)_factory.CreateLineString(cs) : Nts.MultiLineString.Empty;
            if (cs.Length > 0 && !cs[0].Equals2D(cs[cs.Length - 1])) cs = cs.Concat(new[] { cs[0].Copy() }).ToArray();
            return cs.Length >= 4 ? (Nts.Geometry)_factory.CreatePolygon(cs) : Nts.MultiPolygon.Empty;
        }

        private void Write()
        {
            var dbfFields = new List<DbfField>();
            foreach (ShapeField f in ShapeFields) dbfFields.Add(DbfFieldOf(f, dbfFields));
            var options = new ShapefileWriterOptions(_shapeType, dbfFields.ToArray());
            using (ShapefileWriter writer = Shapefile.OpenWrite(_fileName, options))
            {
                for (int i = 0; i < _geometries.Count; i++)
                {
                    writer.Geometry = _geometries[i];
                    for (int j = 0; j < dbfFields.Count; j++) writer.Fields[j].Value = ValueOf(_values[i][j], ShapeFields[j + 1].FieldType);
                    writer.Write();
                }
            }
        }

        private static eFieldType TypeOf(DbfType type)
        {
            if (type == DbfType.Numeric || type == DbfType.Float) return eFieldType.eFieldNumeric;
            if (type == DbfType.Date) return eFieldType.eFieldDate;
            return eFieldType.eFieldCharacter;
        }

        private static object ValueOf(object value, eFieldType type)
        {
            if (value == null || value is DBNull) return null;
            switch (type)
            {
                case eFieldType.eFieldNumeric: return Convert.ToDouble(value, CultureInfo.InvariantCulture);
                case eFieldType.eFieldDate: return Convert.ToDateTime(value, CultureInfo.InvariantCulture);
                default: return Convert.ToString(value, CultureInfo.InvariantCulture);
            }
        }

        // dBASE limits: names of 10 characters at most (made unique), character fields 1-254 wide (254 when
        // no width is given, as for a DataColumn MaxLength of -1).
        private static DbfField DbfFieldOf(ShapeField f, List<DbfField> previous)
        {
            string name = f.FieldName.Length > 10 ? f.FieldName.Substring(0, 10) : f.FieldName;
            for (int n = 1; previous.Any(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)); n++)
                name = name.Substring(0, Math.Min(name.Length, 10 - n.ToString().Length)) + n;
            switch (f.FieldType)
            {
                case eFieldType.eFieldNumeric:
                    int length = Math.Max(3, Math.Min(f.Size, 20));
                    return new DbfNumericDoubleField(name, length, Math.Max(0, Math.Min(f.Decimals, length - 2)));
                case eFieldType.eFieldDate:
                    return new DbfDateField(name);
                default:
                    return new DbfCharacterField(name, f.Size > 0 ? Math.Min(f.Size, 254) : 254);
            }
        }
    }

    public class ShapeField
    {
        internal ShapeField(string name, ShapeFiles.eFieldType type, int size, int decimals)
        {
            FieldName = name;
            FieldType = type;
            Size = size;
            Decimals = decimals;
        }

        public string FieldName { get; private set; }
        public ShapeFiles.eFieldType FieldType { get; private set; }
        public int Size { get; private set; }
        public int Decimals { get; private set; }
        public object Value { get; set; }
    }

    public class ShapeFieldsCollection : List<ShapeField>
    {
        // 1-based, as MobileExporter reads it.
        public new ShapeField this[int index]
        {
            get { return base[index - 1]; }
        }

        // By name, without case; Nothing when no field has that name.
        public ShapeField this[string name]
        {
            get { return Find(f => string.Equals(f.FieldName, name, StringComparison.OrdinalIgnoreCase)); }
        }

        public ShapeField CreateField(string name, ShapeFiles.eFieldType type, int size, int decimals)
        {
            var field = new ShapeField(name, type, size, decimals);
            Add(field);
            return field;
        }
    }

    public class Vertice
    {
        public double X_Cord { get; set; }
        public double Y_Cord { get; set; }
    }

    public class VerticesCollection : List<Vertice>
    {
        public void AddVertice(double x, double y)
        {
            Add(new Vertice { X_Cord = x, Y_Cord = y });
        }
    }

    public class Part
    {
        internal Part(int begins, int ends)
        {
            Begins = begins;
            Ends = ends;
        }

        // Indexes into Vertices of the part's first and last vertex.
        public int Begins { get; private set; }
        public int Ends { get; private set; }

        // Shapefiles other than MultiPatch store no part type; importSHP1 takes the parts of a polyline
        // to be of type 4, so every part reports 4.
        public int PartType
        {
            get { return 4; }
        }
    }

    public class PartsCollection : List<Part>
    {
        // 1-based (Item(1) to Item(Count)), as FrmImportData.importSHP1 reads it.
        public new Part this[int index]
        {
            get { return base[index - 1]; }
        }
    }
}
