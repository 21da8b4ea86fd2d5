// Stand-in for the imagery map engine Mivolor.Controls: the map control. It holds the view state
// (centre in EPSG:3785 metres, zoom, view, orientation, date filter), works out the extent from centre,
// zoom and size, moves on ConfigureMap/PanTo/zoom/mouse drags, raises the events the viewer handles,
// keeps the layers and map buttons and draws them (on screen and into a bitmap with the same code).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using BSDKW;
using Mivolor.Controls.Projections;

namespace Mivolor.Controls
{
    public class Map : UserControl
    {
        /// <summary>EPSG:3785 metres per pixel at zoom 0; each zoom level halves it.</summary>
        private const double ZoomZeroResolution = 156543.03392804097;
        private const int MinOrthoZoom = 1, MaxOrthoZoom = 21, MinObliqueZoom = 15, MaxObliqueZoom = 21;

        // The stand-in oblique camera: images of this size, each covering one cell of a grid in
        // EPSG:3785 metres, taken looking along the orientation with the camera tilted 45 degrees.
        internal const int ObliqueImageWidth = 4008, ObliqueImageHeight = 3672;
        internal const double ObliqueImagePixel = 0.15;
        internal const double CameraTiltDegrees = 45;

        private static int _instances;

        private readonly int _instance = ++_instances;
        private readonly List<Layer> _layers = new List<Layer>();
        private readonly List<MapButton> _buttons = new List<MapButton>();
        private readonly CrossHairStyle _crossHair;
        private readonly bool _isBlocked;
        private readonly bool _isDisplayNorth;
        private VectorLayer _measurements;
        private double _cx, _cy;
        private int _zoom = 15;
        private ViewType _view;
        private OrientationType _orientation = OrientationType.NORTH;
        private string _dateFilter;
        private string _obliqueId;
        private System.Drawing.Point _dragFrom;
        private bool _mouseDown, _dragged;

        public Map(BDataLoader dataLoader, MapSnapshot snapshot)
        {
            DataLoader = dataLoader;
            _view = snapshot.MapViewType;
            _dateFilter = snapshot.DateFilter;
            _crossHair = snapshot.CrossHairStyle;
            _isBlocked = snapshot.IsBlocked;
            _isDisplayNorth = snapshot.IsDisplayNorth;
            if (dataLoader != null)
            {
                XY start = LonLatToMercator(dataLoader.DefaultLongitude, dataLoader.DefaultLatitude);
                _cx = start.X;
                _cy = start.Y;
            }
            DoubleBuffered = true;
            ResizeRedraw = true;
        }

        public event EventHandler<ZoomEventArgs> ZoomChanged;
        public event EventHandler<ZoomEventArgs> MinimumOrthoZoomChanged;
        public event EventHandler<ZoomEventArgs> MaximumOrthoZoomChanged;
        public event EventHandler<ZoomEventArgs> MinimumObliqueZoomChanged;
        public event EventHandler<ZoomEventArgs> MaximumObliqueZoomChanged;
        public event EventHandler<ViewEventArgs> ViewChanged;
        public event EventHandler<OrientationEventArgs> OrientationChanged;
        public event EventHandler<ExtentEventArgs> ExtentChanged;
        public event EventHandler<ObliqueEventArgs> ObliqueLoaded;
        public event EventHandler<MapMouseEventArgs> MapClick;
        public event EventHandler<MapMouseEventArgs> MapDoubleClick;
        public event EventHandler<MapMouseEventArgs> MapMove;
        public event EventHandler<LayerEventArgs> PreAddedLayer;
        public event EventHandler<LayerEventArgs> AddedLayer;
        public event EventHandler<LayerEventArgs> RemovedLayer;
        public event EventHandler<LayerEventArgs> ChangedLayer;
#pragma warning disable CS0067 // The stand-in's projection (always EPSG:3785), grid style and "intelligent" mode never change.
        public event EventHandler IsIntelligentChanged;
        public event EventHandler<ProjectionEventArgs> ProjectionChanged;
        public event EventHandler<GridStyleEventArgs> GridStyleChanged;
#pragma warning restore CS0067

