// Stand-in for the ArcGIS Mobile library (ESRI.ArcGIS.Mobile.DataProducts.RasterData): tile map
// layers. Written from the callers in NORMENIA. Reading and drawing Esri tile caches needs the
// library's renderer, which cannot be had: Open reports that the cache cannot be read.
using System;
using System.IO;

namespace ESRI.ArcGIS.Mobile.DataProducts.RasterData
{
    public class TileMapLayer : MapLayer
    {
        protected string Path { get; set; }

        /// <summary>Opens the tile cache; this stand-in cannot read tile caches and throws.</summary>
        public void Open()
        {
            if (!File.Exists(Path) && !Directory.Exists(Path)) throw new FileNotFoundException("Tile cache not found.", Path);
            throw new NotSupportedException("Tile caches cannot be read: no tile renderer is available.");
        }
    }

    public class TileCacheMapLayer : TileMapLayer
    {
        public TileCacheMapLayer(string path) { Path = path; Name = System.IO.Path.GetFileNameWithoutExtension(path); }

        // Read by the program through reflection before Open.
        internal TileCacheTiffReader TiffImage { get; } = new TileCacheTiffReader();
    }

    internal class TileCacheTiffReader
    {
        // Set by the program through reflection.
#pragma warning disable CS0414, CS0169, CS0649
        private bool _isTiff20Format;
#pragma warning restore CS0414, CS0169, CS0649
    }
}
