/*
 * Gives a host program a flat set of static calls to drive a single viewer window, passing only
 * primitive values such as an int window handle, doubles, ints and strings. The first call to
 * ShowViewerForm or GoToCoord creates the one ViewerForm and shows it owned by the host window;
 * every other call only forwards to that form. Every forwarding method catches all exceptions, and
 * nearly every one checks for a missing form first, so a call before the form exists, or a call
 * that fails, never throws back to the host. Instead it returns a fixed fallback (0.0, false,
 * true, "", "<None>" or the ortho view type) or does nothing. A caller therefore cannot tell a
 * real result equal to the fallback from a missing window or a failed call.
 */
using System;
using System.Windows.Forms;

namespace AlvaVo
{
    /// <summary>
    /// Stateless apart from the one shared form reference, so all members are static and every
    /// caller sees the same window.
    /// </summary>
    public class Controller
    {
        /// <summary>
        /// Created lazily and never set back to null here, so once a form exists every later call
        /// goes to that same instance.
        /// </summary>
        private static ViewerForm _viewerForm = null;

        /// <summary>
        /// Returned by GetViewType as its fallback when no form exists or the form's call throws.
        /// </summary>
        private const string ViewTypeOrtho = "MOSAIC";
        private const string ViewTypeOblique = "DISCRETE";

        /// <summary>
        /// Creates the form on first use and shows it if it is hidden, returning false only when
        /// something in that sequence throws. miVersion is accepted but not read here.
        /// </summary>
        public static bool ShowViewerForm(int hMainWnd, int miVersion)
        {
            bool ok = true;
            try
            {
                // Reuses the existing instance, so repeated calls never stack up a second viewer
                // window.
                if (_viewerForm == null)
                {
                    _viewerForm = new ViewerForm();
                }
                
                // Calling Show on a form that is already visible is skipped; a hidden form is
                // shown again without being recreated.
                if (!_viewerForm.Visible)
                {
                    // Show with an owner makes the viewer a modeless window owned by the host's
                    // native window rather than a free-standing one, which is why the raw handle
                    // is wrapped first.
                    _viewerForm.Show(GetWindowWrapper(hMainWnd));
                }
            }
            catch
            {
                // Any failure, such as an invalid handle or a constructor error, is turned into a
                // false return so the exception never reaches the host.
                ok = false;
            }
            return ok;
        }

        /// <summary>
        /// The one navigation entry point that also guarantees a window exists: it shows the viewer
        /// first, then asks the form to move to the given coordinate.
        /// </summary>
        public static bool GoToCoord(int hMainWnd, int miVersion, double x, double y)
        {
            bool ok = true;
            try
            {
                // The bool result is ignored. If creation failed and the field is still null, the
                // next line throws, and the catch then reports false.
                ShowViewerForm(hMainWnd, miVersion);
                _viewerForm.GoToCoord(x, y);
            }
            catch
            {
                ok = false;
            }
            return ok;
        }

        /// <summary>
        /// Unlike most members there is no null check. Before the form exists the call throws a
        /// NullReferenceException, which the empty catch swallows, so the call simply does nothing.
        /// </summary>
        public static void AddTableInfo(string tableinfo)
        {
            try
            {
                _viewerForm.AddTableInfo(tableinfo);
            }
            catch { }
        }

        /// <summary>
        /// Same pattern as AddTableInfo: with no form the exception is swallowed and nothing is
        /// cleared.
        /// </summary>
        public static void RemoveAllTableInfo()
        {
            try
            {
                _viewerForm.RemoveAllTableInfo();
            }
            catch { }
        }

        /// <summary>
        /// Returns the x of the upper-left corner of the visible extent for a view index. Seven
        /// siblings cover the other corners and axes (UR, LL, LR, x and y), and the GetTotal group
        /// does the same for the total extent.
        /// </summary>
        public static double GetVisibleULx(int viewIndex)
        {
            try
            {
                // The null check avoids relying on an exception for the common case where the
                // viewer was never opened.
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetVisibleULx(viewIndex);
            }
            catch
            {
                // Any exception from the form, for example an out-of-range view index, also yields
                // 0.0. With a form showing coordinates near the origin, a caller reading 0.0
                // cannot tell it from this fallback.
                return 0.0;
            }
        }

