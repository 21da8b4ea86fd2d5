// Stand-in for the OSGB library: WGS84 longitude/latitude to and from OSGB36 British National Grid
// easting/northing (EPSG:27700), through the published 7-parameter Helmert transform between the two
// datums and the National Grid transverse Mercator on the Airy 1830 ellipsoid.
using System;

namespace OSGB
{
    public static class Helmert
    {
        // WGS84 to OSGB36: translations in metres, rotations in arc seconds, scale in ppm.
        private const double Tx = -446.448, Ty = 125.157, Tz = -542.060, Rx = -0.1502, Ry = -0.2470, Rz = -0.8421, S = 20.4894;

        private const double Wgs84A = 6378137.0, Wgs84B = 6356752.314245;
        private const double AiryA = 6377563.396, AiryB = 6356256.909;

        // National Grid: true origin 49N 2W, scale on the central meridian, false origin offsets in metres.
        private const double F0 = 0.9996012717, Lat0 = 49.0, Lon0 = -2.0, E0 = 400000.0, N0 = -100000.0;

        private const double Deg = Math.PI / 180.0;

        /// <summary>WGS84 degrees to National Grid metres (x easting, y northing).</summary>
        public static void FromWGS84ToOSGB36(double lon, double lat, ref double x, ref double y)
        {
            double[] xyz = Shift(ToCartesian(lon, lat, Wgs84A, Wgs84B), 1);
            ToGeodetic(xyz, AiryA, AiryB, out double airyLon, out double airyLat);
            ToGrid(airyLon, airyLat, out x, out y);
        }

        /// <summary>National Grid metres (x easting, y northing) to WGS84 degrees.</summary>
        public static void FromOSGB36ToWGS84(double x, double y, ref double lon, ref double lat)
        {
            FromGrid(x, y, out double airyLon, out double airyLat);
            double[] xyz = Shift(ToCartesian(airyLon, airyLat, AiryA, AiryB), -1);
            ToGeodetic(xyz, Wgs84A, Wgs84B, out lon, out lat);
        }

        private static double[] ToCartesian(double lon, double lat, double a, double b)
        {
            double e2 = 1 - b * b / (a * a), phi = lat * Deg, lambda = lon * Deg;
            double nu = a / Math.Sqrt(1 - e2 * Math.Sin(phi) * Math.Sin(phi));
            return new[] { nu * Math.Cos(phi) * Math.Cos(lambda), nu * Math.Cos(phi) * Math.Sin(lambda), (1 - e2) * nu * Math.Sin(phi) };
        }

        // The sign turns the transform around (a small-angle Helmert is inverted by negating its parameters).
        private static double[] Shift(double[] p, int sign)
        {
            double rx = sign * Rx / 3600 * Deg, ry = sign * Ry / 3600 * Deg, rz = sign * Rz / 3600 * Deg, s = 1 + sign * S * 1e-6;
            return new[]
            {
                sign * Tx + s * p[0] - rz * p[1] + ry * p[2],
                sign * Ty + rz * p[0] + s * p[1] - rx * p[2],
                sign * Tz - ry * p[0] + rx * p[1] + s * p[2],
            };
        }

        private static void ToGeodetic(double[] p, double a, double b, out double lon, out double lat)
        {
            double e2 = 1 - b * b / (a * a), r = Math.Sqrt(p[0] * p[0] + p[1] * p[1]);
            double phi = Math.Atan2(p[2], r * (1 - e2)), previous;
            do
            {
                previous = phi;
                double nu = a / Math.Sqrt(1 - e2 * Math.Sin(phi) * Math.Sin(phi));
                phi = Math.Atan2(p[2] + e2 * nu * Math.Sin(phi), r);
            }
            while (Math.Abs(phi - previous) > 1e-12);
            lat = phi / Deg;
            lon = Math.Atan2(p[1], p[0]) / Deg;
        }

