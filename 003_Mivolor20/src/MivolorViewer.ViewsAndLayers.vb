' Exposes the public API of a map control that hosts five view frames, numbered 1 to 5 and stored
' zero-based in _viewframes. It covers start-up from saved settings, per-view corner coordinates
' and overlay layer management. Most layer methods share one rule for viewIndex: 1 to 5 targets
' that view, 0 targets all five, and activeViews = True narrows the target to the frames listed in
' _activeviewframes. Coordinates given to the feature-adding methods are converted from
' UserSettings.Settings.LinkEPSG to spherical Mercator before features are added to a named vector
' layer. Failures are written to Logger rather than raised to the caller.
Imports System.ComponentModel

Partial Public Class MivolorViewer
    Inherits UserControl

#Region "Fields"

#End Region

#Region "Events"

    Public Event FieldElevationForSavingChanged As FieldElevationForSavingChangedEventHandler
    Public Event FieldHeightForSavingChanged As FieldHeightForSavingChangedEventHandler
    Public Event FieldXForSavingChanged As FieldXForSavingChangedEventHandler
    Public Event FieldYForSavingChanged As FieldYForSavingChangedEventHandler

    Public Event LayoutChanged As LayoutChangedEventHandler
    Public Event OverlaysPermissionChanged As OverlaysPermissionChangedEventHandler

    Public Event CenterViewAtMapChanged As CenterViewAtMapChangedEventHandler
    Public Event CenterMapAtViewChanged As CenterMapAtViewChangedEventHandler
    Public Event ReloadOverlaysClicked As ReloadOverlaysClickedEventHandler


#End Region

#Region "Methods"

    ''' <summary>
    ''' Order matters: the token and data mode are saved before DataModeChanged applies them to the
    ''' active frames. GoToCoord then runs before the settings string is built, because LastX/LastY
    ''' are read after it.
    ''' </summary>
    Public Sub Initialize(ByVal usertoken As String, ByVal x As Double, ByVal y As Double)
        'Settings UserToken
        UserSettings.Settings.MapDataMode = DataMode.FentafenMivolor
        UserSettings.Settings.UserToken = usertoken
        UserSettings.Settings.SaveGeneralUserSettings()

        DataModeChanged(_activeviewframes, UserSettings.Settings)

        GoToCoord(x, y)

        ' The en-US format keeps '.' as the decimal separator whatever the current culture is, so
        ' 1234.5 is written as "1234.5" and not "1234,5". Entries are KEY=value lines separated by
        ' vbNewLine. LASTX/LASTY are the point GoToCoord stored, in EPSG:3785 like every LastX/LastY.
        LoadSettingsString("USERTOKEN=" & usertoken & vbNewLine & "LASTX=" & UserSettings.Settings.LastX.ToString(_numberFormat_EnUS) & vbNewLine & "LASTY=" & UserSettings.Settings.LastY.ToString(_numberFormat_EnUS))
    End Sub

    ''' <summary>
    ''' The full set-up runs when verification is skipped or passes. The ElseIf branch is reached
    ''' only when verification ran and failed, and there the frames get the data mode but no date
    ''' filters, tile overlays or base layer priority.
    ''' </summary>
    Public Sub InitializeDefault(Optional ByVal shouldVerifyLicense As Boolean = True)
        Dim resultVerify As Boolean
        If shouldVerifyLicense Then
            resultVerify = VerifyLicense(UserSettings.Settings)
        End If
        If Not shouldVerifyLicense OrElse resultVerify Then
            DataModeChanged(_activeviewframes, UserSettings.Settings)

            ' The stored date filters, Year1 for ViewFrame1 through Year5 for ViewFrame5, as SetOptions applies them.
            Dim years() As String = {UserSettings.Settings.Year1, UserSettings.Settings.Year2, UserSettings.Settings.Year3, UserSettings.Settings.Year4, UserSettings.Settings.Year5}
            For Each NextViewPort As ViewFrame In _activeviewframes
                ' ViewIndex is 1-based, so a frame with ViewIndex 3 gets Year3 from years(2);
                ' every active frame's ViewIndex must be 1 to 5 for this lookup, as nothing here
                ' catches an out-of-range index.
                NextViewPort.SetDateFilter(years(NextViewPort.ViewIndex - 1))
                For iLayer As Integer = 0 To NextViewPort.MapMain.GetLayerCount - 1
                    Dim layer As Mivolor.Controls.Layer = NextViewPort.MapMain.GetLayer(iLayer)
                Next

                ' Tile overlays and base layer priority are applied per frame after its date
                ' filter, using the same stored settings for every active view.
                NextViewPort.SetTileOverlays(UserSettings.Settings.TileOverlays)
                NextViewPort.SetBaseLayerPriority(UserSettings.Settings.BaseLayerPriority)
            Next

        ElseIf shouldVerifyLicense Then
            DataModeChanged(_activeviewframes, UserSettings.Settings)
        End If

    End Sub

    ''' <summary>
    ''' Stores the pair on MachineSettings, so it is shared state rather than per-view state.
    ''' </summary>
    Public Sub SetProductNameAndVersion(ByVal productname As String, ByVal productversion As String)
        MachineSettings.ProductName = productname
        MachineSettings.ProductVersion = productversion
    End Sub

    ''' <summary>
    ''' Converts the frame's View value to the Mivolor.Controls.View.Types enum and returns its
    ''' member name in upper case. An index outside 1 to 5 gives an empty string instead of an
    ''' exception.
    ''' </summary>
    Public Function GetViewType(ByVal viewIndex As Integer) As String
        If viewIndex < 1 OrElse viewIndex > 5 Then Return String.Empty
        Return CType(_viewframes(viewIndex - 1).MapMain.View, Mivolor.Controls.View.Types).ToString.ToUpper
    End Function