        public BDataLoader DataLoader { get; }

        /// <summary>Called with (map instance number, severity, text) for what the map logs.</summary>
        public NotifyEventDelegate NotifyEvent { get; set; }

        public ViewType View => _view;
        public OrientationType Orientation => _orientation;

        /// <summary>The centre in EPSG:3785 metres.</summary>
        public XY WorldPoint => new XY(_cx, _cy);

        /// <summary>Capture-year filter for the imagery; an oblique image's date follows it.</summary>
        public string DateFilter
        {
            get => _dateFilter;
            set
            {
                _dateFilter = value;
                ViewStateChanged();
            }
        }

        /// <summary>The zoom level, kept within the current view's limits; EPSG:3785 metres per pixel = 156543.03392804097 / 2^zoom.</summary>
        public int OrthoZoom
        {
            get => _zoom;
            set
            {
                int zoom = ClampZoom(value);
                if (zoom == _zoom) return;
                _zoom = zoom;
                ZoomChanged?.Invoke(this, new ZoomEventArgs(_zoom));
                ViewStateChanged();
            }
        }

        internal double Resolution => ZoomZeroResolution / Math.Pow(2, _zoom);

        /// <summary>What the control shows, in EPSG:3785 metres.</summary>
        public Bounds Extent => new Bounds(_cx - Width / 2.0 * Resolution, _cy + Height / 2.0 * Resolution,
                                           _cx + Width / 2.0 * Resolution, _cy - Height / 2.0 * Resolution);

        public new Bounds Bounds => Extent;

        /// <summary>Sets view, orientation, zoom and centre at once; the zoom limits are reported with it.</summary>
        public void ConfigureMap(ViewType view, OrientationType orientation, int zoom, XY worldPoint, bool animate)
        {
            bool viewChanged = view != _view, orientationChanged = orientation != _orientation;
            _view = view;
            _orientation = orientation;
            if (worldPoint != null)
            {
                _cx = worldPoint.X;
                _cy = worldPoint.Y;
            }
            int oldZoom = _zoom;
            _zoom = ClampZoom(zoom);
            Notify(EventType.Information, $"ConfigureMap {_view} {_orientation} zoom {_zoom}");
            MinimumOrthoZoomChanged?.Invoke(this, new ZoomEventArgs(MinOrthoZoom));
            MaximumOrthoZoomChanged?.Invoke(this, new ZoomEventArgs(MaxOrthoZoom));
            MinimumObliqueZoomChanged?.Invoke(this, new ZoomEventArgs(MinObliqueZoom));
            MaximumObliqueZoomChanged?.Invoke(this, new ZoomEventArgs(MaxObliqueZoom));
            if (viewChanged) ViewChanged?.Invoke(this, new ViewEventArgs(_view));
            if (orientationChanged) OrientationChanged?.Invoke(this, new OrientationEventArgs(_orientation));
            if (_zoom != oldZoom) ZoomChanged?.Invoke(this, new ZoomEventArgs(_zoom));
            ViewStateChanged();
        }

        /// <summary>Centres the map on (x, y) in EPSG:3785 metres.</summary>
        public void PanTo(double x, double y)
        {
            _cx = x;
            _cy = y;
            ViewStateChanged();
        }

        public void PanToLatLon(double lon, double lat)
        {
            XY xy = LonLatToMercator(lon, lat);
            PanTo(xy.X, xy.Y);
        }

        public void AddOverlay(Layer layer)
        {
            if (_layers.Contains(layer)) return;
            PreAddedLayer?.Invoke(this, new LayerEventArgs(layer));
            _layers.Add(layer);
            Notify(EventType.Information, "Layer added: " + layer.LayerName);
            AddedLayer?.Invoke(this, new LayerEventArgs(layer));
            Invalidate();
        }

        public void RemoveOverlay(Layer layer)
        {
            if (!_layers.Remove(layer)) return;
            Notify(EventType.Information, "Layer removed: " + layer.LayerName);
            RemovedLayer?.Invoke(this, new LayerEventArgs(layer));
            Invalidate();
        }

