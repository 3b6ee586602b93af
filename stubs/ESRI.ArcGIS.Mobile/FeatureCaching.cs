// Stand-in for the ArcGIS Mobile library (ESRI.ArcGIS.Mobile.FeatureCaching): the mobile cache of
// feature sources, its data tables and rows, query filters and symbols. Written from the callers
// in NORMENIA.
//
// A cache lives in its StoragePath folder. The folder holds MobileCache.xml (text schema: the
// spatial reference, its extent (with the features', the map's full extent) and, per feature
// source, its name, geometry type and columns); on first Open
// the stand-in creates mobile_data.db (SQLite, one table per feature source named after it, the
// geometry stored as Esri shape bytes in SHAPE) from that schema, so features persist on disk.
// A project made from a template folder (MapFiles\<projection>) is such a folder.
//
// Edit states: every stored feature is Added (made in this cache), Modified (came with the cache
// and changed since) or Unmodified (came with the cache). GetDataTable with Added or Modified
// selects those features; the callers use Unmodified, PersistedUnchanged, NOEDITS and
// ArcGISEditFeature for the cache's current features, so these select them all.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Data.SQLite;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using ESRI.ArcGIS.Mobile.Geometries;
using ESRI.ArcGIS.Mobile.SpatialReferences;

namespace ESRI.ArcGIS.Mobile.FeatureCaching
{
    public enum EditState { NOEDITS = 0, Unmodified = 1, Added = 2, Modified = 4, PersistedUnchanged = 8, ArcGISEditFeature = 16 }

    public class MobileCache : Component
    {
        internal const string SchemaFile = "MobileCache.xml";
        internal const string DataFile = "mobile_data.db";

        SQLiteConnection _connection;
        readonly FeatureSourceCollection _sources = new FeatureSourceCollection();
        internal readonly object Sync = new object();

        public MobileCache() { }
        public MobileCache(IContainer container) : this() { container?.Add(this); }
        public MobileCache(string storagePath) : this() { StoragePath = storagePath; }

        public string StoragePath { get; set; }
        public bool IsOpen => _connection != null;
        public SpatialReference SpatialReference { get; private set; }
        public FeatureSourceCollection FeatureSources => _sources;

        /// <summary>The schema's Extent (xmin, ymin, xmax, ymax), or empty: with the features' extent,
        /// the full extent of the cache's map layer.</summary>
        internal Envelope SchemaExtent { get; private set; } = new Envelope();

        string DataPath => Path.Combine(StoragePath ?? "", DataFile);
        string SchemaPath => Path.Combine(StoragePath ?? "", SchemaFile);

        /// <summary>True when StoragePath holds a cache (its data file or its schema).</summary>
        public bool CacheExists => !string.IsNullOrEmpty(StoragePath) && (File.Exists(DataPath) || File.Exists(SchemaPath));

        /// <summary>True when the cache in StoragePath can be opened: its schema reads and names at
        /// least one feature source.</summary>
        public bool IsValid
        {
            get
            {
                if (IsOpen) return true;
                try { return ReadSchema() != null; } catch { return false; }
            }
        }

        public void Open()
        {
            if (IsOpen) return;
            var schema = ReadSchema() ?? throw new InvalidOperationException("No valid mobile cache in '" + StoragePath + "'.");
            bool create = !File.Exists(DataPath);
            var conn = new SQLiteConnection("Data Source=" + DataPath);
            conn.Open();
            try
            {
                SpatialReference = ReadSpatialReference(schema.Element("SpatialReference"));
                var extent = schema.Element("Extent");
                SchemaExtent = extent == null ? new Envelope() : new Envelope((double)extent.Attribute("xmin"), (double)extent.Attribute("ymin"), (double)extent.Attribute("xmax"), (double)extent.Attribute("ymax"));
                _sources.Clear();
                foreach (var fs in schema.Elements("FeatureSource")) _sources.Add(new FeatureSource(this, fs));
                _connection = conn;
                foreach (var fs in _sources) fs.CreateTable();
                if (create) Execute("CREATE TABLE IF NOT EXISTS _cache_schema (xml TEXT)", null);
                if (create) Execute("INSERT INTO _cache_schema (xml) VALUES (@p0)", new object[] { schema.ToString() });
            }
            catch
            {
                _connection = null; _sources.Clear();
                conn.Dispose();
                throw;
            }
        }

