// Stand-in for the ArcGIS Mobile library (ESRI.ArcGIS.Mobile): MapLayer, MapSurface and
// MapMouseEventArgs. Written from the callers in NORMENIA. A renderer cannot be had: layers
// draw only what they draw themselves (the program's own layers and graphics) on the map's
// Graphics through MapSurface.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ESRI.ArcGIS.Mobile.Geometries;
using ESRI.ArcGIS.Mobile.SpatialReferences;

namespace ESRI.ArcGIS.Mobile
{
    public class MapLayer : IDisposable
    {
        public string Name { get; set; }
        public WinForms.Map Map { get; internal set; }
        public SpatialReference SpatialReference { get; protected set; }
        public double Opacity { get; set; } = 1.0;
        public bool Visible { get; set; } = true;

        public virtual Envelope FullExtent => new Envelope();

        /// <summary>Draws the layer on the map; the base layer draws nothing.</summary>
        protected virtual void Draw(MapSurface mapSurface) { }

        internal void DrawLayer(MapSurface mapSurface) { if (Visible) Draw(mapSurface); }

        public void Dispose() { Dispose(true); GC.SuppressFinalize(this); }
        protected virtual void Dispose(bool disposing) { }
    }

    /// <summary>The map's drawing surface during a paint: its Graphics and map/screen conversion.</summary>
    public class MapSurface
    {
        internal MapSurface(WinForms.Map map, Graphics graphics) { Map = map; Graphics = graphics; }

        public WinForms.Map Map { get; }
        public Graphics Graphics { get; }
        public Rectangle ClientRectangle => Map.ClientRectangle;
        public bool DrawingCanceled => false;

        public void DrawPoint(Pen pen, SolidBrush brush, int size, Coordinate coordinate)
        {
            if (coordinate == null || coordinate.IsEmpty) return;
            var p = Map.ToClient(coordinate);
            var r = new Rectangle(p.X - size / 2, p.Y - size / 2, size, size);
            if (brush != null) Graphics.FillEllipse(brush, r);
            if (pen != null) Graphics.DrawEllipse(pen, r);
        }

        public void DrawPolyline(Pen pen, Polyline polyline)
        {
            foreach (var part in polyline.Parts) DrawPolyline(pen, part);
        }

        public void DrawPolyline(Pen pen, CoordinateCollection coordinates)
        {
            var pts = coordinates.Where(c => !c.IsEmpty).Select(Map.ToClient).ToArray();
            if (pts.Length >= 2) Graphics.DrawLines(pen, pts);
        }

        public void DrawPolygon(Pen pen, SolidBrush brush, Polygon polygon)
        {
            foreach (var part in polygon.Parts)
            {
                var pts = part.Where(c => !c.IsEmpty).Select(Map.ToClient).ToArray();
                if (pts.Length < 3) continue;
                if (brush != null) Graphics.FillPolygon(brush, pts);
                if (pen != null) Graphics.DrawPolygon(pen, pts);
            }
        }

        public void DrawGeometry(Pen pen, SolidBrush brush, int size, IGeometry geometry)
        {
            switch (geometry)
            {
                case Geometries.Point p: foreach (var part in p.Parts) foreach (var c in part) DrawPoint(pen, brush, size, c); break;
                case Polyline l: DrawPolyline(pen, l); break;
                case Polygon g: DrawPolygon(pen, brush, g); break;
                case Envelope e when !e.IsEmpty:
                    var r = Map.ToClient(e);
                    if (brush != null) Graphics.FillRectangle(brush, r);
                    if (pen != null) Graphics.DrawRectangle(pen, r);
                    break;
            }
        }
    }

    public class MapMouseEventArgs : MouseEventArgs
    {
        public MapMouseEventArgs(MouseEventArgs e, Coordinate mapCoordinate)
            : base(e.Button, e.Clicks, e.X, e.Y, e.Delta) { MapCoordinate = mapCoordinate; }

        /// <summary>The map coordinate under the mouse.</summary>
        public Coordinate MapCoordinate { get; }
    }
}
