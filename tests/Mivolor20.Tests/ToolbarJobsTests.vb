Imports System.Reflection
Imports Microsoft.Win32
Imports Mivolor.Controls
Imports Mivolor20
Imports Xunit

' The viewer's toolbar and File/Layout menu jobs, driven through its own buttons, menu items,
' map mouse handlers and dialogs as a user drives them.
Public Class ToolbarJobsTests

    ''' <summary>
    ''' Feet per metre, used to turn expected metric lengths into the feet text that the status bar
    ''' shows.
    ''' </summary>
    Private Const Ft As Double = 3.2808399
    ''' <summary>
    ''' Dual layout with ortho view 1 and north-facing view 3, both at zoom 18, in feet. Each
    ''' measure gets its own column name, so an event's field argument shows which setting it came
    ''' from.
    ''' </summary>
    Private Shared ReadOnly Measuring As String() = {"LayoutType=Dual", "DualViewFrame1Mode=ORTHO", "DualViewFrame1Zoom=18", "DualViewFrame3Mode=NORTH", "DualViewFrame3Zoom=18",
        "DistanceUnits=Feet", "LocationProj=Other", "Table=Parcels", "ColumnDistance=Len", "ColumnArea=Surface", "ColumnBearing=Azimuth", "ColumnHeight=H", "ColumnElevation=Z", "ColumnX=East", "ColumnY=North"}

    Private Shared Function Status(ByVal v As MivolorViewer, ByVal view As Integer) As String
        ' Single fails if the view frame has no status strip or more than one.
        Return FindAll(Of StatusStrip)(Frame(v, view)).Single().Items("toolStripStatusMeasure").Text
    End Function

    ' Clicks a toolbar button through the toolbar's own mouse handlers (under Mono PerformClick
    ' raises the button's Click but not the toolbar's ItemClicked).
    Private Shared Sub Press(ByVal v As MivolorViewer, ByVal name As String)
        Dim b As ToolStripItem = Item(v, name)
        ' The item's Bounds are in the toolbar's coordinates, so the centre point is given
        ' relative to the strip.
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, b.Bounds.X + b.Width \ 2, b.Bounds.Y + b.Height \ 2, 0)
        For Each s As String In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
            ' The handlers are non-public, so each is invoked on the owning toolbar with the same
            ' event arguments.
            GetType(ToolStrip).GetMethod(s, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(b.Owner, {e})
        Next
    End Sub

    ' Clicks at pixel (x, y) of a map, twice for a double click, through the map's own mouse handlers.
    Private Shared Sub ClickMap(ByVal m As Map, ByVal x As Integer, ByVal y As Integer, Optional ByVal twice As Boolean = False)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        ' A double click repeats the down and up around OnMouseDoubleClick after a full single
        ' click, in the order Windows Forms raises them.
        Dim steps As String() = If(twice, {"OnMouseDown", "OnMouseClick", "OnMouseUp", "OnMouseDown", "OnMouseDoubleClick", "OnMouseUp"}, {"OnMouseDown", "OnMouseClick", "OnMouseUp"})
        For Each s As String In steps
            GetType(Map).GetMethod(s, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, {e})
        Next
    End Sub

    ' WithViewer on the given settings with the ones these tests start from on top.
    Private Shared Sub WithViewer(ByVal settings As String(), ByVal test As Action(Of MivolorViewer))
        ' Every test shares English, FentafenMivolor mode and one start point; that LastX is the
        ' text the coordinate dialog later shows.
        ViewerTestSupport.WithViewer(settings.Concat({"Language=en", "MapDataMode=FentafenMivolor", "LastX=1491681.1766", "LastY=6891041.7239"}), test)
    End Sub

    <Fact>
    Public Sub ZoomButtonsStepEveryViewSaveTheLayoutZoomsAndTellTheHost()
        WithViewer({"LayoutType=Dual", "DualViewFrame1Mode=ORTHO", "DualViewFrame1Zoom=16", "DualViewFrame3Mode=NORTH", "DualViewFrame3Zoom=18"},
            Sub(v)
                Dim zooms As New List(Of String)
                ' ZoomChanged gives the zoom, then the view index, and each is recorded as
                ' "index:zoom".
                AddHandler v.ZoomChanged, Sub(z, i) zooms.Add(i & ":" & z)
                ' All five maps are read, inactive ones too, and each must step by one.
                Dim before As Integer() = {1, 2, 3, 4, 5}.Select(Function(i) MapOf(v, i).OrthoZoom).ToArray()
                Press(v, "ZoomInStripButton")
                Assert.Equal(before.Select(Function(z) z + 1), {1, 2, 3, 4, 5}.Select(Function(i) MapOf(v, i).OrthoZoom))
                Assert.Contains("1:17", zooms)
                Assert.Contains("3:19", zooms)
                ' Only the Dual layout's keys are checked: 16 becomes 17 and 18 becomes 19.
                Assert.Equal({"17", "19"}, {Stored("DualViewFrame1Zoom"), Stored("DualViewFrame3Zoom")})
                Press(v, "ZoomOutStripButton")
                ' Zooming out writes the starting zooms back.
                Assert.Equal({"16", "18"}, {Stored("DualViewFrame1Zoom"), Stored("DualViewFrame3Zoom")})
            End Sub)
    End Sub

    <Fact>
    Public Sub LayoutMenuShowsTheViewsMovesTheCheckAndSavesAndRestoresLayoutAndSplitters()
        WithViewer({"LayoutType=Mono", "PentaSplitContainer1=30"},
            Sub(v)
                Dim layouts As New List(Of String)
                AddHandler v.LayoutChanged, Sub(l) layouts.Add(l)
                ' Menu items take PerformClick directly; toolbar buttons go through Press instead.
                DirectCast(Item(v, "PentaViewToolStripMenuItem"), ToolStripMenuItem).PerformClick()
                Assert.Equal({1, 2, 3, 4, 5}, FindAll(Of ViewFrame)(v).Where(Function(f) f.Visible).Select(Function(f) f.ViewIndex).OrderBy(Function(i) i))
                Assert.True(DirectCast(Item(v, "PentaViewToolStripMenuItem"), ToolStripMenuItem).Checked)
                Assert.False(DirectCast(Item(v, "SingleToolStripMenuItem"), ToolStripMenuItem).Checked)
                Assert.Equal({"Penta"}, layouts)
                Assert.Equal("Penta", Stored("LayoutType"))
                Dim split As SplitContainer = FindAll(Of SplitContainer)(v).Single(Function(c) c.Name = "SplitContainer1")
                ' The stored 30 is a percentage of the viewer's width, checked to within 3 pixels.
                Assert.InRange(split.SplitterDistance, v.Width * 0.3 - 3, v.Width * 0.3 + 3)
                ' A dragged splitter is saved as a percentage and a new viewer opens on it.
                split.SplitterDistance = 420
                ' Expected value: for example, 420 pixels on a 1000-pixel-wide viewer is stored as
                ' 42, compared to 6 digits.
                Assert.Equal(420 / v.Width * 100, Double.Parse(Stored("PentaSplitContainer1"), Globalization.CultureInfo.InvariantCulture), 6)
                Using again As Form = OpenViewer().FindForm()
                    Assert.True(DirectCast(again.Controls(0), MivolorViewer).IsViewActive(1))
                    ' Rounding through the percentage allows the reopened splitter to sit up to 3
                    ' pixels from 420.
                    Assert.InRange(FindAll(Of SplitContainer)(again).Single(Function(c) c.Name = "SplitContainer1").SplitterDistance, 417, 423)
                End Using
            End Sub)
    End Sub

    Private Shared Sub ChooseLayouts(ByVal v As MivolorViewer, ByVal ParamArray items As String())
        For Each name As String In items
            DirectCast(Item(v, name & "ToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            ' DoEvents lets the queued layout work run before the next click or assertion.
            Application.DoEvents()
        Next
    End Sub

    <Fact>
    Public Sub EveryActiveViewIsShownAfterEachLayoutSwitch()
        WithViewer({"LayoutType=Mono"},
            Sub(v)
                ' The layouts go back to FourViews and Dual, so a view hidden by an earlier switch
                ' would show up here.
                For Each layout As String In {"FourViews", "Single", "Dual", "FourViews", "Dual"}
                    ChooseLayouts(v, layout)
                    ' Each view the viewer reports as active must be visible with a nonzero width
                    ' and height.
                    Assert.All({1, 2, 3, 4, 5}.Where(Function(i) v.IsViewActive(i)), Sub(i) Assert.True(Frame(v, i).Visible AndAlso Frame(v, i).Width > 0 AndAlso Frame(v, i).Height > 0, layout & " view " & i))
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub AnOrthoViewStaysOrthoOverLayoutSwitches()
        WithViewer({"LayoutType=Mono", "DualViewFrame1Mode=ORTHO", "DualViewFrame3Mode=NORTH"},
            Sub(v)
                ChooseLayouts(v, "Dual", "Single", "Dual")
                ' The live views report MOSAIC and DISCRETE, while the stored modes keep the names
                ' ORTHO and NORTH.
                Assert.Equal({"MOSAIC", "DISCRETE"}, {v.GetViewType(1), v.GetViewType(3)})
                Assert.Equal({"ORTHO", "NORTH"}, {Stored("DualViewFrame1Mode"), Stored("DualViewFrame3Mode")})
            End Sub)
    End Sub

    <Fact>
    Public Sub LayoutSwitchesOpenEachViewAtItsStoredZoomAndKeepTheStoredZooms()
        ' Each layout has its own zoom key for each frame, and every value differs, so a value
        ' read from the wrong key would show.
        Dim zooms As String() = {"MonoViewFrame3Zoom=19", "TriViewFrame3Zoom=16", "TriViewFrame4Zoom=17", "TriViewFrame5Zoom=18", "DualViewFrame1Zoom=15", "DualViewFrame3Zoom=18"}
        WithViewer({"LayoutType=Mono", "MonoViewFrame3Mode=ORTHO", "TriViewFrame3Mode=ORTHO", "TriViewFrame4Mode=ORTHO", "TriViewFrame5Mode=ORTHO", "DualViewFrame1Mode=ORTHO", "DualViewFrame3Mode=ORTHO"}.Concat(zooms).ToArray(),
            Sub(v)
                ChooseLayouts(v, "ThreeViews")
                ' ThreeViews opens views 3 to 5 at the Tri zooms 16, 17 and 18.
                Assert.Equal({16, 17, 18}, {3, 4, 5}.Select(Function(i) MapOf(v, i).OrthoZoom))
                ChooseLayouts(v, "Single", "Dual")
                Assert.Equal({15, 18}, {1, 3}.Select(Function(i) MapOf(v, i).OrthoZoom))
                ' Each "key=value" is rebuilt from the stored value, so switching layouts must not
                ' overwrite any zoom.
                Assert.Equal(zooms, zooms.Select(Function(z) z.Split("="c)(0) & "=" & Stored(z.Split("="c)(0))))
            End Sub)
    End Sub

    <Fact>
    Public Sub GoToXyPicksAShippedProjectionRefusesANonNumberAndPansEveryActiveView()
        WithShippedEpsg(Sub() WithViewer({"LayoutType=Dual", "EPSGMostUsed=3785"}.Concat(Wgs84Link).ToArray(),
            Sub(v)
                Dim selected As Double() = Nothing, listed As Integer, refused As String = Nothing
                AddHandler v.SelectedPointChanged, Sub(x, y) selected = {x, y}
                ' The projection handler is registered inside the coordinate one, so it waits for
                ' the projection dialog that btnSelectProj opens.
                WhenShown("CoordinateForm", Sub(c)
                    WhenShown("ProjectionForm", Sub(p)
                        ' The first mode lists the shipped projections, and their count must match
                        ' the entries in the epsg file.
                        Find(Of ComboBox)(p, "cmbMode").SelectedIndex = 0
                        listed = Find(Of ListView)(p, "lvwProjections").Items.Count
                        Find(Of ListView)(p, "lvwProjections").Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "4326").Selected = True
                        Find(Of Button)(p, "btnOK").PerformClick()
                    End Sub)
                    Find(Of Button)(c, "btnSelectProj").PerformClick()
                    Find(Of TextBox)(c, "txtLon").Text = "13.4 E"
                    ' The error text and the OK button's Enabled state are joined into one string
                    ' for a single assertion.
                    refused = CType(c.GetType().GetProperty("errorProvider1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(c), ErrorProvider).GetError(Find(Of TextBox)(c, "txtLon")) & Find(Of Button)(c, "btnOK").Enabled
                    Find(Of TextBox)(c, "txtLon").Text = "13.4"
                    Find(Of TextBox)(c, "txtLat").Text = "52.5"
                    Find(Of Button)(c, "btnOK").PerformClick()
                End Sub)
                Press(v, "XYStripButton")
                ' The epsg file sits under the folder named by Path in the machine key, and each
                ' entry line starts with "<".
                Assert.Equal(IO.File.ReadLines(IO.Path.Combine(Registry.LocalMachine.OpenSubKey(Key).GetValue("Path"), "epsg")).Count(Function(l) l.StartsWith("<")), listed)
                Assert.Equal("Numeric value requiredFalse", refused)
                Assert.Equal({13.4, 52.5}, selected.Select(Function(d) Math.Round(d, 6)))
                ' Spherical Mercator: x = lon·π/180·R and y = R·ln(tan(π/4 + lat·π/360)); for
                ' 13.4° x is about 1491681, the start LastX.
                Dim mercator As New XY(13.4 * Math.PI / 180 * 6378137, 6378137 * Math.Log(Math.Tan(Math.PI / 4 + 52.5 * Math.PI / 360)))
                For Each view As Integer In {1, 3}
                    Assert.Equal(mercator.X, MapOf(v, view).WorldPoint.X, 3)
                    Assert.Equal(mercator.Y, MapOf(v, view).WorldPoint.Y, 3)
                Next
                ' The chosen 4326 joins 3785 in the most-used list, separated by ";".
                Assert.Equal("3785;4326", Stored("EPSGMostUsed"))
            End Sub))
    End Sub

    <Fact>
    Public Sub CancelledCoordinateDialogKeepsTheLastAcceptedPoint()
        WithViewer({"LayoutType=Mono"},
            Sub(v)
                Dim shown As New List(Of String)
                WhenShown("CoordinateForm", Sub(c)
                                                ' Records the longitude shown each time the dialog
                                                ' opens; the second opening must not show the
                                                ' cancelled "99".
                                                shown.Add(Find(Of TextBox)(c, "txtLon").Text)
                                                Find(Of TextBox)(c, "txtLon").Text = "99"
                                                Find(Of Button)(c, "btnCancel").PerformClick()
                                            End Sub)
                Press(v, "XYStripButton")
                WhenShown("CoordinateForm", Sub(c)
                                                shown.Add(Find(Of TextBox)(c, "txtLon").Text)
                                                Find(Of Button)(c, "btnCancel").PerformClick()
                                            End Sub)
                Press(v, "XYStripButton")
                Assert.Equal({"1491681.1766", "1491681.1766"}, shown)
            End Sub)
    End Sub

    ' Ground metres per screen pixel at zoom 18 where a map is centred.
    Private Shared Function GroundPerPixel(ByVal m As Map) As Double
        ' 156543.03392804097 m/px is 2π·6378137/256, the resolution at zoom 0 at the equator;
        ' dividing by 2^18 gives zoom 18, and the cosine applies the latitude found by inverse
        ' Mercator, 2·atan(exp(y/R)) − π/2.
        Return 156543.03392804097 / 2 ^ 18 * Math.Cos(2 * Math.Atan(Math.Exp(m.WorldPoint.Y / 6378137)) - Math.PI / 2)
    End Function

    <Fact>
    Public Sub DistanceAreaAndBearingToolsMeasureOnEveryActiveViewAndShowFeetOnce()
        WithViewer(Measuring.Concat(Wgs84Link).ToArray(),
            Sub(v)
                Dim told As New List(Of String), m1 As Map = MapOf(v, 1), m3 As Map = MapOf(v, 3), g As Double = GroundPerPixel(m1)
                ' Dividing by 200·g turns a 200-pixel line into 1, so the events can be compared
                ' without the latitude.
                AddHandler v.DistanceMeasured, Sub(x, t, f) told.Add(String.Join(" ", Math.Round(x / (200 * g), 3), t, f))
                ' The triangle (100,100), (300,100), (300,300) covers 200·200/2 = 20000 square
                ' pixels, so dividing by 20000·g² gives 1.
                AddHandler v.AreaMeasured, Sub(x, t, f) told.Add(String.Join(" ", Math.Round(x / (20000 * g * g), 3), t, f))
                AddHandler v.BearingMeasured, Sub(x, t, f) told.Add(String.Join(" ", x, t, f))
                Press(v, "DistanceStripButton")
                ' A single click starts a line and a double click ends it: 200 pixels across view
                ' 1.
                ClickMap(m1, 100, 200) : ClickMap(m1, 300, 200, True)
                Assert.Equal(String.Format(Globalization.CultureInfo.InvariantCulture, "Distance = {0:0.00} ft", 200 * g * Ft), Status(v, 1))
                ' 50 pixels on view 3 is reported as 0.25 of the 200-pixel line.
                ClickMap(m3, 100, 200) : ClickMap(m3, 100, 150, True)
                Press(v, "AreaStripButton")
                ' Choosing Area unchecks Distance.
                Assert.Equal({False, True}, {"DistanceStripButton", "AreaStripButton"}.Select(Function(n) DirectCast(Item(v, n), ToolStripButton).Checked))
                ClickMap(m1, 100, 100) : ClickMap(m1, 300, 100) : ClickMap(m1, 300, 300, True)
                Assert.Matches("^Area = \d+\.\d{3} ft2$", Status(v, 1))
                ' The area in ft² must equal 20000·g²·Ft² to within two decimals.
                Assert.Equal(1, Double.Parse(Status(v, 1).Split(" "c)(2), Globalization.CultureInfo.InvariantCulture) / (20000 * g * g * Ft * Ft), 2)
                Press(v, "BearingStripButton")
                ' A bearing needs two single clicks; 100 pixels straight right reads 90 degrees.
                ClickMap(m1, 100, 100) : ClickMap(m1, 200, 100)
                Assert.Equal("Bearing = 90.0 degrees", Status(v, 1))
                ' Each event carries the value, the Table setting and that measure's own column
                ' setting.
                Assert.Equal({"1 Parcels Len", "0.25 Parcels Len", "1 Parcels Surface", "90 Parcels Azimuth"}, told)
            End Sub)
    End Sub

    <Fact>
    Public Sub LocationHeightAndElevationToolsLabelTheMapAndTellTheHostWithTheSettingsFields()
        WithViewer(Measuring.Concat(Wgs84Link).ToArray(),
            Sub(v)
                Dim told As New List(Of String), m1 As Map = MapOf(v, 1), m3 As Map = MapOf(v, 3)
                AddHandler v.LocationMeasured, Sub(x, y, t, f) told.Add(String.Join(" ", Math.Round(x), Math.Round(y), t, f))
                AddHandler v.LocationXMeasured, Sub(x, t, f) told.Add(String.Join(" ", Math.Round(x, 2), t, f))
                AddHandler v.LocationYMeasured, Sub(y, t, f) told.Add(String.Join(" ", Math.Round(y, 2), t, f))
                AddHandler v.HeightMeasured, Sub(x, t, f) told.Add(String.Join(" ", Math.Round(x / (100 * GroundPerPixel(m3)), 3), t, f))
                AddHandler v.ElevationMeasured, Sub(x, t, f) told.Add(String.Join(" ", x, t, f))
                Press(v, "LocationStripButton")
                ' A click at the centre measures the start point.
                ClickMap(m1, m1.Width \ 2, m1.Height \ 2)
                ' The location tool leaves two features on the measurements layer.
                Assert.Equal(2, m1.GetDefaultMeasurementsLayer().FeatureCount)
                ' The status shows Mercator X/Y and, through the Other projection, lon/lat in
                ' EPSG:4326.
                Assert.Matches("^X = 149168\d\.\d\d Y = 689104\d\.\d\d \(Mercator\) +\| Lon = 13\.\d{6} º Lat = 52\.\d{6} º \(EPSG:4326\)$", Status(v, 1))
                ' On the oblique view looking north a top 100 pixels further north than its foot.
                Press(v, "HeightStripButton")
                ' Foot at y 250, then top at y 150: a height of 100 pixels.
                ClickMap(m3, 150, 250) : ClickMap(m3, 150, 150)
                Assert.Equal(String.Format(Globalization.CultureInfo.InvariantCulture, "Height = {0:0.00} ft", 100 * GroundPerPixel(m3) * Ft), Status(v, 3))
                Press(v, "ElevationStripButton")
                ClickMap(m3, 10, 10)
                ' Elevation is expected to read 0.00.
                Assert.Equal("Elevation = 0.00 ft", Status(v, 3))
                ' The X and Y events carry lon/lat rounded to two places; the combined location
                ' event carries Mercator metres.
                Assert.Equal({"13.4 Parcels East", "52.5 Parcels North", "1491681 6891042 Parcels East", "1 Parcels H", "0 Parcels Z"}, told)
            End Sub)
    End Sub

    <Fact>
    Public Sub EraserClearsTheActiveViewsMeasurementsAndReleasesTheLastTool()
        ' Without Wgs84Link the same measuring settings still drive the eraser checks.
        WithViewer(Measuring,
            Sub(v)
                Dim m1 As Map = MapOf(v, 1), m3 As Map = MapOf(v, 3), distances As Integer
                AddHandler v.DistanceMeasured, Sub(x, t, f) distances += 1
                Press(v, "DistanceStripButton")
                ClickMap(m1, 100, 100) : ClickMap(m1, 200, 100, True)
                ' One line on each view, so two distance events in all.
                ClickMap(m3, 100, 100) : ClickMap(m3, 200, 100, True)
                ' The eraser clears both active views and unchecks Distance.
                Press(v, "RubberStripButton")
                Assert.Equal({0, 0}, {m1, m3}.Select(Function(m) m.GetDefaultMeasurementsLayer().FeatureCount))
                Assert.False(DirectCast(Item(v, "DistanceStripButton"), ToolStripButton).Checked)
                ' Once the tool is released, clicks no longer measure, so the event count stays 2
                ' and no features appear.
                ClickMap(m1, 100, 100) : ClickMap(m1, 200, 100, True)
                Assert.Equal(2, distances)
                Assert.Equal(0, m1.GetDefaultMeasurementsLayer().FeatureCount)
            End Sub)
    End Sub

    <Fact>
    Public Sub ExportImageWritesAJpegPerActiveViewAndAWorldFileForOrthoViewsAndCancelWritesNothing()
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        WithViewer({"LayoutType=Dual", "DualViewFrame1Mode=ORTHO", "DualViewFrame3Mode=EAST"},
            Sub(v)
                ' Cancelling the dialog must write no file.
                WhenShown("Save As", Sub(d) FindAll(Of Button)(d).Single(Function(b) b.Text = "Cancel").PerformClick())
                DirectCast(Item(v, "ExportStripMenuItem"), ToolStripMenuItem).PerformClick()
                Assert.Empty(IO.Directory.GetFiles(folder))
                WhenShown("Save As", Sub(d)
                                         ' The file name box is taken as the first plain ComboBox
                                         ' with empty text; subclasses of ComboBox are skipped.
                                         FindAll(Of ComboBox)(d).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.Text = "").Text = IO.Path.Combine(folder, "shot.jpg")
                                         FindAll(Of Button)(d).Single(Function(b) b.Text = "Save").PerformClick()
                                     End Sub)
                DirectCast(Item(v, "ExportStripMenuItem"), ToolStripMenuItem).PerformClick()
                ' Files are named base_view<n>_<mode>; only the ortho view, named UNOBLIQUED, gets
                ' a .jgw world file.
                Assert.Equal({"shot_view1_UNOBLIQUED.jgw", "shot_view1_UNOBLIQUED.jpg", "shot_view3_EAST.jpg"}, IO.Directory.GetFiles(folder).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f))
                Using image As Drawing.Image = Drawing.Image.FromFile(IO.Path.Combine(folder, "shot_view3_EAST.jpg"))
                    ' Each JPEG is exactly the size of its map.
                    Assert.Equal(MapOf(v, 3).Size, image.Size)
                End Using
                Dim world As Double() = IO.File.ReadAllLines(IO.Path.Combine(folder, "shot_view1_UNOBLIQUED.jgw")).Select(Function(l) Double.Parse(l, Globalization.CultureInfo.InvariantCulture)).ToArray()
                Dim m As Map = MapOf(v, 1), pixel As Double = m.Extent.Width / m.Width
                ' The world file gives the pixel size, zero rotations, the negated pixel size, and
                ' the centre of the upper-left pixel, half a pixel in from the extent's corner,
                ' compared to 6 places.
                Assert.Equal({pixel, 0, 0, -pixel, m.Extent.Left + pixel / 2, m.Extent.Top - pixel / 2}.Select(Function(d) Math.Round(d, 6)), world.Select(Function(d) Math.Round(d, 6)))
            End Sub)
        IO.Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub SavingMeasurementsItemTogglesItsTextAndTellsTheHost()
        WithViewer({},
            Sub(v)
                Dim told As New List(Of Boolean)
                ' SaveButtonChanged reports the new checked state after each toggle.
                AddHandler v.SaveButtonChanged, Sub(c) told.Add(c)
                Dim save As ToolStripItem = Item(v, "StartSavingMeasurementsToolStripMenuItem")
                ' Each click flips the item between Start and Stop and reports the new state.
                save.PerformClick()
                Assert.Equal("Stop saving measurements", save.Text)
                Assert.True(v.SaveButtonChecked)
                save.PerformClick()
                Assert.Equal("Start saving measurements", save.Text)
                Assert.Equal({True, False}, told)
            End Sub)
    End Sub

End Class
