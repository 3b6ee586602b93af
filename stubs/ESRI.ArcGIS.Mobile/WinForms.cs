// Stand-in for the ArcGIS Mobile library (ESRI.ArcGIS.Mobile.WinForms): the Map control, map
// actions, graphic layers. Written from the callers in NORMENIA. The Map keeps the state the
// program reads and writes (layers, extent, scale, rotation, action, spatial reference), converts
// between screen and map coordinates, raises ExtentChanged, MapPaint and MapMouseDoubleClick and
// hands mouse and key events to the active MapAction. It does not render the cache's features (no
// renderer here).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ESRI.ArcGIS.Mobile.FeatureCaching;
using ESRI.ArcGIS.Mobile.Geometries;
using ESRI.ArcGIS.Mobile.SpatialReferences;

namespace ESRI.ArcGIS.Mobile.WinForms
{
    public class Map : Control
    {
        const double Dpi = 96.0;
        Envelope _extent = new Envelope();
        double _rotation;
        MapAction _mapAction;
        System.Drawing.Point? _panStart;
        Envelope _panExtent;

        public Map()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            MapLayers = new MapLayerCollection(this);
            MapGraphicLayers = new MapGraphicLayerCollection(this);
            BackColor = Color.White;
        }

        public event EventHandler ExtentChanged;
        public event EventHandler<MapPaintEventArgs> MapPaint;
        public event EventHandler<MapMouseEventArgs> MapMouseDoubleClick;

        public MapLayerCollection MapLayers { get; }
        public MapGraphicLayerCollection MapGraphicLayers { get; }
        public ScaleBar ScaleBar { get; } = new ScaleBar();
        public bool UseBuiltInNavigation { get; set; }

        /// <summary>The spatial reference of the first layer that has one.</summary>
        public SpatialReference SpatialReference => MapLayers.Select(l => l.SpatialReference).FirstOrDefault(s => s != null);

        public bool IsValid => SpatialReference != null && !_extent.IsEmpty;

        public Envelope FullExtent
        {
            get
            {
                var e = new Envelope();
                foreach (var l in MapLayers) e = e.Union(l.FullExtent);
                return e;
            }
        }

        /// <summary>The visible extent (before rotation), fitted to the control's shape.</summary>
        public Envelope Extent
        {
            get => _extent.Extent;
            set
            {
                if (value == null || value.IsEmpty) return;
                double w = Math.Max(ClientSize.Width, 1), h = Math.Max(ClientSize.Height, 1);
                double res = Math.Max(value.Width / w, value.Height / h);
                if (res <= 0) res = 1;
                SetExtent(new Envelope(value.Center, res * w, res * h));
            }
        }

        /// <summary>The extent covering the rotated view.</summary>
        public Envelope RotatedExtent
        {
            get
            {
                var r = ClientRectangle;
                var corners = new[] { new System.Drawing.Point(r.Left, r.Top), new System.Drawing.Point(r.Right, r.Top), new System.Drawing.Point(r.Left, r.Bottom), new System.Drawing.Point(r.Right, r.Bottom) }.Select(ToMap).ToList();
                return new Envelope(corners.Min(c => c.X), corners.Min(c => c.Y), corners.Max(c => c.X), corners.Max(c => c.Y));
            }
        }

        /// <summary>Map scale as 1:Scale (96 dots per inch, map units taken as metres).</summary>
        public new double Scale
        {
            get => _extent.IsEmpty ? 0 : Resolution * Dpi / 0.0254;
            set
            {
                if (value <= 0 || _extent.IsEmpty) return;
                double res = value * 0.0254 / Dpi;
                SetExtent(new Envelope(_extent.Center, res * Math.Max(ClientSize.Width, 1), res * Math.Max(ClientSize.Height, 1)));
            }
        }

        /// <summary>Clockwise rotation of the map on screen, in degrees.</summary>
        public double RotationAngle
        {
            get => _rotation;
            set { _rotation = value; Invalidate(); }
        }