        public void RemoveAllOverlays()
        {
            foreach (Layer layer in _layers.ToArray()) RemoveOverlay(layer);
        }

        public Layer GetLayer(int index) => _layers[index];

        public int GetLayerCount() => _layers.Count;

        /// <summary>The "Measurements" layer LoadControlsSet(HandMeasurementsSet) made; Nothing before that.</summary>
        public VectorLayer GetDefaultMeasurementsLayer() => _measurements;

        /// <summary>HandMeasurementsSet readies the map for the hand measuring buttons: it adds the "Measurements" layer.</summary>
        public void LoadControlsSet(MapControls controlsSet)
        {
            if (controlsSet != MapControls.HandMeasurementsSet || _measurements != null) return;
            _measurements = new VectorLayer(this, true) { LayerName = "Measurements" };
            AddOverlay(_measurements);
        }

        /// <summary>Registers a map button; while it is Pressed it receives the clicks on the map.</summary>
        public void AddControl(MapButton button)
        {
            if (!_buttons.Contains(button)) _buttons.Add(button);
        }

        /// <summary>Reloads every layer and redraws.</summary>
        public void RefreshMap()
        {
            foreach (Layer layer in _layers) layer.Invalidate();
            Invalidate();
        }

        public void OnRepaintEvent()
        {
            Invalidate();
        }

        /// <summary>Renders what the map shows into a new bitmap of the control's size; showSprites adds the cross-hair, the north arrow and half-built measurements.</summary>
        public Bitmap ExportMapToBitmap(bool showSprites)
        {
            var bitmap = new Bitmap(Math.Max(1, Width), Math.Max(1, Height));
            using (Graphics g = Graphics.FromImage(bitmap)) Render(g, showSprites);
            return bitmap;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Render(e.Graphics, true);
        }

        private void Render(Graphics g, bool showSprites)
        {
            g.SmoothingMode = SmoothingMode.AntiAlias;
            g.Clear(BackColor);
            // The measurement layer is drawn last so measurements stay on top of imagery and overlays.
            foreach (Layer layer in _layers.Where(l => l.Enabled).OrderBy(l => l is VectorLayer v && v.IsMeasurementLayer).ToList())
            {
                try
                {
                    layer.Render(g);
                }
                catch (Exception ex)
                {
                    Notify(EventType.Error, "Drawing layer " + layer.LayerName + " failed: " + ex.Message);
                }
            }
            if (!showSprites) return;
            foreach (MapButton button in _buttons.Where(b => b.Pressed)) button.DrawPending(g);
            if (_crossHair != null && _crossHair.Visible)
                using (var pen = new Pen(_crossHair.Color, 2)) g.DrawRectangle(pen, Width / 2 - 8, Height / 2 - 8, 16, 16);
            if (_isDisplayNorth)
            {
                g.FillPolygon(Brushes.White, new[] { new PointF(Width - 20, 10), new PointF(Width - 26, 26), new PointF(Width - 14, 26) });
                g.DrawString("N", SystemFonts.DefaultFont, Brushes.White, Width - 26, 28);
            }
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            ViewStateChanged();
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            _mouseDown = e.Button == MouseButtons.Left;
            _dragged = false;
            _dragFrom = e.Location;
        }

        /// <summary>Dragging with the left button moves the map (unless the snapshot blocked it); every move raises MapMove.</summary>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (_mouseDown && !_isBlocked && (_dragged || Math.Abs(e.X - _dragFrom.X) + Math.Abs(e.Y - _dragFrom.Y) > 3))
            {
                _dragged = true;
                _cx -= (e.X - _dragFrom.X) * Resolution;
                _cy += (e.Y - _dragFrom.Y) * Resolution;
                _dragFrom = e.Location;
                ViewStateChanged();
            }
            Hover = ToMap(e.X, e.Y);
            MapMove?.Invoke(this, new MapMouseEventArgs(Hover));
            if (_buttons.Any(b => b.Pressed && b.Clicks.Count > 0)) Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            _mouseDown = false;
        }