        public void Close()
        {
            if (_connection == null) return;
            lock (Sync) { _connection.Dispose(); _connection = null; }
            _sources.Clear();
            SQLiteConnection.ClearAllPools();
        }

        /// <summary>Deletes the cache's files in StoragePath.</summary>
        public void DeleteCache()
        {
            Close();
            foreach (var f in new[] { DataPath, SchemaPath }) if (File.Exists(f)) File.Delete(f);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }

        XElement ReadSchema()
        {
            if (string.IsNullOrEmpty(StoragePath)) return null;
            XElement root = null;
            if (File.Exists(SchemaPath)) root = XElement.Load(SchemaPath);
            else if (File.Exists(DataPath))
            {
                using (var c = new SQLiteConnection("Data Source=" + DataPath + ";Read Only=True"))
                {
                    c.Open();
                    using (var cmd = new SQLiteCommand("SELECT xml FROM _cache_schema LIMIT 1", c))
                        if (cmd.ExecuteScalar() is string xml) root = XElement.Parse(xml);
                }
            }
            if (root == null || !root.Elements("FeatureSource").Any()) return null;
            return root;
        }

        static SpatialReference ReadSpatialReference(XElement e)
        {
            if (e == null) return null;
            var wkt = e.Value.Trim();
            if (wkt.Length > 0) return SpatialReference.Create(wkt);
            return SpatialReference.Create(int.Parse((string)e.Attribute("factoryCode"), CultureInfo.InvariantCulture));
        }

        internal SQLiteConnection Connection => _connection ?? throw new InvalidOperationException("The mobile cache is not open.");

        internal int Execute(string sql, object[] args)
        {
            lock (Sync)
                using (var cmd = Command(sql, args)) return cmd.ExecuteNonQuery();
        }

        internal SQLiteCommand Command(string sql, object[] args)
        {
            var cmd = new SQLiteCommand(sql, Connection);
            if (args != null) for (int i = 0; i < args.Length; i++) cmd.Parameters.AddWithValue("@p" + i, args[i] ?? DBNull.Value);
            return cmd;
        }
    }

    public class FeatureSourceCollection : Collection<FeatureSource>
    {
        /// <summary>The feature source of that name (names compare without case).</summary>
        public FeatureSource this[string name] =>
            this.FirstOrDefault(f => f.Name == name) ?? this.FirstOrDefault(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
            ?? throw new ArgumentException("No feature source named '" + name + "' in the mobile cache.");
    }

    /// <summary>The columns of a feature source.</summary>
    public class ColumnCollection : ReadOnlyCollection<DataColumn>
    {
        internal ColumnCollection(IList<DataColumn> columns) : base(columns) { }

        public int IndexOf(string name)
        {
            for (int i = 0; i < Count; i++) if (this[i].ColumnName == name) return i;
            for (int i = 0; i < Count; i++) if (string.Equals(this[i].ColumnName, name, StringComparison.OrdinalIgnoreCase)) return i;
            return -1;
        }

        public DataColumn this[string name] => IndexOf(name) is int i && i >= 0 ? this[i] : null;
    }

    public class FeatureSource
    {
        internal const string FidColumn = "FID", ShapeColumn = "SHAPE", GlobalIdColumn = "GlobalID";
        const string StateColumn = "_edit_state";
        static readonly string[] Bounds = { "_xmin", "_ymin", "_xmax", "_ymax" };

