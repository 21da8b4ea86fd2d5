Option Explicit On
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Mivolor
Imports Mivolor.Controls
Imports Mivolor.Controls.Geometries
Imports System.Runtime.InteropServices
Imports System.IO

Partial Public Class MivolorViewer
    Inherits System.Windows.Forms.UserControl

#Region "fields"

#End Region


#Region "Public methods"

    ''' <summary>
    ''' Hozzáadja a megadott koordinátákkal meghatározott polyline-t a 'layername'-ben lévő VectorLayer-hez. Ez utóbbi hiányát külön nem ellenőrizzük.
    ''' </summary>
    ''' <param name="x">Az x-koordináták listája</param>
    ''' <param name="y">Az y-koordináták listája</param>
    ''' <param name="viewIndex">A nézet sorszáma. Ha pozitív szám, a megadott nézetbe veszi fel a VectorLayer-t, ha nulla akkor mind az 5 nézetbe.</param>
    ''' <param name="useLayerStyle">Jelzi, hogy a réteg-szintű stílust szeretnénk használni (igaz), vagy a poligonhoz kötöttet (hamis)</param>
    Public Sub AddPolyline(ByVal x() As Double, ByVal y() As Double, ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal useLayerStyle As Boolean)
        Try
            'ellenőrzések
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            ' Unequal x and y counts, or a viewIndex outside 0..5, make the call return without
            ' adding anything or logging.
            If x.Length <> y.Length Then Return

            'változók
            Dim pszError As String = String.Empty
            Dim geometry As Geometry
            Dim layer As Controls.VectorLayer
            Dim points As New List(Of Geometries.Point)
            Dim iStart, iEnd As Integer
            'nézet iterálása
            _proj.Reproject(UserSettings.Settings.LinkEPSG, 3785, UserSettings.Settings.LinkEPSGParams, Projector2.MERCATOR_PARAMS, x, y, pszError)
            If pszError <> String.Empty Then Throw New ApplicationException(pszError)


            ' viewIndex 0 walks views 1 to 5, and any other value walks only that view. For
            ' example, viewIndex 3 gives iStart = iEnd = 3, so the loop body runs once.
            iStart = 1
            iEnd = 5
            If viewIndex <> 0 Then
                iStart = viewIndex
            End If
            If viewIndex <> 0 Then
                iEnd = viewIndex
            End If

            For nView = iStart To iEnd
                'ellenőrizni, hogy az adott nézet aktív-e
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(nView)) Then

                    layer = FindVectorLayer(nView, layername)
                    ' A view without a layer of this name is skipped silently, and the loop
                    ' continues with the next view.
                    If layer Is Nothing Then Continue For
                    'geometria felépítése
                    points = New List(Of Geometries.Point)
                    For n = 0 To x.Length - 1
                        points.Add(New Geometries.Point(x(n), y(n)))
                    Next
                    geometry = New LineString(points)

                    'feature hozzáadása
                    layer.AddFeature(CreateFeature(geometry, useLayerStyle))
                End If
            Next

        Catch ex As Exception
            ' Errors are logged and not rethrown. Views handled before the failure keep the
            ' features already added to them.
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddPolyline", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Hozzáadja a megadott koordinátákkal meghatározott polyline-t a 'layername'-ben lévő VectorLayer-hez. Ez utóbbi hiányát külön nem ellenőrizzük.
    ''' </summary>
    ''' <param name="viewIndex">A nézet sorszáma. Ha pozitív szám, a megadott nézetbe veszi fel a VectorLayer-t, ha nulla akkor mind az 5 nézetbe.</param>
    ''' <param name="useLayerStyle">Jelzi, hogy a réteg-szintű stílust szeretnénk használni (igaz), vagy a poligonhoz kötöttet (hamis)</param>
    Public Sub AddPolylineFromVertexes(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal useLayerStyle As Boolean)
        ' ToArray returns copies, so anything done to x and y inside AddPolyline does not reach
        ' the vertex lists. The lists are not cleared here, so the same vertexes can be sent
        ' again.
        Dim x() As Double = _tempVertexesX.ToArray
        Dim y() As Double = _tempVertexesY.ToArray
        AddPolyline(x, y, layername, viewIndex, activeViews, useLayerStyle)
    End Sub

    ''' <summary>
    ''' Elindít egy új Polygon-t, mely a Pens-nél megadott módon lesz kirajzolva.
    ''' </summary>
    ''' <param name="x">Az x-koordináták listája</param>
    ''' <param name="y">Az y-koordináták listája</param>
    ''' <param name="viewIndex">A nézet sorszáma</param>
    Public Sub AddExteriorRing(ByVal x() As Double, ByVal y() As Double, ByVal viewIndex As Integer)
        Try
            'ellenőrzések
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            If x.Length <> y.Length Then Return

            'változók
            Dim pszError As String = String.Empty
            Dim points As New List(Of Geometries.Point)
            Dim iStart, iEnd As Integer

            _proj.Reproject(UserSettings.Settings.LinkEPSG, 3785, UserSettings.Settings.LinkEPSGParams, Projector2.MERCATOR_PARAMS, x, y, pszError)
            If pszError <> String.Empty Then Throw New ApplicationException(pszError)


            iStart = 1
            iEnd = 5
            If viewIndex <> 0 Then
                iStart = viewIndex
            End If
            If viewIndex <> 0 Then
                iEnd = viewIndex
            End If

            ' Unlike EndPolygon, this loop does not check whether the view is active. The ring is
            ' stored for every view in the range, and the active-view filter is applied only when
            ' EndPolygon adds the polygon to a layer.
            For nView = iStart To iEnd
                'geometria felépítése
                points = New List(Of Geometries.Point)
                For n = 0 To x.Length - 1
                    points.Add(New Geometries.Point(x(n), y(n)))
                Next

                'polygon létrehozása és hozzáadása
                _tempPolygons(nView - 1) = New Polygon(New LinearRing(points))
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddExteriorRing", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Elindít egy új Polygon-t, mely a Pens-nél megadott módon lesz kirajzolva a tempVertexesX és tempVertexesY koordinátákból felépítve.
    ''' </summary>
    ''' <param name="viewIndex">A nézet sorszáma</param>
    Public Sub AddExteriorRingFromVertexes(ByVal viewIndex As Integer)
        ' The vertex lists are copied and left as they are, so the same vertexes can build
        ' exterior rings for several views or calls.
        Dim x() As Double = _tempVertexesX.ToArray
        Dim y() As Double = _tempVertexesY.ToArray
        AddExteriorRing(x, y, viewIndex)
    End Sub

    ''' <summary>
    ''' Elindít egy új belső gyűrűt, mely a Pens-nél megadott módon lesz kirajzolva.
    ''' </summary>
    ''' <param name="x">Az x-koordináták listája</param>
    ''' <param name="y">Az y-koordináták listája</param>
    ''' <param name="viewIndex">A nézet sorszáma</param>
    Public Sub AddInteriorRing(ByVal x() As Double, ByVal y() As Double, ByVal viewIndex As Integer)
        Try
            'ellenőrzések
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            If x.Length <> y.Length Then Return

            'változók
            Dim pszError As String = String.Empty
            Dim points As New List(Of Geometries.Point)
            Dim iStart, iEnd As Integer

            _proj.Reproject(UserSettings.Settings.LinkEPSG, 3785, UserSettings.Settings.LinkEPSGParams, Projector2.MERCATOR_PARAMS, x, y, pszError)
            If pszError <> String.Empty Then Throw New ApplicationException(pszError)


            iStart = 1
            iEnd = 5
            If viewIndex <> 0 Then
                iStart = viewIndex
            End If
            If viewIndex <> 0 Then
                iEnd = viewIndex
            End If
            ' As with the exterior ring, every view in the range is updated whether it is active
            ' or not.
            For nView = iStart To iEnd
                'geometria felépítése
                points = New List(Of Geometries.Point)
                For n = 0 To x.Length - 1
                    points.Add(New Geometries.Point(x(n), y(n)))
                Next

                'belső gyűrű hozzáadása
                _tempPolygons(nView - 1).InteriorRings.Add(New LinearRing(points))
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddInteriorRing", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Elindít egy új belső gyűrűt, mely a Pens-nél megadott módon lesz kirajzolva a tempVertexesX és tempVertexesY koordinátákból.
    ''' </summary>
    ''' <param name="viewIndex">A nézet sorszáma</param>
    Public Sub AddInteriorRingFromVertexes(ByVal viewIndex As Integer)
        ' The vertex lists are copied and not cleared, so they must be refilled before the next
        ' ring is built from them.
        Dim x() As Double = _tempVertexesX.ToArray
        Dim y() As Double = _tempVertexesY.ToArray
        AddInteriorRing(x, y, viewIndex)
    End Sub

    ''' <summary>
    ''' Hozzáadja az utoljára a tempPolygons-ba legyártott Polygont a 'layername'-ben lévő VectorLayer-hez. Ez utóbbi hiányát külön nem ellenőrizzük.
    ''' </summary>
    ''' <param name="viewIndex">A nézet sorszáma. Ha pozitív szám, a megadott nézetbe veszi fel a VectorLayer-t, ha nulla akkor mind az 5 nézetbe.</param>
    ''' <param name="useLayerStyle">Jelzi, hogy a réteg-szintű stílust szeretnénk használni (igaz), vagy a poligonhoz kötöttet (hamis)</param>
    Public Sub EndPolygon(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal useLayerStyle As Boolean)
        ' No coordinates are passed here, so no reprojection happens. The polygon was already
        ' reprojected when its rings were built.
        Try
            'ellenőrzések
            If viewIndex < 0 OrElse viewIndex > 5 Then Return

            'változók
            Dim layer As Controls.VectorLayer
            Dim iStart, iEnd As Integer
            'nézet iterálása
            iStart = 1
            iEnd = 5
            If viewIndex <> 0 Then
                iStart = viewIndex
            End If
            If viewIndex <> 0 Then
                iEnd = viewIndex
            End If
            For nView = iStart To iEnd
                'ellenőrizni, hogy az adott nézet aktív-e
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(nView)) Then

                    ' Each view is looked up separately, so the same layer name may exist in some
                    ' views and not in others.
                    layer = FindVectorLayer(nView, layername)
                    If layer Is Nothing Then Continue For
                    'feature hozzáadása
                    layer.AddFeature(CreateFeature(_tempPolygons(nView - 1), useLayerStyle))
                End If
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "EndPolygon", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Poligon-szöveg felvitele. A szöveg megjelnítési stílusát a FeatureStyle.Text-ben megadottak határozzák meg.
    ''' </summary>
    ''' <param name="layername">A réteg neve</param>
    ''' <param name="viewIndex">A nézet sorszáma. Ha pozitív szám, a megadott nézetbe veszi fel a VectorLayer-t, ha nulla akkor mind az 5 nézetbe.</param>
    ''' <param name="x">Az X-koordináta</param>
    ''' <param name="y">Az Y-koordináta</param>
    ''' <param name="text">A szöveg, amit rárakunk</param>
    ''' <param name="useLayerStyle">Jelzi, hogy a réteg-szintű stílust szeretnénk használni (igaz), vagy a poligonhoz kötöttet (hamis)</param>
    Public Sub AddText(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal useLayerStyle As Boolean)
        Try
            'ellenőrzések
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            'változók
            Dim layer As Controls.VectorLayer
            Dim geographicText As Geometries.GeographicText
            Dim iStart, iEnd As Integer
            ' The GeographicText is built once, and the same instance is added to every matching
            ' layer. x and y are reprojected from LinkEPSG like the other add methods' coordinates.
            Dim pszError As String = String.Empty
            _proj.Reproject(UserSettings.Settings.LinkEPSG, 3785, UserSettings.Settings.LinkEPSGParams, Projector2.MERCATOR_PARAMS, x, y, pszError)
            If pszError <> String.Empty Then Throw New ApplicationException(pszError)
            geographicText = New Geometries.GeographicText(New Geometries.Point(x, y), text)

            'nézet iterálása
            iStart = 1
            iEnd = 5
            If viewIndex <> 0 Then
                iStart = viewIndex
            End If
            If viewIndex <> 0 Then
                iEnd = viewIndex
            End If
            For nView = iStart To iEnd
                'ellenőrizni, hogy az adott nézet aktív-e
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(nView)) Then

                    layer = FindVectorLayer(nView, layername)
                    If layer Is Nothing Then Continue For
                    'feature hozzáadása a réteghez
                    layer.AddFeature(CreateFeature(geographicText, useLayerStyle))
                End If
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddText", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Kitörli az összes feature-t a megadott nevű rétegből
    ''' </summary>
    ''' <param name="viewIndex">A nézet sorszáma. Ha pozitív szám, a megadott nézetbe veszi fel a VectorLayer-t, ha nulla akkor mind az 5 nézetbe.</param>
    Public Sub RemoveAllFeatures(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean)
        ' DeleteAllFeatures runs only on layers found in the selected views, and the active-view
        ' filter applies as in the add methods.
        Try
            'ellenőrzések
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            'változók
            Dim layer As Controls.VectorLayer
            'nézet iterálása
            Dim iStart, iEnd As Integer
            iStart = 1
            iEnd = 5
            If viewIndex <> 0 Then
                iStart = viewIndex
            End If
            If viewIndex <> 0 Then
                iEnd = viewIndex
            End If
            For nView = iStart To iEnd
                'ellenőrizni, hogy az adott nézet aktív-e
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(nView)) Then

                    layer = FindVectorLayer(nView, layername)
                    If layer Is Nothing Then Continue For
                    'feature-ök törlése
                    layer.DeleteAllFeatures()
                End If

            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "RemoveAllFeatures", ex.ToString), "Error")
        End Try
    End Sub

