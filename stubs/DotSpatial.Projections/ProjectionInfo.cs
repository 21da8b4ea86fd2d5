// Stand-in for DotSpatial.Projections: a coordinate system read from a PROJ.4 parameter string.
// It only turns the PROJ.4 parameters into ProjNET coordinate systems; the maths is ProjNET's.
// Read: +proj=longlat, merc, tmerc, utm, sterea and lcc; +ellps, +a/+b/+rf/+f/+R, +datum, +towgs84, +pm,
// +lat_0 +lon_0 +lat_ts +lat_1 +lat_2 +k/+k_0 +x_0 +y_0 +zone +south +units/+to_meter, +nadgrids=@null.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using ProjNet.CoordinateSystems;
using ProjNet.CoordinateSystems.Transformations;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Mivolor.Controls")]

namespace DotSpatial.Projections
{
    public class ProjectionInfo
    {
        // Named ellipsoids and datums as PROJ.4 parameters (the published defining constants).
        private static readonly Dictionary<string, string> Ellipsoids = new Dictionary<string, string>
        {
            { "WGS84", "a=6378137 rf=298.257223563" }, { "GRS80", "a=6378137 rf=298.257222101" },
            { "WGS72", "a=6378135 rf=298.26" }, { "WGS66", "a=6378145 rf=298.25" }, { "WGS60", "a=6378165 rf=298.3" },
            { "GRS67", "a=6378160 rf=298.247167427" }, { "aust_SA", "a=6378160 rf=298.25" },
            { "airy", "a=6377563.396 b=6356256.910" }, { "mod_airy", "a=6377340.189 b=6356034.446" },
            { "bessel", "a=6377397.155 rf=299.1528128" }, { "bess_nam", "a=6377483.865 rf=299.1528128" },
            { "clrk66", "a=6378206.4 b=6356583.8" }, { "clrk80", "a=6378249.145 rf=293.4663" },
            { "clrk80ign", "a=6378249.2 rf=293.4660212936269" }, { "intl", "a=6378388 rf=297" },
            { "krass", "a=6378245 rf=298.3" }, { "helmert", "a=6378200 rf=298.3" }, { "hough", "a=6378270 rf=297" },
            { "evrst30", "a=6377276.345 rf=300.8017" }, { "evrst48", "a=6377304.063 rf=300.8017" },
            { "evrst56", "a=6377301.243 rf=300.8017" }, { "evrst69", "a=6377295.664 rf=300.8017" },
            { "evrstSS", "a=6377298.556 rf=300.8017" }, { "fschr60m", "a=6378155 rf=298.3" },
            { "new_intl", "a=6378157.5 b=6356772.2" }, { "plessis", "a=6376523 b=6355863" },
            { "SEasia", "a=6378155 b=6356773.3205" }, { "walbeck", "a=6376896 b=6355834.8467" },
            { "andrae", "a=6377104.43 rf=300" }, { "IAU76", "a=6378140 rf=298.257" }, { "sphere", "a=6370997 b=6370997" },
        };

        private static readonly Dictionary<string, string> Datums = new Dictionary<string, string>
        {
            { "WGS84", "ellps=WGS84 towgs84=0,0,0" }, { "NAD83", "ellps=GRS80 towgs84=0,0,0" }, { "NAD27", "ellps=clrk66" },
            { "GGRS87", "ellps=GRS80 towgs84=-199.87,74.79,246.62" },
            { "potsdam", "ellps=bessel towgs84=598.1,73.7,418.2,0.202,0.045,-2.455,6.7" },
            { "carthage", "ellps=clrk80ign towgs84=-263.0,6.0,431.0" },
            { "hermannskogel", "ellps=bessel towgs84=577.326,90.129,463.919,5.137,1.474,5.297,2.4232" },
            { "ire65", "ellps=mod_airy towgs84=482.530,-130.596,564.557,-1.042,-0.214,-0.631,8.15" },
            { "nzgd49", "ellps=intl towgs84=59.47,-5.04,187.44,0.47,-0.1,1.024,-4.5993" },
            { "OSGB36", "ellps=airy towgs84=446.448,-125.157,542.060,0.1502,0.2470,0.8421,-20.4894" },
        };

        private static readonly Dictionary<string, double> Units = new Dictionary<string, double>
        {
            { "m", 1 }, { "km", 1000 }, { "ft", 0.3048 }, { "us-ft", 1200.0 / 3937 }, { "yd", 0.9144 }, { "ch", 20.1168 },
            { "link", 0.201168 }, { "ind-ft", 0.30479841 }, { "ind-yd", 0.91439523 }, { "ind-ch", 20.11669506 }, { "mi", 1609.344 },
        };