#Region "Points"

    ''' <summary>
    ''' Each corner getter below maps viewIndex 1 to 5 onto _viewframes(viewIndex - 1) and returns
    ''' one coordinate of that frame's Total or Visible corners. Out of range they return 0.0, which
    ''' a caller cannot tell apart from a real coordinate of 0.
    ''' </summary>
    Public Function GetTotalULx(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).TotalULx
    End Function

    Public Function GetTotalULy(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).TotalULy
    End Function

    Public Function GetTotalURx(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).TotalURx
    End Function

    Public Function GetTotalURy(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).TotalURy
    End Function

    Public Function GetTotalLLx(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).TotalLLx
    End Function

    Public Function GetTotalLLy(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).TotalLLy
    End Function

    Public Function GetTotalLRx(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).TotalLRx
    End Function

    Public Function GetTotalLRy(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).TotalLRy
    End Function

    ''' <summary>
    ''' Same pattern as the Total getters, but it reads the frame's Visible corner values.
    ''' </summary>
    Public Function GetVisibleULx(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).VisibleULx
    End Function

    Public Function GetVisibleULy(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).VisibleULy
    End Function

    Public Function GetVisibleURx(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).VisibleURx
    End Function

    Public Function GetVisibleURy(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).VisibleURy
    End Function

    Public Function GetVisibleLLx(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).VisibleLLx
    End Function

    Public Function GetVisibleLLy(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).VisibleLLy
    End Function

    Public Function GetVisibleLRx(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).VisibleLRx
    End Function

    Public Function GetVisibleLRy(ByVal viewIndex As Integer) As Double
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0.0
        Return _viewframes(viewIndex - 1).VisibleLRy
    End Function