        internal FeatureSource(MobileCache cache, XElement schema)
        {
            MobileCache = cache;
            Name = (string)schema.Attribute("name");
            var gt = (string)schema.Attribute("geometry");
            GeometryType = string.IsNullOrEmpty(gt) ? GeometryType.None : (GeometryType)Enum.Parse(typeof(GeometryType), gt, true);
            var cols = new List<DataColumn>
            {
                new DataColumn(FidColumn, typeof(long)),
                new DataColumn(ShapeColumn, typeof(Geometry)),
                new DataColumn(GlobalIdColumn, typeof(string)),
            };
            foreach (var c in schema.Elements("Column"))
            {
                var col = new DataColumn((string)c.Attribute("name"), Type.GetType("System." + ((string)c.Attribute("type") ?? "String"), true));
                if (c.Attribute("length") != null) col.MaxLength = (int)c.Attribute("length");
                cols.Add(col);
            }
            Columns = new ColumnCollection(cols);
        }

        public string Name { get; }
        public GeometryType GeometryType { get; }
        public ColumnCollection Columns { get; }
        public MobileCache MobileCache { get; }
        public SpatialReference SpatialReference => MobileCache.SpatialReference;

        static string Q(string name) => "\"" + name.Replace("\"", "\"\"") + "\"";
        IEnumerable<DataColumn> UserColumns => Columns.Skip(3);

        internal void CreateTable()
        {
            var defs = new List<string> { Q(FidColumn) + " INTEGER PRIMARY KEY AUTOINCREMENT", Q(ShapeColumn) + " BLOB", Q(GlobalIdColumn) + " TEXT", StateColumn + " INTEGER" };
            defs.AddRange(Bounds.Select(b => b + " REAL"));
            MobileCache.Execute("CREATE TABLE IF NOT EXISTS " + Q(Name) + " (" + string.Join(", ", defs) + ")", null);
            var existing = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            lock (MobileCache.Sync)
                using (var cmd = MobileCache.Command("PRAGMA table_info(" + Q(Name) + ")", null))
                using (var r = cmd.ExecuteReader()) while (r.Read()) existing.Add(r.GetString(1));
            foreach (var c in UserColumns.Where(c => !existing.Contains(c.ColumnName)))
                MobileCache.Execute("ALTER TABLE " + Q(Name) + " ADD COLUMN " + Q(c.ColumnName) + " " + SqlType(c.DataType), null);
        }

        static string SqlType(Type t) =>
            t == typeof(string) ? "TEXT" : t == typeof(double) || t == typeof(float) || t == typeof(decimal) ? "REAL" :
            t == typeof(DateTime) ? "TEXT" : "INTEGER";

        /// <summary>Extent of all features of the source.</summary>
        public Envelope FullExtent
        {
            get
            {
                lock (MobileCache.Sync)
                    using (var cmd = MobileCache.Command("SELECT MIN(_xmin), MIN(_ymin), MAX(_xmax), MAX(_ymax) FROM " + Q(Name), null))
                    using (var r = cmd.ExecuteReader())
                    {
                        if (!r.Read() || r.IsDBNull(0)) return new Envelope();
                        return new Envelope(r.GetDouble(0), r.GetDouble(1), r.GetDouble(2), r.GetDouble(3));
                    }
            }
        }

        public int GetFeatureCount()
        {
            lock (MobileCache.Sync)
                using (var cmd = MobileCache.Command("SELECT COUNT(*) FROM " + Q(Name), null))
                    return Convert.ToInt32(cmd.ExecuteScalar());
        }

        public FeatureDataTable GetDataTable() => GetDataTable(null, EditState.NOEDITS, null);
        public FeatureDataTable GetDataTable(QueryFilter filter) => GetDataTable(filter, EditState.NOEDITS, null);
        public FeatureDataTable GetDataTable(QueryFilter filter, string[] columns) => GetDataTable(filter, EditState.NOEDITS, columns);
        public FeatureDataTable GetDataTable(QueryFilter filter, EditState editState) => GetDataTable(filter, editState, null);