        public static double GetVisibleULy(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetVisibleULy(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetVisibleURx(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetVisibleURx(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetVisibleURy(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetVisibleURy(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetVisibleLLx(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetVisibleLLx(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetVisibleLLy(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetVisibleLLy(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetVisibleLRx(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetVisibleLRx(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetVisibleLRy(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetVisibleLRy(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        /// <summary>
        /// Same contract as the GetVisible corner group: 0.0 when there is no form or the form's
        /// call throws, otherwise whatever the form reports for that corner of the total extent.
        /// </summary>
        public static double GetTotalULx(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetTotalULx(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetTotalULy(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetTotalULy(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetTotalURx(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetTotalURx(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetTotalURy(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetTotalURy(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetTotalLLx(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetTotalLLx(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetTotalLLy(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetTotalLLy(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetTotalLRx(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetTotalLRx(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetTotalLRy(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetTotalLRy(viewIndex);
            }
            catch
            {
                return 0.0;
            }
        }

        /// <summary>
        /// False covers three cases alike: no form, a call that throws, and a view the form reports
        /// as inactive.
        /// </summary>
        public static bool IsActive(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return false;
                }

                return _viewerForm.IsActive(viewIndex);
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// This one and IsCenterViewAtMap take no view index; they ask the form about a viewer-wide
        /// setting and return false when no form exists.
        /// </summary>
        public static bool IsCenterMapAtView()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return false;
                }

                return _viewerForm.IsCenterMapAtView();
            }
            catch
            {
                return false;
            }
        }

        public static bool IsCenterViewAtMap()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return false;
                }

                return _viewerForm.IsCenterViewAtMap();
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// For an invalid index the form's exception is caught, so the result is false rather than
        /// an error.
        /// </summary>
        public static bool IsMainView(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return false;
                }

                return _viewerForm.IsMainView(viewIndex);
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// The main-view centre getters take no index; the form decides which view is the main one.
        /// Without a form both return 0.0.
        /// </summary>
        public static double GetMainViewCenterX()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetMainViewCenterX();
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetMainViewCenterY()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetMainViewCenterY();
            }
            catch
            {
                return 0.0;
            }
        }

        /// <summary>
        /// Reports the last selected coordinate held by the form; this class keeps no copy, so
        /// before a form exists the answer is 0.0, 0.0.
        /// </summary>
        public static double GetLastSelectedX()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetLastSelectedX();
            }
            catch
            {
                return 0.0;
            }
        }

        public static double GetLastSelectedY()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetLastSelectedY();
            }
            catch
            {
                return 0.0;
            }
        }

        /// <summary>
        /// Returns an empty string when there is no form or the call fails, so callers should treat
        /// "" as "no name available".
        /// </summary>
        public static string GetObliqueName(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return "";
                }

                return _viewerForm.GetObliqueName(viewIndex);
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// The layout string comes straight from the form; "" is the fallback.
        /// </summary>
        public static string GetLayout()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return "";
                }

                return _viewerForm.GetLayout();
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// Before the form exists the name and version are dropped, not stored, so the call must
        /// come after ShowViewerForm for it to take effect.
        /// </summary>
        public static void SetProductNameAndVersion(string productname, string productversion)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.SetProductNameAndVersion(productname, productversion);
            }
            catch { }
        }

        /// <summary>
        /// Forwards to RemoveAllLayersExceptMeasurements; only the public name is shortened.
        /// </summary>
        public static void RemoveAllLayersExceptM()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.RemoveAllLayersExceptMeasurements();
            }
            catch { }
        }

        /// <summary>
        /// The three flags are passed through unchanged; their meaning is decided by the form.
        /// </summary>
        public static void RemoveLayers(int viewIndex, bool activeViews, bool exceptMeasurements, bool exceptTileLayers)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.RemoveLayers(viewIndex, activeViews, exceptMeasurements, exceptTileLayers);
            }
            catch { }
        }

        /// <summary>
        /// Like every void forwarder below, it returns silently when the form is missing or throws,
        /// so the host gets no sign that a layer was not drawn.
        /// </summary>
        public static void DrawLayer(string name, int viewIndex, bool activeViews)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.DrawLayer(name, viewIndex, activeViews);
            }
            catch { }
        }

        /// <summary>
        /// RepaintViewer and RedrawViewer are separate form calls, each forwarded unchanged with
        /// the same view index.
        /// </summary>
        public static void RepaintViewer(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.RepaintViewer(viewIndex);
            }
            catch { }
        }

        /// <summary>
        /// The public name is singular but it calls the form's Overlays; false is the fallback.
        /// </summary>
        public static bool Overlay()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return false;
                }

                return _viewerForm.Overlays();
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// "&lt;None&gt;" is returned rather than "" so a host can show it directly as a
        /// placeholder table name. The field-name getter uses the same placeholder.
        /// </summary>
        public static string GetCurrentTableName()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return "<None>";
                }

                return _viewerForm.GetCurrentTableName();
            }
            catch
            {
                return "<None>";
            }
        }

        public static string GetCurrentFieldName()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return "<None>";
                }

                return _viewerForm.GetCurrentFieldName();
            }
            catch
            {
                return "<None>";
            }
        }

