// Stand-in for DotSpatial.Projections: reprojection of interleaved x,y points and the WGS 1984 system.
// As PROJ.4 does, the datum is shifted only when both systems give it (+datum, +towgs84 or a null grid);
// otherwise longitude and latitude are carried over as they are. The shifts and projections are ProjNET's.
using ProjNet.CoordinateSystems.Transformations;

namespace DotSpatial.Projections
{
    public static class Reproject
    {
        /// <summary>Converts xy (x,y pairs) and z (one per point) in place, points startIndex to startIndex + numPoints - 1.</summary>
        public static void ReprojectPoints(double[] xy, double[] z, ProjectionInfo source, ProjectionInfo dest, int startIndex, int numPoints)
        {
            MathTransform datumShift = source.DatumGeographic != null && dest.DatumGeographic != null && !source.DatumGeographic.EqualParams(dest.DatumGeographic)
                ? new CoordinateTransformationFactory().CreateFromCoordinateSystems(source.DatumGeographic, dest.DatumGeographic).MathTransform
                : null;
            for (int i = startIndex; i < startIndex + numPoints; i++)
            {
                double x = xy[2 * i], y = xy[2 * i + 1], h = z == null ? 0 : z[i];
                if (!source.IsLatLon)
                {
                    source.ToGeographic.Transform(ref x, ref y);
                }
                x += source.PrimeMeridian;
                datumShift?.Transform(ref x, ref y, ref h);
                x -= dest.PrimeMeridian;
                if (!dest.IsLatLon)
                {
                    dest.FromGeographic.Transform(ref x, ref y);
                }
                xy[2 * i] = x;
                xy[2 * i + 1] = y;
                if (z != null)
                {
                    z[i] = h;
                }
            }
        }
    }

    public static class KnownCoordinateSystems
    {
        public static GeographicSystems Geographic { get; } = new GeographicSystems();
    }

    public class GeographicSystems
    {
        public World World { get; } = new World();
    }

    public class World
    {
        public ProjectionInfo WGS1984 { get; } = new ProjectionInfo("+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs");
    }
}
