// Stand-in for the imagery map engine Mivolor.Controls: the map's layers. Imagery layers draw a plain
// placeholder (flat fill and the tile grid); a raster layer draws its local image at the place its
// world file gives; a vector layer keeps features and draws them with their own or the layer's style.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.IO;
using System.Linq;
using BSDKW;
using Mivolor.Controls.Geometries;
using Mivolor.Controls.Projections;
using GPoint = Mivolor.Controls.Geometries.Point;

namespace Mivolor.Controls
{
    public abstract class Layer
    {
        private bool _enabled = true;

        protected Layer(Map map)
        {
            Map = map;
        }

        internal Map Map { get; }
        public string LayerName { get; set; } = "";

        public bool Enabled
        {
            get => _enabled;
            set
            {
                _enabled = value;
                Map.Invalidate();
            }
        }

        /// <summary>Draws the layer on its map now.</summary>
        public void Draw()
        {
            Map.Invalidate();
            Map.Update();
        }

        /// <summary>Drops what the layer has loaded; it is read again when the map is next drawn.</summary>
        public virtual void Invalidate()
        {
            Map.Invalidate();
        }

        internal abstract void Render(Graphics g);
    }

    public class MossaicImageryLayer : Layer
    {
        private const double WorldHalf = 20037508.342789244;

        public MossaicImageryLayer(Map map, bool isBaseLayer) : this(map, isBaseLayer, OrientationType.Normal, null, "", "EPSG:3785") { }

        /// <summary>The stand-in's mosaic is always the map's imagery in EPSG:3785, north up, so orientation, dataLoader and projection change nothing.</summary>
        public MossaicImageryLayer(Map map, bool isBaseLayer, OrientationType orientation, BDataLoader dataLoader, string layerName, string projection) : base(map)
        {
            IsBaselayer = isBaseLayer;
            LayerName = layerName;
        }

        public bool IsBaselayer { get; }
        /// <summary>The preferred base imagery, shown in the placeholder's label.</summary>
        public string Baselayer { get; set; }
        public string DateFilter { get; set; }

        /// <summary>
        /// A flat fill (opaque for the base layer, see-through for an overlay; in oblique view only
        /// over the loaded image's footprint), the 256-pixel tile grid and a label.
        /// </summary>
        internal override void Render(Graphics g)
        {
            RectangleF area = new RectangleF(0, 0, Map.Width, Map.Height);
            if (Map.View == ViewType.Oblique)
            {
                Bounds fp = Map.CurrentObliqueImage().Bounds;
                PointF ul = Map.ToScreen(fp.Left, fp.Top), lr = Map.ToScreen(fp.Right, fp.Bottom);
                area = RectangleF.FromLTRB(ul.X, ul.Y, lr.X, lr.Y);
            }
            Color fill = IsBaselayer ? (Map.View == ViewType.Oblique ? Color.SaddleBrown : Color.DarkOliveGreen)
                                     : Color.FromArgb(60, Color.FromArgb(LayerName.GetHashCode() | unchecked((int)0xFF000000)));
            using (var brush = new SolidBrush(fill)) g.FillRectangle(brush, area);
            double tile = 256 * Map.Resolution;
            Bounds ext = Map.Extent;
            using (var pen = new Pen(Color.FromArgb(90, Color.White)))
            {
                for (double x = Math.Floor((ext.Left + WorldHalf) / tile) * tile - WorldHalf; x <= ext.Right; x += tile)
                    g.DrawLine(pen, Map.ToScreen(x, ext.Top), Map.ToScreen(x, ext.Bottom));
                for (double y = Math.Floor((ext.Bottom + WorldHalf) / tile) * tile - WorldHalf; y <= ext.Top; y += tile)
                    g.DrawLine(pen, Map.ToScreen(ext.Left, y), Map.ToScreen(ext.Right, y));
            }
            string label = IsBaselayer ? ((Baselayer ?? "") + " " + (DateFilter ?? "")).Trim() : LayerName;
            if (label.Length > 0)
                g.DrawString(label, SystemFonts.DefaultFont, Brushes.White, area.X + 4, area.Y + 4);
        }
    }

    /// <summary>A local image placed by its world file (.jgw, .jpgw or .wld beside it) in the given projection.</summary>
    public class TiledRasterImageLayer : Layer
    {
        private readonly string _fileName;
        private readonly ProjectionOsr _projection;
        private Image _image;
        private XY[] _corners;

        public TiledRasterImageLayer(Map map, string fileName, ProjectionOsr projection) : base(map)
        {
            _fileName = fileName;
            _projection = projection;
            LayerName = Path.GetFileNameWithoutExtension(fileName);
        }

        public override void Invalidate()
        {
            _image?.Dispose();
            _image = null;
            base.Invalidate();
        }

        internal override void Render(Graphics g)
        {
            if (_image == null) Load();
            if (_corners == null) return;
            g.DrawImage(_image, _corners.Select(c => Map.ToScreen(c.X, c.Y)).ToArray());
        }