        public MapAction MapAction
        {
            get => _mapAction;
            set
            {
                if (ReferenceEquals(_mapAction, value)) return;
                var old = _mapAction;
                _mapAction = null;
                if (old != null) { old.SetActive(false); old.Map = null; }
                _mapAction = value;
                if (value != null) { value.Map = this; value.SetActive(true); }
            }
        }

        public void CenterAt(Coordinate center)
        {
            if (center == null || center.IsEmpty || _extent.IsEmpty) return;
            SetExtent(_extent.CenterAt(center));
        }

        public Rectangle[] GetRedrawRectangles => new[] { ClientRectangle };

        // ---- screen <-> map ----
        double Resolution => _extent.IsEmpty ? 1 : _extent.Width / Math.Max(ClientSize.Width, 1);

        public System.Drawing.Point ToClient(Coordinate c)
        {
            if (c == null || c.IsEmpty || _extent.IsEmpty) return System.Drawing.Point.Empty;
            var center = _extent.Center;
            double dx = (c.X - center.X) / Resolution, dy = (center.Y - c.Y) / Resolution;
            double a = _rotation * Math.PI / 180, cos = Math.Cos(a), sin = Math.Sin(a);
            return new System.Drawing.Point((int)Math.Round(ClientSize.Width / 2.0 + dx * cos - dy * sin),
                                            (int)Math.Round(ClientSize.Height / 2.0 + dx * sin + dy * cos));
        }

        public Coordinate ToMap(System.Drawing.Point p)
        {
            if (_extent.IsEmpty) return new Coordinate();
            double sx = p.X - ClientSize.Width / 2.0, sy = p.Y - ClientSize.Height / 2.0;
            double a = -_rotation * Math.PI / 180, cos = Math.Cos(a), sin = Math.Sin(a);
            double dx = sx * cos - sy * sin, dy = sx * sin + sy * cos;
            var center = _extent.Center;
            return new Coordinate(center.X + dx * Resolution, center.Y - dy * Resolution);
        }

        /// <summary>A map distance in pixels.</summary>
        public int ToClient(double mapDistance) => (int)Math.Round(mapDistance / Resolution);

        /// <summary>A distance in pixels in map units.</summary>
        public double ToMap(int pixels) => pixels * Resolution;

        /// <summary>The screen rectangle of a map envelope (without rotation).</summary>
        public Rectangle ToClient(Envelope e)
        {
            if (e == null || e.IsEmpty || _extent.IsEmpty) return Rectangle.Empty;
            var ul = ToClientUnrotated(e.XMin, e.YMax);
            var lr = ToClientUnrotated(e.XMax, e.YMin);
            return Rectangle.FromLTRB(ul.X, ul.Y, lr.X, lr.Y);
        }

        System.Drawing.Point ToClientUnrotated(double x, double y) =>
            new System.Drawing.Point((int)Math.Round((x - _extent.XMin) / Resolution), (int)Math.Round((_extent.YMax - y) / Resolution));

        /// <summary>Takes the extent and raises ExtentChanged, only when it differs from the current one
        /// by more than rounding (a millionth of a pixel).</summary>
        void SetExtent(Envelope e)
        {
            double tolerance = Resolution * 1e-6;
            if (!_extent.IsEmpty && Math.Abs(e.XMin - _extent.XMin) <= tolerance && Math.Abs(e.XMax - _extent.XMax) <= tolerance
                && Math.Abs(e.YMin - _extent.YMin) <= tolerance && Math.Abs(e.YMax - _extent.YMax) <= tolerance) return;
            _extent = e;
            OnExtentChanged();
        }

        void OnExtentChanged()
        {
            ExtentChanged?.Invoke(this, EventArgs.Empty);
            Invalidate();
        }

        internal void LayerAdded(MapLayer layer)
        {
            if (_extent.IsEmpty && !layer.FullExtent.IsEmpty) Extent = layer.FullExtent;
            Invalidate();
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            if (!_extent.IsEmpty) Extent = _extent;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var surface = new MapSurface(this, e.Graphics);
            foreach (var layer in MapLayers.ToList()) { layer.DrawLayer(surface); e.Graphics.ResetTransform(); }
            foreach (var layer in MapGraphicLayers.ToList()) { layer.DrawLayer(surface); e.Graphics.ResetTransform(); }
            MapPaint?.Invoke(this, new MapPaintEventArgs(surface));
        }

