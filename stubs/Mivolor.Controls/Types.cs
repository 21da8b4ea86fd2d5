// Stand-in for the imagery map engine Mivolor.Controls: the small shared types (enums, coordinate
// pair, rectangle, event arguments, delegates, the map's start-up snapshot).
using System;
using Mivolor.Controls.Geometries;

namespace Mivolor.Controls
{
    // Two spellings name each view kind. Declaration order matters: with these ties the runtime's
    // name lookup (sorted values, binary search) makes ToString give Ortho and Oblique.
    public enum ViewType
    {
        Map = 0,
        Ortho = 0,
        Tile = 0,
        Oblique = 1,
    }

    /// <summary>The view kinds as the host names them, in ViewType's order (GetViewType casts one to the other).</summary>
    public static class View
    {
        public enum Types
        {
            MOSAIC = 0,
            DISCRETE = 1,
        }
    }

    // The direction the camera looks. The order of the aliases is chosen so that ToString gives the
    // upper-case names the viewer turns into mode strings (NORTH, EAST, SOUTH, WEST, UNOBLIQUED).
    public enum OrientationType
    {
        NORTH = 0,
        Normal = 0,
        EAST = 1,
        EastOriented = 1,
        SouthOriented = 2,
        SOUTH = 2,
        WEST = 3,
        WestOriented = 3,
        UNOBLIQUED = 4,
        Bright_Normal = 4,
        Portrait = 4,
    }

    public enum SystemOfUnits
    {
        MetricSystem,
        ImperialSystem,
    }

    public enum EventType
    {
        Information,
        Warning,
        Error,
        Test,
    }

    public enum MapControls
    {
        HandMeasurementsSet,
    }

    public enum CrossHairSymbol
    {
        OpenSquare,
    }

    public enum SymbolIconType
    {
        Circle,
        Square,
        Triangle,
        Diamond,
        Cross,
    }

    public delegate void NotifyEventDelegate(int mapInstance, EventType eventType, string message);

    public delegate void PointMeasuredEventHandler(object sender, PointMeasuredEventArgs e);

    public class XY
    {
        public XY(double x, double y)
        {
            X = x;
            Y = y;
        }

        public double X { get; }
        public double Y { get; }
    }

    /// <summary>A rectangle in map units (EPSG:3785 metres); Top is the larger Y.</summary>
    public class Bounds
    {
        public Bounds(double left, double top, double right, double bottom)
        {
            Left = left;
            Top = top;
            Right = right;
            Bottom = bottom;
        }

        public double Left { get; }
        public double Top { get; }
        public double Right { get; }
        public double Bottom { get; }
        public double Width => Right - Left;
    }

    public class MapSnapshot
    {
        public CrossHairStyle CrossHairStyle { get; set; }
        public string DateFilter { get; set; }
        public bool IsBlocked { get; set; }
        public bool IsDisplayNorth { get; set; }
        public ViewType MapViewType { get; set; }
    }

    public class DiscreteImageInfo
    {
        internal DiscreteImageInfo(string obliqueId, System.Drawing.Size size, Bounds bounds)
        {
            ObliqueID = obliqueId;
            Size = size;
            Bounds = bounds;
        }

        public string ObliqueID { get; }
        /// <summary>The image size in pixels.</summary>
        public System.Drawing.Size Size { get; }
        /// <summary>The ground footprint in EPSG:3785 metres.</summary>
        public Bounds Bounds { get; }
    }

    public class ZoomEventArgs : EventArgs
    {
        internal ZoomEventArgs(int zoom) { Zoom = zoom; }
        public int Zoom { get; }
    }

    public class ViewEventArgs : EventArgs
    {
        internal ViewEventArgs(ViewType view) { View = view; }
        public ViewType View { get; }
    }

    public class OrientationEventArgs : EventArgs
    {
        internal OrientationEventArgs(OrientationType orientation) { Orientation = orientation; }
        public OrientationType Orientation { get; }
    }

    public class ProjectionEventArgs : EventArgs
    {
        internal ProjectionEventArgs(ProjectionOsr projection) { Projection = projection; }
        public ProjectionOsr Projection { get; }
    }

    public class GridStyleEventArgs : EventArgs
    {
        internal GridStyleEventArgs(object gridStyle) { GridStyle = gridStyle; }
        public object GridStyle { get; }
    }

    public class LayerEventArgs : EventArgs
    {
        internal LayerEventArgs(Layer layer) { Layer = layer; }
        public Layer Layer { get; }
    }

    /// <summary>A mouse position in map coordinates (EPSG:3785 metres).</summary>
    public class MapMouseEventArgs : EventArgs
    {
        internal MapMouseEventArgs(XY xy) { X = xy.X; Y = xy.Y; }
        public double X { get; }
        public double Y { get; }
    }

    /// <summary>The visible extent: the four screen corners and the centre in EPSG:3785 metres.</summary>
    public class ExtentEventArgs : EventArgs
    {
        internal ExtentEventArgs(Bounds b, XY center)
        {
            CenterXY = center;
            UpperLeftXY = new XY(b.Left, b.Top);
            UpperRightXY = new XY(b.Right, b.Top);
            LowerLeftXY = new XY(b.Left, b.Bottom);
            LowerRightXY = new XY(b.Right, b.Bottom);
        }

        public XY CenterXY { get; }
        public XY UpperLeftXY { get; }
        public XY UpperRightXY { get; }
        public XY LowerLeftXY { get; }
        public XY LowerRightXY { get; }
    }

    public class ObliqueEventArgs : EventArgs
    {
        internal ObliqueEventArgs(DiscreteImageInfo info) { DiscreteImageInfo = info; }
        public DiscreteImageInfo DiscreteImageInfo { get; }
    }

    public class SingleValueMeasuredEventArgs : EventArgs
    {
        internal SingleValueMeasuredEventArgs(double measure) { Measure = measure; }
        public double Measure { get; }
    }

    public class DrawPointEventArgs : EventArgs
    {
        internal DrawPointEventArgs(Point point) { Point = point; }
        /// <summary>Nothing when the user aborted the drawing (Escape).</summary>
        public Point Point { get; }
    }

    public class PointMeasuredEventArgs : EventArgs
    {
        public PointMeasuredEventArgs(double x, double y, Map map)
        {
            X = x;
            Y = y;
        }

        public double X { get; }
        public double Y { get; }
    }
}