        /// <summary>The features that pass the filter's where clause and spatial test and the edit
        /// state, with the given columns (all when none are given; FID, SHAPE and GlobalID always).</summary>
        public FeatureDataTable GetDataTable(QueryFilter filter, EditState editState, string[] columns)
        {
            var wanted = (columns == null || columns.Length == 0) ? UserColumns.ToList()
                : UserColumns.Where(c => columns.Contains(c.ColumnName, StringComparer.OrdinalIgnoreCase)).ToList();
            var table = new FeatureDataTable(this, wanted);
            var where = new List<string>();
            var args = new List<object>();
            if (!string.IsNullOrWhiteSpace(filter?.WhereClause)) where.Add("(" + filter.WhereClause + ")");
            if (editState == EditState.Added || editState == EditState.Modified) { where.Add(StateColumn + " = @p" + args.Count); args.Add((int)editState); }
            Envelope box = filter?.Geometry?.Extent;
            if (box != null && !box.IsEmpty)
            {
                where.Add(string.Format("_xmax >= @p{0} AND _xmin <= @p{1} AND _ymax >= @p{2} AND _ymin <= @p{3}", args.Count, args.Count + 1, args.Count + 2, args.Count + 3));
                args.AddRange(new object[] { box.XMin, box.XMax, box.YMin, box.YMax });
            }
            string sql = "SELECT " + string.Join(", ", new[] { FidColumn, ShapeColumn, GlobalIdColumn }.Concat(wanted.Select(c => c.ColumnName)).Select(Q))
                + " FROM " + Q(Name) + (where.Count > 0 ? " WHERE " + string.Join(" AND ", where) : "") + " ORDER BY " + Q(FidColumn);
            lock (MobileCache.Sync)
                using (var cmd = MobileCache.Command(sql, args.ToArray()))
                using (var r = cmd.ExecuteReader())
                {
                    table.BeginLoadData();
                    while (r.Read())
                    {
                        var geometry = r.IsDBNull(1) ? null : ShapeIO.Create((byte[])r.GetValue(1));
                        if (filter?.Geometry != null && (geometry == null || !geometry.Relates(filter.Geometry, filter.GeometricRelationship))) continue;
                        var values = new object[table.Columns.Count];
                        values[0] = r.GetInt64(0);
                        values[1] = (object)geometry ?? DBNull.Value;
                        values[2] = r.GetValue(2);
                        for (int i = 0; i < wanted.Count; i++) values[3 + i] = FromSql(r.GetValue(3 + i), wanted[i].DataType);
                        table.LoadDataRow(values, true);
                    }
                    table.EndLoadData();
                }
            return table;
        }

        static object FromSql(object v, Type t)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            if (t == typeof(DateTime) && v is string s) return DateTime.Parse(s, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
            return Convert.ChangeType(v, t, CultureInfo.InvariantCulture);
        }

        static object ToSql(object v)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            if (v is DateTime d) return d.ToString("o", CultureInfo.InvariantCulture);
            return v;
        }

