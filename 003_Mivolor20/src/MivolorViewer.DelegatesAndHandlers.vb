' Relays events from the viewer's five view frames and their maps outward as the public events
' declared here. Map-sourced events get a view index by matching the sending map against
' `_viewframes`. Measurement relays attach the table and column names read from `UserSettings`, so
' listeners know where a value belongs. Mode changes are written into the settings slot for the
' current layout and saved at once, and mouse-downs record the last clicked view in
' `_lastViewClicked`. Helpers give each new feature its own copies of the shared default styles,
' export every active view to a JPEG in the cache folder, and check local data licenses.
#Region "Imports"

Imports System.Drawing.Imaging
Imports System.IO
Imports DotSpatial.Projections
Imports Mivolor.Controls
Imports Mivolor.Controls.Geometries
Imports Mivolor.Controls.ZalsaBex
Imports Mivolor20.Extensions

#End Region

Partial Public Class MivolorViewer
    Inherits UserControl


#Region "Delegates"

    ''' <summary>
    ''' View index parameters in these signatures are 1-based, matching `FindVectorLayer`'s
    ''' `viewIndex - 1` lookup; `GetViewIndex` yields 0 when a map belongs to no frame.
    ''' </summary>
    Public Delegate Sub AddedLayerEventHandler(ByVal layername As String, ByVal ViewIndex As Integer)
    Public Delegate Sub AreaMeasuredEventHandler(ByVal measure As Double, ByVal tablename As String, ByVal fieldname As String)
    Public Delegate Sub BearingMeasuredEventHandler(ByVal measure As Double, ByVal tablename As String, ByVal fieldname As String)
    Public Delegate Sub CenterMapAtViewChangedEventHandler(ByVal center As Boolean)
    Public Delegate Sub CenterViewAtMapChangedEventHandler(ByVal center As Boolean)
    Public Delegate Sub ChangedLayerEventHandler(ByVal layername As String, ByVal ViewIndex As Integer)
    Public Delegate Sub ClickEventHandler()
    Public Delegate Sub DblClickEventHandler()
    Public Delegate Sub DistanceMeasuredEventHandler(ByVal measure As Double, ByVal tablename As String, ByVal fieldname As String)
    Public Delegate Sub ElevationMeasuredEventHandler(ByVal measure As Double, ByVal tablename As String, ByVal fieldname As String)
    ''' <summary>
    ''' Corners arrive in the order upper-left, upper-right, lower-right, lower-left, each as an x/y
    ''' pair, followed by a separate x and y and then the view index.
    ''' </summary>
    Public Delegate Sub ExtentChangedEventHandler(ByVal ULx As Double, ByVal ULy As Double, _
                                                  ByVal URx As Double, ByVal URy As Double, _
                                                  ByVal LRx As Double, ByVal LRy As Double, _
                                                  ByVal LLx As Double, ByVal LLy As Double, _
                                                  ByVal x As Double, ByVal y As Double, ByVal ViewIndex As Integer)
    Public Delegate Sub FieldAreaForSavingChangedEventHandler(ByVal fieldname As String)
    Public Delegate Sub FieldBearingForSavingChangedEventHandler(ByVal fieldname As String)
    Public Delegate Sub FieldDistanceForSavingChangedEventHandler(ByVal fieldname As String)
    Public Delegate Sub FieldElevationForSavingChangedEventHandler(ByVal fieldname As String)
    Public Delegate Sub FieldHeightForSavingChangedEventHandler(ByVal fieldname As String)
    Public Delegate Sub FieldXForSavingChangedEventHandler(ByVal fieldname As String)
    Public Delegate Sub FieldYForSavingChangedEventHandler(ByVal fieldname As String)
    Public Delegate Sub GridStyleChangedEventHandler(ByVal gridStyle As String, ByVal viewIndex As Integer)
    Public Delegate Sub HeightMeasuredEventHandler(ByVal measure As Double, ByVal tablename As String, ByVal fieldname As String)
    Public Delegate Sub IsIntelligentChangedEventHandler(ByVal viewIndex As Integer)
    Public Delegate Sub LayoutChangedEventHandler(ByVal layout As String)
    Public Delegate Sub LocationMeasuredEventHandler(ByVal x As Double, ByVal y As Double, ByVal tablename As String, ByVal fieldname As String)
    Public Delegate Sub LocationXMeasuredEventHandler(ByVal measure As Double, ByVal tablename As String, ByVal fieldname As String)
    Public Delegate Sub LocationYMeasuredEventHandler(ByVal measure As Double, ByVal tablename As String, ByVal fieldname As String)
    Public Delegate Sub MapClickEventHandler(ByVal x As Integer, ByVal y As Integer, ByVal viewIndex As Integer)
    Public Delegate Sub MapDoubleClickEventHandler(ByVal x As Integer, ByVal y As Integer, ByVal viewIndex As Integer)
    Public Delegate Sub MapMoveEventHandler(ByVal x As Integer, ByVal y As Integer, ByVal viewIndex As Integer)
    Public Delegate Sub MaximumObliqueZoomChangedEventHandler(ByVal zoom As Integer, ByVal viewIndex As Integer)
    Public Delegate Sub MaximumOrthoZoomChangedEventHandler(ByVal zoom As Integer, ByVal viewIndex As Integer)
    Public Delegate Sub MinimumObliqueZoomChangedEventHandler(ByVal zoom As Integer, ByVal viewIndex As Integer)
    Public Delegate Sub MinimumOrthoZoomChangedEventHandler(ByVal zoom As Integer, ByVal viewIndex As Integer)
    Public Delegate Sub ModeChangedEventHandler(ByVal mode As String, ByVal ViewIndex As Integer)
    ''' <summary>
    ''' The corner order here is upper-left, upper-right, lower-left, lower-right, which differs
    ''' from `ExtentChangedEventHandler`, so subscribers must not reuse the same unpacking for both.
    ''' </summary>
    Public Delegate Sub ObliqueLoadedEventHandler(ByVal id As String, ByVal width As Integer, ByVal height As Integer, _
                                                  ByVal ulx As Double, ByVal uly As Double, _
                                                  ByVal urx As Double, ByVal ury As Double, _
                                                  ByVal llx As Double, ByVal lly As Double, _
                                                  ByVal lrx As Double, ByVal lry As Double, ByVal ViewIndex As Integer)
    Public Delegate Sub OrientationChangedEventHandler(ByVal orientation As String, ByVal viewIndex As Integer)
    Public Delegate Sub OverlaysPermissionChangedEventHandler(ByVal accept As Boolean)
    Public Delegate Sub PreAddLayerEventHandler(ByVal layername As String, ByVal ViewIndex As Integer)
    Public Delegate Sub ProjectionChangedEventHandler(ByVal projection As String, ByVal viewIndex As Integer)
    Public Delegate Sub ReloadOverlaysClickedEventHandler()
    Public Delegate Sub RemovedLayerEventHandler(ByVal layername As String, ByVal ViewIndex As Integer)
    Public Delegate Sub SaveButtonChangedEventHandler(ByVal checked As Boolean)
    Public Delegate Sub SelectedPointChangedEventHandler(ByVal x As Double, ByVal y As Double)
    Public Delegate Sub TableForSavingChangedEventHandler(ByVal tablename As String)
    Public Delegate Sub ViewChangedEventHandler(ByVal view As String, ByVal viewIndex As Integer)
    Public Delegate Sub ZoomChangedEventHandler(ByVal zoom As Integer, ByVal viewIndex As Integer)