        private static readonly Dictionary<string, double> PrimeMeridians = new Dictionary<string, double>
        {
            { "greenwich", 0 }, { "lisbon", -9.131906111 }, { "paris", 2.337229167 }, { "bogota", -74.080916667 },
            { "madrid", -3.687938889 }, { "rome", 12.452333333 }, { "bern", 7.439583333 }, { "jakarta", 106.807719444 },
            { "ferro", -17.666666667 }, { "brussels", 4.367975 }, { "stockholm", 18.058277778 }, { "athens", 23.7163375 },
            { "oslo", 10.722916667 },
        };

        private readonly Dictionary<string, string> _p;
        private MathTransform _toGeographic, _fromGeographic;

        public ProjectionInfo(string proj4)
        {
            _p = Parse(proj4);
            AddDefaults(Datums, "datum");
            if (!_p.ContainsKey("a") && !_p.ContainsKey("R") && !_p.ContainsKey("ellps"))
            {
                _p["ellps"] = "WGS84";
            }
            AddDefaults(Ellipsoids, "ellps");

            string proj = Text("proj", null) ?? throw new ArgumentException("No +proj in \"" + proj4 + "\"");
            IsLatLon = proj == "longlat" || proj == "latlong" || proj == "lonlat" || proj == "latlon";
            string pm = Text("pm", "0");
            PrimeMeridian = PrimeMeridians.ContainsKey(pm) ? PrimeMeridians[pm] : Number(pm);

            var factory = new CoordinateSystemFactory();
            double a = Number("R", Number("a", 0));
            Ellipsoid ellipsoid = _p.ContainsKey("R") || !(_p.ContainsKey("b") || _p.ContainsKey("rf") || _p.ContainsKey("f"))
                ? factory.CreateEllipsoid("sphere", a, a, LinearUnit.Metre)
                : _p.ContainsKey("b")
                    ? factory.CreateEllipsoid("ellipsoid", a, Number("b", 0), LinearUnit.Metre)
                    : factory.CreateFlattenedSphere("ellipsoid", a, Number("rf", 1 / Number("f", 0)), LinearUnit.Metre);
            double[] w = Text("towgs84", null)?.Split(',').Select(v => Number(v)).Concat(new double[7]).Take(7).ToArray();
            Wgs84ConversionInfo toWgs84 = w != null ? new Wgs84ConversionInfo(w[0], w[1], w[2], w[3], w[4], w[5], w[6]) : null;
            HorizontalDatum datum = factory.CreateHorizontalDatum("datum", DatumType.HD_Geocentric, ellipsoid, toWgs84);
            // Longitudes are kept from the prime meridian of the string; Reproject adds PrimeMeridian itself.
            Geographic = factory.CreateGeographicCoordinateSystem("geographic", AngularUnit.Degrees, datum, ProjNet.CoordinateSystems.PrimeMeridian.Greenwich,
                new AxisInfo("Lon", AxisOrientationEnum.East), new AxisInfo("Lat", AxisOrientationEnum.North));
            // A datum is known from +towgs84 (or +datum); a null grid, as PROJ.4 reads it, means WGS 1984 longitude and latitude.
            DatumGeographic = Text("nadgrids", null) == "@null" ? KnownCoordinateSystems.Geographic.World.WGS1984.Geographic : w != null ? Geographic : null;
            if (!IsLatLon)
            {
                string unit = Text("units", "m");
                double metres = _p.ContainsKey("to_meter") ? Number("to_meter", 1)
                    : Units.ContainsKey(unit) ? Units[unit] : throw new NotSupportedException("+units=" + unit);
                Projected = factory.CreateProjectedCoordinateSystem("projected", Geographic, Projection(factory, proj, metres),
                    new LinearUnit(metres, unit, "", 0, "", "", ""), new AxisInfo("East", AxisOrientationEnum.East), new AxisInfo("North", AxisOrientationEnum.North));
            }
        }

        // A system ProjNET read from WKT (Mivolor.Controls' .prj files); ProjNET shifts its datum against any system that gives one.
        internal ProjectionInfo(CoordinateSystem system)
        {
            // DotSpatial.Projections itself has no ProjNET types. Building a ProjectionInfo from a
            // ProjNET system is a feature of this stub alone.
            Projected = system as ProjectedCoordinateSystem;
            IsLatLon = Projected == null;
            Geographic = DatumGeographic = Projected?.GeographicCoordinateSystem ?? (GeographicCoordinateSystem)system;
        }

