// Stand-in for the imagery map engine Mivolor.Controls: the geometries (they hold coordinates and
// reproject them in place) and the WKT reader, which hands the text on to NetTopologySuite.
using System;
using System.Collections.Generic;
using System.Linq;
using Mivolor.Controls.Geometries;
using Mivolor.Controls.Projections;
using Nts = NetTopologySuite.Geometries;

namespace Mivolor.Controls.Geometries
{
    public abstract class Geometry
    {
        /// <summary>Every vertex of the geometry.</summary>
        internal abstract IEnumerable<Point> Vertices { get; }

        /// <summary>Transforms every vertex in place with the converter.</summary>
        public void ProjectAnUpdate(ProjectionConverter converter)
        {
            foreach (Point p in Vertices)
            {
                XY xy = converter.Transform(p.X, p.Y);
                p.X = xy.X;
                p.Y = xy.Y;
            }
        }
    }

    public class Point : Geometry
    {
        public Point(double x, double y)
        {
            X = x;
            Y = y;
        }

        public double X { get; internal set; }
        public double Y { get; internal set; }
        public XY XY => new XY(X, Y);
        internal override IEnumerable<Point> Vertices => new[] { this };
    }

    /// <summary>A text drawn at a point.</summary>
    public class GeographicText : Point
    {
        public GeographicText(Point location, string text) : base(location.X, location.Y)
        {
            Text = text;
        }

        public string Text { get; }
    }

    public class MultiPoint : Geometry
    {
        public MultiPoint(List<Point> points) { Points = points; }
        public List<Point> Points { get; }
        internal override IEnumerable<Point> Vertices => Points;
    }

    public class LineString : Geometry
    {
        public LineString(List<Point> points) { Points = points; }
        public List<Point> Points { get; }
        internal override IEnumerable<Point> Vertices => Points;
    }

    /// <summary>A closed line; the closing segment back to the first point is implied.</summary>
    public class LinearRing : LineString
    {
        public LinearRing(List<Point> points) : base(points) { }
    }

    public class Polygon : Geometry
    {
        public Polygon() : this(new LinearRing(new List<Point>())) { }

        public Polygon(LinearRing exteriorRing) { ExteriorRing = exteriorRing; }

        public LinearRing ExteriorRing { get; }
        public List<LinearRing> InteriorRings { get; } = new List<LinearRing>();
        internal override IEnumerable<Point> Vertices => ExteriorRing.Points.Concat(InteriorRings.SelectMany(r => r.Points));
    }

    public class MultiLineString : Geometry
    {
        public MultiLineString(List<LineString> lines) { Lines = lines; }
        public List<LineString> Lines { get; }
        internal override IEnumerable<Point> Vertices => Lines.SelectMany(l => l.Points);
    }

    public class MultiPolygon : Geometry
    {
        public MultiPolygon(List<Polygon> polygons) { Polygons = polygons; }
        public List<Polygon> Polygons { get; }
        internal override IEnumerable<Point> Vertices => Polygons.SelectMany(p => p.Vertices);
    }

    /// <summary>A mixed collection, as WKT's GEOMETRYCOLLECTION gives it.</summary>
    public class GeometryCollection : Geometry
    {
        public GeometryCollection(List<Geometry> geometries) { Geometries = geometries; }
        public List<Geometry> Geometries { get; }
        internal override IEnumerable<Point> Vertices => Geometries.SelectMany(g => g.Vertices);
    }
}

namespace Mivolor.Controls.Formatters
{
    public class WKT
    {
        /// <summary>Reads the text with NetTopologySuite's WKTReader and converts the result.</summary>
        public static Geometry Parse(string wkt)
        {
            return Convert(new NetTopologySuite.IO.WKTReader().Read(wkt));
        }

        private static Geometry Convert(Nts.Geometry g)
        {
            switch (g)
            {
                case Nts.Point p:
                    return new Point(p.X, p.Y);
                case Nts.LinearRing r:
                    return Ring(r);
                case Nts.LineString l:
                    return new LineString(Points(l));
                case Nts.Polygon p:
                    return Poly(p);
                case Nts.MultiPoint mp:
                    return new MultiPoint(Parts<Point>(mp));
                case Nts.MultiLineString ml:
                    return new MultiLineString(Parts<LineString>(ml));
                case Nts.MultiPolygon mpg:
                    return new MultiPolygon(Parts<Polygon>(mpg));
                case Nts.GeometryCollection gc:
                    return new GeometryCollection(Parts<Geometry>(gc));
                default:
                    throw new NotSupportedException(g.GeometryType);
            }
        }

        private static List<T> Parts<T>(Nts.GeometryCollection c) where T : Geometry => c.Geometries.Select(x => (T)Convert(x)).ToList();

        private static List<Point> Points(Nts.LineString l) => l.Coordinates.Select(c => new Point(c.X, c.Y)).ToList();

        private static LinearRing Ring(Nts.LineString r) => new LinearRing(Points(r));

        private static Polygon Poly(Nts.Polygon p)
        {
            var polygon = new Polygon(Ring(p.ExteriorRing));
            polygon.InteriorRings.AddRange(p.InteriorRings.Select(Ring));
            return polygon;
        }
    }
}