        /// <summary>Writes the table's added, changed and deleted rows; returns their number.</summary>
        internal int Save(FeatureDataTable table)
        {
            int count = 0;
            var cols = table.Columns.Cast<DataColumn>().Skip(3).ToList();
            lock (MobileCache.Sync)
                using (var tx = MobileCache.Connection.BeginTransaction())
                {
                    foreach (DataRow row in table.Rows)
                    {
                        switch (row.RowState)
                        {
                            case DataRowState.Added:
                                {
                                    var geometry = row[1] as Geometry;
                                    var names = new List<string> { ShapeColumn, GlobalIdColumn, StateColumn }.Concat(Bounds).Concat(cols.Select(c => c.ColumnName)).ToList();
                                    var gid = row[2] is string g && g.Length > 0 ? g : Guid.NewGuid().ToString("B").ToUpperInvariant();
                                    var values = new List<object> { geometry?.ExportToEsriShape(), gid, (int)EditState.Added };
                                    values.AddRange(BoundsOf(geometry));
                                    values.AddRange(cols.Select(c => ToSql(row[c])));
                                    MobileCache.Execute("INSERT INTO " + Q(Name) + " (" + string.Join(", ", names.Select(Q)) + ") VALUES ("
                                        + string.Join(", ", names.Select((n, i) => "@p" + i)) + ")", values.ToArray());
                                    using (var cmd = MobileCache.Command("SELECT last_insert_rowid()", null))
                                        row[0] = Convert.ToInt64(cmd.ExecuteScalar());
                                    row[2] = gid;
                                    count++;
                                    break;
                                }
                            case DataRowState.Modified:
                                {
                                    var geometry = row[1] as Geometry;
                                    var values = new List<object> { geometry?.ExportToEsriShape() };
                                    values.AddRange(BoundsOf(geometry));
                                    values.AddRange(cols.Select(c => ToSql(row[c])));
                                    values.Add(row[0, DataRowVersion.Original]);
                                    var sets = new[] { ShapeColumn }.Concat(Bounds).Concat(cols.Select(c => c.ColumnName)).Select((n, i) => Q(n) + " = @p" + i);
                                    count += MobileCache.Execute("UPDATE " + Q(Name) + " SET " + string.Join(", ", sets)
                                        + ", " + StateColumn + " = CASE " + StateColumn + " WHEN " + (int)EditState.Added + " THEN " + (int)EditState.Added + " ELSE " + (int)EditState.Modified + " END"
                                        + " WHERE " + Q(FidColumn) + " = @p" + (values.Count - 1), values.ToArray());
                                    break;
                                }
                            case DataRowState.Deleted:
                                count += MobileCache.Execute("DELETE FROM " + Q(Name) + " WHERE " + Q(FidColumn) + " = @p0", new[] { row[0, DataRowVersion.Original] });
                                break;
                        }
                    }
                    tx.Commit();
                }
            table.AcceptChanges();
            return count;
        }

        static IEnumerable<object> BoundsOf(Geometry g)
        {
            var e = g?.Extent;
            if (e == null || e.IsEmpty) return new object[] { null, null, null, null };
            return new object[] { e.XMin, e.YMin, e.XMax, e.YMax };
        }
    }

    /// <summary>Features of one feature source as a DataTable: FID, SHAPE (the geometry), GlobalID and
    /// the source's columns.</summary>
    public class FeatureDataTable : DataTable
    {
        public FeatureDataTable() { }

        internal FeatureDataTable(FeatureSource source, IEnumerable<DataColumn> columns) : base(source.Name)
        {
            FeatureSource = source;
            Columns.Add(FeatureSource.FidColumn, typeof(long));
            Columns.Add(FeatureSource.ShapeColumn, typeof(Geometry));
            Columns.Add(FeatureSource.GlobalIdColumn, typeof(string));
            foreach (var c in columns) Columns.Add(new DataColumn(c.ColumnName, c.DataType) { MaxLength = c.MaxLength });
        }

        public FeatureSource FeatureSource { get; private set; }
        public int FidColumnIndex => Columns.IndexOf(FeatureSource.FidColumn);
        public int GeometryColumnIndex => Columns.IndexOf(FeatureSource.ShapeColumn);
        public int GlobalIdColumnIndex => Columns.IndexOf(FeatureSource.GlobalIdColumn);

        public new FeatureDataRow NewRow() => (FeatureDataRow)base.NewRow();

        /// <summary>Writes the added, changed and deleted rows to the feature source, then accepts
        /// the changes; returns the number of rows written.</summary>
        public int SaveInFeatureSource()
        {
            if (FeatureSource == null) throw new InvalidOperationException("The table has no feature source.");
            return FeatureSource.Save(this);
        }

