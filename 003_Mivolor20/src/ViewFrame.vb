' Hosts one map view with its measuring and drawing tools, keeps the view's corners and centre in
' the user's link projection, reports them through events, and builds the image-properties text
' used for printing and for the on-screen panel. The constructor builds the map and tools through
' InitializeMapAndControls and AddControlsToMap. Map events then pass through OnExtentChanged and
' OnObliqueLoaded, which reproject Mercator (EPSG 3785) corners into the link projection, store
' them in the Visible and Total fields and raise them again tagged with ViewIndex.
' GetImageProperties, PrintPage and the properties panel read those same fields, so they show
' whatever the last extent or oblique event left there. The tool buttons share one pressed state,
' kept by ActiveButton, DisableAllControls and EraseAllControls, while OnDataModeChanged swaps
' data sources and remembers the settings it last applied.
Imports Mivolor.Controls
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Text
Imports DotSpatial.Projections
Imports BSDKW.BSDK
Imports BSDKW.BDataLoader
Imports BSDKW

<System.Runtime.InteropServices.ComVisible(True)> _
Public Class ViewFrame

#Region "Declarations"
    Private Const pi As Double = 3.14159265358979
    Private Const rad2deg As Double = 57.29577952
    Private Const deg2rad As Double = 0.0174532925199433
    Private Const metersperinch As Double = 0.0254
    ''' <summary>
    ''' Feet in one metre. ConvertLinear multiplies by it and ConvertArea multiplies by its square,
    ''' about 10.7639, so 100 m2 is shown as 1076.39 ft2.
    ''' </summary>
    Private Const feetpermeter As Double = 3.2808399

    ''' <summary>
    ''' All numbers shown or printed are formatted with this, so the decimal separator stays '.'
    ''' whatever the user's regional settings are.
    ''' </summary>
    Private _numberFormat_EnUS As NumberFormatInfo = New System.Globalization.CultureInfo("en-US", False).NumberFormat
    ''' <summary>
    ''' Sent with every ExtentChanged, ObliqueLoaded, MercatorCenterChanged and MouseDownInView
    ''' event so a listener can tell which view raised it.
    ''' </summary>
    Private _viewIndex As Integer = 1
    Private m_x As Double = 0
    Private m_y As Double = 0
    ''' <summary>
    ''' Last map centre in Mercator metres, as received from the map. OnExtentChanged compares
    ''' against it so that MercatorCenterChanged is raised only when the centre actually moves.
    ''' </summary>
    Friend Mercatorcenterx As Double = 0
    Friend Mercatorcentery As Double = 0
    ''' <summary>
    ''' Map centre in the link projection (UserSettings LinkEPSG), written by OnExtentChanged and
    ''' UpdateExtents.
    ''' </summary>
    Friend Centerx As Double = 0
    Friend Centery As Double = 0

    ''' <summary>
    ''' Identifier of the loaded oblique image. GetImageProperties reads its last six characters as
    ''' a two-digit year, month and day when printing the shot date.
    ''' </summary>
    Friend ObliqueID As String = String.Empty
    Friend ObliqueWidth As Integer = 4008
    Friend ObliqueHeight As Integer = 3672
    ''' <summary>
    ''' Total corners, in the link projection, describe the full footprint. In oblique view they are
    ''' the bounds of the whole oblique image set by OnObliqueLoaded. In map view OnExtentChanged
    ''' copies the visible corners into them.
    ''' </summary>
    Friend TotalULx As Double = 0
    Friend TotalULy As Double = 0
    Friend TotalURx As Double = 0
    Friend TotalURy As Double = 0
    Friend TotalLLx As Double = 0
    Friend TotalLLy As Double = 0
    Friend TotalLRx As Double = 0
    Friend TotalLRy As Double = 0

    ''' <summary>
    ''' Visible corners of the current view in the link projection, refreshed on every map extent
    ''' change.
    ''' </summary>
    Friend VisibleULx As Double = 0
    Friend VisibleULy As Double = 0
    Friend VisibleURx As Double = 0
    Friend VisibleURy As Double = 0
    Friend VisibleLLx As Double = 0
    Friend VisibleLLy As Double = 0
    Friend VisibleLRx As Double = 0
    Friend VisibleLRy As Double = 0
    ''' <summary>
    ''' Data-mode settings that OnDataModeChanged last applied. It compares the incoming settings
    ''' against them to decide whether data sources must be reloaded.
    ''' </summary>
    Private _userToken As String = String.Empty
    Private _mapDataMode As DataMode = DataMode.FentafenMivolor
    Private _fentafenLocalLibPaths As New List(Of String)
    Private _fentafenLicenseFilePaths As New List(Of String)
    ''' <summary>
    ''' Overlays that belong to the loaded local library. SetTileOverlays adds them again after
    ''' rebuilding the tile overlays.
    ''' </summary>
    Private _currentOverlays As New List(Of Layer)
#End Region

    Private Delegate Function ExportMapToBitmap(ByVal showSprites As Boolean) As Bitmap
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitializeMapAndControls()
    End Sub

    Public Property ViewIndex() As Integer
        Get
            Return _viewIndex
        End Get
        Set(ByVal value As Integer)
            _viewIndex = value
        End Set
    End Property

    Public Sub ChangeLanguage()
        ToolStripStatusProperties.ToolTipText = Translator.PropertiesTooltip
    End Sub

    Public Sub SetSettings()
        Try
            ChangeLanguage()
            ' The MetricSystem setter also pushes the new unit system to every measuring tool
            ' through OnMetricSystemChanged.
            MetricSystem = IIf(UserSettings.Settings.DistanceUnits = DistanceUnits.Meters, SystemOfUnits.MetricSystem, SystemOfUnits.ImperialSystem)
        Catch er As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "ViewFrame.vb", "SetSettings", er.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Reprojects the stored extents in place from one projection to the other. The visible corners
    ''' with the centre and the total corners are converted in two passes. Both pass their arrays in UL, UR, LL, LR
    ''' order.
    ''' </summary>
    Public Sub UpdateExtents(ByVal initialEPSG As Integer, ByVal finalEPSG As Integer, ByVal initialParams As String, ByVal finalParams As String)
        ' Arrays are in UL, UR, LL, LR order, followed by the centre at index 4. Reproject writes
        ' the converted values back into these same arrays, and they are read back from there.
        Dim x() As Double = {Me.VisibleULx, Me.VisibleURx, Me.VisibleLLx, Me.VisibleLRx, Me.Centerx}
        Dim y() As Double = {Me.VisibleULy, Me.VisibleURy, Me.VisibleLLy, Me.VisibleLRy, Me.Centery}
        Dim errorMsg As String = String.Empty
        Dim reproject As New Projector2
        reproject.Reproject(initialEPSG, finalEPSG, initialParams, finalParams, x, y, errorMsg)

        Me.VisibleULx = x(0)
        Me.VisibleULy = y(0)
        Me.VisibleURx = x(1)
        Me.VisibleURy = y(1)
        Me.VisibleLLx = x(2)
        Me.VisibleLLy = y(2)
        Me.VisibleLRx = x(3)
        Me.VisibleLRy = y(3)
        Me.Centerx = x(4)
        Me.Centery = y(4)

        ' ReDim without Preserve gives fresh four-element arrays for the total corners. The
        ' Mercator centre fields are not touched by this method.
        ReDim x(0 To 3), y(0 To 3)
        x(0) = Me.TotalULx
        x(1) = Me.TotalURx
        x(2) = Me.TotalLLx
        x(3) = Me.TotalLRx

        y(0) = Me.TotalULy
        y(1) = Me.TotalURy
        y(2) = Me.TotalLLy
        y(3) = Me.TotalLRy

        reproject.Reproject(initialEPSG, finalEPSG, initialParams, finalParams, x, y, errorMsg)

        Me.TotalULx = x(0)
        Me.TotalULy = y(0)
        Me.TotalURx = x(1)
        Me.TotalURy = y(1)
        Me.TotalLLx = x(2)
        Me.TotalLLy = y(2)
        Me.TotalLRx = x(3)
        Me.TotalLRy = y(3)
    End Sub
    Public Sub SetTileOverlays(ByVal layernames As String)
        ' Walks from the last layer down to index 0 so that removing a layer does not shift the
        ' indices still to be visited. Only non-base imagery layers are removed, and the base
        ' layer stays.
        For i As Integer = MapMain.GetLayerCount - 1 To 0 Step -1
            If TypeOf MapMain.GetLayer(i) Is MossaicImageryLayer Then
                If Not (DirectCast(MapMain.GetLayer(i), MossaicImageryLayer).IsBaselayer) Then
                    MapMain.RemoveOverlay(MapMain.GetLayer(i))
                End If
            End If
        Next
        If Not String.IsNullOrEmpty(layernames) Then
            ' Names are comma-separated and used exactly as split, with no trimming, so "a, b"
            ' asks for a layer named " b". A name is added only when no imagery layer with exactly
            ' that name is already present.
            Dim layers() As String = layernames.Split(New Char() {","c})
            Dim exists As Boolean = False
            For i As Integer = 0 To layers.Length - 1
                Dim l As Layer = MapMain.FindLayerByName(layers(i))
                exists = ((Not (l Is Nothing)) AndAlso ((TypeOf l Is MossaicImageryLayer)) AndAlso l.LayerName = layers(i))
                If Not exists Then
                    MapMain.AddOverlay(New MossaicImageryLayer(MapMain, False, OrientationType.Normal, Nothing, layers(i), "EPSG:3785"))
                End If
            Next
        End If

        ' The library overlays are added after the tile overlays have been rebuilt, so each call
        ' leaves them following the tile layers in the map's layer list.
        For Each l As Layer In _currentOverlays
            MapMain.AddOverlay(l)
        Next
    End Sub
    Public Sub SetBaseLayerPriority(ByVal baseLayer As String)
        ' A blank or whitespace-only name becomes Nothing, which clears the base layer choice.
        ' Trim requires baseLayer to be non-Nothing on entry.
        If String.Equals(baseLayer.Trim, String.Empty) Then
            baseLayer = Nothing
        End If
        For i As Integer = MapMain.GetLayerCount - 1 To 0 Step -1
            If TypeOf MapMain.GetLayer(i) Is MossaicImageryLayer Then
                If DirectCast(MapMain.GetLayer(i), MossaicImageryLayer).IsBaselayer Then
                    If DirectCast(MapMain.GetLayer(i), MossaicImageryLayer).Baselayer <> baseLayer Then
                        DirectCast(MapMain.GetLayer(i), MossaicImageryLayer).Baselayer = baseLayer
                        ' Only in map view is the map reconfigured with its current view,
                        ' orientation, zoom and point, so the new base layer shows at once. In
                        ' oblique view the change is stored without a reconfigure.
                        If MapMain.View = ViewType.Map Then MapMain.ConfigureMap(MapMain.View, MapMain.Orientation, MapMain.OrthoZoom, MapMain.WorldPoint, False)
                    End If
                End If
            End If
        Next
    End Sub
    Public Sub PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim lineNumber As Integer = 1
        ' Vertical spacing of the text lines, in the page's drawing units.
        Dim lineHeight As Integer = 16

        Try

            Dim printFont As New Font("Arial", 10)
            Dim measurementsLayer As Layer = Me.MapMain.GetDefaultMeasurementsLayer
            Dim wasEnabled As Boolean = False
            ' The measurements layer is switched to the user's print setting only for the GetImage
            ' call and then restored, so the on-screen display is not affected.
            If Not (measurementsLayer Is Nothing) Then
                wasEnabled = measurementsLayer.Enabled
                measurementsLayer.Enabled = UserSettings.Settings.PrintDisplayResults
            End If
            Dim bm As Image = Me.GetImage
            If Not (measurementsLayer Is Nothing) Then measurementsLayer.Enabled = wasEnabled

            Dim pd As System.Drawing.Printing.PrintDocument = CType(sender, System.Drawing.Printing.PrintDocument)
            Dim marginX As Single = pd.DefaultPageSettings.Margins.Left
            Dim marginY As Single = pd.DefaultPageSettings.Margins.Top

            ev.Graphics.DrawImage(bm, marginX, marginY)
            ' The text block starts under the image. With lineNumber starting at 1, the first line
            ' sits one lineHeight lower: with a top margin of 100 and an image 500 high it is
            ' drawn at 616.
            marginY += bm.Height()
            ' GetImageProperties ends each line with CRLF, so splitting leaves a final empty
            ' entry, which only moves the drawing position down.
            Dim lines() As String = GetImageProperties.Split(New String() {vbCrLf}, StringSplitOptions.None)

            For i As Integer = 0 To lines.Length - 1
                ' HasMorePages is never set, so the printout is always a single page.
                ev.Graphics.DrawString(lines(i), printFont, Brushes.Black, marginX, marginY + (lineNumber * lineHeight))
                lineNumber += 1
            Next
            bm.Dispose()
            printFont.Dispose()
            printFont = Nothing

        Catch er As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "ViewFrame.vb", "PrintPage", er.ToString), "Error")
        End Try
    End Sub

