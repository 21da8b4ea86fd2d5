// Stand-in for the imagery map engine Mivolor.Controls: projections. Coordinate systems come from
// EPSG codes (a small built-in table of PROJ.4 definitions), PROJ.4 strings or WKT; the maths is
// handed on to ProjNET.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Mivolor.Controls.Projections;
using ProjNet.CoordinateSystems;
using ProjNet.CoordinateSystems.Transformations;
using ProjNet.IO.CoordinateSystems;

namespace Mivolor.Controls
{
    public class ProjectionOsr
    {
        public enum DefType
        {
            Epsg,
            Proj4,
            Wkt,
        }

        private const string MercatorProj4 = "+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs";

        private static readonly Dictionary<int, string> EpsgTable = new Dictionary<int, string>
        {
            { 4326, "+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs" },
            { 4258, "+proj=longlat +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +no_defs" },
            { 4269, "+proj=longlat +ellps=GRS80 +datum=NAD83 +no_defs" },
            { 3785, MercatorProj4 },
            { 3857, MercatorProj4 },
            { 900913, MercatorProj4 },
            { 3395, "+proj=merc +lon_0=0 +k=1 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs" },
            { 27700, "+proj=tmerc +lat_0=49 +lon_0=-2 +k=0.9996012717 +x_0=400000 +y_0=-100000 +ellps=airy +datum=OSGB36 +units=m +no_defs" },
        };

        public ProjectionOsr(DefType defType, string definition)
        {
            switch (defType)
            {
                case DefType.Epsg:
                    int code = int.Parse(definition.Trim().Replace("EPSG:", ""), CultureInfo.InvariantCulture);
                    Name = "EPSG:" + code;
                    CoordinateSystem = Proj4.Parse(Name, EpsgDefinition(code));
                    break;
                case DefType.Proj4:
                    Name = definition;
                    CoordinateSystem = Proj4.Parse("PROJ.4", definition);
                    break;
                default:
                    CoordinateSystem = (CoordinateSystem)CoordinateSystemWktReader.Parse(definition);
                    Name = CoordinateSystem.Name;
                    break;
            }
        }

        public static ProjectionOsr SphericalMercator { get; } = new ProjectionOsr(DefType.Epsg, "3785");
        internal static ProjectionOsr Wgs84 { get; } = new ProjectionOsr(DefType.Epsg, "4326");

        public string Name { get; }
        internal CoordinateSystem CoordinateSystem { get; }

        /// <summary>Longitude (X) and latitude (Y) in WGS84 degrees.</summary>
        public XY ToLatLon(XY xy) => new ProjectionConverter(this, Wgs84).Transform(xy.X, xy.Y);

        private static string EpsgDefinition(int code)
        {
            if (EpsgTable.TryGetValue(code, out string def)) return def;
            if (code > 32600 && code <= 32660) return $"+proj=utm +zone={code - 32600} +ellps=WGS84 +datum=WGS84 +units=m +no_defs";
            if (code > 32700 && code <= 32760) return $"+proj=utm +zone={code - 32700} +south +ellps=WGS84 +datum=WGS84 +units=m +no_defs";
            if (code >= 25828 && code <= 25838) return $"+proj=utm +zone={code - 25800} +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs";
            throw new ArgumentException("EPSG:" + code + " is not known to the map engine stand-in.");
        }
    }

    /// <summary>Turns the PROJ.4 parameters the viewer uses (longlat, merc, tmerc, utm) into a ProjNET coordinate system.</summary>
    internal static class Proj4
    {
        private static readonly Dictionary<string, double[]> Ellipsoids = new Dictionary<string, double[]>
        {
            { "WGS84", new[] { 6378137, 298.257223563 } },
            { "GRS80", new[] { 6378137, 298.257222101 } },
            { "airy", new[] { 6377563.396, 299.3249646 } },
            { "intl", new[] { 6378388, 297.0 } },
            { "bessel", new[] { 6377397.155, 299.1528128 } },
            { "krass", new[] { 6378245, 298.3 } },
            { "clrk66", new[] { 6378206.4, 294.9786982 } },
            { "clrk80", new[] { 6378249.145, 293.465 } },
        };

        // datum -> ellipsoid, towgs84
        private static readonly Dictionary<string, string[]> Datums = new Dictionary<string, string[]>
        {
            { "WGS84", new[] { "WGS84", "0,0,0" } },
            { "NAD83", new[] { "GRS80", "0,0,0" } },
            { "OSGB36", new[] { "airy", "446.448,-125.157,542.06,0.15,0.247,0.842,-20.489" } },
            { "potsdam", new[] { "bessel", "598.1,73.7,418.2,0.202,0.045,-2.455,6.7" } },
        };

        private const string Wgs84GeogCs = "GEOGCS[\"WGS 84\",DATUM[\"WGS_1984\",SPHEROID[\"WGS 84\",6378137,298.257223563],TOWGS84[0,0,0,0,0,0,0]],PRIMEM[\"Greenwich\",0],UNIT[\"degree\",0.0174532925199433]]";

