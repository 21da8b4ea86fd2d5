' Switches the viewer between one- to five-frame layouts. For each layout it collapses split
' panels, restores the saved splitter percentages, and reconfigures each shown frame from its
' stored mode and zoom. It then asks the active frames to report their data mode. While
' _allowSplitterMovedEvent is True, splitter moves and ortho zoom changes are written back into
' the settings; ChangeLayout clears this flag while it runs. A typed coordinate is reprojected to
' EPSG:3785 for panning and saving, then to the link projection before SelectedPointChanged is
' raised. Map control events are forwarded as viewer events tagged with the view index from
' GetViewIndex, which the mode handlers use as a 1-based index into _viewframes.
Imports Mivolor.Controls

Partial Public Class MivolorViewer
    Inherits System.Windows.Forms.UserControl

#Region "Private Methods & Subroutines"
    ''' <summary>
    ''' Rebuilds the visible layout in a fixed order: uncheck the menu, pick the active frames, set
    ''' the panels and splitters, configure each map, report data modes, then raise LayoutChanged.
    ''' If l matches none of the five cases, nothing is collapsed or configured, and
    ''' _activeviewframes keeps its previous frames for DataModeChanged.
    ''' </summary>
    Private Sub ChangeLayout(ByVal l As Layout)

        ' Splitter moves and zooms are not saved until this flag is set back at the end of this
        ' method. Without it, the SplitterDistance values set below would be read back and stored
        ' again while panels are still collapsing, and each ConfigureMap would store the zooms of
        ' frames not configured yet.
        _allowSplitterMovedEvent = False

        '-------------------------
        'code to prevent glitch

        toolStripContainer2.Visible = False

        '---------------------------

        ' Clear all checkboxes on drop down menu
        For Each item As Windows.Forms.ToolStripItem In LayoutToolStripMenuItem.DropDownItems
            ' Every drop-down item must be a ToolStripMenuItem; any other item type, such as a
            ' separator, would make this cast throw.
            CType(item, ToolStripMenuItem).Checked = False
        Next

        ' Our new view index & mode to change to
        Dim myViewIndexType As ViewType = ViewType.Tile
        Dim myViewIndexOrientation As OrientationType = OrientationType.Portrait


        ' The order of frames in each array is the order later used by DataModeChanged,
        ' UpdateButton and GoToCoord when they walk _activeviewframes.
        Select Case l
            Case Mivolor20.Layout.Mono
                SingleToolStripMenuItem.Checked = True
                ' Mono shows only ViewFrame3, so the first panel of SplitContainer1 and the second
                ' panel of SplitContainer2 are collapsed.
                _activeviewframes = New Mivolor20.ViewFrame() {ViewFrame3} ' swap out base windows

                SplitContainer1.Panel1Collapsed = True
                SplitContainer2.Panel1Collapsed = False
                SplitContainer2.Panel2Collapsed = True

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.MonoViewFrame3Mode, myViewIndexType, myViewIndexOrientation)
                ' Passing the frame's own WorldPoint keeps the map centred where it already was
                ' while its view, orientation and zoom change.
                ViewFrame3.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.MonoViewFrame3Zoom, ViewFrame3.MapMain.WorldPoint, False)

            Case Mivolor20.Layout.Dual
                DualToolStripMenuItem.Checked = True
                _activeviewframes = New Mivolor20.ViewFrame() {ViewFrame1, ViewFrame3} ' swap out base windows

                SplitContainer1.Panel1Collapsed = False
                SplitContainer2.Panel1Collapsed = False
                SplitContainer2.Panel2Collapsed = True
                SplitContainer3.Panel2Collapsed = True

                ' Splitter settings are percentages of the whole control, not of the container.
                ' For example, 50 with Width 800 gives 50 * 800 / 100 = 400. The Double result is
                ' converted to the Integer property on assignment, so 33.3 gives 266.4, which
                ' becomes 266.
                SplitContainer1.SplitterDistance = UserSettings.Settings.DualSplitContainer1 * Width / 100

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.DualViewFrame1Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame1.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.DualViewFrame1Zoom, ViewFrame1.MapMain.WorldPoint, False)


                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.DualViewFrame3Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame3.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.DualViewFrame3Zoom, ViewFrame3.MapMain.WorldPoint, False)

            Case Mivolor20.Layout.Tri
                ThreeViewsToolStripMenuItem.Checked = True
                _activeviewframes = New Mivolor20.ViewFrame() {ViewFrame3, ViewFrame4, ViewFrame5} ' swap out base windows

                SplitContainer1.Panel1Collapsed = True
                SplitContainer2.Panel1Collapsed = False
                SplitContainer2.Panel2Collapsed = False
                SplitContainer4.Panel1Collapsed = False
                SplitContainer4.Panel2Collapsed = False

                ' Tri uses a Width-based percentage for SplitContainer2 and a Height-based one for
                ' SplitContainer4. This matches how SplitContainer_SplitterMoved stores them.
                SplitContainer2.SplitterDistance = UserSettings.Settings.TriSplitContainer2 * Width / 100
                SplitContainer4.SplitterDistance = UserSettings.Settings.TriSplitContainer4 * Height / 100

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.TriViewFrame3Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame3.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.TriViewFrame3Zoom, ViewFrame3.MapMain.WorldPoint, False)

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.TriViewFrame4Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame4.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.TriViewFrame4Zoom, ViewFrame4.MapMain.WorldPoint, False)


                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.TriViewFrame5Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame5.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.TriViewFrame5Zoom, ViewFrame5.MapMain.WorldPoint, False)

            Case Mivolor20.Layout.Tetra
                FourViewsToolStripMenuItem.Checked = True
                _activeviewframes = New Mivolor20.ViewFrame() {ViewFrame1, ViewFrame2, ViewFrame4, ViewFrame5} ' swap out base windows

                SplitContainer1.Panel1Collapsed = False
                SplitContainer2.Panel1Collapsed = True
                SplitContainer2.Panel2Collapsed = False
                SplitContainer3.Panel1Collapsed = False
                SplitContainer3.Panel2Collapsed = False
                SplitContainer4.Panel1Collapsed = False
                SplitContainer4.Panel2Collapsed = False

                ' For Tetra, SplitContainer1 is measured against Width and SplitContainers 3 and 4
                ' against Height. For example, 40 with Height 600 sets a distance of 240.
                SplitContainer1.SplitterDistance = UserSettings.Settings.TetraSplitContainer1 * Width / 100
                SplitContainer3.SplitterDistance = UserSettings.Settings.TetraSplitContainer3 * Height / 100
                SplitContainer4.SplitterDistance = UserSettings.Settings.TetraSplitContainer4 * Height / 100

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.TetraViewFrame1Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame1.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.TetraViewFrame1Zoom, ViewFrame1.MapMain.WorldPoint, False)

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.TetraViewFrame2Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame2.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.TetraViewFrame2Zoom, ViewFrame2.MapMain.WorldPoint, False)


                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.TetraViewFrame4Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame4.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.TetraViewFrame4Zoom, ViewFrame4.MapMain.WorldPoint, False)

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.TetraViewFrame5Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame5.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.TetraViewFrame5Zoom, ViewFrame5.MapMain.WorldPoint, False)


            Case Mivolor20.Layout.Penta
                PentaViewToolStripMenuItem.Checked = True
                ' Penta lists ViewFrame3 first, then frames 1, 2, 4 and 5, and configures them in
                ' that same order below.
                _activeviewframes = New Mivolor20.ViewFrame() {ViewFrame3, ViewFrame1, ViewFrame2, ViewFrame4, ViewFrame5}

                SplitContainer1.Panel1Collapsed = False
                SplitContainer2.Panel1Collapsed = False
                SplitContainer2.Panel2Collapsed = False
                SplitContainer3.Panel1Collapsed = False
                SplitContainer3.Panel2Collapsed = False
                SplitContainer4.Panel1Collapsed = False
                SplitContainer4.Panel2Collapsed = False

                SplitContainer1.SplitterDistance = UserSettings.Settings.PentaSplitContainer1 * Width / 100
                SplitContainer2.SplitterDistance = UserSettings.Settings.PentaSplitContainer2 * Width / 100
                SplitContainer3.SplitterDistance = UserSettings.Settings.PentaSplitContainer3 * Height / 100
                SplitContainer4.SplitterDistance = UserSettings.Settings.PentaSplitContainer4 * Height / 100

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.PentaViewFrame3Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame3.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.PentaViewFrame3Zoom, ViewFrame3.MapMain.WorldPoint, False)

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.PentaViewFrame1Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame1.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.PentaViewFrame1Zoom, ViewFrame1.MapMain.WorldPoint, False)

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.PentaViewFrame2Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame2.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.PentaViewFrame2Zoom, ViewFrame2.MapMain.WorldPoint, False)


                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.PentaViewFrame4Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame4.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.PentaViewFrame4Zoom, ViewFrame4.MapMain.WorldPoint, False)

                UserSettings.ModeToViewAndOrientation(UserSettings.Settings.PentaViewFrame5Mode, myViewIndexType, myViewIndexOrientation)
                ViewFrame5.MapMain.ConfigureMap(myViewIndexType, myViewIndexOrientation, UserSettings.Settings.PentaViewFrame5Zoom, ViewFrame5.MapMain.WorldPoint, False)

        End Select

        ' Update mode (ViewAndOrientation) in Mivolor.Utils.Options from maps current view
        ' This will trigger a save to XML & event for UI changes, external changes (plugin) but no UI change for internal change
        DataModeChanged(_activeviewframes, UserSettings.Settings)

        ' The container is shown again only after every panel and map has been set, so
        ' intermediate collapse states are never drawn.
        toolStripContainer2.Visible = True '-- code to prevent glitch
        ' Re-enabled only now, so splitter moves and zooms made by the user from here on are saved
        ' again.
        _allowSplitterMovedEvent = True

        ' Subscribers receive the enum name as text, for example "Tri".
        RaiseEvent LayoutChanged(l.ToString)

    End Sub

    ''' <summary>
    ''' Asks each active frame to react to the current settings and collects at most one message.
    ''' Several failing frames therefore produce a single message box.
    ''' </summary>
    Private Sub DataModeChanged(ByRef activeviewframes As ViewFrame(), ByVal setting As Options)

        Dim msg As String = Nothing
        Dim frameMsg As String
        For Each frame As ViewFrame In _activeviewframes
            frameMsg = Nothing
            frameMsg = frame.OnDataModeChanged(UserSettings.Settings)
            ' In VB, comparing a String with = to Nothing treats Nothing like "". An empty message
            ' is treated as no message, and only the first non-empty one is kept.
            If msg = Nothing And Not frameMsg = Nothing Then msg = frameMsg
        Next
        ' The box is shown only after every frame has been asked, so a failing frame does not stop
        ' the remaining ones from updating.
        If Not msg = Nothing Then
            MessageBox.Show(msg, Translator.LibraryNotLoadedTitle)
        End If

    End Sub

    ''' <summary>
    ''' A view opens on the last coordinate gone to (stored in EPSG:3785); before the first, on the
    ''' data loader's default position.
    ''' </summary>
    Private Sub InitializeViewFrame(ByVal frame As ViewFrame)
        ' A stored coordinate of exactly (0, 0) counts as never having gone anywhere, so a real
        ' position at that point also opens on the default.
        If UserSettings.Settings.LastX = 0 AndAlso UserSettings.Settings.LastY = 0 Then
            frame.GotoDefaultLatLon()
        Else
            frame.MapMain.PanTo(UserSettings.Settings.LastX, UserSettings.Settings.LastY)
        End If
    End Sub
    ''' <summary>
    ''' Pans all active frames to a coordinate given in any EPSG projection, persists it, and
    ''' announces it in the link projection. Any exception is logged rather than thrown.
    ''' </summary>
    Private Sub GoToCoord(ByVal x As Double, ByVal y As Double, epsg As Integer, epsgname As String, epsgparams As String)
        Try
            ' The input copies are kept for logging, because Reproject replaces x and y with the
            ' converted values.
            Dim x_orig As Double = x
            Dim y_orig As Double = y
            ' Numbers are formatted with _numberFormat_EnUS, so logs use the same decimal
            ' separator whatever the machine culture.
            Logger.WriteEntries(New String() {"GoToCoord", String.Format("X: {0}; Y: {1} [{2} {3} {4}]", x.ToString(_numberFormat_EnUS), y.ToString(_numberFormat_EnUS), epsg.ToString(), epsgname, epsgparams)}, "Information")
            Dim errorText As String = String.Empty
            ' Converts x and y from the caller's projection to EPSG:3785, the projection the maps
            ' pan in. errorText is filled on failure.
            _proj.Reproject(epsg, 3785, epsgparams, Projector2.MERCATOR_PARAMS, x, y, errorText)
            ' A failed reprojection is logged, and nothing is panned or saved.
            If errorText <> String.Empty Then
                Logger.WriteEntry(String.Format("Error when reprojecting {0} {1} from {2} to {3}: {4}", x_orig, y_orig, epsgname, "Spherical Mercator", errorText), "Error")
                Exit Sub
            End If
            ' Always pan in EPSG:3785
            For Each frame As ViewFrame In _activeviewframes
                frame.MapMain.PanTo(x, y)
            Next
            ' Save to latest extent to config
            UserSettings.Settings.LastX = x
            UserSettings.Settings.LastY = y
            UserSettings.Settings.SaveLastCoord()

            errorText = String.Empty
            ' Converts the Mercator values to the link projection chosen in settings. A failure
            ' here is only logged, and the event below still goes out with x and y as Reproject
            ' left them.
            _proj.Reproject(3785, UserSettings.Settings.LinkEPSG, Projector2.MERCATOR_PARAMS, UserSettings.Settings.LinkEPSGParams, x, y, errorText)
            If errorText <> String.Empty Then
                Logger.WriteEntry(String.Format("Error when reprojecting {0} {1} from {2} to {3}: {4}", x_orig, y_orig, "Spherical Mercator", UserSettings.Settings.LinkEPSGName, errorText), "Error")
            End If
            RaiseEvent SelectedPointChanged(x, y)
            Logger.WriteEntries(New String() {"Success: GoToCoord triggering event SelectedPointChanged", String.Format("X: {0}; Y: {1} [{2} {3} {4}]", x.ToString(_numberFormat_EnUS), y.ToString(_numberFormat_EnUS), UserSettings.Settings.LinkEPSG, UserSettings.Settings.LinkEPSGName, UserSettings.Settings.LinkEPSGParams)}, "Information")

        Catch ex As Exception
            ' x and y in this entry are whatever they held when the exception occurred, so they
            ' may already be reprojected.
            Logger.WriteEntries(New String() {"GoToCoord", ex.Message, String.Format("X: {0}; Y: {1} [{2} {3} {4}]", x.ToString(_numberFormat_EnUS), y.ToString(_numberFormat_EnUS), epsg.ToString(), epsgname, epsgparams)}, "Error")
        End Try


    End Sub
    ''' <summary>
    ''' Toggles a toolbar button by name and keeps at most one button checked. It then tells every
    ''' active frame which tool is active. The name must be the key of a ToolStripButton in
    ''' toolStrip1. For example, clicking DistanceStripButton while AreaStripButton is checked
    ''' checks Distance, unchecks Area, and sets ActiveNode to -1. Clicking Distance again only
    ''' unchecks it.
    ''' </summary>
    Private Sub UpdateButton(ByVal button As String)

        ' The state is read before toggling; checked = True means this click is turning the button
        ' off.
        Dim checked As Boolean = CType(toolStrip1.Items(button), ToolStripButton).Checked

        CType(toolStrip1.Items(button), ToolStripButton).Checked = Not checked

        ' An empty _lastButton means no button has been pressed yet. Pressing the same button
        ' twice skips this step, so the toggle above is not undone.
        If Not _lastButton = "" And Not _lastButton = button Then
            CType(toolStrip1.Items(_lastButton), ToolStripButton).Checked = False
        End If

        _lastButton = button

        ' This is important to include for all states otherwise the binding/databinding gets screwed up and the view screws up, reports tells what mode it is wrong (Im js guessing not cos i realised something else to do with state wasnt working and i altered the top case statement in this sub but there maybe and issue with the button state not being set esp using user options set in xml).
        _activeviewframes.PerformAction(Sub(m) m.ActiveButton = button)

        ' The node setup below runs only when the button is being switched on.
        If Not checked Then
            For Each frame As ViewFrame In _viewframes
                Select Case button

                    Case "LocationStripButton"
                        ' The location tool sets ActiveNode to 1, while every measuring tool below
                        ' sets it to -1. Export image changes nothing.
                        _activeviewframes.PerformAction(Sub(m) m.ActiveNode = 1)
                    Case "DistanceStripButton"
                        _activeviewframes.PerformAction(Sub(m) m.ActiveNode = -1)
                    Case "BearingStripButton"
                        _activeviewframes.PerformAction(Sub(m) m.ActiveNode = -1)
                    Case "AreaStripButton"
                        _activeviewframes.PerformAction(Sub(m) m.ActiveNode = -1)
                    Case "HeightStripButton"
                        _activeviewframes.PerformAction(Sub(m) m.ActiveNode = -1)
                    Case "ElevationStripButton"
                        _activeviewframes.PerformAction(Sub(m) m.ActiveNode = -1)
                    Case "ExportImageStripButton"

                End Select
            Next
        End If

    End Sub

    ''' <summary>
    ''' One handler serves all four splitters. It recomputes every splitter percentage of the
    ''' current layout, not only the sender's, and saves them all.
    ''' </summary>
    Private Sub SplitContainer_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved, SplitContainer2.SplitterMoved, SplitContainer3.SplitterMoved, SplitContainer4.SplitterMoved

        If _allowSplitterMovedEvent Then 'to prevent a Zorder Error dialog box when opening on some computers
            ' here we update the percentage positions as physical screens change in size AND we can then use this class to set the layout
            ' Once on the layout is changed we read via the layout change rather than the splitter move

            Select Case UserSettings.Settings.LayoutType
                Case Mivolor20.Layout.Dual
                    GetSplitterPercentage(SplitContainer1.SplitterDistance, Me.Width, UserSettings.Settings.DualSplitContainer1)
                Case Mivolor20.Layout.Tri
                    GetSplitterPercentage(SplitContainer2.SplitterDistance, Me.Width, UserSettings.Settings.TriSplitContainer2)
                    GetSplitterPercentage(SplitContainer4.SplitterDistance, Me.Height, UserSettings.Settings.TriSplitContainer4)
                Case Mivolor20.Layout.Tetra
                    GetSplitterPercentage(SplitContainer1.SplitterDistance, Me.Width, UserSettings.Settings.TetraSplitContainer1)
                    GetSplitterPercentage(SplitContainer3.SplitterDistance, Me.Height, UserSettings.Settings.TetraSplitContainer3)
                    GetSplitterPercentage(SplitContainer4.SplitterDistance, Me.Height, UserSettings.Settings.TetraSplitContainer4)
                Case Mivolor20.Layout.Penta
                    GetSplitterPercentage(SplitContainer1.SplitterDistance, Me.Width, UserSettings.Settings.PentaSplitContainer1)
                    GetSplitterPercentage(SplitContainer2.SplitterDistance, Me.Width, UserSettings.Settings.PentaSplitContainer2)
                    GetSplitterPercentage(SplitContainer3.SplitterDistance, Me.Height, UserSettings.Settings.PentaSplitContainer3)
                    GetSplitterPercentage(SplitContainer4.SplitterDistance, Me.Height, UserSettings.Settings.PentaSplitContainer4)
            End Select

            ' Runs on every allowed move, including moves caused by resizing, so the saved
            ' percentages follow the current window size.
            UserSettings.Settings.SaveSplitterDistances()
        End If
    End Sub

    ''' <summary>
    ''' Converts a pixel distance to a percentage of compareWith. For example, 300 of 800 gives
    ''' 37.5. Values under 40 pixels, or beyond compareWith, leave store unchanged. Because the
    ''' settings properties are passed ByRef, VB copies the value back after the call. On an early
    ''' exit, the old value is written back unchanged.
    ''' </summary>
    Private Sub GetSplitterPercentage(ByVal distance As Integer, ByVal compareWith As Integer, ByRef store As Double)
        ' Integer / Integer gives a Double in VB, so a zero compareWith produces Infinity or NaN
        ' here instead of an exception. The check below then exits before anything is stored.
        Dim percentage As Double = distance / compareWith * 100
        If distance < 40 Or distance > compareWith Then
            Exit Sub
        End If
        store = percentage
    End Sub

#End Region

#Region "Event Triggers"

    ''' <summary>
    ''' Outside ChangeLayout, stores the ortho zoom of every frame in the current layout, not just
    ''' the sender's, and saves them. It always reports the sender's new zoom with its view index.
    ''' </summary>
    Private Sub OnZoomChanged(ByVal sender As Object, ByVal e As ZoomEventArgs)
        ' Skipped while ChangeLayout runs, so zooms applied by ConfigureMap from the settings are
        ' not written straight back.
        If _allowSplitterMovedEvent Then
            ' Only need to store extra info for ortho no need for anything else as oblique is fixed on just one base
            Select Case UserSettings.Settings.LayoutType
                Case Mivolor20.Layout.Mono
                    UserSettings.Settings.MonoViewFrame3Zoom = ViewFrame3.MapMain.OrthoZoom
                Case Mivolor20.Layout.Dual
                    UserSettings.Settings.DualViewFrame1Zoom = ViewFrame1.MapMain.OrthoZoom
                    UserSettings.Settings.DualViewFrame3Zoom = ViewFrame3.MapMain.OrthoZoom
                Case Mivolor20.Layout.Tri
                    UserSettings.Settings.TriViewFrame3Zoom = ViewFrame3.MapMain.OrthoZoom
                    UserSettings.Settings.TriViewFrame4Zoom = ViewFrame4.MapMain.OrthoZoom
                    UserSettings.Settings.TriViewFrame5Zoom = ViewFrame5.MapMain.OrthoZoom
                Case Mivolor20.Layout.Tetra
                    UserSettings.Settings.TetraViewFrame1Zoom = ViewFrame1.MapMain.OrthoZoom
                    UserSettings.Settings.TetraViewFrame2Zoom = ViewFrame2.MapMain.OrthoZoom
                    UserSettings.Settings.TetraViewFrame4Zoom = ViewFrame4.MapMain.OrthoZoom
                    UserSettings.Settings.TetraViewFrame5Zoom = ViewFrame5.MapMain.OrthoZoom
                Case Mivolor20.Layout.Penta
                    UserSettings.Settings.PentaViewFrame1Zoom = ViewFrame1.MapMain.OrthoZoom
                    UserSettings.Settings.PentaViewFrame2Zoom = ViewFrame2.MapMain.OrthoZoom
                    UserSettings.Settings.PentaViewFrame3Zoom = ViewFrame3.MapMain.OrthoZoom
                    UserSettings.Settings.PentaViewFrame4Zoom = ViewFrame4.MapMain.OrthoZoom
                    UserSettings.Settings.PentaViewFrame5Zoom = ViewFrame5.MapMain.OrthoZoom
            End Select

            ' Saves once after all zooms of the layout have been copied.
            UserSettings.Settings.SaveZoomSettings()
        End If

        ' Raised even when storing is skipped, so zooms set during a layout change are still
        ' reported to subscribers.
        RaiseEvent ZoomChanged(e.Zoom, GetViewIndex(sender))

    End Sub

    ''' <summary>
    ''' The minimum and maximum zoom handlers below only forward the new limit, tagged with the
    ''' sender's view index. Nothing is stored.
    ''' </summary>
    Private Sub OnMinimumOrthoZoomChanged(ByVal sender As Object, ByVal e As ZoomEventArgs)


        RaiseEvent MinimumOrthoZoomChanged(e.Zoom, GetViewIndex(sender))

    End Sub

    Private Sub OnMaximumOrthoZoomChanged(ByVal sender As Object, ByVal e As ZoomEventArgs)


        RaiseEvent MaximumOrthoZoomChanged(e.Zoom, GetViewIndex(sender))

    End Sub
    Private Sub OnMinimumObliqueZoomChanged(ByVal sender As Object, ByVal e As ZoomEventArgs)


        RaiseEvent MinimumObliqueZoomChanged(e.Zoom, GetViewIndex(sender))

    End Sub

    Private Sub OnMaximumObliqueZoomChanged(ByVal sender As Object, ByVal e As ZoomEventArgs)


        RaiseEvent MaximumObliqueZoomChanged(e.Zoom, GetViewIndex(sender))

    End Sub
    ''' <summary>
    ''' Carries no value, only the index of the view whose state changed.
    ''' </summary>
    Private Sub OnIsIntelligentChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        RaiseEvent IsIntelligentChanged(GetViewIndex(sender))

    End Sub
    ''' <summary>
    ''' Raises ViewChanged, builds a mode string from the new view plus the frame's current
    ''' orientation, raises ModeChanged, and then passes the mode to OnModeChanged, in that order.
    ''' </summary>
    Private Sub OnViewChanged(ByVal sender As Object, ByVal e As ViewEventArgs)
        Dim viewindex As Integer = GetViewIndex(sender)
        RaiseEvent ViewChanged(e.View.ToString, viewindex)

        ' viewindex is 1-based, hence the -1 when indexing _viewframes.
        Dim newMode As String = UserSettings.ViewAndOrientationToMode(e.View, _viewframes(viewindex - 1).MapMain.Orientation)

        RaiseEvent ModeChanged(newMode, viewindex)

        OnModeChanged(viewindex, newMode)
    End Sub

    ''' <summary>
    ''' Mirrors OnViewChanged: the new orientation is combined with the frame's current view to form
    ''' the mode.
    ''' </summary>
    Private Sub OnOrientationChanged(ByVal sender As System.Object, ByVal e As OrientationEventArgs)
        Dim viewindex As Integer = GetViewIndex(sender)
        RaiseEvent OrientationChanged(e.Orientation.ToString, viewindex)

        Dim newMode As String = UserSettings.ViewAndOrientationToMode(_viewframes(viewindex - 1).MapMain.View, e.Orientation)

        RaiseEvent ModeChanged(newMode, viewindex)

        OnModeChanged(viewindex, newMode)
    End Sub
    ''' <summary>
    ''' Forwards only the projection's Name, not the projection object.
    ''' </summary>
    Private Sub OnProjectionChanged(ByVal sender As Object, ByVal e As ProjectionEventArgs)
        RaiseEvent ProjectionChanged(e.Projection.Name, GetViewIndex(sender))
    End Sub
    Private Sub OnGridStyleChanged(ByVal sender As Object, ByVal e As GridStyleEventArgs)

        RaiseEvent GridStyleChanged(e.GridStyle.ToString, GetViewIndex(sender))

    End Sub

    ''' <summary>
    ''' The click, double-click and move handlers forward the X and Y from the map's mouse arguments
    ''' unchanged, together with the view index.
    ''' </summary>
    Private Sub OnMapClick(ByVal sender As Object, e As MapMouseEventArgs)

        RaiseEvent MapClick(e.X, e.Y, GetViewIndex(sender))

    End Sub
    Private Sub OnMapDoubleClick(ByVal sender As Object, e As MapMouseEventArgs)

        RaiseEvent MapDoubleClick(e.X, e.Y, GetViewIndex(sender))

    End Sub
    Private Sub OnMapMove(ByVal sender As Object, e As MapMouseEventArgs)

        RaiseEvent MapMove(e.X, e.Y, GetViewIndex(sender))

    End Sub
#End Region

End Class
