// Stand-in for the ArcGIS Mobile library (ESRI.ArcGIS.Mobile.SpatialReferences): spatial
// references and units. Written from the callers in NORMENIA. The projection maths is handed
// on to ProjNET; a reference is made from WKT (Create(String), the cache schema) or from a known
// factory code (4326, 2154, 27572, 3857 and the WGS 84 UTM zones 32601-32660 / 32701-32760).
using System;
using System.Collections.Generic;
using System.Globalization;
using ESRI.ArcGIS.Mobile.Geometries;
using ProjNet.CoordinateSystems;
using ProjNet.CoordinateSystems.Transformations;

namespace ESRI.ArcGIS.Mobile.SpatialReferences
{
    /// <summary>A unit of length (or angle, or area for Hectare). Instances are singletons, so callers
    /// compare them with Is; ToString gives the unit's name.</summary>
    public sealed class Unit
    {
        readonly string _name;
        internal readonly double Factor; // metres per unit (radians per unit for Degree)
        internal readonly bool Angular;

        Unit(string name, double factor, bool angular = false) { _name = name; Factor = factor; Angular = angular; }

        public static readonly Unit Meter = new Unit("Meter", 1);
        public static readonly Unit Centimeter = new Unit("Centimeter", 0.01);
        public static readonly Unit Millimeter = new Unit("Millimeter", 0.001);
        public static readonly Unit Kilometer = new Unit("Kilometer", 1000);
        public static readonly Unit Foot = new Unit("Foot", 0.3048);
        public static readonly Unit Inch = new Unit("Inch", 0.0254);
        public static readonly Unit Yard = new Unit("Yard", 0.9144);
        public static readonly Unit Mile = new Unit("Mile", 1609.344);
        public static readonly Unit NauticalMile = new Unit("NauticalMile", 1852);
        public static readonly Unit Degree = new Unit("Degree", Math.PI / 180, true);
        /// <summary>Area unit: one hectare is a square of 100 m.</summary>
        public static readonly Unit Hectare = new Unit("Hectare", 100);

        public override string ToString() => _name;

        /// <summary>Converts an area given in square "from" units into square "to" units.</summary>
        public static double FromSquareUnitToSquareUnit(double value, Unit from, Unit to)
        {
            if (from.Angular != to.Angular) throw new ArgumentException("Cannot convert between angular and linear units.");
            return value * from.Factor * from.Factor / (to.Factor * to.Factor);
        }

        internal static Unit FromFactor(double metres)
        {
            foreach (var u in new[] { Meter, Foot, Yard, Kilometer, Mile, NauticalMile, Inch, Centimeter, Millimeter })
                if (Math.Abs(u.Factor - metres) < 1e-9 * Math.Max(1, metres)) return u;
            return Meter;
        }
    }

    public class SpatialReference
    {
        static readonly CoordinateSystemFactory CsFactory = new CoordinateSystemFactory();
        static readonly CoordinateTransformationFactory CtFactory = new CoordinateTransformationFactory();

        readonly CoordinateSystem _cs;
        readonly MathTransform _fromWgs84, _toWgs84;

        SpatialReference(CoordinateSystem cs, int factoryCode)
        {
            _cs = cs;
            FactoryCode = factoryCode != 0 ? factoryCode : (cs.AuthorityCode > 0 ? (int)cs.AuthorityCode : 0);
            var wgs84 = GeographicCoordinateSystem.WGS84;
            _fromWgs84 = CtFactory.CreateFromCoordinateSystems(wgs84, cs).MathTransform;
            _toWgs84 = CtFactory.CreateFromCoordinateSystems(cs, wgs84).MathTransform;
            if (cs is ProjectedCoordinateSystem p) Unit = Unit.FromFactor(p.LinearUnit.MetersPerUnit);
            else Unit = Unit.Degree;
        }

        /// <summary>Reference from its WKT text (an Esri .prj holds one).</summary>
        public static SpatialReference Create(string wkt) => new SpatialReference((CoordinateSystem)CsFactory.CreateFromWkt(wkt), 0);

        /// <summary>Reference from a factory (EPSG) code among the known ones.</summary>
        public static SpatialReference Create(int factoryCode)
        {
            switch (factoryCode)
            {
                case 4326: return new SpatialReference(GeographicCoordinateSystem.WGS84, 4326);
                case 3857: return new SpatialReference(ProjectedCoordinateSystem.WebMercator, 3857);
                case 2154: return Create(Wkt2154);
                case 27572: return Create(Wkt27572);
            }
            if (factoryCode > 32600 && factoryCode <= 32660) return new SpatialReference(ProjectedCoordinateSystem.WGS84_UTM(factoryCode - 32600, true), factoryCode);
            if (factoryCode > 32700 && factoryCode <= 32760) return new SpatialReference(ProjectedCoordinateSystem.WGS84_UTM(factoryCode - 32700, false), factoryCode);
            throw new ArgumentException("Unknown spatial reference factory code " + factoryCode + ".");
        }

        public int FactoryCode { get; }
        public string CoordinateSystemName => _cs.Name;
        public string CoordinateSystemString => _cs.WKT;
        public Unit Unit { get; }

