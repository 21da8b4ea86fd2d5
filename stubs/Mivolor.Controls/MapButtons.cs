// Stand-in for the imagery map engine Mivolor.Controls: the map buttons (tools added with
// Map.AddControl). While a button is Pressed, clicks on the map build its geometry; when the
// geometry is complete it goes onto the button's VectorLayer and the button raises its event with the
// value worked out from the clicks. Point, elevation and eraser take one click, bearing and height two;
// lengths, areas, lines and polygons take clicks until a double click ends them (2 or 3 points at least).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using Mivolor.Controls.Geometries;
using GPoint = Mivolor.Controls.Geometries.Point;

namespace Mivolor.Controls
{
    public abstract class MapButton
    {
        private bool _pressed;

        protected MapButton(Map map)
        {
            Map = map;
            VectorLayer = map.GetDefaultMeasurementsLayer();
        }

        public Map Map { get; }

        /// <summary>Where the finished geometry goes; the map's measurement layer unless set otherwise.</summary>
        public VectorLayer VectorLayer { get; set; }

        /// <summary>Releasing the button drops a half-built measurement.</summary>
        public virtual bool Pressed
        {
            get => _pressed;
            set
            {
                _pressed = value;
                if (!value) InvalidateCurrentOperation();
            }
        }

        /// <summary>The clicks of the measurement being built, in EPSG:3785 metres.</summary>
        internal List<XY> Clicks { get; } = new List<XY>();

        /// <summary>Clicks that complete the operation; 0 when a double click ends it.</summary>
        protected abstract int ClicksNeeded { get; }

        /// <summary>For double-click tools: the fewest points a finished geometry has.</summary>
        protected virtual int MinimumPoints => 2;

        /// <summary>Drops the half-built measurement.</summary>
        public void InvalidateCurrentOperation()
        {
            Clicks.Clear();
            Map.Invalidate();
        }

        internal virtual void Abort() => InvalidateCurrentOperation();

        internal void OnMapClick(XY at)
        {
            Clicks.Add(at);
            if (Clicks.Count == ClicksNeeded) Finish();
            Map.Invalidate();
        }

        internal void OnMapDoubleClick()
        {
            if (ClicksNeeded != 0) return;
            if (Clicks.Count >= MinimumPoints) Finish();
            else InvalidateCurrentOperation();
        }

        private void Finish()
        {
            List<XY> clicks = Clicks.ToList();
            Clicks.Clear();
            Complete(clicks);
        }

        protected abstract void Complete(List<XY> clicks);

        protected void AddFeature(Geometry geometry) => VectorLayer?.AddFeature(new Feature(geometry));

        protected static List<GPoint> Points(List<XY> clicks) => clicks.Select(c => new GPoint(c.X, c.Y)).ToList();

        /// <summary>The half-built geometry, drawn dashed up to the mouse.</summary>
        internal void DrawPending(Graphics g)
        {
            if (Clicks.Count == 0) return;
            IEnumerable<XY> pts = Map.Hover == null ? Clicks : Clicks.Concat(new[] { Map.Hover });
            PointF[] screen = pts.Select(p => Map.ToScreen(p.X, p.Y)).ToArray();
            using (var pen = new Pen(Color.Yellow, 2) { DashStyle = DashStyle.Dash })
            {
                if (screen.Length > 1) g.DrawLines(pen, screen);
                g.DrawEllipse(pen, screen[0].X - 3, screen[0].Y - 3, 6, 6);
            }
        }
    }

    /// <summary>A measuring button: its value is always metric (metres, m², degrees); the viewer converts it for display.</summary>
    public abstract class MeasureMapButton : MapButton
    {
        private const double EarthRadius = 6378137;

        protected MeasureMapButton(Map map) : base(map) { }

        /// <summary>Kept for the caller; the stand-in's values do not depend on it.</summary>
        public SystemOfUnits SystemOfUnits { get; set; }

        /// <summary>Latitude in radians of an EPSG:3785 northing.</summary>
        protected static double Latitude(double y) => 2 * Math.Atan(Math.Exp(y / EarthRadius)) - Math.PI / 2;

        /// <summary>Ground metres between two EPSG:3785 points: the great circle on the projection's sphere.</summary>
        protected static double GroundDistance(XY a, XY b)
        {
            double lat1 = Latitude(a.Y), lat2 = Latitude(b.Y), dLon = (b.X - a.X) / EarthRadius;
            double h = Math.Pow(Math.Sin((lat2 - lat1) / 2), 2) + Math.Cos(lat1) * Math.Cos(lat2) * Math.Pow(Math.Sin(dLon / 2), 2);
            return 2 * EarthRadius * Math.Asin(Math.Min(1, Math.Sqrt(h)));
        }

        /// <summary>Ground square metres: the EPSG:3785 area scaled by cos² of the polygon's mean latitude.</summary>
        protected static double GroundArea(List<XY> ring)
        {
            double twice = 0;
            for (int i = 0; i < ring.Count; i++)
            {
                XY p = ring[i], q = ring[(i + 1) % ring.Count];
                twice += p.X * q.Y - q.X * p.Y;
            }
            double k = Math.Cos(Latitude(ring.Average(p => p.Y)));
            return Math.Abs(twice) / 2 * k * k;
        }
    }

    /// <summary>One click: a point on the layer and DrawPointEvent with it; Escape raises DrawPointEvent with Nothing.</summary>
    public class DrawPointMapButton : MapButton
    {
        public DrawPointMapButton(Map map) : base(map) { }

        public event EventHandler<DrawPointEventArgs> DrawPointEvent;

        protected override int ClicksNeeded => 1;

