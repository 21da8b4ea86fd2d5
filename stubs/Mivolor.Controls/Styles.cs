// Stand-in for the imagery map engine Mivolor.Controls: drawing styles (point symbols, text style,
// cross-hair) and the feature, a geometry with optional styles of its own.
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using Mivolor.Controls.Geometries;

namespace Mivolor.Controls.Styles
{
    // The viewer imports this namespace; the stand-in keeps its styles in Mivolor.Controls.
    internal class StylesNamespace { }
}

namespace Mivolor.Controls.ZalsaBex
{
    // The viewer imports this namespace and uses nothing from it.
    internal class ZalsaBexNamespace { }
}

namespace Mivolor.Controls
{
    public class Feature
    {
        public Feature(Geometry geometry) : this(geometry, null, null, null, null) { }

        /// <summary>Any style left Nothing is taken from the layer.</summary>
        public Feature(Geometry geometry, List<Pen> pens, List<Brush> brushes, List<Symbol> symbols, TextStyle textStyle)
        {
            Geometry = geometry;
            Pens = pens;
            Brushes = brushes;
            Symbols = symbols;
            TextStyle = textStyle;
        }

        public Geometry Geometry { get; }
        public List<Pen> Pens { get; }
        public List<Brush> Brushes { get; }
        public List<Symbol> Symbols { get; }
        public TextStyle TextStyle { get; }
    }

    /// <summary>A point symbol: drawn at the point's screen position moved by Offset, turned by Rotation (degrees) and sized by Scale.</summary>
    public abstract class Symbol
    {
        public System.Drawing.Point Offset { get; set; }
        public int Rotation { get; set; }
        public double Scale { get; set; } = 1;

        internal void Draw(Graphics g, PointF at)
        {
            GraphicsState state = g.Save();
            g.TranslateTransform(at.X + Offset.X, at.Y + Offset.Y);
            g.RotateTransform(Rotation);
            g.ScaleTransform((float)Scale, (float)Scale);
            DrawAtOrigin(g);
            g.Restore(state);
        }

        protected abstract void DrawAtOrigin(Graphics g);
    }

    public class CharacterSymbol : Symbol
    {
        public char Character { get; set; }
        public Color Color { get; set; } = Color.Black;
        public Font Font { get; set; } = SystemFonts.DefaultFont;

        protected override void DrawAtOrigin(Graphics g)
        {
            using (var brush = new SolidBrush(Color))
            using (var format = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                g.DrawString(Character.ToString(), Font, brush, 0, 0, format);
        }
    }

    public class BitmapSymbol : Symbol
    {
        public BitmapSymbol(Bitmap image) : this(image, 0, 0) { }

        /// <summary>transparency runs from 0 (opaque) to 1 (invisible).</summary>
        public BitmapSymbol(Bitmap image, int rotation, double transparency)
        {
            Image = image;
            Rotation = rotation;
            Transparency = transparency;
        }

        public Bitmap Image { get; }
        public double Transparency { get; }

        protected override void DrawAtOrigin(Graphics g)
        {
            var matrix = new ColorMatrix { Matrix33 = (float)(1 - Transparency) };
            using (var attributes = new ImageAttributes())
            {
                attributes.SetColorMatrix(matrix);
                var dest = new Rectangle(-Image.Width / 2, -Image.Height / 2, Image.Width, Image.Height);
                g.DrawImage(Image, dest, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attributes);
            }
        }
    }

    public class SimpleSymbol : Symbol
    {
        public SimpleSymbol(SymbolIconType type, Size size, List<Pen> pens, List<Brush> brushes)
        {
            Type = type;
            Size = size;
            Pens = pens;
            Brushes = brushes;
        }

        public SymbolIconType Type { get; }
        public Size Size { get; }
        public List<Pen> Pens { get; }
        public List<Brush> Brushes { get; }

        protected override void DrawAtOrigin(Graphics g)
        {
            float w = Size.Width / 2f, h = Size.Height / 2f;
            using (var path = new GraphicsPath())
            {
                switch (Type)
                {
                    case SymbolIconType.Square:
                        path.AddRectangle(new RectangleF(-w, -h, 2 * w, 2 * h));
                        break;
                    case SymbolIconType.Triangle:
                        path.AddPolygon(new[] { new PointF(0, -h), new PointF(w, h), new PointF(-w, h) });
                        break;
                    case SymbolIconType.Diamond:
                        path.AddPolygon(new[] { new PointF(0, -h), new PointF(w, 0), new PointF(0, h), new PointF(-w, 0) });
                        break;
                    case SymbolIconType.Cross:
                        path.AddLine(-w, 0, w, 0);
                        path.StartFigure();
                        path.AddLine(0, -h, 0, h);
                        break;
                    default:
                        path.AddEllipse(-w, -h, 2 * w, 2 * h);
                        break;
                }
                if (Type != SymbolIconType.Cross && Brushes != null)
                    foreach (Brush b in Brushes) g.FillPath(b, path);
                if (Pens != null)
                    foreach (Pen p in Pens) g.DrawPath(p, path);
            }
        }
    }

    public class TextStyle
    {
        public TextStyle() : this(new Font("Arial", 9), Color.Black, new Pen(Color.White, 2)) { }

        public TextStyle(Font font, Color fontColor, Pen haloPen)
        {
            Font = font;
            FontColor = fontColor;
            HaloPen = haloPen;
        }

        public Font Font { get; }
        public Color FontColor { get; }
        /// <summary>The outline drawn round the letters so the text stays readable on imagery.</summary>
        public Pen HaloPen { get; }

        internal void Draw(Graphics g, string text, PointF at)
        {
            using (var path = new GraphicsPath())
            using (var brush = new SolidBrush(FontColor))
            {
                float emSize = g.DpiY * Font.SizeInPoints / 72;
                path.AddString(text ?? "", Font.FontFamily, (int)Font.Style, emSize, at, StringFormat.GenericDefault);
                if (HaloPen != null) g.DrawPath(HaloPen, path);
                g.FillPath(brush, path);
            }
        }
    }

    public class CrossHairStyle
    {
        public CrossHairStyle(bool visible, Color color, CrossHairSymbol symbol)
        {
            Visible = visible;
            Color = color;
        }

        public bool Visible { get; }
        public Color Color { get; }
    }
}