#Region "Event Handlers"
    Public Event LocationMeasured(ByVal x As Double, ByVal y As Double)
    ''' <summary>
    ''' Corner arguments run UL, UR, LR, LL (clockwise), which differs from the UL, UR, LL, LR order
    ''' of the internal arrays and of ObliqueLoaded.
    ''' </summary>
    Public Event ExtentChanged(ByVal ULx As Double, ByVal ULy As Double, ByVal URx As Double, ByVal URy As Double, ByVal LRx As Double, ByVal LRy As Double, ByVal LLx As Double, ByVal LLy As Double, ByVal x As Double, ByVal y As Double, ByVal ViewIndex As Integer)
    ''' <summary>
    ''' Arguments carry the oblique image's pixel size and its Total corners in UL, UR, LL, LR
    ''' order, all in the link projection.
    ''' </summary>
    Public Event ObliqueLoaded(ByVal id As String, ByVal width As Integer, ByVal height As Integer, ByVal ulx As Double, ByVal uly As Double, ByVal urx As Double, ByVal ury As Double, ByVal llx As Double, ByVal lly As Double, ByVal lrx As Double, ByVal lry As Double, ByVal ViewIndex As Integer)
    Public Event MercatorCenterChanged(ByVal x As Double, ByVal y As Double, ByVal ViewIndex As Integer)
    Public Event MouseDownInView(ByVal ViewIndex As Integer)
    Private Sub OnExtentChanged(ByVal sender As Object, ByVal e As Mivolor.Controls.ExtentEventArgs) Handles MapMain.ExtentChanged
        Dim cX As Double = e.CenterXY.X
        Dim cY As Double = e.CenterXY.Y

        ' The centre is compared in Mercator before any reprojection, so the event reports the raw
        ' Mercator centre.
        If cX <> Me.Mercatorcenterx OrElse cY <> Me.Mercatorcentery Then
            Me.Mercatorcenterx = cX
            Me.Mercatorcentery = cY
            RaiseEvent MercatorCenterChanged(Me.Mercatorcenterx, Me.Mercatorcentery, _viewIndex)
        End If

        Dim x() As Double = {e.UpperLeftXY.X, e.UpperRightXY.X, e.LowerLeftXY.X, e.LowerRightXY.X, Me.Mercatorcenterx}
        Dim y() As Double = {e.UpperLeftXY.Y, e.UpperRightXY.Y, e.LowerLeftXY.Y, e.LowerRightXY.Y, Me.Mercatorcentery}
        Dim errorMsg As String = String.Empty
        Dim reproject As New Projector2
        ' The map reports Mercator coordinates. The corners and centre are converted in one call
        ' into the link projection the user chose.
        reproject.Reproject(3785, UserSettings.Settings.LinkEPSG, Projector2.MERCATOR_PARAMS, UserSettings.Settings.LinkEPSGParams, x, y, errorMsg)

        Me.VisibleULx = x(0)
        Me.VisibleULy = y(0)
        Me.VisibleURx = x(1)
        Me.VisibleURy = y(1)
        Me.VisibleLLx = x(2)
        Me.VisibleLLy = y(2)
        Me.VisibleLRx = x(3)
        Me.VisibleLRy = y(3)
        Me.Centerx = x(4)
        Me.Centery = y(4)
        ' In map view the visible extent is the whole footprint, so Total mirrors Visible. In
        ' oblique view Total is left as OnObliqueLoaded set it.
        If MapMain.View = ViewType.Map Then
            Me.TotalULx = Me.VisibleULx
            Me.TotalULy = Me.VisibleULy
            Me.TotalURx = Me.VisibleURx
            Me.TotalURy = Me.VisibleURy
            Me.TotalLLx = Me.VisibleLLx
            Me.TotalLLy = Me.VisibleLLy
            Me.TotalLRx = Me.VisibleLRx
            Me.TotalLRy = Me.VisibleLRy
        End If
        RaiseEvent ExtentChanged(Me.VisibleULx, Me.VisibleULy, Me.VisibleURx, Me.VisibleURy, Me.VisibleLRx, Me.VisibleLRy, Me.VisibleLLx, Me.VisibleLLy, Me.Centerx, Me.Centery, ViewIndex)
    End Sub
    Private Sub OnObliqueLoaded(ByVal sender As Object, ByVal e As Mivolor.Controls.ObliqueEventArgs) Handles MapMain.ObliqueLoaded
        ObliqueID = e.DiscreteImageInfo.ObliqueID
        Me.ObliqueWidth = e.DiscreteImageInfo.Size.Width
        Me.ObliqueHeight = e.DiscreteImageInfo.Size.Height
        ' Bounds are turned into corner points in UL, UR, LL, LR order: Left/Top, Right/Top,
        ' Left/Bottom, Right/Bottom.
        Dim x() As Double = {e.DiscreteImageInfo.Bounds.Left, e.DiscreteImageInfo.Bounds.Right, e.DiscreteImageInfo.Bounds.Left, e.DiscreteImageInfo.Bounds.Right}
        Dim y() As Double = {e.DiscreteImageInfo.Bounds.Top, e.DiscreteImageInfo.Bounds.Top, e.DiscreteImageInfo.Bounds.Bottom, e.DiscreteImageInfo.Bounds.Bottom}
        Dim errorMsg As String = String.Empty
        Dim reproject As New Projector2
        reproject.Reproject(3785, UserSettings.Settings.LinkEPSG, Projector2.MERCATOR_PARAMS, UserSettings.Settings.LinkEPSGParams, x, y, errorMsg)

        Me.TotalULx = x(0)
        Me.TotalULy = y(0)
        Me.TotalURx = x(1)
        Me.TotalURy = y(1)
        Me.TotalLLx = x(2)
        Me.TotalLLy = y(2)
        Me.TotalLRx = x(3)
        Me.TotalLRy = y(3)

        RaiseEvent ObliqueLoaded(ObliqueID, Me.ObliqueWidth, Me.ObliqueHeight, Me.TotalULx, Me.TotalULy, Me.TotalURx, Me.TotalURy, Me.TotalLLx, Me.TotalLLy, Me.TotalLRx, Me.TotalLRy, ViewIndex)
    End Sub
    Public Sub OnMivolorMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MapMain.MouseDown
        ' Tells the owner which view was clicked, using only the view index.
        RaiseEvent MouseDownInView(_viewIndex)
    End Sub

    Private Sub OnAreaMeasured(ByVal sender As Object, ByVal e As SingleValueMeasuredEventArgs) Handles AreaControl.OnAreaMeasured
        ' Area is shown with three decimals in m2 or ft2, following the distance-units setting.
        toolStripStatusMeasure.Text = String.Format(Translator.MainFormString7, ConvertArea(e.Measure).ToString("0.000", _numberFormat_EnUS), AreaUnits)
    End Sub
    Private Sub OnBearingMeasured(ByVal sender As Object, ByVal e As SingleValueMeasuredEventArgs) Handles BearingControl.OnBearingMeasured
        ' Bearing is shown with one decimal and no unit conversion.
        toolStripStatusMeasure.Text = String.Format(Translator.MainFormString8, e.Measure.ToString("0.0", _numberFormat_EnUS))
    End Sub
    Private Sub OnDistanceMeasured(ByVal sender As Object, ByVal e As SingleValueMeasuredEventArgs) Handles LengthControl.OnLengthMeasured
        ' Length, elevation and height share the same conversion and two-decimal format, with the
        ' unit word taken from LinearUnits.
        toolStripStatusMeasure.Text = String.Format(Translator.MainFormString9, ConvertLinear(e.Measure).ToString("0.00", _numberFormat_EnUS), LinearUnits)
    End Sub
    Private Sub OnElevationMeasured(ByVal sender As Object, ByVal e As SingleValueMeasuredEventArgs) Handles ElevationControl.ElevationMeasured
        toolStripStatusMeasure.Text = String.Format(Translator.MainFormString10, ConvertLinear(e.Measure).ToString("0.00", _numberFormat_EnUS), LinearUnits)
    End Sub
    Private Sub OnHeightMeasured(ByVal sender As Object, ByVal e As SingleValueMeasuredEventArgs) Handles HeightControl.HeightMeasured
        toolStripStatusMeasure.Text = String.Format(Translator.MainFormString11, ConvertLinear(e.Measure).ToString("0.00", _numberFormat_EnUS), LinearUnits)
    End Sub
    Private Sub OnLocationMeasured(ByVal sender As Object, ByVal e As Mivolor.Controls.PointMeasuredEventArgs) Handles LocationControl.LocationMeasured
        Dim statusBarMessage As String
        Dim labelMessage As String
        Dim localx As Double = e.X
        Dim localy As Double = e.Y
        ' statusLinkText carries a leading separator for the status bar. labelLinkText has none,
        ' because the label puts it on its own line.
        Dim statusLinkText As String = String.Empty
        Dim labelLinkText As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim reproject As New Projector2

        ' When the link projection is Mercator itself, nothing is reprojected, both link texts
        ' stay empty and localx/localy keep the Mercator values.
        If UserSettings.Settings.LinkEPSG <> 3785 Then
            reproject.Reproject(3785, UserSettings.Settings.LinkEPSG, Projector2.MERCATOR_PARAMS, UserSettings.Settings.LinkEPSGParams, localx, localy, errorMsg)
            ' The DotSpatial ProjectionInfo built from the link parameters decides the format.
            ' Geographic systems are shown as Lon/Lat in degrees with six decimals, and projected
            ' systems are shown as X/Y with two decimals.
            Dim reprojInfo As ProjectionInfo = New ProjectionInfo(UserSettings.Settings.LinkEPSGParams)
            If reprojInfo.IsLatLon Then
                statusLinkText = String.Format(" | Lon = {0} º Lat = {1} º ({2})", localx.ToString("0.000000", _numberFormat_EnUS), localy.ToString("0.000000", _numberFormat_EnUS), "EPSG:" + UserSettings.Settings.LinkEPSG.ToString)
                labelLinkText = String.Format("Lon = {0} º Lat = {1} º ({2})", localx.ToString("0.000000", _numberFormat_EnUS), localy.ToString("0.000000", _numberFormat_EnUS), "EPSG:" + UserSettings.Settings.LinkEPSG.ToString)
            Else
                ' Projected coordinates go through ConvertLinear, so with feet selected the values
                ' are shown, and later raised, multiplied by 3.2808399.
                localx = ConvertLinear(localx)
                localy = ConvertLinear(localy)
                statusLinkText = String.Format(" | X = {0} {2} Y = {1} {2} (EPSG:{3})", localx.ToString("0.00", _numberFormat_EnUS), localy.ToString("0.00", _numberFormat_EnUS), LinearUnits, UserSettings.Settings.LinkEPSG.ToString)
                labelLinkText = String.Format("X = {0} {2} Y = {1} {2} (EPSG:{3})", localx.ToString("0.00", _numberFormat_EnUS), localy.ToString("0.00", _numberFormat_EnUS), LinearUnits, UserSettings.Settings.LinkEPSG.ToString)
            End If
        End If

        ' The status bar always shows the raw Mercator X/Y in metres first, then the
        ' link-projection text if there is any.
        statusBarMessage = String.Format("X = {0} Y = {1} ({2}) {3}", e.X.ToString("0.00", _numberFormat_EnUS), e.Y.ToString("0.00", _numberFormat_EnUS), "Mercator", statusLinkText)
        labelMessage = String.Format("<h5>X = {0} Y = {1} ({2}) <br/>{3}</h5>", e.X.ToString("0.00", _numberFormat_EnUS), e.Y.ToString("0.00", _numberFormat_EnUS), "Mercator", labelLinkText)
        toolStripStatusMeasure.Text = statusBarMessage
        ' The setting chooses which coordinates listeners receive: the link-projection values,
        ' possibly converted to feet as above, or the raw Mercator values.
        If UserSettings.Settings.LocationProj = LocationMeasurementProjection.Other Then
            RaiseEvent LocationMeasured(localx, localy)
        Else
            RaiseEvent LocationMeasured(e.X, e.Y)
        End If
    End Sub