        /// <summary>
        /// Returns the form's last measurement, with 0.0 when there is no form or the call fails.
        /// </summary>
        public static double GetLastMeasure()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return 0.0;
                }

                return _viewerForm.GetLastMeasure();
            }
            catch
            {
                return 0.0;
            }
        }

        /// <summary>
        /// Returns the ortho view type, ViewTypeOrtho ("MOSAIC"), when unavailable.
        /// </summary>
        public static string GetViewType(int viewIndex)
        {
            // The fallback appears in two places, the null check and the catch, and both return
            // the ortho constant.
            try
            {
                if (_viewerForm == null)
                {
                    return ViewTypeOrtho;
                }

                return _viewerForm.GetViewType(viewIndex);
            }
            catch
            {
                return ViewTypeOrtho;
            }
        }

        /// <summary>
        /// Without a form this answers false, meaning no extent change is reported.
        /// </summary>
        public static bool GetExtentChanged(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return false;
                }

                return _viewerForm.GetExtentChanged(viewIndex);
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Only three arguments are exposed to the host; the form's two further bool parameters are
        /// always passed as false.
        /// </summary>
        public static void AddVectorLayer(string layername, int viewIndex, bool activeViews)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                // Both trailing arguments are fixed to false here, so a host can never set them
                // through this entry point.
                _viewerForm.AddVectorLayer(layername, viewIndex, activeViews, false, false);
            }
            catch { }
        }

        /// <summary>
        /// Removes every layer in the addressed view or views, with no exceptions for measurement
        /// or tile layers, unlike RemoveLayers.
        /// </summary>
        public static void RemoveAllLayers(int viewIndex, bool activeViews)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.RemoveAllLayers(viewIndex, activeViews);
            }
            catch { }
        }

        /// <summary>
        /// The form's third argument is always true here, and the host cannot change it.
        /// </summary>
        public static void RemoveAllFeatures(string layername, int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                // The hard-coded true is the only difference from a plain pass-through.
                _viewerForm.RemoveAllFeatures(layername, viewIndex, true);
            }
            catch { }
        }

        /// <summary>
        /// Starts a vertex sequence in the form. This class keeps no vertex list; the vertices
        /// added by AddVertex stay with the form until it uses them.
        /// </summary>
        public static void StartAddingVertexes()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.StartAddingVertexes();
            }
            catch { }
        }

        /// <summary>
        /// Each call hands a single coordinate pair to the form. With no form the vertex is lost
        /// without any sign, so later geometry calls may find fewer vertices than were sent.
        /// </summary>
        public static void AddVertex(double x, double y)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddVertex(x, y);
            }
            catch { }
        }

        /// <summary>
        /// Turns the vertices gathered in the form into point features in the named layer.
        /// useLayerStyle is forwarded unchanged.
        /// </summary>
        public static void AddPointsFromVertexes(string layername, int viewIndex, bool activeViews, bool useLayerStyle)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddPointsFromVertexes(layername, viewIndex, activeViews, useLayerStyle);
            }
            catch { }
        }

        /// <summary>
        /// Same as AddPointsFromVertexes but asks the form to build one polyline from the gathered
        /// vertices.
        /// </summary>
        public static void AddPolylineFromVertexes(string layername, int viewIndex, bool activeViews, bool useLayerStyle)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddPolylineFromVertexes(layername, viewIndex, activeViews, useLayerStyle);
            }
            catch { }
        }

        /// <summary>
        /// Takes only a view index, with no layer name or style flags; those are given later to
        /// EndPolygon.
        /// </summary>
        public static void AddExteriorRingFromVertexes(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddExteriorRingFromVertexes(viewIndex);
            }
            catch { }
        }

        /// <summary>
        /// Supplies the layer and style arguments for the polygon whose ring was added through
        /// AddExteriorRingFromVertexes.
        /// </summary>
        public static void EndPolygon(string layername, int viewIndex, bool activeViews, bool useLayerStyle)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.EndPolygon(layername, viewIndex, activeViews, useLayerStyle);
            }
            catch { }
        }

        /// <summary>
        /// The three ClearXInLayerStyle methods and the AddXInLayerStyle methods change the style
        /// of a named layer in the addressed view or views. The FeatureStyle group further down
        /// takes no layer at all and works on a style held by the form.
        /// </summary>
        public static void ClearBrushesInLayerStyle(string layername, int viewIndex, bool activeViews)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.ClearBrushesInLayerStyle(layername, viewIndex, activeViews);
            }
            catch { }
        }

        public static void ClearPensInLayerStyle(string layername, int viewIndex, bool activeViews)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.ClearPensInLayerStyle(layername, viewIndex, activeViews);
            }
            catch { }
        }

        public static void ClearSymbolsInLayerStyle(string layername, int viewIndex, bool activeViews)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.ClearSymbolsInLayerStyle(layername, viewIndex, activeViews);
            }
            catch { }
        }

        /// <summary>
        /// Colour parts and sizes are plain ints passed through without any range check here; an
        /// invalid value can only fail inside the form, and that failure is swallowed.
        /// </summary>
        public static void AddSimpleSymbolInLayerStyle(string layername, int viewIndex, bool activeViews, string type, int r, int g, int b, int a, int width, int height, int offsetX, int offsetY, int rotation, int scale)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddSimpleSymbolInLayerStyle(layername, viewIndex, activeViews, type, r, g, b, a, width, height, offsetX, offsetY, rotation, scale);
            }
            catch { }
        }

        /// <summary>
        /// Cap, dash and join settings arrive as strings and are handed on as is; any failure to
        /// interpret them happens in the form and is then swallowed.
        /// </summary>
        public static void AddPenInLayerStyle(string layername, int viewIndex, bool activeViews, int r, int g, int b, int a, string dashCap, int dashOffset, string dashStyle, string startCap, string endCap, string lineJoin, int width)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddPenInLayerStyle(layername, viewIndex, activeViews, r, g, b, a, dashCap, dashOffset, dashStyle, startCap, endCap, lineJoin, width);
            }
            catch { }
        }

        /// <summary>
        /// A solid brush takes one colour as r, g, b, a; the hatch variant below takes separate
        /// back and fore colours plus a type string.
        /// </summary>
        public static void AddSolidBrushInLayerStyle(string layername, int viewIndex, bool activeViews, int r, int g, int b, int a)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddSolidBrushInLayerStyle(layername, viewIndex, activeViews, r, g, b, a);
            }
            catch { }
        }

        /// <summary>
        /// The eight colour ints are forwarded in back-then-fore order, and the form receives them
        /// in that same order.
        /// </summary>
        public static void AddHatchBrushInLayerStyle(string layername, int viewIndex, bool activeViews, string type, int backRed, int backGreen, int backBlue, int backAlpha, int foreRed, int foreGreen, int foreBlue, int foreAlpha)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddHatchBrushInLayerStyle(layername, viewIndex, activeViews, type, backRed, backGreen, backBlue, backAlpha, foreRed, foreGreen, foreBlue, foreAlpha);
            }
            catch { }
        }

        /// <summary>
        /// Takes only a layer name and view selection; any transformation parameters must already
        /// be held by the form.
        /// </summary>
        public static void TransformFeatures(string layername, int viewIndex, bool activeViews)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.TransformFeatures(layername, viewIndex, activeViews);
            }
            catch { }
        }

        /// <summary>
        /// Forwards to the form's RedrawViewer, a separate call from RepaintViewer.
        /// </summary>
        public static void RedrawViewer(int viewIndex)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.RedrawViewer(viewIndex);
            }
            catch { }
        }

        /// <summary>
        /// Acts on the form's feature style, not on any layer, so a later feature-adding call in
        /// the form picks up whatever pens, brushes and symbols remain.
        /// </summary>
        public static void ClearBrushesInFeatureStyle()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.ClearBrushesInFeatureStyle();
            }
            catch { }
        }

        public static void ClearPensInFeatureStyle()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.ClearPensInFeatureStyle();
            }
            catch { }
        }

        public static void ClearSymbolsInFeatureStyle()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.ClearSymbolsInFeatureStyle();
            }
            catch { }
        }

        /// <summary>
        /// Same argument list as AddSimpleSymbolInLayerStyle minus the layer name, view index and
        /// activeViews.
        /// </summary>
        public static void AddSimpleSymbolInFeatureStyle(string type, int r, int g, int b, int a, int width, int height, int offsetX, int offsetY, int rotation, int scale)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddSimpleSymbolInFeatureStyle(type, r, g, b, a, width, height, offsetX, offsetY, rotation, scale);
            }
            catch { }
        }

        public static void AddPenInFeatureStyle(int r, int g, int b, int a, string dashCap, int dashOffset, string dashStyle, string startCap, string endCap, string lineJoin, int width)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddPenInFeatureStyle(r, g, b, a, dashCap, dashOffset, dashStyle, startCap, endCap, lineJoin, width);
            }
            catch { }
        }

        public static void AddSolidBrushInFeatureStyle(int r, int g, int b, int a)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddSolidBrushInFeatureStyle(r, g, b, a);
            }
            catch { }
        }

        public static void AddHatchBrushInFeatureStyle(string type, int backRed, int backGreen, int backBlue, int backAlpha, int foreRed, int foreGreen, int foreBlue, int foreAlpha)
        {
            try
            {
                if (_viewerForm == null)
                {
                    return;
                }

                _viewerForm.AddHatchBrushInFeatureStyle(type, backRed, backGreen, backBlue, backAlpha, foreRed, foreGreen, foreBlue, foreAlpha);
            }
            catch { }
        }

        /// <summary>
        /// The fallback here is true, the opposite of most bool getters, so without a form or on
        /// failure every coordinate counts as near the last one.
        /// </summary>
        public static bool IsNearToLastCoord(double x, double y, double distance)
        {
            try
            {
                if (_viewerForm == null)
                {
                    // A host that skips work for near coordinates will therefore skip it whenever
                    // no viewer exists.
                    return true;
                }

                return _viewerForm.IsNearToLastCoord(x, y, distance);
            }
            catch
            {
                return true;
            }
        }

        /// <summary>
        /// Returns true when no form exists or the call fails; otherwise the form's answer is
        /// returned.
        /// </summary>
        public static bool ShowVisibleExtents()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return true;
                }

                return _viewerForm.ShowVisibleExtents();
            }
            catch
            {
                return true;
            }
        }

        /// <summary>
        /// Same true fallback as ShowVisibleExtents.
        /// </summary>
        public static bool ShowTotalExtents()
        {
            try
            {
                if (_viewerForm == null)
                {
                    return true;
                }

                return _viewerForm.ShowTotalExtents();
            }
            catch
            {
                return true;
            }
        }

        /// <summary>
        /// Turns the host's int handle into an IWin32Window that WinForms accepts as an owner.
        /// </summary>
        private static WindowWrapper GetWindowWrapper(int hMainWnd)
        {
            return new WindowWrapper(new IntPtr(hMainWnd));
        }
    }

    /// <summary>
    /// Minimal adapter that lets a raw native window handle act as a WinForms owner window.
    /// </summary>
    public class WindowWrapper : System.Windows.Forms.IWin32Window
    {
        public WindowWrapper(IntPtr handle)
        {
            _hwnd = handle;
        }

        /// <summary>
        /// The single IWin32Window member; it returns the handle given to the constructor.
        /// </summary>
        public IntPtr Handle
        {
            get { return _hwnd; }
        }
        /// <summary>
        /// Set once in the constructor and never changed afterwards.
        /// </summary>
        private IntPtr _hwnd;
    }
}