        internal static CoordinateSystem Parse(string name, string proj4)
        {
            var p = new Dictionary<string, string>();
            foreach (string token in proj4.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Where(t => t.StartsWith("+")))
            {
                string[] kv = token.Substring(1).Split(new[] { '=' }, 2);
                p[kv[0]] = kv.Length > 1 ? kv[1] : "";
            }
            string Get(string key, string otherwise) => p.TryGetValue(key, out string v) ? v : otherwise;
            double Num(string key, double otherwise) => p.TryGetValue(key, out string v) ? double.Parse(v, CultureInfo.InvariantCulture) : otherwise;
            string F(double v) => v.ToString("R", CultureInfo.InvariantCulture);

            Datums.TryGetValue(Get("datum", ""), out string[] datum);
            string ellps = Get("ellps", datum?[0] ?? "WGS84");
            if (!Ellipsoids.TryGetValue(ellps, out double[] e)) throw new NotSupportedException("Ellipsoid " + ellps);
            double a = Num("a", e[0]);
            double rf = p.ContainsKey("b") ? (Num("b", a) == a ? 0 : a / (a - Num("b", a))) : Num("rf", e[1]);
            string towgs84 = Get("towgs84", datum?[1] ?? (Get("nadgrids", "") == "@null" ? "0,0,0" : null));
            string towgs = towgs84 == null ? "" : ",TOWGS84[" + string.Join(",", (towgs84 + ",0,0,0,0").Split(',').Take(7)) + "]";
            string geogcs = $"GEOGCS[\"{name}\",DATUM[\"{Get("datum", ellps)}\",SPHEROID[\"{ellps}\",{F(a)},{F(rf)}]{towgs}],PRIMEM[\"Greenwich\",0],UNIT[\"degree\",0.0174532925199433]]";

            string proj = Get("proj", "longlat");
            string projection;
            var pars = new List<string>();
            switch (proj)
            {
                case "longlat":
                case "latlong":
                case "lonlat":
                case "latlon":
                    return (CoordinateSystem)CoordinateSystemWktReader.Parse(geogcs);
                case "merc" when rf == 0:
                    // Mercator on the sphere over WGS84 degrees (the web map's spherical Mercator).
                    geogcs = Wgs84GeogCs;
                    projection = "Popular Visualisation Pseudo-Mercator";
                    pars.Add("latitude_of_origin,0");
                    pars.Add("central_meridian," + F(Num("lon_0", 0)));
                    break;
                case "merc":
                    projection = p.ContainsKey("lat_ts") ? "Mercator_2SP" : "Mercator_1SP";
                    pars.Add("central_meridian," + F(Num("lon_0", 0)));
                    pars.Add(p.ContainsKey("lat_ts") ? "standard_parallel_1," + F(Num("lat_ts", 0)) : "scale_factor," + F(Num("k", Num("k_0", 1))));
                    break;
                case "tmerc":
                case "utm":
                    projection = "Transverse_Mercator";
                    bool utm = proj == "utm";
                    pars.Add("latitude_of_origin," + F(utm ? 0 : Num("lat_0", 0)));
                    pars.Add("central_meridian," + F(utm ? Num("zone", 0) * 6 - 183 : Num("lon_0", 0)));
                    pars.Add("scale_factor," + F(utm ? 0.9996 : Num("k", Num("k_0", 1))));
                    if (utm)
                    {
                        p["x_0"] = "500000";
                        p["y_0"] = p.ContainsKey("south") ? "10000000" : "0";
                    }
                    break;
                default:
                    throw new NotSupportedException("PROJ.4 projection " + proj);
            }
            pars.Add("false_easting," + F(Num("x_0", 0)));
            pars.Add("false_northing," + F(Num("y_0", 0)));
            double toMeter = Num("to_meter", Get("units", "m") == "us-ft" ? 1200.0 / 3937 : Get("units", "m") == "ft" ? 0.3048 : 1);
            string wkt = $"PROJCS[\"{name}\",{geogcs},PROJECTION[\"{projection}\"],"
                + string.Concat(pars.Select(x => "PARAMETER[\"" + x.Replace(",", "\",") + "],"))
                + $"UNIT[\"metre\",{F(toMeter)}]]";
            return (CoordinateSystem)CoordinateSystemWktReader.Parse(wkt);
        }
    }

    public class ProjectionsLookup
    {
        /// <summary>The projection a raster carries itself: the SRS of its side file raster.aux.xml; Nothing when it has none.</summary>
        public static ProjectionOsr LookupRasterProjection(string rasterFile)
        {
            string aux = LocalPath(rasterFile + ".aux.xml");
            if (!File.Exists(aux)) return null;
            XElement srs = XDocument.Load(aux).Descendants("SRS").FirstOrDefault();
            return srs == null ? null : FromWkt(srs.Value);
        }

        /// <summary>The projection in an ESRI/OGC .prj file; Nothing when the file is missing or unreadable.</summary>
        public static ProjectionOsr LookupUsingPRJFile(string prjFile)
        {
            string path = LocalPath(prjFile);
            return File.Exists(path) ? FromWkt(File.ReadAllText(path)) : null;
        }

        private static ProjectionOsr FromWkt(string wkt)
        {
            try
            {
                return new ProjectionOsr(ProjectionOsr.DefType.Wkt, wkt.Trim());
            }
            catch (Exception)
            {
                return null;
            }
        }

        // The viewer joins paths with '\'; where the system separates with '/', the same file is meant.
        internal static string LocalPath(string path) =>
            Path.DirectorySeparatorChar == '\\' || File.Exists(path) ? path : path.Replace('\\', '/');
    }
}

namespace Mivolor.Controls.Projections
{
    public class ProjectionConverter
    {
        private readonly MathTransform _transform;

        public ProjectionConverter(ProjectionOsr source, ProjectionOsr target)
        {
            _transform = new CoordinateTransformationFactory().CreateFromCoordinateSystems(source.CoordinateSystem, target.CoordinateSystem).MathTransform;
        }

        internal XY Transform(double x, double y)
        {
            double[] r = _transform.Transform(new[] { x, y });
            return new XY(r[0], r[1]);
        }
    }
}