#End Region


#Region "Events"

#Region "Map Layer Events"

    ''' <summary>
    ''' These four layer relays have no `Handles` clause, so they take effect only where they are
    ''' attached to a map's events. `DirectCast` throws if the sender is not a `Map`, and a map that
    ''' belongs to no frame is reported with view index 0.
    ''' </summary>
    Private Sub OnPreAddedLayer(ByVal sender As Object, ByVal e As LayerEventArgs)
        RaiseEvent PreAddLayer(e.Layer.LayerName, GetViewIndex(DirectCast(sender, Map)))
    End Sub

    Private Sub OnAddedLayer(ByVal sender As Object, ByVal e As LayerEventArgs)
        RaiseEvent AddedLayer(e.Layer.LayerName, GetViewIndex(DirectCast(sender, Map)))
    End Sub

    Private Sub OnRemovedLayer(ByVal sender As Object, ByVal e As LayerEventArgs)
        RaiseEvent RemovedLayer(e.Layer.LayerName, GetViewIndex(DirectCast(sender, Map)))
    End Sub

    Private Sub OnChangedLayer(ByVal sender As Object, ByVal e As LayerEventArgs)
        RaiseEvent ChangedLayer(e.Layer.LayerName, GetViewIndex(DirectCast(sender, Map)))
    End Sub

#End Region

    ''' <summary>
    ''' Forwards the frame's arguments unchanged, including the view index the frame supplies, with
    ''' no active-view filtering.
    ''' </summary>
    Private Sub OnObliqueLoaded(ByVal id As String, ByVal width As Integer, ByVal height As Integer, _
                                ByVal ulx As Double, ByVal uly As Double, _
                                ByVal urx As Double, ByVal ury As Double, _
                                ByVal llx As Double, ByVal lly As Double, _
                                ByVal lrx As Double, ByVal lry As Double, ByVal ViewIndex As Integer) _
        Handles ViewFrame1.ObliqueLoaded, ViewFrame2.ObliqueLoaded, _
                ViewFrame3.ObliqueLoaded, ViewFrame4.ObliqueLoaded, ViewFrame5.ObliqueLoaded
        RaiseEvent ObliqueLoaded(id, width, height, ulx, uly, urx, ury, llx, lly, lrx, lry, ViewIndex)
    End Sub

    Private Sub OnExtentChanged(ByVal ULx As Double, ByVal ULy As Double, _
                                ByVal URx As Double, ByVal URy As Double, _
                                ByVal LRx As Double, ByVal LRy As Double, _
                                ByVal LLx As Double, ByVal LLy As Double, _
                                 ByVal x As Double, ByVal y As Double, ByVal ViewIndex As Integer) _
        Handles ViewFrame1.ExtentChanged, ViewFrame2.ExtentChanged, _
                ViewFrame3.ExtentChanged, ViewFrame4.ExtentChanged, ViewFrame5.ExtentChanged
        ' Changes from views for which `IsViewActive` returns False are dropped, so subscribers
        ' only hear about extents of active frames.
        If Not IsViewActive(ViewIndex) Then Return
        ' Any exception thrown by a subscriber is swallowed here and does not reach the view frame
        ' that raised the change. Because `RaiseEvent` calls handlers in turn, a throwing handler
        ' still stops the handlers after it from running.
        Try
            RaiseEvent ExtentChanged(ULx, ULy, URx, URy, LRx, LRy, LLx, LLy, x, y, ViewIndex)
        Catch ex As Exception

        End Try

    End Sub

#Region "measure"

    ''' <summary>
    ''' A point measurement is reported as one event carrying both coordinates, with `ColumnX`
    ''' passed as the field name for the pair.
    ''' </summary>
    Private Sub OnLocationMeasured(ByVal sender As Object, ByVal e As PointMeasuredEventArgs)
        RaiseEvent LocationMeasured(e.X, e.Y, UserSettings.Settings.Table, UserSettings.Settings.ColumnX)
    End Sub

    ''' <summary>
    ''' Each single-value relay pairs the measurement with the configured table and the column for
    ''' its kind: area, bearing, distance, elevation or height. Settings are read at raise time, so
    ''' a changed column applies to the next measurement.
    ''' </summary>
    Private Sub OnAreaMeasured(ByVal sender As Object, ByVal e As SingleValueMeasuredEventArgs)
        RaiseEvent AreaMeasured(e.Measure, UserSettings.Settings.Table, UserSettings.Settings.ColumnArea)
    End Sub


    Private Sub OnBearingMeasured(ByVal sender As Object, ByVal e As SingleValueMeasuredEventArgs)
        RaiseEvent BearingMeasured(e.Measure, UserSettings.Settings.Table, UserSettings.Settings.ColumnBearing)
    End Sub


    Private Sub OnDistanceMeasured(ByVal sender As Object, ByVal e As SingleValueMeasuredEventArgs)
        RaiseEvent DistanceMeasured(e.Measure, UserSettings.Settings.Table, UserSettings.Settings.ColumnDistance)
    End Sub


    Private Sub OnElevationMeasured(ByVal sender As Object, ByVal e As SingleValueMeasuredEventArgs)
        RaiseEvent ElevationMeasured(e.Measure, UserSettings.Settings.Table, UserSettings.Settings.ColumnElevation)
    End Sub


    Private Sub OnHeightMeasured(ByVal sender As Object, ByVal e As SingleValueMeasuredEventArgs)
        RaiseEvent HeightMeasured(e.Measure, UserSettings.Settings.Table, UserSettings.Settings.ColumnHeight)
    End Sub


    ''' <summary>
    ''' Handles the frames' point measurement and splits it into two events, X with `ColumnX` first,
    ''' then Y with `ColumnY`, both against the same table.
    ''' </summary>
    Private Sub OnLocationMeasured(ByVal x As Double, ByVal y As Double) _
        Handles ViewFrame1.LocationMeasured, ViewFrame2.LocationMeasured, _
                    ViewFrame3.LocationMeasured, ViewFrame4.LocationMeasured, ViewFrame5.LocationMeasured
        RaiseEvent LocationXMeasured(x, UserSettings.Settings.Table, UserSettings.Settings.ColumnX)
        RaiseEvent LocationYMeasured(y, UserSettings.Settings.Table, UserSettings.Settings.ColumnY)
    End Sub

