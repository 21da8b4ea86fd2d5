Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Mivolor.Controls
Imports Mivolor20
Imports Xunit

' The host API's layers, features and styles as a COM host calls them on MivolorViewer, with the
' link projection WGS 84 and the single view layout (view 3 shown, views 1, 2, 4 and 5 hidden).
Public Class HostApiLayerTests

    ''' <summary>
    ''' Wgs84Link with the single-view layout appended. Every test in this class starts the viewer
    ''' from this array.
    ''' </summary>
    Private Shared ReadOnly Wgs84Mono As String() = Wgs84Link.Concat({"LayoutType=Mono"}).ToArray()

    ''' <summary>
    ''' Walks every layer index of view 3's map and keeps only the vector layers. Single throws when
    ''' no layer has the name, or when more than one has it, so a missing or duplicated layer fails
    ''' the test at once.
    ''' </summary>
    Private Shared Function Layer3(ByVal v As MivolorViewer, ByVal name As String) As VectorLayer
        Dim map As Map = MapOf(v, 3)
        Return Enumerable.Range(0, map.GetLayerCount()).Select(AddressOf map.GetLayer).OfType(Of VectorLayer)().Single(Function(l) l.LayerName = name)
    End Function

    ' Longitude and latitude of the point dx, dy pixels right of and below the centre of view 3.
    Private Shared Function LonLat(ByVal v As MivolorViewer, ByVal dx As Double, ByVal dy As Double) As Double()
        Dim map As Map = MapOf(v, 3)
        ' Metres per pixel: the horizontal extent divided by the map width in pixels. For example,
        ' 8000 m across 800 pixels gives 10 m per pixel. r is the sphere radius used in the
        ' inverse Mercator formula below.
        Dim res As Double = (map.Extent.Right - map.Extent.Left) / map.Width, r As Double = 6378137
        ' Screen y grows downwards while northing grows upwards, hence the minus. With 10 m per
        ' pixel, dy = 60 moves the point 600 m south of the centre.
        Dim x As Double = map.WorldPoint.X + dx * res, y As Double = map.WorldPoint.Y - dy * res
        ' Inverse spherical Mercator: longitude is x / r in degrees, and latitude is
        ' 2·atan(e^(y/r)) − π/2. The origin x = y = 0 maps to 0, 0, and x = r·π maps to 180
        ' degrees of longitude.
        Return {x / r * 180 / Math.PI, (2 * Math.Atan(Math.Exp(y / r)) - Math.PI / 2) * 180 / Math.PI}
    End Function

    ' The vertex buffer filled with the given pixel offsets (dx, dy, dx, dy, ...) from the centre.
    Private Shared Sub Vertexes(ByVal v As MivolorViewer, ByVal ParamArray offsets As Double())
        ' Each batch begins here, and the tests follow every batch with exactly one
        ' Add...FromVertexes or ring call. The feature built from it therefore takes the offsets
        ' passed in this call.
        v.StartAddingVertexes()
        ' The offsets are read in pairs. An odd count makes offsets(i + 1) run past the end of the
        ' array and throw.
        For i As Integer = 0 To offsets.Length - 1 Step 2
            Dim p As Double() = LonLat(v, offsets(i), offsets(i + 1))
            v.AddVertex(p(0), p(1))
        Next
    End Sub

    ' The colour drawn dx, dy pixels from the centre of view 3's picture.
    Private Shared Function Pixel(ByVal img As Bitmap, ByVal dx As Integer, ByVal dy As Integer) As Integer
        ' Integer division fixes the centre. For an 800 × 600 image, dx = 0 and dy = 0 read pixel
        ' 400, 300.
        Return img.GetPixel(img.Width \ 2 + dx, img.Height \ 2 + dy).ToArgb()
    End Function

    ' How many pixels of the colour lie in the square of the given half size round dx, dy.
    Private Shared Function Count(ByVal img As Bitmap, ByVal dx As Integer, ByVal dy As Integer, ByVal half As Integer, ByVal colour As Color) As Integer
        ' Range(dx - half, 2 * half) runs from dx - half to dx + half - 1, so the square is 2·half
        ' pixels on a side. With half = 20 it holds 40 × 40 = 1600 pixels, which is the upper
        ' bound the asserts use.
        Return (From x In Enumerable.Range(dx - half, 2 * half) From y In Enumerable.Range(dy - half, 2 * half) Where Pixel(img, x, y) = colour.ToArgb()).Count()
    End Function

    ' A 10 x 10 red picture file for bitmap symbols and texture brushes.
    Private Shared Function RedPicture() As String
        ' The file name is fixed in the temp folder. Every call rewrites the same file, and the
        ' file is left in place afterwards.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "HostApiLayerTests.png")
        Using b As New Bitmap(10, 10)
            Using g As Graphics = Graphics.FromImage(b)
                g.Clear(Color.Red)
            End Using
            b.Save(path, Imaging.ImageFormat.Png)
        End Using
        Return path
    End Function

    ''' <summary>
    ''' Layer counts are measured per view as differences from the start. Views may already hold
    ''' layers when the viewer opens, and a Measurements layer on view 3 outlives RemoveLayers.
    ''' </summary>
    <Fact>
    Public Sub LayersAreAddedFoundAndRemovedPerViewAndTheHostHearsOfIt()
        WithViewer(Wgs84Mono,
            Sub(v)
                Dim events As New List(Of String)
                AddHandler v.PreAddLayer, Sub(n, i) events.Add("pre " & n & i)
                AddHandler v.AddedLayer, Sub(n, i) events.Add("added " & n & i)
                AddHandler v.RemovedLayer, Sub(n, i) events.Add("removed " & n & i)
                Dim before As Integer() = Enumerable.Range(1, 5).Select(AddressOf v.GetLayerCount).ToArray()
                Dim added As Func(Of Integer()) = Function() Enumerable.Range(1, 5).Select(Function(i) v.GetLayerCount(i) - before(i - 1)).ToArray()

                ' After both calls, view 3 holds two more layers and every other view one more,
                ' with B last in view 3. The host's first four events come as pre/added pairs,
                ' with A's pair before B's.
                v.AddVectorLayer("A", 0, True, False, False)
                v.AddVectorLayer("B", 0, False, False, False)
                Assert.Equal({1, 1, 2, 1, 1}, added())
                Assert.Equal({"pre A3", "added A3", "pre B1", "added B1"}, events.Take(4))
                Assert.Equal("B", v.GetLayerName(v.GetLayerCount(3) - 1, 3))

                ' RemoveLayer drops A by name, and RemoveLayers clears the rest. Together they
                ' bring every view back to its starting count, while the Measurements layer stays
                ' on view 3.
                v.RemoveLayer("A", 0, False)
                v.RemoveLayers(0, False, True, False)
                Assert.Equal({0, 0, 0, 0, 0}, added())
                Assert.Contains("removed A3", events)
                Assert.Contains("Measurements", Enumerable.Range(0, v.GetLayerCount(3)).Select(Function(i) v.GetLayerName(i, 3)))

                ' View 0 with True empties view 3 completely, Measurements included. View 1 keeps
                ' its starting count.
                v.RemoveAllLayers(0, True)
                Assert.Equal(0, v.GetLayerCount(3))
                Assert.Equal(before(0), v.GetLayerCount(1))
            End Sub)
    End Sub

    <Fact>
    Public Sub FeaturesInLinkCoordinatesAreDrawnWhereTheyLieAndCounted()
        WithViewer(Wgs84Mono,
            Sub(v)
                ' Nine features end up in layer F. The two-vertex points call gives two, and the
                ' multipoint, polyline, polygon, AddPoints, AddPolyline, AddText and WKT point
                ' calls give one each.
                v.AddVectorLayer("F", 3, True, False, False)
                ' The feature style is set before any feature is added. It holds a red 12-pixel
                ' square symbol, a 6-wide lime pen, a blue brush and magenta bold text, and the
                ' pixel checks below rely on these colours.
                v.AddSimpleSymbolInFeatureStyle("Square", 255, 0, 0, 255, 12, 12, 0, 0, 0, 100)
                v.AddPenInFeatureStyle(0, 255, 0, 255, "Flat", 0, "Solid", "Flat", "Flat", "Miter", 6)
                v.AddSolidBrushInFeatureStyle(0, 0, 255, 255)
                v.SetTextStyleInFeatureStyle("Arial", "Bold", 24, 255, 0, 255, 255, 0, 0, 0, 0, 0)
                Vertexes(v, 0, 0, 60, 0)
                ' The view argument here is 0, yet the points still appear in layer F on view 3.
                ' The red pixels at 0, 0 and 60, 0 show this.
                v.AddPointsFromVertexes("F", 0, True, False)
                v.AddMultipointFromVertexes("F", 3, True, False)
                Vertexes(v, -100, -60, 100, -60)
                v.AddPolylineFromVertexes("F", 3, True, False)
                ' The exterior ring is 200 × 100 pixels below the centre, and the interior ring is
                ' a 40 × 40 hole in its middle. Blue must show at -60, 90, inside the ring, but
                ' not at 0, 90, which lies in the hole.
                Vertexes(v, -100, 40, 100, 40, 100, 140, -100, 140)
                v.AddExteriorRingFromVertexes(3)
                Vertexes(v, -20, 70, 20, 70, 20, 110, -20, 110)
                v.AddInteriorRingFromVertexes(3)
                v.EndPolygon("F", 3, True, False)
                ' Pixel offsets are converted to longitude and latitude for the direct calls. a
                ' and w are symbol points left and right of the centre, b to c is a second line at
                ' y = -120, and t anchors the text up and to the right.
                Dim a As Double() = LonLat(v, -150, 0), b As Double() = LonLat(v, -100, -120), c As Double() = LonLat(v, 100, -120), t As Double() = LonLat(v, 150, -200), w As Double() = LonLat(v, 150, 0)
                v.AddPoints({a(0)}, {a(1)}, "F", 3, True, False)
                v.AddPolyline({b(0), c(0)}, {b(1), c(1)}, "F", 3, True, False)
                v.AddText("F", 3, True, t(0), t(1), "MMM", False)
                ' The WKT coordinates are formatted with the invariant culture, so a comma decimal
                ' separator cannot break the POINT text.
                v.AddVectorWKT("F", 3, True, String.Format(Globalization.CultureInfo.InvariantCulture, "POINT({0} {1})", w(0), w(1)), False)
                Assert.Equal(9, v.GetFeatureCount("F", 3))

                Dim img As Bitmap = CType(Frame(v, 3).GetImage(), Bitmap)
                Assert.Equal({Color.Red, Color.Red, Color.Red, Color.Red, Color.Lime, Color.Lime, Color.Blue}.Select(Function(x) x.ToArgb()),
                             {Pixel(img, 0, 0), Pixel(img, 60, 0), Pixel(img, -150, 0), Pixel(img, 150, 0), Pixel(img, 0, -60), Pixel(img, 0, -120), Pixel(img, -60, 90)})
                Assert.NotEqual(Color.Blue.ToArgb(), Pixel(img, 0, 90))
                ' The text anchor t sits at 150, -200. The 40 × 40 square round 170, -185 need
                ' only hold some magenta, 20 to 1600 pixels, because the glyphs cover part of it.
                Assert.InRange(Count(img, 170, -185, 20, Color.Magenta), 20, 1600)

                ' View 0 with True empties layer F on view 3, as the count of 0 confirms.
                v.RemoveAllFeatures("F", 0, True)
                Assert.Equal(0, v.GetFeatureCount("F", 3))
            End Sub)
    End Sub

    <Fact>
    Public Sub FeatureStyleDrawsLaterFeaturesAndUnknownNamesFallBack()
        WithViewer(Wgs84Mono,
            Sub(v)
                v.AddVectorLayer("S", 3, True, False, False)
                ' Every style name is "bogus", and the hatch brush gets -1 colour parts. The calls
                ' must be accepted, and the layer is then drawn with fallback styles.
                v.AddPenInFeatureStyle(0, 0, 255, 255, "bogus", 0, "bogus", "bogus", "bogus", "bogus", 6)
                v.AddHatchBrushInFeatureStyle("bogus", -1, -1, -1, 0, 255, 0, 0, 255)
                Vertexes(v, -100, -50, 100, -50)
                v.AddPolylineFromVertexes("S", 3, True, False)
                Vertexes(v, -100, 20, 100, 20, 100, 120, -100, 120)
                v.AddExteriorRingFromVertexes(3)
                v.EndPolygon("S", 3, True, False)
                ' This picture is taken before the bitmap symbol is set. Later the pixel at 150, 0
                ' can be compared with what the new point leaves there.
                Dim empty As Bitmap = CType(Frame(v, 3).GetImage(), Bitmap)
                v.AddBitmapSymbolInFeatureStyle(RedPicture(), 0, 0, 0, 100, 200)
                Vertexes(v, 150, 0)
                v.AddPointsFromVertexes("S", 3, True, False)

                Dim img As Bitmap = CType(Frame(v, 3).GetImage(), Bitmap)
                ' A solid blue line, a red cross hatch on a see-through back, an invisible symbol.
                Assert.All({-90, -30, 30, 90}, Sub(x) Assert.Equal(Color.Blue.ToArgb(), Pixel(img, x, -50)))
                ' A cross hatch covers only part of the 40 × 40 square round 0, 70. Between 100
                ' and 1200 of its 1600 pixels must be red.
                Assert.InRange(Count(img, 0, 70, 20, Color.Red), 100, 1200)
                ' The point drawn with the bitmap symbol must leave 150, 0 exactly as it was
                ' before.
                Assert.Equal(Pixel(empty, 150, 0), Pixel(img, 150, 0))
            End Sub)
    End Sub

    <Fact>
    Public Sub LayerStyleSetsWhatTheLayerIsDrawnWith()
        WithViewer(Wgs84Mono,
            Sub(v)
                Dim red As String = RedPicture()
                v.AddVectorLayer("L", 0, True, False, False)
                ' Pens and brushes are cleared first. The Single and index checks below then see
                ' only what this test adds.
                v.ClearPensInLayerStyle("L", 0, True)
                v.ClearBrushesInLayerStyle("L", 0, True)
                ' One pen call serves both lines and polygons: the same Pen object ends up in
                ' LinePens and PolygonPens.
                v.AddPenInLayerStyle("L", 0, True, 0, 0, 255, 255, "bogus", 0, "bogus", "bogus", "bogus", "bogus", 4)
                v.AddTextureBrushInLayerStyle("L", 0, True, red)
                ' A bogus hatch name with -1 colour parts still becomes a cross-hatch HatchBrush.
                ' It sits at index 1, after the texture brush.
                v.AddHatchBrushInLayerStyle("L", 0, True, "bogus", -1, -1, -1, 0, 0, 0, 0, 0)
                ' The bogus symbol name falls back to a circle.
                v.AddSimpleSymbolInLayerStyle("L", 0, True, "bogus", 0, 255, 0, 255, 12, 12, 0, 0, 0, 100)
                ' The character is passed as the text "35" and is stored as '#', whose character
                ' code is 35.
                v.AddCharacterSymbolInLayerStyle("L", 0, True, "35", 0, 0, 0, 255, "Arial", "Regular", 12, -40, 0, 0, 50)
                v.AddBitmapSymbolInLayerStyle("L", 0, True, red, 40, 0, 0, 0, 200)
                v.SetTextStyleInLayerStyle("L", 0, True, "Arial", "bogus", 14, 255, 255, 0, 255, 0, 0, 0, 255, 2)
                Dim layer As VectorLayer = Layer3(v, "L")
                Assert.Same(layer.LinePens.Single(), layer.PolygonPens.Single())
                Assert.IsType(Of TextureBrush)(layer.Brushes(0))
                Assert.Equal(HatchStyle.Cross, DirectCast(layer.Brushes(1), HatchBrush).HatchStyle)
                Assert.Equal(SymbolIconType.Circle, DirectCast(layer.Symbols(0), SimpleSymbol).Type)
                Assert.Equal("#"c, DirectCast(layer.Symbols(1), CharacterSymbol).Character)
                ' The scales follow the order in which the symbols were added. The last arguments
                ' 100, 50 and 200 are read as percentages, giving 1.0, 0.5 and 2.0.
                Assert.Equal({1.0, 0.5, 2.0}, layer.Symbols.Select(Function(s) s.Scale))
                ' The bogus font style falls back to Regular.
                Assert.Equal(FontStyle.Regular, layer.TextStyle.Font.Style)

                Vertexes(v, 0, 0)
                ' The last flag is True here, unlike in the feature-style tests. The checks below
                ' show the layer style drawn: a lime circle at the centre, the red bitmap symbol
                ' to its right, red texture inside the polygon and a blue edge at y = 60.
                v.AddPointsFromVertexes("L", 3, True, True)
                Vertexes(v, -100, 60, 100, 60, 100, 160, -100, 160)
                v.AddExteriorRingFromVertexes(3)
                v.EndPolygon("L", 3, True, True)
                Dim img As Bitmap = CType(Frame(v, 3).GetImage(), Bitmap)
                Assert.Equal({Color.Lime, Color.Red, Color.Red, Color.Blue}.Select(Function(x) x.ToArgb()),
                             {Pixel(img, 0, 0), Pixel(img, 48, 0), Pixel(img, 0, 110), Pixel(img, 0, 60)})
                Assert.NotEqual(Color.Lime.ToArgb(), Pixel(img, 0, -30))
            End Sub)
    End Sub

End Class