#End Region

#Region "CAPIInterfaces"

    ''' <summary>
    ''' Feature-stílus megadása a régi stílus megadásán keresztül
    ''' </summary>
    ''' <param name="fontFamily">A betűkészlet neve</param>
    ''' <param name="fontStyle">A betűtípus</param>
    ''' <param name="fontSize">A betűméret</param>
    ''' <param name="fontColorRed">A piros szín értéke [0..255]</param>
    ''' <param name="fontColorGreen">A zöld szín értéke [0..255]</param>
    ''' <param name="fontColorBlue">A kék szín értéke [0..255]</param>
    ''' <param name="fontColorAlpha">Az alpha csatorna értéke [0..255]</param>
    ''' <param name="haloColorRed">A piros szín értéke [0..255]</param>
    ''' <param name="haloColorGreen">A zöld szín értéke [0..255]</param>
    ''' <param name="haloColorBlue">A kék szín értéke [0..255]</param>
    ''' <param name="haloColorAlpha">Az alpha csatorna értéke [0..255]</param>
    ''' <param name="haloWidth">A holó vonalvastagsága</param>
    ''' <remarks>Itt csak a szöveg stílusát adjuk meg, a többit más metódusokkal.</remarks>
    Public Sub SetTextStyleInFeatureStyle(ByVal fontFamily As String,
                                   ByVal fontStyle As String, ByVal fontSize As Integer,
                                   ByVal fontColorRed As Integer, ByVal fontColorGreen As Integer,
                                   ByVal fontColorBlue As Integer, ByVal fontColorAlpha As Integer,
                                   ByVal haloColorRed As Integer, ByVal haloColorGreen As Integer,
                                   ByVal haloColorBlue As Integer, ByVal haloColorAlpha As Integer,
                                   ByVal haloWidth As Integer)

        Dim textColor As Color
        Dim font As Font
        Dim fontstyleenum As FontStyle
        Dim pen As Pen

        ' A style name that TryParseEnum returns no value for falls back to Regular.
        Dim tempFontstyle = TryParseEnum(GetType(System.Drawing.FontStyle), fontStyle)
        fontstyleenum = Drawing.FontStyle.Regular
        If (Not tempFontstyle Is Nothing) Then fontstyleenum = tempFontstyle

        font = New Font(fontFamily, fontSize,
             fontstyleenum)


        textColor = Color.FromArgb(fontColorAlpha, fontColorRed, fontColorGreen, fontColorBlue)
        pen = New Pen(Color.FromArgb(haloColorAlpha, haloColorRed, haloColorGreen, haloColorBlue), haloWidth)

        ' Unlike the Add methods, this one has no Try block. An out-of-range color component, a
        ' bad font size or a failing Font constructor reaches the caller, and the previous text
        ' style is kept.
        _textstyle = New TextStyle(font, textColor, pen)
    End Sub

    ''' <summary>
    ''' Az eddigi szimbólumok törlése. Az újonnan felvitt szimbólumok ezek helyére kerülnek.
    ''' </summary>
    Public Sub ClearSymbolsInFeatureStyle()
        ' A new list is assigned instead of clearing the old one, so any object already given the
        ' old list keeps its entries.
        _symbols = New List(Of Symbol)
    End Sub

    ''' <summary>
    ''' Karakter-szimbólum hozzáadása
    ''' </summary>
    ''' <param name="character">A karakter mely lerajzolásra kerül. Megadása: String formátumban pl.: "A" vagy "35" (Unicode kódtábla szerint).</param>
    ''' <param name="r">A piros szín értéke [0..255]</param>
    ''' <param name="g">A zöld szín értéke [0..255]</param>
    ''' <param name="b">A kék szín értéke [0..255]</param>
    ''' <param name="a">Az alpha értéke [0..255]</param>
    ''' <param name="fontFamily">A betűkészlet neve</param>
    ''' <param name="fontStyle">A betűkészlet fajtája</param>
    ''' <param name="fontSize">A betűméret</param>
    ''' <param name="offsetX">Az eltolás X értéke</param>
    ''' <param name="offsetY">Az eltolás Y értéke</param>
    ''' <param name="rotation">A forgatás értéke [0..360]</param>
    ''' <param name="scale">A méret megadott érték százalékra</param>
    Public Sub AddCharacterSymbolInFeatureStyle(
    ByVal character As String,
    ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer,
    ByVal fontFamily As String, ByVal fontStyle As String, ByVal fontSize As Integer,
    ByVal offsetX As Integer, ByVal offsetY As Integer, ByVal rotation As Integer, ByVal scale As Integer)
        Try
            Dim symbol As CharacterSymbol
            symbol = New CharacterSymbol()

            Dim fontstyleenum As FontStyle
            Dim tempFontstyle = TryParseEnum(GetType(System.Drawing.FontStyle), fontStyle)
            fontstyleenum = Drawing.FontStyle.Regular
            If (Not tempFontstyle Is Nothing) Then fontstyleenum = tempFontstyle

            ' The character, color, font, offset, rotation and scale are all set before the symbol
            ' is added, so a failure on any of them leaves _symbols unchanged. Two or more digits
            ' give the character of that Unicode code: "35" is "#".
            Dim code As Integer
            symbol.Character = If(character.Length > 1 AndAlso Integer.TryParse(character, code), ChrW(code), CChar(character))
            symbol.Color = Color.FromArgb(a, r, g, b)
            symbol.Font = New Font(fontFamily, fontSize, fontstyleenum)
            symbol.Offset = New Drawing.Point(offsetX, offsetY)
            symbol.Rotation = rotation
            ' Percent to factor, for example 25 becomes 0.25.
            symbol.Scale = scale / 100

            ' Symbols are drawn in the order they were added after the last
            ' ClearSymbolsInFeatureStyle.
            _symbols.Add(symbol)

        Catch ex As Exception
            ' The logged method name differs from this method's name, so search the log for
            ' AddCharacterSymbolInGlobalStyle.
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddCharacterSymbolInGlobalStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Bitmap szimbólum hozzáadása
    ''' </summary>
    ''' <param name="path">A bitmap elérési útja.</param>
    ''' <param name="offsetX">Az eltolás X értéke</param>
    ''' <param name="offsetY">Az eltolás Y értéke</param>
    ''' <param name="rotation">A forgatás értéke [0..360]</param>
    ''' <param name="transparency">Az átlátszóság értéke [0..100]</param>
    ''' <param name="scale">A méret megadott érték százalékra</param>
    Public Sub AddBitmapSymbolInFeatureStyle(ByVal path As String,
    ByVal offsetX As Integer, ByVal offsetY As Integer,
    ByVal rotation As Integer, ByVal transparency As Integer,
    ByVal scale As Integer)
        Try
            Dim symbol As BitmapSymbol
            ' The / operator on integers gives a Double here, so a transparency of 40 becomes 0.4
            ' and is not truncated to 0. If the file cannot be loaded, the error is logged and no
            ' symbol is added.
            symbol = New BitmapSymbol(DirectCast(Image.FromFile(path), Bitmap), rotation, transparency / 100)

            symbol.Offset = New Drawing.Point(offsetX, offsetY)
            ' Percent to factor: 150 becomes 1.5, 50 becomes 0.5 and 0 becomes 0.
            symbol.Scale = scale / 100

            _symbols.Add(symbol)

        Catch ex As Exception
            ' The log entry is written under the name AddBitmapSymbolInGlobalStyle.
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddBitmapSymbolInGlobalStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Egyszerű szimbólum hozzáadása pl.: kör, négyzet
    ''' </summary>
    ''' <param name="type">A típus:Display, Form (circle, square, ...)</param>
    ''' <param name="r">A szín piros értéke [0..255]</param>
    ''' <param name="g">A szín zöld értéke [0..255]</param>
    ''' <param name="b">A szín kék értéke [0..255]</param>
    ''' <param name="a">A szín alpha értéke [0..255]</param>
    ''' <param name="width">A szélesség</param>
    ''' <param name="height">A magasság</param>
    ''' <param name="offsetX">Az eltolás X értéke</param>
    ''' <param name="offsetY">Az eltolás Y értéke</param>
    ''' <param name="rotation">A forgatás értéke [0..360]</param>
    ''' <param name="scale">A méret megadott érték százalékra</param>
    Public Sub AddSimpleSymbolInFeatureStyle(ByVal type As String,
    ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer,
    ByVal width As Integer, ByVal height As Integer, ByVal offsetX As Integer, ByVal offsetY As Integer, ByVal rotation As Integer, ByVal scale As Integer)
        Try

            Dim iconType As SymbolIconType
            Dim parsedIconType = TryParseEnum(GetType(Mivolor.Controls.SymbolIconType), type)
            ' Assigning Nothing to an enum gives its zero value, so an unrecognized type name
            ' yields the SymbolIconType member valued 0.
            iconType = Nothing
            If (Not parsedIconType Is Nothing) Then iconType = parsedIconType

            Dim symbol As SimpleSymbol
            ' The outline pen and the fill brush use the same color, alpha included.
            symbol = New SimpleSymbol(
            iconType,
            New Size(width, height),
            New List(Of Pen)({New Pen(Color.FromArgb(a, r, g, b))}),
            New List(Of Brush)({New SolidBrush(Color.FromArgb(a, r, g, b))}))

            symbol.Offset = New Drawing.Point(offsetX, offsetY)
            symbol.Rotation = rotation
            symbol.Scale = scale / 100

            _symbols.Add(symbol)

        Catch ex As Exception
            ' The log entry is written under the name AddSimpleSymbolInGlobalStyle.
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddSimpleSymbolInGlobalStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Az ecsetek törlése
    ''' </summary>
    Public Sub ClearBrushesInFeatureStyle()
        ' A new list is assigned, so any object already holding the previous list keeps its
        ' brushes.
        _brushes = New List(Of Brush)
    End Sub

    ''' <summary>
    ''' Szilárd ecset (SolidBrush) hozzáadása
    ''' </summary>
    ''' <param name="r">A szín piros értéke [0..255]</param>
    ''' <param name="g">A szín zöld értéke [0..255]</param>
    ''' <param name="b">A szín kék értéke [0..255]</param>
    ''' <param name="a">A szín  alpha értéke [0..255]</param>
    Public Sub AddSolidBrushInFeatureStyle(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer)
        Try
            Dim brush As SolidBrush
            brush = New SolidBrush(Color.FromArgb(a, r, g, b))
            _brushes.Add(brush)

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddSolidBrushInFeatureStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Mintás ecset (TextureBrush) hozzáadása
    ''' </summary>
    ''' <param name="path">A bitmap elérési útja.</param>
    Public Sub AddTextureBrushInFeatureStyle(ByVal path As String)
        Try
            Dim brush As TextureBrush
            ' If Image.FromFile fails, the error is logged and the brush list is left unchanged.
            brush = New TextureBrush(Image.FromFile(path))
            _brushes.Add(brush)

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddTextureBrushInFeatureStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Vázlatos ecset (HatchBrush) hozzáadása
    ''' </summary>
    ''' <param name="type">A vázlat típusa</param>
    ''' <param name="backRed">A háttérszín piros értéke [0..255]</param>
    ''' <param name="backGreen">A háttérszín zöld értéke [0..255]</param>
    ''' <param name="backBlue">A háttérszín kék értéke [0..255]</param>
    ''' <param name="backAlpha">A háttérszín alpha értéke [0..255]</param>
    ''' <param name="foreRed">Az előtérszín piros értéke [0..255]</param>
    ''' <param name="foreGreen">Az előtérszín zöld értéke [0..
    ''' 255]</param>
    ''' <param name="foreBlue">Az előtérszín kék értéke [0..255]</param>
    ''' <param name="foreAlpha">Az előtérszín alpha értéke [0..255]</param>
    Public Sub AddHatchBrushInFeatureStyle(ByVal type As String,
    ByVal backRed As Integer, ByVal backGreen As Integer, ByVal backBlue As Integer, ByVal backAlpha As Integer,
    ByVal foreRed As Integer, ByVal foreGreen As Integer, ByVal foreBlue As Integer, ByVal foreAlpha As Integer)

        Try
            Dim brush As HatchBrush
            Dim hatchStyleEnum As HatchStyle
            Dim tempHatchStyle = TryParseEnum(GetType(System.Drawing.Drawing2D.HatchStyle), type)
            ' An unrecognized hatch name falls back to Cross.
            hatchStyleEnum = HatchStyle.Cross
            If (Not tempHatchStyle Is Nothing) Then hatchStyleEnum = tempHatchStyle

            Dim hatchBackColor As Color
            hatchBackColor = Color.Red
            'ha R=G=B=-1, akkor a háttérszín átlátszó
            If backRed = -1 AndAlso backGreen = -1 AndAlso backBlue = -1 Then
                hatchBackColor = Color.Transparent
            Else
                hatchBackColor = Color.FromArgb(backAlpha, backRed, backGreen, backBlue)
            End If

            ' Color.FromArgb throws for any component outside 0..255. The exception is logged and
            ' no brush is added.
            brush = New HatchBrush(hatchStyleEnum, Color.FromArgb(foreAlpha, foreRed, foreGreen, foreBlue), hatchBackColor)
            _brushes.Add(brush)

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddHatchBrushInFeatureStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' A tollak törlése
    ''' </summary>
    Public Sub ClearPensInFeatureStyle()
        ' A new list is assigned, so any object already holding the previous list keeps its pens.
        _pens = New List(Of Pen)
    End Sub

    ''' <summary>
    ''' Toll hozzáadása
    ''' </summary>
    ''' <param name="r">A szín piros értéke [0..255]</param>
    ''' <param name="g">A szín zöld értéke [0..255]</param>
    ''' <param name="b">A szín kék értéke [0..255]</param>
    ''' <param name="a">A szín alpha értéke [0..255]</param>
    ''' <param name="dashCap">A szaggatás végének fajtája: Flat, Round, Triangle</param>
    ''' <param name="dashOffset">A szaggatás eltolása bytokban</param>
    ''' <param name="dashStyle">A szaggatás stílusa: Solid, Dash, Dot, DashDot, DashDotDot, Custom</param>
    ''' <param name="startCap">A kezdő végződés stílusa: Flat, Square, Round, Triangle, Custom</param>
    ''' <param name="endCap">Az vég végződés stílusa: Flat, Square, Round, Triangle, Custom</param>
    ''' <param name="lineJoin">A vonal csatlakozásnak a stílusa: Bevel, Round, Miter, MiterClipped</param>
    ''' <param name="width">A vastagság</param>
    Public Sub AddPenInFeatureStyle(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer,
    ByVal dashCap As String, ByVal dashOffset As Integer, ByVal dashStyle As String,
    ByVal startCap As String, ByVal endCap As String, ByVal lineJoin As String, ByVal width As Integer)

        Try
            Dim dashcapenum As DashCap
            ' Each unrecognized name falls back to its default: Flat dash cap, Solid dash style,
            ' Flat start and end caps, and Miter join.
            Dim tempdashcapenum = TryParseEnum(GetType(System.Drawing.Drawing2D.DashCap), dashCap)
            dashcapenum = Drawing2D.DashCap.Flat
            If (Not tempdashcapenum Is Nothing) Then dashcapenum = tempdashcapenum

            Dim dashstyleenum As DashStyle
            Dim tempdashstyleenum = TryParseEnum(GetType(System.Drawing.Drawing2D.DashStyle), dashStyle)
            dashstyleenum = Drawing2D.DashStyle.Solid
            If (Not tempdashstyleenum Is Nothing) Then dashstyleenum = tempdashstyleenum

            Dim startcapenum As LineCap
            Dim tempstartcapenum = TryParseEnum(GetType(System.Drawing.Drawing2D.LineCap), startCap)
            startcapenum = LineCap.Flat
            If (Not tempstartcapenum Is Nothing) Then startcapenum = tempstartcapenum

            Dim endcapenum As LineCap
            Dim tempendcapenum = TryParseEnum(GetType(System.Drawing.Drawing2D.LineCap), endCap)
            endcapenum = LineCap.Flat
            If (Not tempendcapenum Is Nothing) Then endcapenum = tempendcapenum

            Dim linejoinenum As LineJoin
            Dim templinejoinenum = TryParseEnum(GetType(System.Drawing.Drawing2D.LineJoin), lineJoin)
            linejoinenum = Drawing2D.LineJoin.Miter
            If (Not templinejoinenum Is Nothing) Then linejoinenum = templinejoinenum

            Dim pen As Pen
            ' Width and dashOffset are whole numbers here, so fractional widths cannot be set
            ' through this call.
            pen = New Pen(Color.FromArgb(a, r, g, b), width)
            pen.DashCap = dashcapenum
            pen.DashOffset = dashOffset
            pen.DashStyle = dashstyleenum
            pen.StartCap = startcapenum
            pen.EndCap = endcapenum
            pen.LineJoin = linejoinenum

            ' The pen is added only after all properties are set. An exception on any earlier step
            ' leaves _pens unchanged.
            _pens.Add(pen)

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddPenInFeatureStyle", ex.ToString), "Error")
        End Try
    End Sub


#End Region

#Region "Layer style Interfaces"

    ''' <summary>
    ''' Réteg stílus megadása a régi stílus megadásán keresztül
    ''' </summary>
    ''' <param name="layername">A réteg azonosító neve</param>
    ''' <param name="viewIndex">A nézet sorszáma. Ha pozitív szám, a megadott nézetbe veszi fel a VectorLayer-t, ha nulla akkor mind az 5 nézetbe.</param>
    ''' <param name="fontFamily">A betűkészlet neve</param>
    ''' <param name="fontStyle">A betűtípus</param>
    ''' <param name="fontSize">A betűméret</param>
    ''' <param name="fontColorRed">A piros szín értéke [0..255]</param>
    ''' <param name="fontColorGreen">A zöld szín értéke [0..255]</param>
    ''' <param name="fontColorBlue">A kék szín értéke [0..255]</param>
    ''' <param name="fontColorAlpha">Az alpha csatorna értéke [0..255]</param>
    ''' <param name="haloColorRed">A piros szín értéke [0..255]</param>
    ''' <param name="haloColorGreen">A zöld szín értéke [0..255]</param>
    ''' <param name="haloColorBlue">A kék szín értéke [0..255]</param>
    ''' <param name="haloColorAlpha">Az alpha csatorna értéke [0..255]</param>
    ''' <param name="haloWidth">A holó vonalvastagsága</param>
    ''' <remarks>Itt csak a szöveg stílusát adjuk meg, a többit más metódusokkal.</remarks>
    Public Sub SetTextStyleInLayerStyle(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean,
    ByVal fontFamily As String, ByVal fontStyle As String, ByVal fontSize As Integer,
    ByVal fontColorRed As Integer, ByVal fontColorGreen As Integer, ByVal fontColorBlue As Integer, ByVal fontColorAlpha As Integer,
    ByVal haloColorRed As Integer, ByVal haloColorGreen As Integer, ByVal haloColorBlue As Integer, ByVal haloColorAlpha As Integer,
    ByVal haloWidth As Integer)

        Try
            'ellenőrzések
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            'változók
            Dim color As Color
            Dim font As Font
            Dim fontstyleenum As FontStyle
            Dim pen As Pen
            Dim layer As Controls.VectorLayer

            Dim tempFontstyle = TryParseEnum(GetType(System.Drawing.FontStyle), fontStyle)
            fontstyleenum = Drawing.FontStyle.Regular
            If (Not tempFontstyle Is Nothing) Then fontstyleenum = tempFontstyle

            font = New Font(fontFamily, fontSize,
                 fontstyleenum)

            color = Color.FromArgb(fontColorAlpha, fontColorRed, fontColorGreen, fontColorBlue)
            ' The halo pen uses its own ARGB values, so a halo alpha of 0 gives an invisible halo
            ' whatever its width.
            pen = New Pen(Color.FromArgb(haloColorAlpha, haloColorRed, haloColorGreen, haloColorBlue), haloWidth)

            Dim textstyle As TextStyle
            ' One TextStyle is built before the loop and the same instance is assigned to every
            ' matching layer.
            textstyle = New TextStyle(font, color, pen)

            'nézet iterálása
            Dim iStart, iEnd As Integer
            iStart = 1
            iEnd = 5
            If viewIndex <> 0 Then
                iStart = viewIndex
            End If
            If viewIndex <> 0 Then
                iEnd = viewIndex
            End If
            For nView = iStart To iEnd
                'ellenőrizni, hogy az adott nézet aktív-e
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(nView)) Then

                    layer = FindVectorLayer(nView, layername)
                    ' A missing layer in one view does not stop the other views from getting the
                    ' text style.
                    If layer Is Nothing Then Continue For
                    'Layer konfiguráció megadása
                    layer.TextStyle = textstyle
                End If
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "SetTextStyleInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Az eddigi szimbólumok törlése réteg-szinten. Az újonnan felvitt szimbólumok ezek helyére kerülnek.
    ''' </summary>
    Public Sub ClearSymbolsInLayerStyle(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean)
        Try
            'ellenőrzések
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            'változók
            Dim nView As Integer
            Dim layer As Controls.VectorLayer
            'nézet iterálása
            Dim iStart, iEnd As Integer
            iStart = 1
            iEnd = 5
            If viewIndex <> 0 Then
                iStart = viewIndex
            End If
            If viewIndex <> 0 Then
                iEnd = viewIndex
            End If
            ' nView is declared above and reused as the loop variable. With viewIndex 0 it runs
            ' from 1 to 5.
            For nView = iStart To iEnd
                'ellenőrizni, hogy az adott nézet aktív-e
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(nView)) Then

                    layer = FindVectorLayer(nView, layername)
                    If layer Is Nothing Then Continue For
                    'szimbólumok törlése
                    layer.Symbols = New List(Of Symbol)
                End If
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "ClearSymbolsInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Karakter-szimbólum hozzáadása réteg-szinten
    ''' </summary>
    ''' <param name="character">A karakter mely lerajzolásra kerül. Megadása: String formátumban pl.: "A" vagy "35" (Unicode kódtábla szerint).</param>
    ''' <param name="layername">A réteg neve</param>
    ''' <param name="viewIndex">A nézet sorszáma</param>
    ''' <param name="r">A piros szín értéke [0..255]</param>
    ''' <param name="g">A zöld szín értéke [0..255]</param>
    ''' <param name="b">A kék szín értéke [0..255]</param>
    ''' <param name="a">Az alpha értéke [0..255]</param>
    ''' <param name="fontFamily">A betűkészlet neve</param>
    ''' <param name="fontStyle">A betűkészlet fajtája</param>
    ''' <param name="fontSize">A betűméret</param>
    ''' <param name="offsetX">Az eltolás X értéke</param>
    ''' <param name="offsetY">Az eltolás Y értéke</param>
    ''' <param name="rotation">A forgatás értéke [0..360]</param>
    ''' <param name="scale">A méret megadott érték százalékra</param>
    Public Sub AddCharacterSymbolInLayerStyle( _
    ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, _
    ByVal character As String, _
    ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer, _
    ByVal fontFamily As String, ByVal fontStyle As String, ByVal fontSize As Integer, _
    ByVal offsetX As Integer, ByVal offsetY As Integer, ByVal rotation As Integer, ByVal scale As Integer)
        Try
            'ellenőrzések
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            'változók
            Dim symbol As CharacterSymbol
            ' The symbol is built before the view loop, so a font or color error stops the call
            ' before any layer is changed.
            symbol = New CharacterSymbol()
            Dim layer As Controls.VectorLayer

            Dim fontstyleenum As FontStyle
            Dim tempFontstyle = TryParseEnum(GetType(System.Drawing.FontStyle), fontStyle)
            fontstyleenum = Drawing.FontStyle.Regular
            If (Not tempFontstyle Is Nothing) Then fontstyleenum = tempFontstyle

            ' Two or more digits give the character of that Unicode code, as in the feature style.
            Dim code As Integer
            symbol.Character = If(character.Length > 1 AndAlso Integer.TryParse(character, code), ChrW(code), CChar(character))
            symbol.Color = Color.FromArgb(a, r, g, b)
            symbol.Font = New Font(fontFamily, fontSize, fontstyleenum)
            symbol.Offset = New Drawing.Point(offsetX, offsetY)
            symbol.Rotation = rotation
            ' Percent to factor, as in the feature style.
            symbol.Scale = scale / 100

            Dim iStart, iEnd As Integer
            iStart = 1
            iEnd = 5
            If viewIndex <> 0 Then
                iStart = viewIndex
            End If
            If viewIndex <> 0 Then
                iEnd = viewIndex
            End If
            For nView = iStart To iEnd
                'ellenőrizni, hogy az adott nézet aktív-e
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(nView)) Then

                    layer = FindVectorLayer(nView, layername)
                    If layer Is Nothing Then Continue For
                    'Layer konfiguráció megadása
                    layer.Symbols.Add(symbol)
                End If
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddCharacterSymbolInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

#End Region


End Class