        // ---- WGS 84 longitude/latitude <-> map coordinates ----
        public Coordinate FromWgs84(Coordinate lonLat) => Apply(_fromWgs84, lonLat);
        public Coordinate ToWgs84(Coordinate mapCoordinate) => Apply(_toWgs84, mapCoordinate);

        /// <summary>Map coordinate of a GPS position (WGS 84 longitude, latitude).</summary>
        public Coordinate FromGps(double longitude, double latitude) => FromWgs84(new Coordinate(longitude, latitude));
        public Coordinate FromGps(Coordinate lonLat) => FromWgs84(lonLat);
        public void FromGps(double longitude, double latitude, Coordinate result)
        {
            var c = FromGps(longitude, latitude);
            result.X = c.X; result.Y = c.Y;
        }

        /// <summary>Each map coordinate as WGS 84 text "latN lonE" (unsigned values, hemisphere letter
        /// after each), with the given number of decimals.</summary>
        public IList<string> ToDecimalDegree(int decimals, List<Coordinate> coordinates)
        {
            var result = new List<string>();
            string f = "F" + decimals;
            foreach (var c in coordinates)
            {
                var g = ToWgs84(c);
                result.Add(Math.Abs(g.Y).ToString(f, CultureInfo.InvariantCulture) + (g.Y < 0 ? "S" : "N") + " " +
                           Math.Abs(g.X).ToString(f, CultureInfo.InvariantCulture) + (g.X < 0 ? "W" : "E"));
            }
            return result;
        }

        /// <summary>Each map coordinate as WGS 84 text "d m sN d m sE", seconds with the given
        /// number of decimals.</summary>
        public IList<string> ToDegreeMinuteSecond(int decimals, List<Coordinate> coordinates)
        {
            var result = new List<string>();
            foreach (var c in coordinates)
            {
                var g = ToWgs84(c);
                result.Add(Dms(g.Y, decimals) + (g.Y < 0 ? "S" : "N") + " " + Dms(g.X, decimals) + (g.X < 0 ? "W" : "E"));
            }
            return result;
        }

        static string Dms(double value, int decimals)
        {
            value = Math.Abs(value);
            int d = (int)Math.Floor(value);
            double minutes = (value - d) * 60;
            int m = (int)Math.Floor(minutes);
            double s = Math.Round((minutes - m) * 60, decimals);
            if (s >= 60) { s -= 60; m++; }
            if (m >= 60) { m -= 60; d++; }
            return d + " " + m + " " + s.ToString("F" + decimals, CultureInfo.InvariantCulture);
        }

        static Coordinate Apply(MathTransform t, Coordinate c)
        {
            if (c == null || c.IsEmpty) return new Coordinate();
            double x = c.X, y = c.Y;
            t.Transform(ref x, ref y);
            return new Coordinate(x, y);
        }

        internal const string Wkt2154 = "PROJCS[\"RGF93 / Lambert-93\",GEOGCS[\"RGF93\",DATUM[\"Reseau_Geodesique_Francais_1993\",SPHEROID[\"GRS 1980\",6378137,298.257222101,AUTHORITY[\"EPSG\",\"7019\"]],TOWGS84[0,0,0,0,0,0,0],AUTHORITY[\"EPSG\",\"6171\"]],PRIMEM[\"Greenwich\",0,AUTHORITY[\"EPSG\",\"8901\"]],UNIT[\"degree\",0.0174532925199433,AUTHORITY[\"EPSG\",\"9122\"]],AUTHORITY[\"EPSG\",\"4171\"]],PROJECTION[\"Lambert_Conformal_Conic_2SP\"],PARAMETER[\"standard_parallel_1\",49],PARAMETER[\"standard_parallel_2\",44],PARAMETER[\"latitude_of_origin\",46.5],PARAMETER[\"central_meridian\",3],PARAMETER[\"false_easting\",700000],PARAMETER[\"false_northing\",6600000],UNIT[\"metre\",1,AUTHORITY[\"EPSG\",\"9001\"]],AUTHORITY[\"EPSG\",\"2154\"]]";

        internal const string Wkt27572 = "PROJCS[\"NTF (Paris) / Lambert zone II\",GEOGCS[\"NTF (Paris)\",DATUM[\"Nouvelle_Triangulation_Francaise_Paris\",SPHEROID[\"Clarke 1880 (IGN)\",6378249.2,293.4660212936269,AUTHORITY[\"EPSG\",\"7011\"]],TOWGS84[-168,-60,320,0,0,0,0],AUTHORITY[\"EPSG\",\"6807\"]],PRIMEM[\"Paris\",2.33722917,AUTHORITY[\"EPSG\",\"8903\"]],UNIT[\"degree\",0.0174532925199433,AUTHORITY[\"EPSG\",\"9122\"]],AUTHORITY[\"EPSG\",\"4807\"]],PROJECTION[\"Lambert_Conformal_Conic_1SP\"],PARAMETER[\"latitude_of_origin\",46.8],PARAMETER[\"central_meridian\",0],PARAMETER[\"scale_factor\",0.99987742],PARAMETER[\"false_easting\",600000],PARAMETER[\"false_northing\",2200000],UNIT[\"metre\",1,AUTHORITY[\"EPSG\",\"9001\"]],AUTHORITY[\"EPSG\",\"27572\"]]";
    }
}