        /// <summary>A left click that did not drag raises MapClick and goes to the pressed buttons.</summary>
        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (_dragged || e.Button != MouseButtons.Left) return;
            XY at = ToMap(e.X, e.Y);
            MapClick?.Invoke(this, new MapMouseEventArgs(at));
            foreach (MapButton button in _buttons.Where(b => b.Pressed).ToList()) button.OnMapClick(at);
        }

        /// <summary>The second click of a double click: raises MapDoubleClick and finishes the pressed buttons' lines and polygons.</summary>
        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (e.Button != MouseButtons.Left) return;
            XY at = ToMap(e.X, e.Y);
            MapDoubleClick?.Invoke(this, new MapMouseEventArgs(at));
            foreach (MapButton button in _buttons.Where(b => b.Pressed).ToList()) button.OnMapDoubleClick();
        }

        /// <summary>Escape aborts what the pressed buttons have half built.</summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Escape)
                foreach (MapButton button in _buttons.Where(b => b.Pressed).ToList()) button.Abort();
        }

        /// <summary>The last mouse position in map coordinates.</summary>
        internal XY Hover { get; private set; }

        internal PointF ToScreen(double x, double y) =>
            new PointF((float)(Width / 2.0 + (x - _cx) / Resolution), (float)(Height / 2.0 - (y - _cy) / Resolution));

        internal XY ToMap(double px, double py) =>
            new XY(_cx + (px - Width / 2.0) * Resolution, _cy - (py - Height / 2.0) * Resolution);

        /// <summary>The oblique image under the centre: its id ends with the capture date as yymmdd (the DateFilter's year, else 2015; 1 June).</summary>
        internal DiscreteImageInfo CurrentObliqueImage()
        {
            double w = ObliqueImageWidth * ObliqueImagePixel, h = ObliqueImageHeight * ObliqueImagePixel;
            long col = (long)Math.Floor(_cx / w), row = (long)Math.Floor(_cy / h);
            int year = int.TryParse(_dateFilter?.Trim(), out int y) && y >= 2000 && y < 2100 ? y : 2015;
            string id = $"{"NESWU"[(int)_orientation]}{col}_{row}_{year % 100:00}0601";
            return new DiscreteImageInfo(id, new Size(ObliqueImageWidth, ObliqueImageHeight), new Bounds(col * w, (row + 1) * h, (col + 1) * w, row * h));
        }

        internal void OnLayerChanged(Layer layer)
        {
            if (_layers.Contains(layer)) ChangedLayer?.Invoke(this, new LayerEventArgs(layer));
            Invalidate();
        }

        internal void Notify(EventType eventType, string message)
        {
            NotifyEvent?.Invoke(_instance, eventType, message);
        }

        /// <summary>After any move: in oblique view a newly covered image raises ObliqueLoaded, then ExtentChanged reports the view.</summary>
        private void ViewStateChanged()
        {
            if (_view == ViewType.Oblique)
            {
                DiscreteImageInfo image = CurrentObliqueImage();
                if (image.ObliqueID != _obliqueId)
                {
                    _obliqueId = image.ObliqueID;
                    Notify(EventType.Information, "Oblique loaded: " + _obliqueId);
                    ObliqueLoaded?.Invoke(this, new ObliqueEventArgs(image));
                }
            }
            else
            {
                _obliqueId = null;
            }
            ExtentChanged?.Invoke(this, new ExtentEventArgs(Extent, WorldPoint));
            Invalidate();
        }

        private int ClampZoom(int zoom) =>
            _view == ViewType.Oblique ? Math.Max(MinObliqueZoom, Math.Min(MaxObliqueZoom, zoom))
                                      : Math.Max(MinOrthoZoom, Math.Min(MaxOrthoZoom, zoom));

        private static XY LonLatToMercator(double lon, double lat) =>
            new ProjectionConverter(ProjectionOsr.Wgs84, ProjectionOsr.SphericalMercator).Transform(lon, lat);
    }
}