        public bool IsLatLon { get; }

        internal double PrimeMeridian { get; }
        internal GeographicCoordinateSystem DatumGeographic { get; }
        internal GeographicCoordinateSystem Geographic { get; }
        internal ProjectedCoordinateSystem Projected { get; }

        internal MathTransform ToGeographic => _toGeographic ?? (_toGeographic = new CoordinateTransformationFactory().CreateFromCoordinateSystems(Projected, Geographic).MathTransform);
        internal MathTransform FromGeographic => _fromGeographic ?? (_fromGeographic = new CoordinateTransformationFactory().CreateFromCoordinateSystems(Geographic, Projected).MathTransform);

        // PROJ.4 gives false easting and northing in metres; ProjNET takes them in the system's unit.
        private IProjection Projection(CoordinateSystemFactory factory, string proj, double metres)
        {
            var p = new List<ProjectionParameter>
            {
                new ProjectionParameter("false_easting", Number("x_0", 0) / metres),
                new ProjectionParameter("false_northing", Number("y_0", 0) / metres),
            };
            double k = Number("k_0", Number("k", 1));
            string className;
            switch (proj)
            {
                case "merc":
                    className = _p.ContainsKey("lat_ts") ? "mercator_2sp" : "mercator_1sp";
                    p.Add(new ProjectionParameter("central_meridian", Number("lon_0", 0)));
                    p.Add(_p.ContainsKey("lat_ts") ? new ProjectionParameter("latitude_of_origin", Number("lat_ts", 0)) : new ProjectionParameter("scale_factor", k));
                    break;
                case "utm":
                    className = "transverse_mercator";
                    p[0] = new ProjectionParameter("false_easting", 500000 / metres);
                    p[1] = new ProjectionParameter("false_northing", (_p.ContainsKey("south") ? 10000000 : 0) / metres);
                    p.Add(new ProjectionParameter("central_meridian", Number("zone", double.NaN) * 6 - 183));
                    p.Add(new ProjectionParameter("latitude_of_origin", 0));
                    p.Add(new ProjectionParameter("scale_factor", 0.9996));
                    break;
                case "tmerc":
                case "sterea":
                    className = proj == "tmerc" ? "transverse_mercator" : "oblique_stereographic";
                    p.Add(new ProjectionParameter("central_meridian", Number("lon_0", 0)));
                    p.Add(new ProjectionParameter("latitude_of_origin", Number("lat_0", 0)));
                    p.Add(new ProjectionParameter("scale_factor", k));
                    break;
                case "lcc":
                    className = "lambert_conformal_conic_2sp";
                    p.Add(new ProjectionParameter("central_meridian", Number("lon_0", 0)));
                    p.Add(new ProjectionParameter("latitude_of_origin", Number("lat_0", Number("lat_1", 0))));
                    p.Add(new ProjectionParameter("standard_parallel_1", Number("lat_1", 0)));
                    p.Add(new ProjectionParameter("standard_parallel_2", Number("lat_2", Number("lat_1", 0))));
                    if (k != 1)
                    {
                        throw new NotSupportedException("+proj=lcc with +k_0");
                    }
                    break;
                default:
                    // Any +proj other than longlat, merc, utm, tmerc, sterea and lcc throws in
                    // this stub, whereas DotSpatial.Projections reads many more PROJ.4
                    // projections.
                    throw new NotSupportedException("+proj=" + proj);
            }
            return factory.CreateProjection(proj, className, p);
        }

        private static Dictionary<string, string> Parse(string proj4)
        {
            var p = new Dictionary<string, string>();
            foreach (string item in (proj4 ?? "").Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string[] kv = item.TrimStart('+').Split(new[] { '=' }, 2);
                p[kv[0]] = kv.Length > 1 ? kv[1] : "";
            }
            return p;
        }

        private void AddDefaults(Dictionary<string, string> table, string key)
        {
            if (_p.ContainsKey(key))
            {
                if (!table.ContainsKey(_p[key]))
                {
                    throw new NotSupportedException("+" + key + "=" + _p[key]);
                }
                foreach (var d in Parse(table[_p[key]]).Where(d => !_p.ContainsKey(d.Key)))
                {
                    _p[d.Key] = d.Value;
                }
            }
        }

        private string Text(string key, string fallback)
        {
            return _p.TryGetValue(key, out string value) ? value : fallback;
        }

        private double Number(string key, double fallback)
        {
            return _p.ContainsKey(key) ? Number(_p[key]) : fallback;
        }

        private static double Number(string text)
        {
            return double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture);
        }
    }
}