#End Region

#Region "Settings changed"

    ''' <summary>
    ''' Parameters are in the order (viewIndex, mode), the reverse of `ModeChangedEventHandler`.
    ''' Only frames that have a slot in the current layout are stored. For example, in Tri layout
    ''' view 4 sets `TriViewFrame4Mode`, while in Dual layout a change on view 2 matches nothing and
    ''' is not stored. A layout not listed stores nothing.
    ''' </summary>
    Private Sub OnModeChanged(ByVal viewIndex As Integer, ByVal mode As String)
        Select Case UserSettings.Settings.LayoutType
            Case Mivolor20.Layout.Mono
                If viewIndex = 3 Then UserSettings.Settings.MonoViewFrame3Mode = mode
            Case Mivolor20.Layout.Dual
                If viewIndex = 1 Then
                    UserSettings.Settings.DualViewFrame1Mode = mode
                ElseIf viewIndex = 3 Then
                    UserSettings.Settings.DualViewFrame3Mode = mode
                End If
            Case Mivolor20.Layout.Tri
                If viewIndex = 3 Then
                    UserSettings.Settings.TriViewFrame3Mode = mode
                ElseIf viewIndex = 4 Then
                    UserSettings.Settings.TriViewFrame4Mode = mode
                ElseIf viewIndex = 5 Then
                    UserSettings.Settings.TriViewFrame5Mode = mode
                End If
            Case Mivolor20.Layout.Tetra
                If viewIndex = 1 Then
                    UserSettings.Settings.TetraViewFrame1Mode = mode
                ElseIf viewIndex = 2 Then
                    UserSettings.Settings.TetraViewFrame2Mode = mode
                ElseIf viewIndex = 4 Then
                    UserSettings.Settings.TetraViewFrame4Mode = mode
                ElseIf viewIndex = 5 Then
                    UserSettings.Settings.TetraViewFrame5Mode = mode
                End If
            Case Mivolor20.Layout.Penta
                If viewIndex = 1 Then
                    UserSettings.Settings.PentaViewFrame1Mode = mode
                ElseIf viewIndex = 2 Then
                    UserSettings.Settings.PentaViewFrame2Mode = mode
                ElseIf viewIndex = 3 Then
                    UserSettings.Settings.PentaViewFrame3Mode = mode
                ElseIf viewIndex = 4 Then
                    UserSettings.Settings.PentaViewFrame4Mode = mode
                ElseIf viewIndex = 5 Then
                    UserSettings.Settings.PentaViewFrame5Mode = mode
                End If
        End Select
        ' Saves on every call, even when no slot matched, so any mode held in the settings object
        ' is persisted immediately.
        UserSettings.Settings.SaveModeSettings()
    End Sub