        protected override void Complete(List<XY> clicks)
        {
            var point = new GPoint(clicks[0].X, clicks[0].Y);
            AddFeature(point);
            DrawPointEvent?.Invoke(this, new DrawPointEventArgs(point));
        }

        internal override void Abort()
        {
            base.Abort();
            DrawPointEvent?.Invoke(this, new DrawPointEventArgs(null));
        }
    }

    /// <summary>Clicks until a double click: a line on the layer.</summary>
    public class DrawLineStringMapButton : MapButton
    {
        public DrawLineStringMapButton(Map map) : base(map) { }

        protected override int ClicksNeeded => 0;

        protected override void Complete(List<XY> clicks) => AddFeature(new LineString(Points(clicks)));
    }

    /// <summary>Clicks until a double click (three points at least): a polygon on the layer.</summary>
    public class DrawPolygonMapButton : MapButton
    {
        public DrawPolygonMapButton(Map map) : base(map) { }

        protected override int ClicksNeeded => 0;
        protected override int MinimumPoints => 3;

        protected override void Complete(List<XY> clicks) => AddFeature(new Polygon(new LinearRing(Points(clicks))));
    }

    /// <summary>Pressing it, and each click while it is pressed, deletes every feature of its layer.</summary>
    public class LayerEraserMapButton : MapButton
    {
        public LayerEraserMapButton(Map map) : base(map) { }

        public override bool Pressed
        {
            get => base.Pressed;
            set
            {
                base.Pressed = value;
                if (value) VectorLayer?.DeleteAllFeatures();
            }
        }

        protected override int ClicksNeeded => 1;

        protected override void Complete(List<XY> clicks) => VectorLayer?.DeleteAllFeatures();
    }

    /// <summary>Clicks until a double click: the line's ground length.</summary>
    public class LengthMapButton : MeasureMapButton
    {
        public LengthMapButton(Map map) : base(map) { }

        public event EventHandler<SingleValueMeasuredEventArgs> OnLengthMeasured;

        protected override int ClicksNeeded => 0;

        protected override void Complete(List<XY> clicks)
        {
            AddFeature(new LineString(Points(clicks)));
            double metres = 0;
            for (int i = 1; i < clicks.Count; i++) metres += GroundDistance(clicks[i - 1], clicks[i]);
            OnLengthMeasured?.Invoke(this, new SingleValueMeasuredEventArgs(metres));
        }
    }

    /// <summary>Clicks until a double click (three points at least): the polygon's ground area.</summary>
    public class AreaMapButton : MeasureMapButton
    {
        public AreaMapButton(Map map) : base(map) { }

        public event EventHandler<SingleValueMeasuredEventArgs> OnAreaMeasured;

        protected override int ClicksNeeded => 0;
        protected override int MinimumPoints => 3;

        protected override void Complete(List<XY> clicks)
        {
            AddFeature(new Polygon(new LinearRing(Points(clicks))));
            OnAreaMeasured?.Invoke(this, new SingleValueMeasuredEventArgs(GroundArea(clicks)));
        }
    }

    /// <summary>Two clicks: the bearing from the first to the second, degrees clockwise from north (0 to 360).</summary>
    public class BearingMapButton : MeasureMapButton
    {
        public BearingMapButton(Map map) : base(map) { }

        public event EventHandler<SingleValueMeasuredEventArgs> OnBearingMeasured;

        protected override int ClicksNeeded => 2;

        protected override void Complete(List<XY> clicks)
        {
            AddFeature(new LineString(Points(clicks)));
            double degrees = Math.Atan2(clicks[1].X - clicks[0].X, clicks[1].Y - clicks[0].Y) * 180 / Math.PI;
            OnBearingMeasured?.Invoke(this, new SingleValueMeasuredEventArgs((degrees + 360) % 360));
        }
    }

    /// <summary>
    /// Two clicks on an oblique view, foot then top of an object: its height. The stand-in camera is
    /// tilted 45 degrees, so a top h metres up shows h·tan(45°) ground metres further along the look
    /// direction (the orientation) than its foot. In other views nothing is measured.
    /// </summary>
    public class HeightMapButton : MeasureMapButton
    {
        public HeightMapButton(Map map) : base(map) { }

        public event EventHandler<SingleValueMeasuredEventArgs> HeightMeasured;

        protected override int ClicksNeeded => 2;

        protected override void Complete(List<XY> clicks)
        {
            if (Map.View != ViewType.Oblique)
            {
                Map.Notify(EventType.Warning, "Heights are measured on an oblique view.");
                return;
            }
            AddFeature(new LineString(Points(clicks)));
            double look = ((int)Map.Orientation % 4) * Math.PI / 2;   // NORTH 0, EAST 90, SOUTH 180, WEST 270 degrees
            double along = (clicks[1].X - clicks[0].X) * Math.Sin(look) + (clicks[1].Y - clicks[0].Y) * Math.Cos(look);
            double ground = along * Math.Cos(Latitude((clicks[0].Y + clicks[1].Y) / 2));
            HeightMeasured?.Invoke(this, new SingleValueMeasuredEventArgs(ground / Math.Tan(Map.CameraTiltDegrees * Math.PI / 180)));
        }
    }

    /// <summary>One click: the terrain height there. The stand-in terrain is flat at 0 m.</summary>
    public class ElevationMapButton : MeasureMapButton
    {
        private const double TerrainHeight = 0;

        public ElevationMapButton(Map map) : base(map) { }

        public event EventHandler<SingleValueMeasuredEventArgs> ElevationMeasured;

        protected override int ClicksNeeded => 1;

        protected override void Complete(List<XY> clicks)
        {
            AddFeature(new GPoint(clicks[0].X, clicks[0].Y));
            ElevationMeasured?.Invoke(this, new SingleValueMeasuredEventArgs(TerrainHeight));
        }
    }
}