        // ---- input handed to the active action (built-in navigation pans and zooms otherwise) ----
        MapMouseEventArgs Args(MouseEventArgs e) => new MapMouseEventArgs(e, ToMap(e.Location));

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            if (_mapAction != null) _mapAction.MouseDown(Args(e));
            else if (UseBuiltInNavigation) StartPan(e.Location);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (_mapAction != null) _mapAction.MouseMove(Args(e));
            else if (_panStart.HasValue) Pan(e.Location);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (_mapAction != null) _mapAction.MouseUp(Args(e));
            else if (_panStart.HasValue) { Pan(e.Location); _panStart = null; }
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            _mapAction?.DoubleClick(e);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            MapMouseDoubleClick?.Invoke(this, Args(e));
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            _mapAction?.KeyDown(e);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (UseBuiltInNavigation && !_extent.IsEmpty) Extent = _extent.Resize(e.Delta > 0 ? 0.8 : 1.25);
        }

        internal void StartPan(System.Drawing.Point p) { _panStart = p; _panExtent = _extent; }

        internal void Pan(System.Drawing.Point p)
        {
            if (!_panStart.HasValue || _panExtent == null || _panExtent.IsEmpty) return;
            var from = ToMap(_panStart.Value);
            var to = ToMap(p);
            var c = _panExtent.Center;
            SetExtent(_panExtent.CenterAt(new Coordinate(c.X - (to.X - from.X), c.Y - (to.Y - from.Y))));
            _panExtent = _extent;
            _panStart = p;
        }

        internal void EndPan() => _panStart = null;
    }

    public class ScaleBar
    {
        public Font Font { get; set; }
        public bool Visible { get; set; } = true;
    }

    public class MapLayerCollection : Collection<MapLayer>
    {
        readonly Map _map;
        internal MapLayerCollection(Map map) { _map = map; }

        /// <summary>Adds the cache as a MobileCacheMapLayer (one layer definition per feature source).</summary>
        public void Add(MobileCache mobileCache) => Add(new MobileCacheMapLayer(mobileCache));

        protected override void InsertItem(int index, MapLayer item)
        {
            base.InsertItem(index, item);
            item.Map = _map;
            _map.LayerAdded(item);
        }

        protected override void RemoveItem(int index)
        {
            this[index].Map = null;
            base.RemoveItem(index);
            _map.Invalidate();
        }

        protected override void ClearItems()
        {
            foreach (var l in this) l.Map = null;
            base.ClearItems();
            _map.Invalidate();
        }
    }

    public class MapGraphicLayerCollection : Collection<MapGraphicLayer>
    {
        readonly Map _map;
        internal MapGraphicLayerCollection(Map map) { _map = map; }

        protected override void InsertItem(int index, MapGraphicLayer item)
        {
            base.InsertItem(index, item);
            item.Map = _map;
            _map.Invalidate();
        }

        protected override void RemoveItem(int index)
        {
            this[index].Map = null;
            base.RemoveItem(index);
            _map.Invalidate();
        }
    }

    public class MapPaintEventArgs : EventArgs
    {
        internal MapPaintEventArgs(MapSurface surface) { MapSurface = surface; }
        public MapSurface MapSurface { get; }
        public Graphics Graphics => MapSurface.Graphics;
    }

    public class MapActionStatusChangedEventArgs : EventArgs
    {
        public MapActionStatusChangedEventArgs(int statusId) { StatusId = statusId; }
        public int StatusId { get; }
    }

    /// <summary>Base of the tools that take the map's mouse and key input while active.</summary>
    public class MapAction : Component
    {
        public Map Map { get; internal set; }
        public bool Active { get; private set; }
        public bool ActionInProgress { get; set; }

        public event EventHandler<MapActionStatusChangedEventArgs> StatusChanged;

        protected void RaiseStatusChanged(int statusId) => StatusChanged?.Invoke(this, new MapActionStatusChangedEventArgs(statusId));

        protected virtual void OnActiveChanged(bool active) { }
        protected virtual void OnMapMouseDown(MapMouseEventArgs e) { }
        protected virtual void OnMapMouseMove(MapMouseEventArgs e) { }
        protected virtual void OnMapMouseUp(MapMouseEventArgs e) { }
        protected virtual void OnMapDoubleClick(EventArgs e) { }
        protected virtual void OnMapKeyDown(KeyEventArgs e) { }

        internal void SetActive(bool active)
        {
            Active = active;
            if (!active) ActionInProgress = false;
            OnActiveChanged(active);
        }

        internal void MouseDown(MapMouseEventArgs e) => OnMapMouseDown(e);
        internal void MouseMove(MapMouseEventArgs e) => OnMapMouseMove(e);
        internal void MouseUp(MapMouseEventArgs e) => OnMapMouseUp(e);
        internal void DoubleClick(EventArgs e) => OnMapDoubleClick(e);
        internal void KeyDown(KeyEventArgs e) => OnMapKeyDown(e);
    }

    /// <summary>Drags the map with the mouse.</summary>
    public class PanMapAction : MapAction
    {
        protected override void OnMapMouseDown(MapMouseEventArgs e) { Map?.StartPan(e.Location); ActionInProgress = true; }
        protected override void OnMapMouseMove(MapMouseEventArgs e) { if (ActionInProgress) Map?.Pan(e.Location); }
        protected override void OnMapMouseUp(MapMouseEventArgs e) { Map?.Pan(e.Location); Map?.EndPan(); ActionInProgress = false; }
    }

    /// <summary>How a SelectionMapAction selects; the callers only pass numeric values.</summary>
    public enum SelectionType { }

    /// <summary>Selects, on a tap, the features of SelectionFeatureSources that relate to a square of
    /// SelectionTolerance pixels around the tapped point, then raises StatusChanged with
    /// SelectionCompleted.</summary>
    public class SelectionMapAction : MapAction
    {
        /// <summary>Status id raised when a selection has been made (the id the callers wait for).</summary>
        public const int SelectionCompleted = 1005;

        public SelectionType SelectionType { get; set; }
        public GeometricRelationshipType GeometricRelationship { get; set; } = GeometricRelationshipType.Intersect;
        public int SelectionTolerance { get; set; } = 10;
        public List<FeatureSource> SelectionFeatureSources { get; } = new List<FeatureSource>();
        public List<FeatureDataTable> SelectedFeatures { get; private set; }

        protected override void OnMapMouseUp(MapMouseEventArgs e)
        {
            if (Map == null || e.MapCoordinate == null || e.MapCoordinate.IsEmpty) return;
            double d = Map.ToMap(SelectionTolerance);
            var area = new Envelope(e.MapCoordinate, 2 * d, 2 * d);
            var query = new Polygon(new CoordinateCollection(new[] {
                new Coordinate(area.XMin, area.YMin), new Coordinate(area.XMin, area.YMax), new Coordinate(area.XMax, area.YMax),
                new Coordinate(area.XMax, area.YMin), new Coordinate(area.XMin, area.YMin) }));
            var selected = new List<FeatureDataTable>();
            foreach (var fs in SelectionFeatureSources.Where(f => f != null))
            {
                var table = fs.GetDataTable(new QueryFilter(query, GeometricRelationship));
                if (table.Rows.Count > 0) selected.Add(table);
            }
            SelectedFeatures = selected;
            RaiseStatusChanged(SelectionCompleted);
        }
    }

    /// <summary>A layer of graphics (geometry + symbol) drawn over the map.</summary>
    public class MapGraphicLayer : MapLayer
    {
        public MapGraphicLayer() { }
        public MapGraphicLayer(string name) { Name = name; }

        public List<MapGraphic> Graphics { get; } = new List<MapGraphic>();

        public void Refresh() => Map?.Invalidate();

        protected override void Draw(MapSurface mapSurface)
        {
            foreach (var g in Graphics.ToList())
                if (g.Geometry != null && g.Symbol != null) g.Symbol.Draw(mapSurface, g.Geometry);
        }
    }

    public class MapGraphic
    {
        public Geometry Geometry { get; set; }
        public Symbol Symbol { get; set; }
    }
}
