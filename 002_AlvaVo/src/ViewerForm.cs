/*
 * Wraps one MivolorViewer for callers that ask for values rather than listen for events. Most
 * methods pass straight through to the viewer. The viewer's events are caught into fields that
 * getters return later: the last selected point, the last measurement and its field, the oblique
 * id per view, the main view's centre, a changed-extent flag per view and the overlays permission.
 * The per-view arrays hold slots 0 to 5, but GetLayout counts only views 1 to 5. The form survives
 * a user close, so these fields keep their values between showings.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Mivolor20;

namespace AlvaVo
{
    /// <summary>
    /// The one viewer window the Controller opens: a Form filled by one MivolorViewer. Calls go
    /// to the viewer; what the viewer only reports through its events is kept here from them.
    /// </summary>
    public class ViewerForm : Form
    {
        // Layout names by the number of active views, as the viewer's LayoutChanged names them.
        private static readonly string[] Layouts = { "", "Mono", "Dual", "Tri", "Tetra", "Penta" };

        /// <summary>
        /// Docked to fill, so the viewer covers the whole client area and resizes with the form.
        /// </summary>
        private readonly MivolorViewer _viewer = new MivolorViewer { Dock = DockStyle.Fill };
        /// <summary>
        /// Each slot stays "" until ObliqueLoaded reports an image for that view, then holds the
        /// last id reported.
        /// </summary>
        private readonly string[] _obliqueNames = { "", "", "", "", "", "" };
        /// <summary>
        /// Set by ExtentChanged and cleared only by GetExtentChanged.
        /// </summary>
        private readonly bool[] _extentChanged = new bool[6];
        /// <summary>
        /// All five are 0 until the matching event arrives.
        /// </summary>
        private double _mainViewCenterX, _mainViewCenterY, _lastSelectedX, _lastSelectedY, _lastMeasure;
        /// <summary>
        /// Returned by GetCurrentFieldName until the first measurement replaces it.
        /// </summary>
        private string _currentFieldName = "<None>";
        private bool _overlays;

        public ViewerForm()
        {
            Text = "Mivolor 2.0";
            Size = new System.Drawing.Size(1024, 768);
            _viewer.SelectedPointChanged += (x, y) => { _lastSelectedX = x; _lastSelectedY = y; };
            // Of all the corner and size values the event carries, only the id is kept, indexed by
            // the event's view.
            _viewer.ObliqueLoaded += (id, w, h, ulx, uly, urx, ury, llx, lly, lrx, lry, view) => _obliqueNames[view] = id;
            _viewer.ExtentChanged += (ulx, uly, urx, ury, lrx, lry, llx, lly, x, y, view) =>
            {
                _extentChanged[view] = true;
                // IsViewMain is asked when the event fires, so a change of main view keeps the old
                // centre until the new main view reports an extent.
                if (_viewer.IsViewMain(view)) { _mainViewCenterX = x; _mainViewCenterY = y; }
            };
            // The viewer reports the stored permission while it is built, before this form listens,
            // so the form starts from the viewer's layer-manager toggle.
            _overlays = _viewer.Controls.Find("toolStrip1", true).OfType<ToolStrip>().Single().Items["LayerManagerStripButton"] is ToolStripButton { Checked: true };
            _viewer.OverlaysPermissionChanged += accept => _overlays = accept;
            // For a location, x is stored as the measure and y is dropped.
            _viewer.LocationMeasured += (x, y, table, field) => Measured(x, table, field);
            // All kinds of measurement share one handler, so the latest event of any kind replaces
            // the measure and field.
            _viewer.AreaMeasured += Measured;
            _viewer.BearingMeasured += Measured;
            _viewer.DistanceMeasured += Measured;
            _viewer.ElevationMeasured += Measured;
            _viewer.HeightMeasured += Measured;
            // Added after subscribing, so the extents the views report on taking the window's size are kept.
            Controls.Add(_viewer);
        }

        /// <summary>
        /// The table argument is not kept. GetCurrentTableName reads the viewer's TableForSaving
        /// instead.
        /// </summary>
        private void Measured(double measure, string table, string field)
        {
            _lastMeasure = measure;
            _currentFieldName = field;
        }

        // Closing by the user only hides the window, so the Controller can show the same viewer again.
        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Only a user close is turned into a hide. Application exit, shutdown or an owner
            // closing still close the form. The base call runs afterwards, so FormClosing
            // subscribers see Cancel already true.
            if (e.CloseReason == CloseReason.UserClosing) { e.Cancel = true; Hide(); }
            base.OnFormClosing(e);
        }

        /// <summary>
        /// From here on, calls pass their arguments to the viewer unchanged, and the form adds no
        /// checks or state.
        /// </summary>
        public void GoToCoord(double x, double y) => _viewer.GoToCoord(x, y);
        public bool IsNearToLastCoord(double x, double y, double distance) => _viewer.IsNearToLastCoord(x, y, distance);
        public void AddTableInfo(string tableinfo) => _viewer.AddTableInfo(tableinfo);
        public void RemoveAllTableInfo() => _viewer.RemoveAllTableInfo();
        public void SetProductNameAndVersion(string productname, string productversion) => _viewer.SetProductNameAndVersion(productname, productversion);

        /// <summary>
        /// Each corner coordinate takes its own call, so reading one full extent takes eight calls.
        /// </summary>
        public double GetVisibleULx(int viewIndex) => _viewer.GetVisibleULx(viewIndex);
        public double GetVisibleULy(int viewIndex) => _viewer.GetVisibleULy(viewIndex);
        public double GetVisibleURx(int viewIndex) => _viewer.GetVisibleURx(viewIndex);
        public double GetVisibleURy(int viewIndex) => _viewer.GetVisibleURy(viewIndex);
        public double GetVisibleLLx(int viewIndex) => _viewer.GetVisibleLLx(viewIndex);
        public double GetVisibleLLy(int viewIndex) => _viewer.GetVisibleLLy(viewIndex);
        public double GetVisibleLRx(int viewIndex) => _viewer.GetVisibleLRx(viewIndex);
        public double GetVisibleLRy(int viewIndex) => _viewer.GetVisibleLRy(viewIndex);
        public double GetTotalULx(int viewIndex) => _viewer.GetTotalULx(viewIndex);
        public double GetTotalULy(int viewIndex) => _viewer.GetTotalULy(viewIndex);
        public double GetTotalURx(int viewIndex) => _viewer.GetTotalURx(viewIndex);
        public double GetTotalURy(int viewIndex) => _viewer.GetTotalURy(viewIndex);
        public double GetTotalLLx(int viewIndex) => _viewer.GetTotalLLx(viewIndex);
        public double GetTotalLLy(int viewIndex) => _viewer.GetTotalLLy(viewIndex);
        public double GetTotalLRx(int viewIndex) => _viewer.GetTotalLRx(viewIndex);
        public double GetTotalLRy(int viewIndex) => _viewer.GetTotalLRy(viewIndex);

        public bool IsActive(int viewIndex) => _viewer.IsViewActive(viewIndex);
        public bool IsMainView(int viewIndex) => _viewer.IsViewMain(viewIndex);
        public bool IsCenterMapAtView() => _viewer.CenterMapAtView;
        public bool IsCenterViewAtMap() => _viewer.CenterViewAtMap;
        public bool ShowVisibleExtents() => _viewer.ShowVisibleExtents;
        public bool ShowTotalExtents() => _viewer.ShowTotalExtents;
        /// <summary>
        /// Answers from the cached permission, not by asking the viewer again.
        /// </summary>
        public bool Overlays() => _overlays;
        public string GetViewType(int viewIndex) => _viewer.GetViewType(viewIndex);
        /// <summary>
        /// Gives "" for a view with no loaded oblique.
        /// </summary>
        public string GetObliqueName(int viewIndex) => _obliqueNames[viewIndex];
        /// <summary>
        /// Counts the active views among 1 to 5 and indexes Layouts by that count. For example,
        /// views 1 and 3 active gives 2, "Dual"; none active gives "".
        /// </summary>
        public string GetLayout() => Layouts[Enumerable.Range(1, 5).Count(_viewer.IsViewActive)];
        /// <summary>
        /// Reports the centre from the last extent event of whichever view was main when that event
        /// fired.
        /// </summary>
        public double GetMainViewCenterX() => _mainViewCenterX;
        public double GetMainViewCenterY() => _mainViewCenterY;
        public double GetLastSelectedX() => _lastSelectedX;
        public double GetLastSelectedY() => _lastSelectedY;
        public double GetLastMeasure() => _lastMeasure;
        /// <summary>
        /// The table comes from the viewer's property, so it may not be the table the last measured
        /// event named.
        /// </summary>
        public string GetCurrentTableName() => _viewer.TableForSaving;
        public string GetCurrentFieldName() => _currentFieldName;

        // True once per change: reading the flag clears it until the view's extent changes again.
        public bool GetExtentChanged(int viewIndex)
        {
            // Several changes between two reads give one true.
            bool changed = _extentChanged[viewIndex];
            _extentChanged[viewIndex] = false;
            return changed;
        }

        public void AddVectorLayer(string layername, int viewIndex, bool activeViews, bool autoTransformFeatures, bool useDTM) => _viewer.AddVectorLayer(layername, viewIndex, activeViews, autoTransformFeatures, useDTM);
        public void RemoveAllLayers(int viewIndex, bool activeViews) => _viewer.RemoveAllLayers(viewIndex, activeViews);
        public void RemoveLayers(int viewIndex, bool activeViews, bool exceptMeasurements, bool exceptTileLayers) => _viewer.RemoveLayers(viewIndex, activeViews, exceptMeasurements, exceptTileLayers);
        /// <summary>
        /// Uses fixed arguments: view 0, activeViews false, keep measurements, and do not keep tile
        /// layers.
        /// </summary>
        public void RemoveAllLayersExceptMeasurements() => _viewer.RemoveLayers(0, false, true, false);
        public void RemoveAllFeatures(string layername, int viewIndex, bool activeViews) => _viewer.RemoveAllFeatures(layername, viewIndex, activeViews);
        public void DrawLayer(string name, int viewIndex, bool activeViews) => _viewer.DrawLayer(name, viewIndex, activeViews);
        public void TransformFeatures(string layername, int viewIndex, bool activeViews) => _viewer.TransformFeatures(layername, viewIndex, activeViews);
        public void RedrawViewer(int viewIndex) => _viewer.RedrawViewer(viewIndex);
        public void RepaintViewer(int viewIndex) => _viewer.RepaintViewer(viewIndex);

        /// <summary>
        /// The form keeps no vertex list of its own, so the viewer sees the vertex calls in exactly
        /// the order the caller makes them.
        /// </summary>
        public void StartAddingVertexes() => _viewer.StartAddingVertexes();
        public void AddVertex(double x, double y) => _viewer.AddVertex(x, y);
        public void AddPointsFromVertexes(string layername, int viewIndex, bool activeViews, bool useLayerStyle) => _viewer.AddPointsFromVertexes(layername, viewIndex, activeViews, useLayerStyle);
        public void AddPolylineFromVertexes(string layername, int viewIndex, bool activeViews, bool useLayerStyle) => _viewer.AddPolylineFromVertexes(layername, viewIndex, activeViews, useLayerStyle);
        public void AddExteriorRingFromVertexes(int viewIndex) => _viewer.AddExteriorRingFromVertexes(viewIndex);
        public void EndPolygon(string layername, int viewIndex, bool activeViews, bool useLayerStyle) => _viewer.EndPolygon(layername, viewIndex, activeViews, useLayerStyle);

        /// <summary>
        /// Layer-style calls name a layer and views.
        /// </summary>
        public void ClearBrushesInLayerStyle(string layername, int viewIndex, bool activeViews) => _viewer.ClearBrushesInLayerStyle(layername, viewIndex, activeViews);
        public void ClearPensInLayerStyle(string layername, int viewIndex, bool activeViews) => _viewer.ClearPensInLayerStyle(layername, viewIndex, activeViews);
        public void ClearSymbolsInLayerStyle(string layername, int viewIndex, bool activeViews) => _viewer.ClearSymbolsInLayerStyle(layername, viewIndex, activeViews);
        public void AddSimpleSymbolInLayerStyle(string layername, int viewIndex, bool activeViews, string type, int r, int g, int b, int a, int width, int height, int offsetX, int offsetY, int rotation, int scale) => _viewer.AddSimpleSymbolInLayerStyle(layername, viewIndex, activeViews, type, r, g, b, a, width, height, offsetX, offsetY, rotation, scale);
        public void AddPenInLayerStyle(string layername, int viewIndex, bool activeViews, int r, int g, int b, int a, string dashCap, int dashOffset, string dashStyle, string startCap, string endCap, string lineJoin, int width) => _viewer.AddPenInLayerStyle(layername, viewIndex, activeViews, r, g, b, a, dashCap, dashOffset, dashStyle, startCap, endCap, lineJoin, width);
        public void AddSolidBrushInLayerStyle(string layername, int viewIndex, bool activeViews, int r, int g, int b, int a) => _viewer.AddSolidBrushInLayerStyle(layername, viewIndex, activeViews, r, g, b, a);
        public void AddHatchBrushInLayerStyle(string layername, int viewIndex, bool activeViews, string type, int backRed, int backGreen, int backBlue, int backAlpha, int foreRed, int foreGreen, int foreBlue, int foreAlpha) => _viewer.AddHatchBrushInLayerStyle(layername, viewIndex, activeViews, type, backRed, backGreen, backBlue, backAlpha, foreRed, foreGreen, foreBlue, foreAlpha);

        /// <summary>
        /// Feature-style calls take no layer or view, so any feature style they build is held
        /// inside the viewer.
        /// </summary>
        public void ClearBrushesInFeatureStyle() => _viewer.ClearBrushesInFeatureStyle();
        public void ClearPensInFeatureStyle() => _viewer.ClearPensInFeatureStyle();
        public void ClearSymbolsInFeatureStyle() => _viewer.ClearSymbolsInFeatureStyle();
        public void AddSimpleSymbolInFeatureStyle(string type, int r, int g, int b, int a, int width, int height, int offsetX, int offsetY, int rotation, int scale) => _viewer.AddSimpleSymbolInFeatureStyle(type, r, g, b, a, width, height, offsetX, offsetY, rotation, scale);
        public void AddPenInFeatureStyle(int r, int g, int b, int a, string dashCap, int dashOffset, string dashStyle, string startCap, string endCap, string lineJoin, int width) => _viewer.AddPenInFeatureStyle(r, g, b, a, dashCap, dashOffset, dashStyle, startCap, endCap, lineJoin, width);
        public void AddSolidBrushInFeatureStyle(int r, int g, int b, int a) => _viewer.AddSolidBrushInFeatureStyle(r, g, b, a);
        public void AddHatchBrushInFeatureStyle(string type, int backRed, int backGreen, int backBlue, int backAlpha, int foreRed, int foreGreen, int foreBlue, int foreAlpha) => _viewer.AddHatchBrushInFeatureStyle(type, backRed, backGreen, backBlue, backAlpha, foreRed, foreGreen, foreBlue, foreAlpha);
    }
}
