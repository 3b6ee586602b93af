// Stand-in for the MapWinGIS COM library (namespace MapWinGIS): GeoProjection. Written from the callers
// in NORMENIA (ImportFromAutoDetect and ImportFromESRI get the map cache's CoordinateSystemString, a
// WKT). The WKT is parsed by ProjNET, which Shapefile.Reproject then uses for real.
namespace MapWinGIS
{
    using System;
    using System.IO;
    using ProjNet.CoordinateSystems;

    public class GeoProjection
    {
        // The text as imported (written to the .prj as is) and its parsed form; null while empty.
        internal string Wkt;
        internal CoordinateSystem CoordinateSystem;

        internal bool IsEmpty
        {
            get { return CoordinateSystem == null; }
        }

        // Accepts WKT (OGC or Esri), or the path of a .prj file that holds it.
        public bool ImportFromAutoDetect(string projection)
        {
            if (string.IsNullOrWhiteSpace(projection)) return false;
            string text = projection.Trim();
            if (!text.Contains("[") && File.Exists(text)) text = File.ReadAllText(text).Trim();
            return ImportFromWkt(text);
        }

        public bool ImportFromESRI(string projection)
        {
            return ImportFromWkt(projection);
        }

        internal bool ImportFromWkt(string wkt)
        {
            if (string.IsNullOrWhiteSpace(wkt)) return false;
            try
            {
                CoordinateSystem = new CoordinateSystemFactory().CreateFromWkt(wkt.Trim());
                Wkt = wkt.Trim();
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        internal GeoProjection Clone()
        {
            return new GeoProjection { Wkt = Wkt, CoordinateSystem = CoordinateSystem };
        }
    }
}
