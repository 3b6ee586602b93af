// Stand-in for the MapWinGIS COM library (namespace MapWinGIS): Shapefile, Field and FieldType. Written
// from the callers in NORMENIA (FrmImportData.importSHP/ImportShape read and reproject shapefiles;
// MobileExporter.ExportShp writes them). Shapefiles are read and written for real by
// NetTopologySuite.IO.Esri.Shapefile (.shp, .shx, .dbf, .prj); Reproject transforms for real with ProjNET.
// The whole file is held in memory between Open/CreateNew and Save.
namespace MapWinGIS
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
    using ProjNet.CoordinateSystems.Transformations;
    using Esri = NetTopologySuite.IO.Esri;
    using Nts = NetTopologySuite.Geometries;

    public enum FieldType
    {
        STRING_FIELD,
        INTEGER_FIELD,
        DOUBLE_FIELD,
    }

    public class Field
    {
        public string Name { get; set; }
        internal FieldType Type;
        internal int Precision;
        internal int Width;
    }

    public class Shapefile
    {
        private const int ErrorNone = 0;
        private const int ErrorFailed = 1;

        private string _filename;
        private ShpfileType _type;
        private GeoProjection _projection = new GeoProjection();
        private readonly List<Field> _fields = new List<Field>();
        private readonly List<Shape> _shapes = new List<Shape>();
        private readonly List<List<object>> _rows = new List<List<object>>();
        private int _lastErrorCode;
        private string _lastErrorMessage;

        public int NumShapes
        {
            get { return _shapes.Count; }
        }

        public int NumFields
        {
            get { return _fields.Count; }
        }

        public ShpfileType ShapefileType
        {
            get { return _type; }
        }

        public GeoProjection GeoProjection
        {
            get { return _projection; }
        }

        public int LastErrorCode
        {
            get { return _lastErrorCode; }
        }

        public string ErrorMsg(int errorCode)
        {
            return errorCode == ErrorNone ? "No Error" : errorCode == _lastErrorCode ? _lastErrorMessage : "Error " + errorCode;
        }

        public bool CreateNew(string shapefileName, ShpfileType shapefileType)
        {
            Clear();
            _filename = shapefileName;
            _type = shapefileType;
            return true;
        }

        // Reads the whole shapefile, its attributes and its .prj. On failure the object is left as it was.
        public bool Open(string shapefileName, object cBack = null)
        {
            try
            {
                var options = new ShapefileReaderOptions { GeometryBuilderMode = GeometryBuilderMode.IgnoreInvalidShapes };
                using (ShapefileReader reader = Esri.Shapefile.OpenRead(shapefileName, options))
                {
                    var fields = new List<Field>();
                    foreach (DbfField f in reader.Fields) fields.Add(new Field { Name = f.Name, Type = FieldTypeOf(f), Precision = f.NumericScale, Width = f.Length });
                    var shapes = new List<Shape>();
                    var rows = new List<List<object>>();
                    var type = (ShpfileType)(int)reader.ShapeType;
                    bool deleted;
                    while (reader.Read(out deleted))
                    {
                        shapes.Add(new Shape(type, reader.Geometry));
                        rows.Add(reader.Fields.GetValues().Select(ValueRead).ToList());
                    }
                    Clear();
                    _filename = shapefileName;
                    _type = type;
                    _fields.AddRange(fields);
                    _shapes.AddRange(shapes);
                    _rows.AddRange(rows);
                    if (!string.IsNullOrWhiteSpace(reader.Projection) && !_projection.ImportFromWkt(reader.Projection))
                        _projection.Wkt = reader.Projection.Trim();
                }
                return true;
            }
            catch (Exception ex)
            {
                return Fail(ex.Message);
            }
        }

        public bool StartEditingShapes(bool startEditTable = true, object cBack = null)
        {
            return true;
        }

        public int EditAddField(string name, FieldType type, int precision, int width)
        {
            _fields.Add(new Field { Name = name, Type = type, Precision = precision, Width = width });
            foreach (List<object> row in _rows) row.Add(null);
            return _fields.Count - 1;
        }

        public int EditAddShape(Shape shape)
        {
            if (shape == null)
            {
                Fail("No shape was given.");
                return -1;
            }
            if (shape.Geometry == null) shape.Type = _type;
            _shapes.Add(shape);
            _rows.Add(Enumerable.Repeat<object>(null, _fields.Count).ToList());
            return _shapes.Count - 1;
        }

        // Stores the value converted to the field's type; false for an unknown field or shape, or a
        // value that does not convert.
        public bool EditCellValue(int fieldIndex, int shapeIndex, object newVal)
        {
            if (fieldIndex < 0 || fieldIndex >= _fields.Count || shapeIndex < 0 || shapeIndex >= _shapes.Count)
                return Fail("Index out of bounds.");
            try
            {
                _rows[shapeIndex][fieldIndex] = CellOf(newVal, _fields[fieldIndex].Type);
                return true;
            }
            catch (Exception ex)
            {
                return Fail(ex.Message);
            }
        }

        public Field Field(int fieldIndex)
        {
            return fieldIndex >= 0 && fieldIndex < _fields.Count ? _fields[fieldIndex] : null;
        }

        // Field names are compared without case, as dBASE names are; -1 when none matches.
        public int FieldIndexByName(string fieldname)
        {
            return _fields.FindIndex(f => string.Equals(f.Name, fieldname, StringComparison.OrdinalIgnoreCase));
        }

        public object CellValue(int fieldIndex, int shapeIndex)
        {
            if (fieldIndex < 0 || fieldIndex >= _fields.Count || shapeIndex < 0 || shapeIndex >= _shapes.Count) return null;
            return _rows[shapeIndex][fieldIndex];
        }

        public Shape Shape(int shapeIndex)
        {
            return shapeIndex >= 0 && shapeIndex < _shapes.Count ? _shapes[shapeIndex] : null;
        }

        // A new in-memory shapefile with every shape transformed from this file's projection (its .prj)
        // into newProjection. Nothing (null) when either projection is empty or the transformation fails.
        public Shapefile Reproject(GeoProjection newProjection, ref int reprojectedCount)
        {
            reprojectedCount = 0;
            if (newProjection == null || newProjection.IsEmpty) { Fail("The target projection is empty."); return null; }
            if (_projection.IsEmpty) { Fail("The shapefile has no projection."); return null; }
            try
            {
                ICoordinateTransformation transformation = new CoordinateTransformationFactory().CreateFromCoordinateSystems(_projection.CoordinateSystem, newProjection.CoordinateSystem);
                var result = new Shapefile { _type = _type, _projection = newProjection.Clone() };
                result._fields.AddRange(_fields.Select(f => new Field { Name = f.Name, Type = f.Type, Precision = f.Precision, Width = f.Width }));
                for (int i = 0; i < _shapes.Count; i++)
                {
                    Nts.Geometry g = _shapes[i].Geometry == null ? null : _shapes[i].Geometry.Copy();
                    if (g != null)
                    {
                        g.Apply(new TransformFilter(transformation.MathTransform));
                        g.GeometryChanged();
                    }
                    result._shapes.Add(new Shape(_shapes[i].Type, g));
                    result._rows.Add(new List<object>(_rows[i]));
                    reprojectedCount++;
                }
                return result;
            }
            catch (Exception ex)
            {
                Fail(ex.Message);
                reprojectedCount = 0;
                return null;
            }
        }

        // Writes .shp, .shx, .dbf (and .prj when a projection is set) at the name given to CreateNew/Open.
        public bool Save(object cBack = null)
        {
            if (string.IsNullOrEmpty(_filename)) return Fail("The shapefile has no file name.");
            try
            {
                var dbfFields = new List<DbfField>();
                foreach (Field f in _fields) dbfFields.Add(DbfFieldOf(f, dbfFields));
                var options = new ShapefileWriterOptions((Esri.ShapeType)(int)_type, dbfFields.ToArray());
                if (!string.IsNullOrEmpty(_projection.Wkt)) options.Projection = _projection.Wkt;
                using (ShapefileWriter writer = Esri.Shapefile.OpenWrite(_filename, options))
                {
                    for (int i = 0; i < _shapes.Count; i++)
                    {
                        writer.Geometry = _shapes[i].Geometry ?? EmptyGeometry(options.ShapeType);
                        for (int j = 0; j < _fields.Count; j++) writer.Fields[j].Value = _rows[i][j];
                        writer.Write();
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                return Fail(ex.Message);
            }
        }

        public bool StopEditingShapes(bool applyChanges = true, bool stopEditTable = true, object cBack = null)
        {
            return !applyChanges || Save(cBack);
        }

        public bool StopEditingTable(bool applyChanges = true, object cBack = null)
        {
            return !applyChanges || Save(cBack);
        }

        public bool Close()
        {
            Clear();
            return true;
        }

        private void Clear()
        {
            _filename = null;
            _type = 0;
            _projection = new GeoProjection();
            _fields.Clear();
            _shapes.Clear();
            _rows.Clear();
        }

        private bool Fail(string message)
        {
            _lastErrorCode = ErrorFailed;
            _lastErrorMessage = message;
            return false;
        }

        private static FieldType FieldTypeOf(DbfField f)
        {
            if (f.FieldType == DbfType.Numeric || f.FieldType == DbfType.Float)
                return f.NumericScale > 0 ? FieldType.DOUBLE_FIELD : FieldType.INTEGER_FIELD;
            return FieldType.STRING_FIELD;
        }

        // Values as read: whole-number fields as Integer (Double when out of range), decimals as Double,
        // text and dates as they are.
        private static object ValueRead(object value)
        {
            if (value is decimal || value is double || value is float || value is long)
            {
                double d = Convert.ToDouble(value, CultureInfo.InvariantCulture);
                if (!(value is long) || d < int.MinValue || d > int.MaxValue) return d;
                return (int)(long)value;
            }
            return value;
        }

        private static object CellOf(object value, FieldType type)
        {
            if (value == null || value is DBNull) return null;
            switch (type)
            {
                case FieldType.INTEGER_FIELD: return Convert.ToInt32(value, CultureInfo.InvariantCulture);
                case FieldType.DOUBLE_FIELD: return Convert.ToDouble(value, CultureInfo.InvariantCulture);
                default: return Convert.ToString(value, CultureInfo.InvariantCulture);
            }
        }

        // dBASE limits: names of 10 characters at most (made unique), character fields 1-254 wide (254 when
        // no width is given, as for a DataColumn MaxLength of -1).
        private static DbfField DbfFieldOf(Field f, List<DbfField> previous)
        {
            string name = f.Name.Length > 10 ? f.Name.Substring(0, 10) : f.Name;
            for (int n = 1; previous.Any(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)); n++)
                name = name.Substring(0, Math.Min(name.Length, 10 - n.ToString().Length)) + n;
            switch (f.Type)
            {
                case FieldType.INTEGER_FIELD: return new DbfNumericInt32Field(name, Math.Max(1, Math.Min(f.Width, 10)));
                case FieldType.DOUBLE_FIELD: return new DbfNumericDoubleField(name, Math.Max(3, Math.Min(f.Width, 20)), Math.Max(0, Math.Min(f.Precision, Math.Min(f.Width, 20) - 2)));
                default: return new DbfCharacterField(name, f.Width > 0 ? Math.Min(f.Width, 254) : 254);
            }
        }

        private static Nts.Geometry EmptyGeometry(Esri.ShapeType type)
        {
            if (type.IsPoint()) return Nts.Point.Empty;
            if (type.IsMultiPoint()) return Nts.MultiPoint.Empty;
            if (type.IsPolyLine()) return Nts.MultiLineString.Empty;
            return Nts.MultiPolygon.Empty;
        }

        private sealed class TransformFilter : Nts.ICoordinateSequenceFilter
        {
            private readonly MathTransform _transform;

            public TransformFilter(MathTransform transform)
            {
                _transform = transform;
            }

            public bool Done
            {
                get { return false; }
            }

            public bool GeometryChanged
            {
                get { return true; }
            }

            public void Filter(Nts.CoordinateSequence seq, int i)
            {
                double x = seq.GetX(i), y = seq.GetY(i);
                _transform.Transform(ref x, ref y);
                seq.SetX(i, x);
                seq.SetY(i, y);
            }
        }
    }
}