        // Meridional arc from the true origin latitude to phi.
        private static double Arc(double phi)
        {
            double n = (AiryA - AiryB) / (AiryA + AiryB), n2 = n * n, n3 = n2 * n, d = phi - Lat0 * Deg, s = phi + Lat0 * Deg;
            return AiryB * F0 * ((1 + n + 1.25 * n2 + 1.25 * n3) * d
                - (3 * n + 3 * n2 + 2.625 * n3) * Math.Sin(d) * Math.Cos(s)
                + (1.875 * n2 + 1.875 * n3) * Math.Sin(2 * d) * Math.Cos(2 * s)
                - 35.0 / 24 * n3 * Math.Sin(3 * d) * Math.Cos(3 * s));
        }

        private static void Radii(double phi, out double nu, out double rho, out double eta2)
        {
            double e2 = 1 - AiryB * AiryB / (AiryA * AiryA), w = 1 - e2 * Math.Sin(phi) * Math.Sin(phi);
            nu = AiryA * F0 / Math.Sqrt(w);
            rho = AiryA * F0 * (1 - e2) / Math.Pow(w, 1.5);
            eta2 = nu / rho - 1;
        }

        private static void ToGrid(double lon, double lat, out double easting, out double northing)
        {
            double phi = lat * Deg, l = (lon - Lon0) * Deg;
            Radii(phi, out double nu, out double rho, out double eta2);
            double sin = Math.Sin(phi), cos = Math.Cos(phi), tan2 = Math.Tan(phi) * Math.Tan(phi);
            double i = Arc(phi) + N0, ii = nu / 2 * sin * cos, iii = nu / 24 * sin * Math.Pow(cos, 3) * (5 - tan2 + 9 * eta2);
            double iiia = nu / 720 * sin * Math.Pow(cos, 5) * (61 - 58 * tan2 + tan2 * tan2);
            double iv = nu * cos, v = nu / 6 * Math.Pow(cos, 3) * (nu / rho - tan2);
            double vi = nu / 120 * Math.Pow(cos, 5) * (5 - 18 * tan2 + tan2 * tan2 + 14 * eta2 - 58 * tan2 * eta2);
            northing = i + ii * l * l + iii * Math.Pow(l, 4) + iiia * Math.Pow(l, 6);
            easting = E0 + iv * l + v * Math.Pow(l, 3) + vi * Math.Pow(l, 5);
        }

        private static void FromGrid(double easting, double northing, out double lon, out double lat)
        {
            double phi = Lat0 * Deg + (northing - N0) / (AiryA * F0);
            while (Math.Abs(northing - N0 - Arc(phi)) >= 1e-5)
            {
                phi += (northing - N0 - Arc(phi)) / (AiryA * F0);
            }
            Radii(phi, out double nu, out double rho, out double eta2);
            double tan = Math.Tan(phi), tan2 = tan * tan, sec = 1 / Math.Cos(phi), e = easting - E0;
            double vii = tan / (2 * rho * nu), viii = tan / (24 * rho * Math.Pow(nu, 3)) * (5 + 3 * tan2 + eta2 - 9 * tan2 * eta2);
            double ix = tan / (720 * rho * Math.Pow(nu, 5)) * (61 + 90 * tan2 + 45 * tan2 * tan2);
            double x = sec / nu, xi = sec / (6 * Math.Pow(nu, 3)) * (nu / rho + 2 * tan2);
            double xii = sec / (120 * Math.Pow(nu, 5)) * (5 + 28 * tan2 + 24 * tan2 * tan2);
            double xiia = sec / (5040 * Math.Pow(nu, 7)) * (61 + 662 * tan2 + 1320 * tan2 * tan2 + 720 * Math.Pow(tan2, 3));
            lat = (phi - vii * e * e + viii * Math.Pow(e, 4) - ix * Math.Pow(e, 6)) / Deg;
            lon = Lon0 + (x * e - xi * Math.Pow(e, 3) + xii * Math.Pow(e, 5) - xiia * Math.Pow(e, 7)) / Deg;
        }
    }
}