#End Region

#Region "Image Screenshot Management Members"
    ''' <summary>
    ''' The view's picture for printing, without cross-hair, north arrow or half-built measurements.
    ''' </summary>
    Public Function GetImage() As Image
        Return Me.MapMain.ExportMapToBitmap(False)
    End Function
    ''' <summary>
    ''' Builds the text in sections, each switched on by its own print setting, with lines separated
    ''' by CRLF. Any exception is logged and the whole result becomes an empty string.
    ''' </summary>
    Public Function GetImageProperties() As String
        Dim props As String
        Try
            Dim propertiesText As New StringBuilder
            ' The full oblique footprint is listed only in oblique view. Corners are printed UL,
            ' UR, LR, LL under the link projection's name.
            If UserSettings.Settings.PrintDisplayProperties And Me.MapMain.View = ViewType.Oblique Then
                propertiesText.Append(Translator.ImageProperties3 & ObliqueWidth.ToString & "x" & ObliqueHeight.ToString & " (pixel)" & vbCrLf)
                propertiesText.Append(vbCrLf)
                propertiesText.Append(Translator.ImageProperties14 & vbCrLf)
                propertiesText.Append(String.Format("{0} : {1}, {2} [{3}]", Translator.ImageProperties4, Convert.ToString(Me.TotalULx, _numberFormat_EnUS), Convert.ToString(Me.TotalULy, _numberFormat_EnUS), UserSettings.Settings.LinkEPSGName) & vbCrLf)
                propertiesText.Append(String.Format("{0} : {1}, {2} [{3}]", Translator.ImageProperties5, Convert.ToString(Me.TotalURx, _numberFormat_EnUS), Convert.ToString(Me.TotalURy, _numberFormat_EnUS), UserSettings.Settings.LinkEPSGName) & vbCrLf)
                propertiesText.Append(String.Format("{0} : {1}, {2} [{3}]", Translator.ImageProperties6, Convert.ToString(Me.TotalLRx, _numberFormat_EnUS), Convert.ToString(Me.TotalLRy, _numberFormat_EnUS), UserSettings.Settings.LinkEPSGName) & vbCrLf)
                propertiesText.Append(String.Format("{0} : {1}, {2} [{3}]", Translator.ImageProperties7, Convert.ToString(Me.TotalLLx, _numberFormat_EnUS), Convert.ToString(Me.TotalLLy, _numberFormat_EnUS), UserSettings.Settings.LinkEPSGName) & vbCrLf)
            End If
            If UserSettings.Settings.PrintDisplayVisibleExtent Then
                propertiesText.Append(vbCrLf)
                propertiesText.Append(Translator.ImageProperties15 & vbCrLf)
                propertiesText.Append(String.Format("{0} : {1}, {2} [{3}]", Translator.ImageProperties4, Convert.ToString(Me.VisibleULx, _numberFormat_EnUS), Convert.ToString(Me.VisibleULy, _numberFormat_EnUS), UserSettings.Settings.LinkEPSGName) & vbCrLf)
                propertiesText.Append(String.Format("{0} : {1}, {2} [{3}]", Translator.ImageProperties5, Convert.ToString(Me.VisibleURx, _numberFormat_EnUS), Convert.ToString(Me.VisibleURy, _numberFormat_EnUS), UserSettings.Settings.LinkEPSGName) & vbCrLf)
                propertiesText.Append(String.Format("{0} : {1}, {2} [{3}]", Translator.ImageProperties6, Convert.ToString(Me.VisibleLRx, _numberFormat_EnUS), Convert.ToString(Me.VisibleLRy, _numberFormat_EnUS), UserSettings.Settings.LinkEPSGName) & vbCrLf)
                propertiesText.Append(String.Format("{0} : {1}, {2} [{3}]", Translator.ImageProperties7, Convert.ToString(Me.VisibleLLx, _numberFormat_EnUS), Convert.ToString(Me.VisibleLLy, _numberFormat_EnUS), UserSettings.Settings.LinkEPSGName) & vbCrLf)
            End If

            If UserSettings.Settings.PrintDisplayProperties Then
                propertiesText.Append(vbCrLf)

                ' The translation key is "ImageProperties" plus the first letter of the
                ' orientation's name in upper case. The Translator field with that name, or
                ' Nothing if there is none, is passed to GetTranslation as the fallback text.
                Dim key As String = "ImageProperties" & Me.MapMain.Orientation.ToString.ToUpper.Substring(0, 1)
                Dim orientation As String = Translator.GetTranslation(key, GetType(Translator).GetField(key)?.GetValue(Nothing))
                ' In map view, any orientation other than Bright_Normal gets the extra
                ' ImagePropertiesO text appended.
                If Me.MapMain.View = ViewType.Map AndAlso Me.MapMain.Orientation <> OrientationType.Bright_Normal Then
                    orientation = orientation & " - " & Translator.GetTranslation("ImagePropertiesO", Translator.ImagePropertiesO)
                End If
                propertiesText.Append(Translator.ImageProperties9 & orientation & vbCrLf)
            End If


            ' The last six characters of ObliqueID are read as YYMMDD, and 2000 is added to the
            ' year. Non-digit characters make CInt throw, and the Catch then empties the whole
            ' properties text.
            If UserSettings.Settings.PrintDisplayDate And Me.MapMain.View = ViewType.Oblique AndAlso ObliqueID.Length > 6 Then
                Dim dateString As String = ObliqueID.Substring(ObliqueID.Length - 6)
                Dim shotDate As Date = New Date(CInt(dateString.Substring(0, 2)) + 2000, CInt(dateString.Substring(2, 2)), CInt(dateString.Substring(4)))
                propertiesText.Append(Translator.ImageProperties10 & shotDate.ToString)
            End If

            props = propertiesText.ToString
        Catch er As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "ViewFrame.vb", "GetImageProperties", er.ToString), "Error")
            props = String.Empty
        End Try
        Return props
    End Function
    Private Sub ToolStripStatusProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripStatusProperties.Click
        ' Visibility follows the border style before it flips: a raised button shows the text box,
        ' sinks itself and refreshes the text, while a sunken one hides the box and rises again.
        txtImageProperties.Visible = (ToolStripStatusProperties.BorderStyle = Border3DStyle.RaisedOuter)
        If ToolStripStatusProperties.BorderStyle = Border3DStyle.RaisedOuter Then
            ToolStripStatusProperties.BorderStyle = Border3DStyle.SunkenOuter
            txtImageProperties.Text = Me.GetImageProperties
        Else
            ToolStripStatusProperties.BorderStyle = Border3DStyle.RaisedOuter
        End If
    End Sub
#End Region

#Region " - Internal use Function Members"
    ''' <summary>
    ''' Input is in metres. It is returned unchanged for metric settings and otherwise converted to
    ''' feet, so 10 m becomes 32.808 ft.
    ''' </summary>
    Private Function ConvertLinear(ByVal linearValue As Double) As Double
        If UserSettings.Settings.DistanceUnits = DistanceUnits.Meters Then
            Return linearValue
        End If
        Return linearValue * feetpermeter
    End Function
    ''' <summary>
    ''' Input is in square metres. Imperial output multiplies by the square of the feet factor, not
    ''' by the linear factor.
    ''' </summary>
    Private Function ConvertArea(ByVal areaValue As Double) As Double
        If UserSettings.Settings.DistanceUnits = DistanceUnits.Meters Then
            Return areaValue
        End If
        Return areaValue * feetpermeter ^ 2
    End Function
#End Region

#Region " ViewFrame Form And Menubar Components Declarations "
    Private ReadOnly Property LinearUnits() As String
        Get
            If UserSettings.Settings.DistanceUnits = DistanceUnits.Meters Then Return "m"
            Return "ft"
        End Get
    End Property
    Private ReadOnly Property AreaUnits() As String
        Get
            If UserSettings.Settings.DistanceUnits = DistanceUnits.Meters Then Return "m2"
            Return "ft2"
        End Get
    End Property

    ''' <summary>
    ''' Declared WithEvents, so the Handles clauses in this class are attached when
    ''' InitializeMapAndControls assigns these fields.
    ''' </summary>
    Friend WithEvents MapMain As Mivolor.Controls.Map
    Friend WithEvents LocationControl As LocationMapButtonEx
    Friend WithEvents AreaControl As AreaMapButton
    Friend WithEvents HeightControl As HeightMapButton
    Friend WithEvents BearingControl As BearingMapButton
    Friend WithEvents ElevationControl As ElevationMapButton
    Friend WithEvents LengthControl As LengthMapButton
    Friend WithEvents EraseControl As LayerEraserMapButton
    Friend WithEvents DrawPointMapButton As DrawPointMapButton
    Friend WithEvents DrawPolygonMapButton As DrawPolygonMapButton
    Friend WithEvents DrawLineStringMapButton As DrawLineStringMapButton

#End Region

#Region " ViewFrame Form And Menubar Components Management Members "
    Private _metricSystem As Mivolor.Controls.SystemOfUnits
    Private _bdataLoader As BSDKW.BDataLoader

    Public Property MetricSystem() As Mivolor.Controls.SystemOfUnits
        Get
            Return _metricSystem
        End Get
        Set(ByVal value As Mivolor.Controls.SystemOfUnits)
            _metricSystem = value
            ' Every assignment pushes the value to the tools, even when it is unchanged. The tools
            ' must already exist, which is why AddControlsToMap writes the backing field directly.
            OnMetricSystemChanged()
        End Set
    End Property


    Private Sub InitializeMapAndControls()
        ' The data loader is created before the map because the map is constructed around it.
        _bdataLoader = BSDK.CreateNewDataLoader
        Dim snapshot As MapSnapshot = New MapSnapshot
        snapshot.IsDisplayNorth = True
        ' The view opens in oblique mode with a north arrow and a yellow open-square cross-hair,
        ' and with no date filter.
        snapshot.MapViewType = ViewType.Oblique
        snapshot.CrossHairStyle = New CrossHairStyle(True, Color.Yellow, CrossHairSymbol.OpenSquare)
        snapshot.IsBlocked = False
        snapshot.DateFilter = String.Empty
        Me.MapMain = New Mivolor.Controls.Map(_bdataLoader, snapshot)
        Me.MapMain.BackColor = Color.Black
        Me.MapMain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.MapMain.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.MapMain.Dock = DockStyle.Fill
        Me.MapMain.Name = "MapMain"
        Me.MapMain.Text = "MapMain"

        ' The hand-measurements control set is loaded before the base layer is added. The base
        ' layer is kept in _baseLayer for SetDateFilter.
        MapMain.LoadControlsSet(MapControls.HandMeasurementsSet)
        _baseLayer = New MossaicImageryLayer(MapMain, True)
        MapMain.AddOverlay(_baseLayer)
        Me.MapMain.NotifyEvent = AddressOf Logger.NotifyEvent

        AddControlsToMap()
        ' The map is placed in the container only after its layers and tools are set up.
        mapContainer.Controls.Add(Me.MapMain)
    End Sub

    Private Sub AddControlsToMap()
        ' The backing field is written instead of the MetricSystem property, because the setter
        ' calls OnMetricSystemChanged, which needs tools that do not exist yet.
        _metricSystem = IIf(UserSettings.Settings.DistanceUnits = DistanceUnits.Meters, SystemOfUnits.MetricSystem, SystemOfUnits.ImperialSystem)
        LocationControl = New LocationMapButtonEx(MapMain)
        ' Each measuring tool draws into the map's default measurements layer and starts with the
        ' current unit system. The eraser works on the same layer, and the drawing tools get
        ' neither setting.
        Me.LocationControl.VectorLayer = MapMain.GetDefaultMeasurementsLayer
        Me.LocationControl.SystemOfUnits = _metricSystem
        MapMain.AddControl(LocationControl)

        HeightControl = New Mivolor.Controls.HeightMapButton(MapMain)
        Me.HeightControl.VectorLayer = MapMain.GetDefaultMeasurementsLayer
        Me.HeightControl.SystemOfUnits = _metricSystem
        MapMain.AddControl(HeightControl)

        AreaControl = New Mivolor.Controls.AreaMapButton(MapMain)
        Me.AreaControl.VectorLayer = MapMain.GetDefaultMeasurementsLayer
        Me.AreaControl.SystemOfUnits = _metricSystem
        MapMain.AddControl(AreaControl)

        BearingControl = New Mivolor.Controls.BearingMapButton(MapMain)
        Me.BearingControl.VectorLayer = MapMain.GetDefaultMeasurementsLayer
        Me.BearingControl.SystemOfUnits = _metricSystem
        MapMain.AddControl(BearingControl)

        LengthControl = New Mivolor.Controls.LengthMapButton(MapMain)
        Me.LengthControl.VectorLayer = MapMain.GetDefaultMeasurementsLayer
        Me.LengthControl.SystemOfUnits = _metricSystem
        MapMain.AddControl(LengthControl)

        ElevationControl = New Mivolor.Controls.ElevationMapButton(MapMain)
        Me.ElevationControl.VectorLayer = MapMain.GetDefaultMeasurementsLayer
        Me.ElevationControl.SystemOfUnits = _metricSystem
        MapMain.AddControl(ElevationControl)

        EraseControl = New Mivolor.Controls.LayerEraserMapButton(MapMain)
        Me.EraseControl.VectorLayer = MapMain.GetDefaultMeasurementsLayer
        MapMain.AddControl(EraseControl)

        DrawPointMapButton = New Mivolor.Controls.DrawPointMapButton(MapMain)
        MapMain.AddControl(DrawPointMapButton)

        DrawPolygonMapButton = New Mivolor.Controls.DrawPolygonMapButton(MapMain)
        MapMain.AddControl(DrawPolygonMapButton)

        DrawLineStringMapButton = New Mivolor.Controls.DrawLineStringMapButton(MapMain)
        MapMain.AddControl(DrawLineStringMapButton)
    End Sub

    Friend Sub GotoDefaultLatLon()
        If Not (Me.MapMain.DataLoader Is Nothing) Then
            ' Longitude is passed before latitude. Nothing happens when the map has no data
            ' loader.
            Me.MapMain.PanToLatLon(Me.MapMain.DataLoader.DefaultLongitude, Me.MapMain.DataLoader.DefaultLatitude)
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing when every library loaded. Otherwise it returns the LibraryNotLoaded text
    ''' followed by each failed path on its own line. userToken must be non-Nothing because it is
    ''' trimmed.
    ''' </summary>
    Friend Function OnDataModeChanged(ByVal newSettings As Options) As String
        Dim failureMsg As String = Nothing
        Dim newDataMode As DataMode = newSettings.MapDataMode
        Dim userToken As String = newSettings.UserToken
        Dim fentafenLocalLibPaths As List(Of String) = newSettings.FentafenLocalLibPaths
        Dim fentafenLicenseFilePaths As List(Of String) = newSettings.FentafenLicenseFilePaths
        Select Case newDataMode
            Case DataMode.FentafenMivolor
                ' Sources are rebuilt only when the token or the mode changed. In oblique view the
                ' ortho zoom is set to 15 while the sources are replaced and restored afterwards.
                If _userToken <> userToken Or _mapDataMode <> newDataMode Then
                    Dim oldOrtho As Integer = Me.MapMain.OrthoZoom
                    If Me.MapMain.View = ViewType.Oblique Then Me.MapMain.OrthoZoom = 15
                    Me.MapMain.DataLoader.ClearDataSources()
                    ' A blank token leaves the map with no data source. Old library overlays are
                    ' removed only when a new token source is added.
                    If Not (String.IsNullOrEmpty(userToken.Trim)) Then
                        Me.MapMain.DataLoader.AddDataSource(0, String.Format("blomurbex3dserver:{0}", userToken))
                        FentafenDataHelper.RemovePreviousLibraryOverlays(Me.MapMain, _currentOverlays)
                    End If
                    Me.MapMain.OrthoZoom = oldOrtho
                End If
            Case DataMode.FentafenLocalLib
                ' Licenses are cleared and every listed license file is added again on each call,
                ' even when nothing else changed.
                ClearAllLicenses()
                Dim l As LicenseFileReader = New LicenseFileReader()
                For Each f As String In newSettings.FentafenLicenseFilePaths
                    AddLicenseFile(f, l)
                Next
                ' The local libraries are reloaded when either path list or the mode differs from
                ' the last applied settings.
                If Not _fentafenLocalLibPaths.ArrayEqualTo(fentafenLocalLibPaths) Or Not _fentafenLicenseFilePaths.ArrayEqualTo(fentafenLicenseFilePaths) Or _mapDataMode <> newDataMode Then
                    Me.MapMain.DataLoader.ClearDataSources()
                    Dim notLoaded As New List(Of String)
                    FentafenDataHelper.RemovePreviousLibraryOverlays(Me.MapMain, _currentOverlays)
                    For Each [lib] As String In fentafenLocalLibPaths
                        Dim ec As BLerror = Me.MapMain.DataLoader.AddDataSource(0, String.Format("Blomlib:{0}", [lib]))
                        If ec <> DKAErrorCode.DKA_SUCCESS Then
                            notLoaded.Add([lib])
                        Else
                            ' _currentOverlays is reassigned, not appended to, for each library
                            ' that loads.
                            _currentOverlays = FentafenDataHelper.GetOverlays(Me.MapMain, [lib])
                        End If
                    Next
                    If notLoaded.Count > 0 Then
                        Dim libs As String = String.Empty
                        For Each [lib] As String In notLoaded
                            libs = libs + vbCrLf + [lib]
                        Next
                        failureMsg = Translator.LibraryNotLoaded & libs
                    End If
                    ' After a reload the map pans to the loader's default position and sets ortho
                    ' zoom 15.
                    Me.MapMain.PanToLatLon(Me.MapMain.DataLoader.DefaultLongitude, Me.MapMain.DataLoader.DefaultLatitude)
                    Me.MapMain.OrthoZoom = 15
                End If
        End Select
        ' The new settings are stored for whichever mode was selected, so the next call compares
        ' against them.
        Me._mapDataMode = newDataMode
        Me._userToken = userToken
        Me._fentafenLocalLibPaths = fentafenLocalLibPaths
        Me._fentafenLicenseFilePaths = fentafenLicenseFilePaths
        Return failureMsg
    End Function

    Private _baseLayer As MossaicImageryLayer
    Friend Sub SetDateFilter(ByVal filter As String)
        If Not (_baseLayer Is Nothing) Then
            ' The filter is applied to both the map and the base imagery layer. _baseLayer is set
            ' during construction, so the check only guards calls made before that.
            Me.MapMain.DateFilter = filter
            _baseLayer.DateFilter = filter
        End If
    End Sub
    Friend Sub OnMetricSystemChanged()
        ' Only the six measuring tools carry a unit system. The eraser and the drawing buttons are
        ' left alone.
        Me.LocationControl.SystemOfUnits = Me._metricSystem
        Me.AreaControl.SystemOfUnits = Me._metricSystem
        Me.HeightControl.SystemOfUnits = Me._metricSystem
        Me.BearingControl.SystemOfUnits = Me._metricSystem
        Me.ElevationControl.SystemOfUnits = Me._metricSystem
        Me.LengthControl.SystemOfUnits = Me._metricSystem
    End Sub

    Friend Sub EraseAllControls()
        ' Measurements and drawings still in progress are abandoned before the buttons are
        ' released.
        Me.LocationControl.InvalidateCurrentOperation()
        Me.AreaControl.InvalidateCurrentOperation()
        Me.HeightControl.InvalidateCurrentOperation()
        Me.BearingControl.InvalidateCurrentOperation()
        Me.ElevationControl.InvalidateCurrentOperation()
        Me.LengthControl.InvalidateCurrentOperation()

        Me.DrawPointMapButton.InvalidateCurrentOperation()
        Me.DrawPolygonMapButton.InvalidateCurrentOperation()
        Me.DrawLineStringMapButton.InvalidateCurrentOperation()

        DisableAllControls()
        ' DisableAllControls does not touch the eraser, so it is pressed here after everything
        ' else has been released.
        Me.EraseControl.Pressed = True
    End Sub
    ''' <summary>
    ''' Leaving edit mode clears the map: every tool is released and the eraser deletes the
    ''' measurements.
    ''' </summary>
    Friend Sub ExitEdit()
        EraseAllControls()
    End Sub

    ''' <summary>
    ''' The toolbar button name presses the matching measuring tool, or releases it when it is
    ''' already pressed. Every other tool, the eraser too, is released.
    ''' </summary>
    Friend WriteOnly Property ActiveButton() As String
        Set(ByVal value As String)
            Dim tool As MapButton = Nothing
            Select Case value
                Case "LocationStripButton"
                    tool = LocationControl
                Case "DistanceStripButton"
                    tool = LengthControl
                Case "BearingStripButton"
                    tool = BearingControl
                Case "AreaStripButton"
                    tool = AreaControl
                Case "HeightStripButton"
                    tool = HeightControl
                Case "ElevationStripButton"
                    tool = ElevationControl
            End Select
            ' The pressed state is read before DisableAllControls clears it. Choosing the already
            ' pressed tool therefore releases it, and an unknown name releases every tool.
            Dim press As Boolean = tool IsNot Nothing AndAlso Not tool.Pressed
            DisableAllControls()
            Me.EraseControl.Pressed = False
            If press Then tool.Pressed = True
        End Set
    End Property

    Friend Property ActiveNode() As Integer

    ''' <summary>
    ''' Releases the measuring and drawing buttons but leaves the eraser's state as it was.
    ''' </summary>
    Friend Sub DisableAllControls()
        Me.LocationControl.Pressed = False
        Me.AreaControl.Pressed = False
        Me.HeightControl.Pressed = False
        Me.BearingControl.Pressed = False
        Me.ElevationControl.Pressed = False
        Me.LengthControl.Pressed = False

        Me.DrawPointMapButton.Pressed = False
        Me.DrawPolygonMapButton.Pressed = False
        Me.DrawLineStringMapButton.Pressed = False
    End Sub
#End Region

End Class