        private void Load()
        {
            using (Image file = Image.FromFile(_fileName)) _image = new Bitmap(file);
            _corners = null;
            string world = new[] { ".jgw", ".jpgw", ".wld" }.Select(e => Path.ChangeExtension(_fileName, e)).FirstOrDefault(File.Exists);
            if (world == null)
            {
                Map.Notify(EventType.Warning, "No world file for " + _fileName + "; the image is not placed.");
                return;
            }
            // A, D, B, E, C, F: x = A*col + B*row + C, y = D*col + E*row + F, (C, F) the centre of the upper-left pixel.
            double[] w = File.ReadAllLines(world).Where(l => l.Trim().Length > 0).Take(6)
                .Select(l => double.Parse(l.Trim(), CultureInfo.InvariantCulture)).ToArray();
            var converter = new ProjectionConverter(_projection, ProjectionOsr.SphericalMercator);
            XY At(double col, double row) => converter.Transform(w[0] * (col - 0.5) + w[2] * (row - 0.5) + w[4], w[1] * (col - 0.5) + w[3] * (row - 0.5) + w[5]);
            _corners = new[] { At(0, 0), At(_image.Width, 0), At(0, _image.Height) };
        }
    }

    public class VectorLayer : Layer
    {
        private readonly List<Feature> _features = new List<Feature>();

        /// <summary>isMeasurementLayer marks the map's own measurement layer, which is drawn above the others.</summary>
        public VectorLayer(Map map, bool isMeasurementLayer) : base(map)
        {
            IsMeasurementLayer = isMeasurementLayer;
        }

        internal bool IsMeasurementLayer { get; }

        // The layer's style, used for what a feature does not style itself.
        public List<Brush> Brushes { get; set; } = new List<Brush> { new SolidBrush(Color.FromArgb(80, Color.Yellow)) };
        public List<Pen> LinePens { get; set; } = new List<Pen> { new Pen(Color.Yellow, 2) };
        public List<Pen> PolygonPens { get; set; } = new List<Pen> { new Pen(Color.Yellow, 2) };
        public List<Symbol> Symbols { get; set; } = new List<Symbol>();
        public TextStyle TextStyle { get; set; } = new TextStyle();

        public int FeatureCount => _features.Count;

        public void AddFeature(Feature feature)
        {
            _features.Add(feature);
            Map.OnLayerChanged(this);
        }

        public void DeleteAllFeatures()
        {
            _features.Clear();
            Map.OnLayerChanged(this);
        }

        /// <summary>Fits the features to the view's current image. The stand-in's oblique images lie in the map plane (EPSG:3785), so the features keep their coordinates and are drawn again.</summary>
        public void TransformFeatures() => Map.Invalidate();

        internal override void Render(Graphics g)
        {
            foreach (Feature f in _features) Render(g, f, f.Geometry);
        }

        private void Render(Graphics g, Feature f, Geometry geometry)
        {
            switch (geometry)
            {
                case GeographicText t:
                    (f.TextStyle ?? TextStyle).Draw(g, t.Text, Map.ToScreen(t.X, t.Y));
                    break;
                case GPoint p:
                    DrawSymbols(g, f, p);
                    break;
                case MultiPoint mp:
                    foreach (GPoint p in mp.Points) DrawSymbols(g, f, p);
                    break;
                case LinearRing r:
                    using (var path = RingPath(r)) Outline(g, f.Pens ?? LinePens, path);
                    break;
                case LineString l when l.Points.Count > 1:
                    foreach (Pen pen in f.Pens ?? LinePens) g.DrawLines(pen, Screen(l.Points));
                    break;
                case Polygon poly:
                    using (var path = RingPath(new[] { poly.ExteriorRing }.Concat(poly.InteriorRings).ToArray()))
                    {
                        foreach (Brush b in f.Brushes ?? Brushes) g.FillPath(b, path);
                        Outline(g, f.Pens ?? PolygonPens, path);
                    }
                    break;
                case MultiLineString ml:
                    foreach (LineString l in ml.Lines) Render(g, f, l);
                    break;
                case MultiPolygon mpg:
                    foreach (Polygon p in mpg.Polygons) Render(g, f, p);
                    break;
                case GeometryCollection gc:
                    foreach (Geometry part in gc.Geometries) Render(g, f, part);
                    break;
            }
        }

        private void DrawSymbols(Graphics g, Feature f, GPoint p)
        {
            PointF at = Map.ToScreen(p.X, p.Y);
            List<Symbol> symbols = f.Symbols ?? Symbols;
            if (symbols.Count == 0)
            {
                // No symbol in either style: a plain round marker in the layer's line colour.
                Color c = LinePens.Count > 0 ? LinePens[0].Color : Color.Yellow;
                using (var brush = new SolidBrush(c)) g.FillEllipse(brush, at.X - 4, at.Y - 4, 8, 8);
            }
            foreach (Symbol s in symbols) s.Draw(g, at);
        }

        private static void Outline(Graphics g, List<Pen> pens, GraphicsPath path)
        {
            foreach (Pen pen in pens) g.DrawPath(pen, path);
        }

        private GraphicsPath RingPath(params LinearRing[] rings)
        {
            var path = new GraphicsPath(FillMode.Alternate);
            foreach (LinearRing r in rings.Where(r => r.Points.Count > 2))
                path.AddPolygon(Screen(r.Points));
            return path;
        }

        private PointF[] Screen(List<GPoint> points) => points.Select(p => Map.ToScreen(p.X, p.Y)).ToArray();
    }
}