        protected override DataTable CreateInstance() => new FeatureDataTable { FeatureSource = FeatureSource };
        public override DataTable Clone() { var t = (FeatureDataTable)base.Clone(); t.FeatureSource = FeatureSource; return t; }
        protected override Type GetRowType() => typeof(FeatureDataRow);
        protected override DataRow NewRowFromBuilder(DataRowBuilder builder) => new FeatureDataRow(builder);
    }

    public class FeatureDataRow : DataRow
    {
        protected internal FeatureDataRow(DataRowBuilder builder) : base(builder) { }

        public FeatureSource FeatureSource => (Table as FeatureDataTable)?.FeatureSource;

        public Geometry Geometry
        {
            get => this[FeatureSource.ShapeColumn] as Geometry;
            set => this[FeatureSource.ShapeColumn] = (object)value ?? DBNull.Value;
        }

        public long Fid => this[FeatureSource.FidColumn] is long f ? f : -1;
    }

    /// <summary>A query: an SQL where clause on the source's columns and/or a geometry with the
    /// relation the features must have with it.</summary>
    public class QueryFilter
    {
        public QueryFilter() { }
        public QueryFilter(string whereClause) { WhereClause = whereClause; }
        public QueryFilter(Geometry geometry, GeometricRelationshipType relationship) { Geometry = geometry; GeometricRelationship = relationship; }
        public QueryFilter(Geometry geometry, GeometricRelationshipType relationship, string whereClause) : this(geometry, relationship) { WhereClause = whereClause; }

        public string WhereClause { get; set; }
        public Geometry Geometry { get; set; }
        public GeometricRelationshipType GeometricRelationship { get; set; } = GeometricRelationshipType.Intersect;
    }

    /// <summary>The cache shown as a map layer; one layer definition per feature source.</summary>
    public class MobileCacheMapLayer : MapLayer
    {
        public MobileCacheMapLayer(MobileCache mobileCache)
        {
            MobileCache = mobileCache;
            SpatialReference = mobileCache.SpatialReference;
            Name = Path.GetFileName(mobileCache.StoragePath ?? "");
            LayerDefinitions = mobileCache.FeatureSources.Select(f => new MobileCacheMapLayerDefinition(f)).ToList();
        }

        public MobileCache MobileCache { get; }
        public List<MobileCacheMapLayerDefinition> LayerDefinitions { get; }

        public override Envelope FullExtent
        {
            get
            {
                var e = MobileCache.SchemaExtent.Extent;
                if (MobileCache.IsOpen) foreach (var fs in MobileCache.FeatureSources.Where(f => f.GeometryType != GeometryType.None)) e = e.Union(fs.FullExtent);
                return e;
            }
        }
    }

    public class MobileCacheMapLayerDefinition
    {
        // Set by the program through reflection (maximum age of tracking points, in days).
#pragma warning disable CS0414, CS0169
        private int _trackingPointMaximumAge;
#pragma warning restore CS0414, CS0169

        internal MobileCacheMapLayerDefinition(FeatureSource featureSource) { FeatureSource = featureSource; }
        public FeatureSource FeatureSource { get; }
    }

    // ---- symbols ----

    public enum SimpleMarkerStyle { Circle = 0, Square = 1 }

    public interface IOrientableSymbol
    {
        double Angle { get; set; }
    }

    /// <summary>Draws geometries on a map surface.</summary>
    public class Symbol
    {
        protected Color OutlineColor = Color.Black, FillColor = Color.Transparent;
        protected float OutlineWidth = 1;
        protected int Size = 8;

        public virtual void Draw(MapSurface mapSurface, IGeometry geometry)
        {
            switch (geometry)
            {
                case Geometries.Point p: foreach (var part in p.Parts) foreach (var c in part) DrawPoint(mapSurface, c); break;
                case Polygon g: foreach (var part in g.Parts) DrawArea(mapSurface, part); break;
                case Polyline l:
                    using (var pen = new Pen(OutlineColor, OutlineWidth)) mapSurface.DrawPolyline(pen, l);
                    break;
            }
        }

