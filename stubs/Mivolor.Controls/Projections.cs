// Stand-in for the imagery map engine Mivolor.Controls: projections. Coordinate systems come from
// EPSG codes (a small built-in table of PROJ.4 definitions), PROJ.4 strings or WKT (read by ProjNET);
// PROJ.4 is read and points are reprojected by the DotSpatial.Projections stand-in.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using DotSpatial.Projections;
using Mivolor.Controls.Projections;
using ProjNet.CoordinateSystems;
using ProjNet.IO.CoordinateSystems;

namespace Mivolor.Controls
{
    /// <summary>
    /// Builds coordinate systems either from EPSG codes or from WKT parsed by ProjNET, and keeps
    /// each as a ProjectionInfo. EPSG codes are looked up in a fixed table or mapped from UTM code
    /// ranges to PROJ.4 strings, and other codes throw ArgumentException. ProjectionConverter hands
    /// that ProjectionInfo to Reproject.ReprojectPoints one point at a time. ProjectionsLookup
    /// reads WKT from a raster's .aux.xml SRS element or from a .prj file. It gives null when the
    /// file or element is missing or when parsing throws.
    /// </summary>
    public class ProjectionOsr
    {
        public enum DefType
        {
            Epsg,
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
            if (defType == DefType.Epsg)
            {
                int code = int.Parse(definition.Trim().Replace("EPSG:", ""), CultureInfo.InvariantCulture);
                Name = "EPSG:" + code;
                Info = new ProjectionInfo(EpsgDefinition(code));
            }
            else
            {
                var system = (CoordinateSystem)CoordinateSystemWktReader.Parse(definition);
                Name = system.Name;
                Info = new ProjectionInfo(system);
            }
        }

        public static ProjectionOsr SphericalMercator { get; } = new ProjectionOsr(DefType.Epsg, "3785");
        internal static ProjectionOsr Wgs84 { get; } = new ProjectionOsr(DefType.Epsg, "4326");

        public string Name { get; }
        internal ProjectionInfo Info { get; }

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
        private readonly ProjectionInfo _source, _target;

        public ProjectionConverter(ProjectionOsr source, ProjectionOsr target)
        {
            _source = source.Info;
            _target = target.Info;
        }

        internal XY Transform(double x, double y)
        {
            double[] xy = { x, y };
            Reproject.ReprojectPoints(xy, null, _source, _target, 0, 1);
            return new XY(xy[0], xy[1]);
        }
    }
}