#End Region


#Region "click events"

    ''' <summary>
    ''' Remembers the view index of the frame the mouse was last pressed in; the value is
    ''' overwritten on each press and never cleared here.
    ''' </summary>
    Private Sub ViewFrame_MouseDownInView(ByVal ViewIndex As Integer) _
        Handles ViewFrame1.MouseDownInView, ViewFrame2.MouseDownInView, _
                    ViewFrame3.MouseDownInView, ViewFrame4.MouseDownInView, ViewFrame5.MouseDownInView
        _lastViewClicked = ViewIndex
    End Sub

#End Region

#End Region


#Region "Private"
#Region "Design"

#End Region


#Region "methods"
    ''' <summary>
    ''' Looks only in the frame's `MapMain`. `viewIndex` must lie between 1 and the number of
    ''' frames, otherwise the array access throws. Returns Nothing both for an unknown name and for
    ''' a layer that exists but is not a `VectorLayer`.
    ''' </summary>
    Private Function FindVectorLayer(ByVal viewIndex As Integer, ByVal layername As String) As VectorLayer

        Dim lay As Layer = _viewframes(viewIndex - 1).MapMain.FindLayerByName(layername)
        If lay Is Nothing Then
            Return Nothing
        End If
        If TypeOf lay Is VectorLayer Then
            Return TryCast(lay, VectorLayer)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds a new `Font` from the family name, size and style, and a new halo `Pen` from its
    ''' color and width, so the returned style holds GDI+ objects separate from `_textstyle`'s.
    ''' </summary>
    Private Function CloneTextStyle() As TextStyle
        Return New TextStyle(New Font(_textstyle.Font.FontFamily.Name, _textstyle.Font.Size, _textstyle.Font.Style), _textstyle.FontColor, New Pen(_textstyle.HaloPen.Color, _textstyle.HaloPen.Width))
    End Function

    ''' <summary>
    ''' Character symbols get a newly constructed `Font`. Bitmap and simple symbols are rebuilt
    ''' through their constructors from the source's values, then offset, rotation and scale are
    ''' copied. A symbol of any other type is left out, so the result can be shorter than
    ''' `_symbols`.
    ''' </summary>
    Private Function CloneSymbols() As List(Of Symbol)
        Dim lst As New List(Of Symbol)
        For Each sym As Symbol In _symbols
            If TypeOf sym Is CharacterSymbol Then
                Dim csym As CharacterSymbol = DirectCast(sym, CharacterSymbol)
                Dim newsym As New CharacterSymbol
                newsym.Character = csym.Character
                newsym.Color = csym.Color
                newsym.Font = New Font(csym.Font.FontFamily, csym.Font.Size, csym.Font.Style)
                newsym.Offset = csym.Offset
                newsym.Rotation = csym.Rotation
                newsym.Scale = csym.Scale
                lst.Add(newsym)
            ElseIf TypeOf sym Is BitmapSymbol Then
                Dim bsym As BitmapSymbol = DirectCast(sym, BitmapSymbol)
                Dim newsym As New BitmapSymbol(bsym.Image, bsym.Rotation, bsym.Transparency)
                newsym.Offset = bsym.Offset
                newsym.Rotation = bsym.Rotation
                newsym.Scale = bsym.Scale
                lst.Add(newsym)
            ElseIf TypeOf sym Is SimpleSymbol Then
                Dim ssym As SimpleSymbol = DirectCast(sym, SimpleSymbol)
                Dim newsym As New SimpleSymbol(ssym.Type, ssym.Size, ssym.Pens, ssym.Brushes)
                newsym.Offset = ssym.Offset
                newsym.Rotation = ssym.Rotation
                newsym.Scale = ssym.Scale
                lst.Add(newsym)
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' `Brush.Clone` creates a separate GDI+ brush, so disposing or changing a feature's brushes
    ''' leaves `_brushes` intact.
    ''' </summary>
    Private Function CloneBrushes() As List(Of Brush)
        Dim lst As New List(Of Brush)
        For Each currentBrush As Brush In _brushes
            lst.Add(CType(currentBrush.Clone(), Brush))
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Same as `CloneBrushes` for `_pens`; each clone is an independent GDI+ pen in the original's
    ''' order.
    ''' </summary>
    Private Function ClonePens() As List(Of Pen)
        Dim lst As New List(Of Pen)
        For Each currentPen As Pen In _pens
            lst.Add(CType(currentPen.Clone(), Pen))
        Next
        Return lst
    End Function


    ''' <summary>
    ''' Matches names case-insensitively. Any parse failure, including an unknown name, a null or an
    ''' empty string, returns Nothing instead of throwing. A numeric string such as "7" parses to
    ''' that value even when no member has it.
    ''' </summary>
    Private Function TryParseEnum(ByVal enumType As System.Type, ByVal value As String) As Object
        Try
            Return [Enum].Parse(enumType, value, True)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Compares by reference against each frame's `MapMain` and returns that frame's `ViewIndex`
    ''' property, not its array position. `ByRef` is not written to, and 0 comes back when no frame
    ''' owns the map.
    ''' </summary>
    Private Function GetViewIndex(ByRef targetMap As Map) As Integer
        For i As Integer = 0 To _viewframes.Length - 1
            If targetMap Is _viewframes(i).MapMain Then
                Return _viewframes(i).ViewIndex
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' With `useLayerStyle` set, the feature carries only its geometry and takes its look from the
    ''' layer. Otherwise it gets fresh copies of the defaults that suit the geometry. The
    ''' constructor's style slots are used here in the order pens, brushes, symbols, text style.
    ''' </summary>
    Private Function CreateFeature(ByRef geometry As Geometries.Geometry, ByVal useLayerStyle As Boolean) As Mivolor.Controls.Feature
        If useLayerStyle Then
            Return New Feature(geometry)
        End If
        ' `GeographicText` is tested only inside this point branch, so it gets the text style only
        ' when it is also a `Point` or `MultiPoint`.
        If TypeOf geometry Is Point OrElse TypeOf geometry Is MultiPoint Then
            If TypeOf geometry Is GeographicText Then
                Return New Feature(geometry, Nothing, Nothing, Nothing, CloneTextStyle())
            Else
                Return New Feature(geometry, Nothing, Nothing, CloneSymbols, Nothing)
            End If
        ElseIf TypeOf geometry Is LineString OrElse TypeOf geometry Is MultiLineString Then
            ' Lines get pens only; for example a `MultiLineString` gets a copy of `_pens` and
            ' Nothing for brushes, symbols and text.
            Return New Feature(geometry, ClonePens(), Nothing, Nothing, Nothing)
        ElseIf TypeOf geometry Is Polygon OrElse TypeOf geometry Is MultiPolygon Then
            Return New Feature(geometry, ClonePens(), CloneBrushes(), Nothing, Nothing)
        Else
            ' Any geometry outside the point, line and polygon families gets pens, brushes and
            ' symbols together, since its drawing needs are not known here.
            Return New Feature(geometry, ClonePens(), CloneBrushes(), CloneSymbols(), Nothing)
        End If
    End Function

    ''' <summary>
    ''' Returns one JPEG path per entry in `_activeviewframes`, in the same order, each named with a
    ''' new GUID. The cache folder is created first if it is missing. On any exception the error is
    ''' logged and Nothing is returned, and files already written for earlier views stay on disk.
    ''' </summary>
    Private Function ExportAllToCache() As String()
        Try
            Dim folder As String = Extensions.GetFullCacheFolder()
            If Not Directory.Exists(folder) Then
                Directory.CreateDirectory(folder)
            End If
            Dim res(_activeviewframes.Length - 1) As String
            For i As Integer = 0 To _activeviewframes.Length - 1
                Dim newId As Guid = System.Guid.NewGuid()
                Dim fileName As String = Path.Combine(folder, newId.ToString + ".jpg")
                res(i) = fileName
                'oude settings laten afhangen van HetgeenOpHetScherm
                Dim bmp As Bitmap
                ' The setting maps to the opposite argument: `PrintDisplayResults` True calls
                ' `ExportMapToBitmap(False)`, and any other value calls it with True.
                If UserSettings.Settings.PrintDisplayResults = True Then
                    bmp = _activeviewframes(i).MapMain.ExportMapToBitmap(False)
                Else
                    bmp = _activeviewframes(i).MapMain.ExportMapToBitmap(True)
                End If
                ' The bitmap is disposed right after saving, so each view's image is released
                ' before the next view is rendered.
                bmp.Save(fileName, ImageFormat.Jpeg)
                bmp.Dispose()

            Next
            Return res
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "ExportAlltoCache", ex.ToString), "Error")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Starts from True. In `FentafenLocalLib` mode every database path is checked against the
    ''' license files, and any result other than Success makes the whole check fail. The loop still
    ''' checks the remaining paths after a failure. Modes other than the two tested stay True, and
    ''' an exception during checking counts as failure.
    ''' </summary>
    Private Shared Function VerifyLicense(ByVal options As Options) As Boolean
        Dim result As Boolean = True
        Try
            If options.MapDataMode = DataMode.FentafenLocalLib Then
                For Each dbPath As String In options.FentafenLocalLibPaths
                    Dim licenseResult As VerifyLicenseResult = LicenseUtilities.VerifyLicense(dbPath, options.FentafenLicenseFilePaths)
                    If Not licenseResult = VerifyLicenseResult.Success Then
                        result = False
                    End If
                Next
            ElseIf options.MapDataMode = DataMode.FentafenMivolor Then
                result = True ' no check of license for licensed data over internet needed
            End If
        Catch ex As Exception
            result = False
        End Try
        If Not result Then
            ' The message box is shown on any failure before False is returned, so callers do not
            ' need to report it themselves.
            MessageBox.Show("Invalid license. You need a valid license to use this library.", "Invalid license")
        End If
        Return result

    End Function

#End Region

#End Region

End Class