        public virtual void DrawArea(MapSurface mapSurface, ICollection<Coordinate> coordinates)
        {
            using (var pen = new Pen(OutlineColor, OutlineWidth))
            using (var brush = new SolidBrush(FillColor))
                mapSurface.DrawPolygon(pen, brush, new Polygon(new CoordinateCollection(coordinates)));
        }

        public virtual void DrawPoint(MapSurface mapSurface, Coordinate coordinate)
        {
            using (var pen = new Pen(OutlineColor, OutlineWidth))
            using (var brush = new SolidBrush(FillColor))
                mapSurface.DrawPoint(pen, brush, Size, coordinate);
        }
    }

    public class LineSymbol : Symbol
    {
        public LineSymbol(Color color, float width) { OutlineColor = color; OutlineWidth = width; }
    }

    public class SimpleFillSymbol : Symbol
    {
        public SimpleFillSymbol(Color fillColor, Color outlineColor, float outlineWidth) { FillColor = fillColor; OutlineColor = outlineColor; OutlineWidth = outlineWidth; }
    }

    public class SimpleMarkerSymbol : Symbol
    {
        public SimpleMarkerSymbol(Color outlineColor, int outlineWidth, Color fillColor, int markerSize, SimpleMarkerStyle style)
        {
            OutlineColor = outlineColor; OutlineWidth = outlineWidth; FillColor = fillColor; Size = markerSize; Style = style;
        }

        public SimpleMarkerStyle Style { get; set; }
        public int MarkerSize { get => Size; set => Size = value; }
    }

    /// <summary>A symbol made of several symbols drawn in turn.</summary>
    public class CompositeSymbol : Symbol, IEnumerable<Symbol>
    {
        public List<Symbol> Symbols { get; } = new List<Symbol>();
        public override void Draw(MapSurface mapSurface, IGeometry geometry) { foreach (var s in Symbols) s.Draw(mapSurface, geometry); }
        public IEnumerator<Symbol> GetEnumerator() => Symbols.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    // ---- replica download from an online feature service (no such service here) ----

    public delegate void FeatureServiceReplicaEventHandler<T>(FeatureServiceReplicaManager sender, CatalogServices.AsyncRequestCompletedEventArgs<T> e);

    public class FeatureServiceReplicaResults { }

    /// <summary>Downloads a feature service into a mobile cache. No online server can be reached by
    /// this stand-in: every request completes with an error and leaves the cache as it was.</summary>
    public class FeatureServiceReplicaManager : IDisposable
    {
        readonly System.Threading.SynchronizationContext _context = System.Threading.SynchronizationContext.Current;

        public CatalogServices.TokenCredential TokenCredential { get; set; }
        public string Url { get; set; }
        public MobileCache MobileCache { get; set; }
        public bool IsRegistered => false;

        public event FeatureServiceReplicaEventHandler<bool> InitializeAsyncCompleted;
        public event FeatureServiceReplicaEventHandler<IDictionary<int, FeatureServiceReplicaResults>> CreateReplicaAsyncCompleted;

        public void InitializeAsync() => Post(() => InitializeAsyncCompleted?.Invoke(this, CatalogServices.AsyncRequestCompletedEventArgs<bool>.Failed(Url)));
        public void CreateReplicaAsync() => Post(() => CreateReplicaAsyncCompleted?.Invoke(this, CatalogServices.AsyncRequestCompletedEventArgs<IDictionary<int, FeatureServiceReplicaResults>>.Failed(Url)));
        public bool RegisterReplica() => false;

        void Post(Action a) { if (_context != null) _context.Post(_ => a(), null); else a(); }
        public void Dispose() { }
    }
}