#End Region

    ''' <summary>
    ''' Scans _activeviewframes by ViewIndex rather than position; with active frames 1 and 3,
    ''' IsViewActive(3) is True and IsViewActive(2) is False. A Nothing array means no view is
    ''' active.
    ''' </summary>
    Public Function IsViewActive(ByVal viewIndex As Integer) As Boolean
        If viewIndex < 1 OrElse viewIndex > 5 Then Return False
        If _activeviewframes Is Nothing = False Then
            For i As Integer = 0 To _activeviewframes.Length - 1
                If _activeviewframes(i).ViewIndex = viewIndex Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Uses only the layout setting and ignores whether the view is active: view 1 is main in the
    ''' Tetra layout, view 3 in any other.
    ''' </summary>
    Public Function IsViewMain(ByVal viewIndex As Integer) As Boolean
        If viewIndex < 1 OrElse viewIndex > 5 Then Return False
        If UserSettings.Settings.LayoutType = Mivolor20.Layout.Tetra Then
            Return viewIndex = 1
        Else
            Return viewIndex = 3
        End If
    End Function

    ''' <summary>
    ''' Creates a separate VectorLayer for each targeted view, bound to that view's MapMain, so each
    ''' view owns its own layer object under the same name.
    ''' </summary>
    Public Sub AddVectorLayer(ByVal name As String,
                              ByVal viewIndex As Integer,
                              ByVal activeViews As Boolean,
                              ByVal autoTransformFeatures As Boolean,
                              ByVal useDTM As Boolean)

        ' 0 passes this check on purpose, because it means all five views; negative values or
        ' values above 5 return with nothing added.
        If viewIndex < 0 OrElse viewIndex > 5 Then Exit Sub

        Try
            Dim addToViewStart As Integer = 1
            Dim addToViewEnd As Integer = 5
            ' With viewIndex 0 the range stays 1 to 5; with viewIndex 4 both ends become 4, so the
            ' loop runs once.
            If viewIndex <> 0 Then addToViewStart = viewIndex
            If viewIndex <> 0 Then addToViewEnd = viewIndex

            For i = addToViewStart To addToViewEnd
                ' AndAlso binds tighter than OrElse, so this reads as "not filtering, or this view
                ' is active"; with viewIndex 0, activeViews True and active views 1 and 3, only
                ' views 1 and 3 are touched.
                If activeViews = False OrElse activeViews AndAlso IsViewActive(i) = True Then
                    Dim newLayer As New Mivolor.Controls.VectorLayer(_viewframes(i - 1).MapMain,
                                         False) With {.LayerName = name}

                    _viewframes(i - 1).MapMain.AddOverlay(newLayer)

                End If
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddVectorLayer", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same view selection as AddVectorLayer and removes, per view, the layer
    ''' FindLayerByName returns; views lacking the name are skipped without error.
    ''' </summary>
    Public Sub RemoveLayer(ByVal name As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean)
        If viewIndex < 0 OrElse viewIndex > 5 Then Exit Sub


        Try
            Dim addToViewStart As Integer = 1
            Dim addToViewEnd As Integer = 5
            If viewIndex <> 0 Then addToViewStart = viewIndex
            If viewIndex <> 0 Then addToViewEnd = viewIndex

            For i = addToViewStart To addToViewEnd
                If activeViews = False OrElse activeViews AndAlso IsViewActive(i) = True Then

                    Dim layer As Mivolor.Controls.Layer = _viewframes(i - 1).MapMain.FindLayerByName(name)
                    If layer Is Nothing Then Continue For

                    _viewframes(i - 1).MapMain.RemoveOverlay(layer)

                End If
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "RemoveLayer", ex.ToString), "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Clears every overlay of each targeted view through RemoveAllOverlays; nothing is filtered by
    ''' name or type.
    ''' </summary>
    Public Sub RemoveAllLayers(ByVal viewIndex As Integer, ByVal activeViews As Boolean)
        If viewIndex < 0 OrElse viewIndex > 5 Then Exit Sub


        Try
            Dim addToViewStart As Integer = 1
            Dim addToViewEnd As Integer = 5
            If viewIndex <> 0 Then addToViewStart = viewIndex
            If viewIndex <> 0 Then addToViewEnd = viewIndex

            For i = addToViewStart To addToViewEnd
                If activeViews = False OrElse activeViews AndAlso IsViewActive(i) = True Then

                    _viewframes(i - 1).MapMain.RemoveAllOverlays()

                End If
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "RemoveAllLayers", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Removes layers one by one by name, keeping those the flags exclude; unlike the other layer
    ''' methods it has no range check or Try of its own.
    ''' </summary>
    Public Sub RemoveLayers(ByVal viewIndex As Integer, ByVal activeViews As Boolean,
                            ByVal exceptMeasurements As Boolean, ByVal exceptTileLayers As Boolean)
        Dim addToViewStart As Integer = 1
        Dim addToViewEnd As Integer = 5
        If viewIndex <> 0 Then addToViewStart = viewIndex
        If viewIndex <> 0 Then addToViewEnd = viewIndex

        For i = addToViewStart To addToViewEnd
            If activeViews = False OrElse activeViews AndAlso IsViewActive(i) = True Then
                ' Walks from the top index down, so removing a layer never shifts the index of one
                ' still to be visited; with 3 layers it reads 2, 1, then 0. A count of 0 gives the
                ' range -1 to 0 with Step -1, which runs no iterations.
                For iLayer As Integer = GetLayerCount(i) - 1 To 0 Step -1

                    Dim layername As String = GetLayerName(iLayer, i)
                    ' GetLayerName returns an empty string both for unnamed layers and on failure,
                    ' and either case is left in place.
                    If layername = String.Empty Then Continue For
                    If exceptMeasurements = True AndAlso layername = "Measurements" Then Continue For
                    ' The tile check reads the layer by index straight from MapMain, because
                    ' GetLayerName gives only the name.
                    If exceptTileLayers = True AndAlso TypeOf _viewframes(i - 1).MapMain.GetLayer(iLayer) Is Mivolor.Controls.MossaicImageryLayer Then Continue For
                    ' The activeViews filter was already applied above, so False here keeps the
                    ' hidden views that are being processed.
                    RemoveLayer(layername, i, False)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns 0 for an invalid view or on any exception, which RemoveLayers treats as a view with
    ''' no layers.
    ''' </summary>
    Public Function GetLayerCount(ByVal viewIndex As Integer) As Integer
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0
        Try
            Return _viewframes(viewIndex - 1).MapMain.GetLayerCount()
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "GetLayerCount", ex.ToString), "Error")
            Return 0
        End Try
    End Function

    Public Function GetLayerName(ByVal layerIndex As Integer, ByVal viewIndex As Integer) As String
        If viewIndex < 1 OrElse viewIndex > 5 Then Return String.Empty
        Try
            ' The bounds check keeps GetLayer from being called with an index the map does not
            ' have; such an index falls through to an empty string.
            If layerIndex >= 0 AndAlso layerIndex < _viewframes(viewIndex - 1).MapMain.GetLayerCount() Then
                Dim layer As Mivolor.Controls.Layer = _viewframes(viewIndex - 1).MapMain.GetLayer(layerIndex)
                If layer Is Nothing Then Return String.Empty
                Return layer.LayerName
            End If
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "GetLayerName", ex.ToString), "Error")
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Calls Draw on the named layer in each targeted view; views without the layer are skipped.
    ''' </summary>
    Public Sub DrawLayer(ByVal name As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean)
        If viewIndex < 0 OrElse viewIndex > 5 Then Exit Sub


        Try
            Dim addToViewStart As Integer = 1
            Dim addToViewEnd As Integer = 5
            If viewIndex <> 0 Then addToViewStart = viewIndex
            If viewIndex <> 0 Then addToViewEnd = viewIndex

            For i = addToViewStart To addToViewEnd
                If activeViews = False OrElse activeViews AndAlso IsViewActive(i) = True Then

                    Dim layer As Mivolor.Controls.Layer = _viewframes(i - 1).MapMain.FindLayerByName(name)
                    If layer Is Nothing Then Continue For

                    layer.Draw()

                End If
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "DrawLayer", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Calls Invalidate on the named layer in each targeted view; views without the layer are
    ''' skipped.
    ''' </summary>
    Public Sub ClearLayer(ByVal name As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean)
        If viewIndex < 0 OrElse viewIndex > 5 Then Exit Sub


        Try
            Dim addToViewStart As Integer = 1
            Dim addToViewEnd As Integer = 5
            If viewIndex <> 0 Then addToViewStart = viewIndex
            If viewIndex <> 0 Then addToViewEnd = viewIndex

            For i = addToViewStart To addToViewEnd
                If activeViews = False OrElse activeViews AndAlso IsViewActive(i) = True Then

                    Dim layer As Mivolor.Controls.Layer = _viewframes(i - 1).MapMain.FindLayerByName(name)
                    If layer Is Nothing Then Continue For

                    layer.Invalidate()

                End If
            Next

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "ClearLayer", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the folder under the user's ApplicationData directory and creates it on first read.
    ''' Any exception, such as denied access, yields an empty string, which GetNextCacheFile checks
    ''' for.
    ''' </summary>
    Public ReadOnly Property CacheFolder As String
        Get
            Try
                Dim appDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                Dim fullDirectoryPath As String = IO.Path.Combine(appDataPath, "FentafenMIVOLOR2D\icons")
                If IO.Directory.Exists(fullDirectoryPath) = False Then IO.Directory.CreateDirectory(fullDirectoryPath)
                Return fullDirectoryPath
            Catch ex As Exception
                Return String.Empty
            End Try

        End Get

    End Property

    ''' <summary>
    ''' Probes File_0, File_1 and so on and returns the first path that does not exist. If File_0
    ''' and File_1 exist, the result ends in File_2. The file is not created, so two calls made
    ''' before anything is written return the same path.
    ''' </summary>
    Public Function GetNextCacheFile() As String
        Dim iFile As Integer = 0
        Dim cachePath As String = Me.CacheFolder
        If cachePath = String.Empty Then Return String.Empty

        Dim filePath As String = "File_{0}"
        ' Either folder form gives exactly one separator before the file name.
        If cachePath.EndsWith("\") Then
            filePath = cachePath & filePath
        Else
            filePath = cachePath & "\" & filePath
        End If

        Dim fullPath As String = ""
        ' The {0} placeholder in filePath receives the counter, so iFile 0 gives "...\File_0".
        fullPath = String.Format(filePath, iFile)
        Do While My.Computer.FileSystem.FileExists(fullPath)
            iFile += 1
            fullPath = String.Format(filePath, iFile)
        Loop

        Return fullPath
    End Function

    ''' <summary>
    ''' Parsing and projection happen once, before the view loop, so malformed WKT or a failed
    ''' projection aborts in the Catch before any view receives a feature. Each targeted view that
    ''' has the named vector layer then gets a feature built by CreateFeature from the geometry as
    ''' it stands after ProjectAnUpdate.
    ''' </summary>
    Public Sub AddVectorWKT(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal wkt As String, ByVal useLayerStyle As Boolean)

        Try
            If viewIndex < 0 OrElse viewIndex > 5 Then Exit Sub

            Dim geom As Mivolor.Controls.Geometries.Geometry = Mivolor.Controls.Formatters.WKT.Parse(wkt)
            ' The input projection is built from the LinkEPSG code as an EPSG definition, and the
            ' output is spherical Mercator, the system the views' features are added in.
            Dim inputProjection As New Mivolor.Controls.ProjectionOsr(Mivolor.Controls.ProjectionOsr.DefType.Epsg, UserSettings.Settings.LinkEPSG.ToString())
            Dim outputProjection As Mivolor.Controls.ProjectionOsr = Mivolor.Controls.ProjectionOsr.SphericalMercator
            geom.ProjectAnUpdate(New Mivolor.Controls.Projections.ProjectionConverter(inputProjection, outputProjection))

            Dim addToViewStart As Integer = 1
            Dim addToViewEnd As Integer = 5
            If viewIndex <> 0 Then addToViewStart = viewIndex
            If viewIndex <> 0 Then addToViewEnd = viewIndex

            For iView As Integer = addToViewStart To addToViewEnd
                If activeViews = False OrElse activeViews AndAlso IsViewActive(iView) = True Then
                    Dim layer As Mivolor.Controls.VectorLayer = FindVectorLayer(iView, layername)
                    If layer Is Nothing Then Continue For

                    layer.AddFeature(CreateFeature(geom, useLayerStyle))

                End If
            Next iView

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddVectorWKT", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same view selection as the other layer methods; only vector layers found by
    ''' FindVectorLayer are affected.
    ''' </summary>
    Public Sub TransformFeatures(ByVal layerName As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean)
        If viewIndex < 0 OrElse viewIndex > 5 Then Exit Sub
        Try
            Dim addToViewStart As Integer = 1
            Dim addToViewEnd As Integer = 5

            If viewIndex <> 0 Then addToViewStart = viewIndex
            If viewIndex <> 0 Then addToViewEnd = viewIndex

            For iView As Integer = addToViewStart To addToViewEnd
                If activeViews = False OrElse activeViews AndAlso IsViewActive(iView) = True Then

                    Dim layer As Mivolor.Controls.VectorLayer = FindVectorLayer(iView, layerName)
                    ' Places the layer's features on the view's current image, for layers whose
                    ' features are not transformed automatically. Views without the layer are skipped.
                    If layer IsNot Nothing Then layer.TransformFeatures()

                End If
            Next iView

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "TransformFeatures", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces both vertex buffers with new empty lists, discarding any vertices collected
    ''' earlier. AddVertex and the FromVertexes methods read these shared lists, so a new shape
    ''' starts with this call.
    ''' </summary>
    Public Sub StartAddingVertexes()
        _tempVertexesX = New List(Of Double)
        _tempVertexesY = New List(Of Double)
    End Sub

    ''' <summary>
    ''' Appends to both lists in step, so index i of each list forms one vertex and the two lengths
    ''' stay equal.
    ''' </summary>
    Public Sub AddVertex(ByVal x As Double, ByVal y As Double)
        _tempVertexesX.Add(x)
        _tempVertexesY.Add(y)
    End Sub

    ''' <summary>
    ''' Arrays of different length return silently. Otherwise every vertex becomes its own Point
    ''' feature in each targeted view that has the layer; three vertices with viewIndex 0 and two
    ''' views holding the layer give six features.
    ''' </summary>
    Public Sub AddPoints(ByVal x() As Double, ByVal y() As Double, ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal useLayerStyle As Boolean)
        Try
            If viewIndex < 0 OrElse viewIndex > 5 Then Exit Sub
            If x.Length <> y.Length Then Exit Sub

            Dim errorText As String = String.Empty
            ' Converts from the LinkEPSG code with LinkEPSGParams to EPSG 3785 with
            ' Projector2.MERCATOR_PARAMS. The points are then built from x and y as they stand
            ' after this call.
            _proj.Reproject(UserSettings.Settings.LinkEPSG, 3785, UserSettings.Settings.LinkEPSGParams, _
                       Projector2.MERCATOR_PARAMS,
                        x, y, errorText)
            ' A non-empty errorText aborts before any feature is added; the Catch below logs it.
            If errorText <> String.Empty Then Throw New ApplicationException(errorText)

            Dim addToViewStart As Integer = 1
            Dim addToViewEnd As Integer = 5
            If viewIndex <> 0 Then addToViewStart = viewIndex
            If viewIndex <> 0 Then addToViewEnd = viewIndex
            Dim geom As Mivolor.Controls.Geometries.Geometry

            For iView As Integer = addToViewStart To addToViewEnd
                If activeViews = False OrElse activeViews AndAlso IsViewActive(iView) = True Then
                    Dim layer As Mivolor.Controls.VectorLayer = FindVectorLayer(iView, layername)
                    If layer Is Nothing Then Continue For

                    For i As Integer = 0 To x.Length - 1
                        geom = New Mivolor.Controls.Geometries.Point(x(i), y(i))
                        layer.AddFeature(CreateFeature(geom, useLayerStyle))
                    Next
                End If
            Next iView

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddPoints", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' List.ToArray copies the buffers, so whatever AddPoints does to its arrays leaves the
    ''' collected vertices unchanged, and a second call works from the same input values.
    ''' </summary>
    Public Sub AddPointsFromVertexes(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal useLayerStyle As Boolean)
        Dim x As Double() = _tempVertexesX.ToArray
        Dim y As Double() = _tempVertexesY.ToArray
        AddPoints(x, y, layername, viewIndex, activeViews, useLayerStyle)
    End Sub

    ''' <summary>
    ''' Same checks and projection as AddPoints, but each targeted view gets one MultiPoint feature
    ''' holding all the vertices; three vertices and two views with the layer give two features of
    ''' three points each.
    ''' </summary>
    Public Sub AddMultipoint(ByVal x() As Double, ByVal y() As Double, ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal useLayerStyle As Boolean)
        Try
            If viewIndex < 0 OrElse viewIndex > 5 Then Exit Sub
            If x.Length <> y.Length Then Exit Sub

            Dim errorText As String = String.Empty
            _proj.Reproject(UserSettings.Settings.LinkEPSG, 3785, UserSettings.Settings.LinkEPSGParams, _
                       Projector2.MERCATOR_PARAMS,
                        x, y, errorText)
            If errorText <> String.Empty Then Throw New ApplicationException(errorText)

            Dim addToViewStart As Integer = 1
            Dim addToViewEnd As Integer = 5
            If viewIndex <> 0 Then addToViewStart = viewIndex
            If viewIndex <> 0 Then addToViewEnd = viewIndex
            Dim geom As Mivolor.Controls.Geometries.Geometry

            For iView As Integer = addToViewStart To addToViewEnd
                If activeViews = False OrElse activeViews AndAlso IsViewActive(iView) = True Then
                    Dim layer As Mivolor.Controls.VectorLayer = FindVectorLayer(iView, layername)
                    If layer Is Nothing Then Continue For

                    ' The point list is rebuilt inside the view loop, so each view's MultiPoint
                    ' gets its own Point objects.
                    Dim newPoints As New List(Of Mivolor.Controls.Geometries.Point)
                    For i As Integer = 0 To x.Length - 1
                        newPoints.Add(New Mivolor.Controls.Geometries.Point(x(i), y(i)))
                    Next
                    geom = New Mivolor.Controls.Geometries.MultiPoint(newPoints)
                    layer.AddFeature(CreateFeature(geom, useLayerStyle))
                End If
            Next iView

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddMultipoint", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the buffers as AddPointsFromVertexes does, so the collected vertices stay as they
    ''' were and can be reused.
    ''' </summary>
    Public Sub AddMultipointFromVertexes(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal useLayerStyle As Boolean)
        Dim x As Double() = _tempVertexesX.ToArray
        Dim y As Double() = _tempVertexesY.ToArray
        AddMultipoint(x, y, layername, viewIndex, activeViews, useLayerStyle)
    End Sub

#End Region


End Class
