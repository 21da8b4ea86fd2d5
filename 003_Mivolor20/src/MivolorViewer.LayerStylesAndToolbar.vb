' Styles vector layers in the viewer's five views, reports on them, and drives the toolbar and
' menus that go with them. The view index is 1 to 5 and maps to _viewframes(index - 1). In the
' styling methods, 0 means every view. Each styling method builds one drawing object up front,
' then walks the chosen views, optionally keeps only active ones, looks up the layer by name with
' FindVectorLayer, and adds that same object. Failures are logged and swallowed. The Clear methods
' replace a layer's lists, so a caller restyling a layer clears first and then adds. The read-only
' properties read UserSettings.Settings on every get, and the toolbar handlers turn clicks into
' zoom, coordinate and measurement actions or into raised events.
Imports Mivolor.Controls
Imports System.Drawing.Drawing2D

Partial Public Class MivolorViewer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Adds a bitmap symbol loaded from path to the named layer. Transparency and scale are
    ''' percentages divided by 100, and rotation and offset are passed through unchanged.
    ''' </summary>
    Public Sub AddBitmapSymbolInLayerStyle(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal path As String, ByVal offsetX As Integer, ByVal offsetY As Integer, ByVal rotation As Integer, ByVal transparency As Integer, ByVal scale As Integer)
        Try
            ' Valid indexes are 0 to 5, where 0 stands for all views. Anything else returns
            ' without logging, so a bad index leaves no trace.
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            ' VB's / operator gives a Double, so a transparency of 25 becomes 0.25 rather than 0.
            ' If the file is missing or is not an image, FromFile throws, the catch logs it, and
            ' no layer is touched.
            Dim newSymbol As New BitmapSymbol(CType(Bitmap.FromFile(path), Bitmap), rotation, transparency / 100)
            newSymbol.Offset = New Point(offsetX, offsetY)
            ' Scale is a percentage too: 150 becomes 1.5.
            newSymbol.Scale = scale / 100
            ' Range example: a viewIndex of 0 leaves the range at 1 to 5, and a viewIndex of 3
            ' narrows it to 3 to 3, so the loop visits one view.
            Dim startIndex, endIndex As Integer
            startIndex = 1
            endIndex = 5
            If Not viewIndex = 0 Then
                startIndex = viewIndex
            End If
            If Not viewIndex = 0 Then
                endIndex = viewIndex
            End If
            ' The one symbol instance built above goes into every matching layer. Changing its
            ' properties later affects all of those layers at once.
            For i = startIndex To endIndex
                ' The test reduces to "activeViews is False, or view i is active". With
                ' activeViews False, inactive views are styled too.
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(i)) Then
                    Dim vLayer As VectorLayer = FindVectorLayer(i, layername)
                    ' A view that has no layer with this name is skipped silently, so a misspelled
                    ' layer name changes nothing and logs nothing.
                    If Not vLayer Is Nothing Then
                        vLayer.Symbols.Add(newSymbol)
                    End If
                End If
            Next
        Catch ex As Exception
            ' The caller gets no error back. The log entry, with the method name and the full
            ' exception text, is the only record of the failure.
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddBitmapSymbolInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a shape symbol whose outline pen and fill brush share one ARGB colour. The type string
    ''' picks the SymbolIconType.
    ''' </summary>
    Public Sub AddSimpleSymbolInLayerStyle(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal type As String, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer, ByVal width As Integer, ByVal height As Integer, ByVal offsetX As Integer, ByVal offsetY As Integer, ByVal rotation As Integer, ByVal scale As Integer)
        Try
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            ' Judging by the null check, TryParseEnum yields Nothing when the text is not a member
            ' name. In that case the symbol falls back to the enum value 0.
            Dim parsedIconType As Object = TryParseEnum(GetType(SymbolIconType), type)
            Dim iconType As SymbolIconType = CType(0, SymbolIconType)
            If Not parsedIconType Is Nothing Then
                iconType = CType(parsedIconType, SymbolIconType)
            End If
            ' Color.FromArgb throws if a, r, g or b is outside 0 to 255. The catch below logs it
            ' and no layer changes.
            Dim newSymbol As New SimpleSymbol(iconType, New Size(width, height), New List(Of Pen)(New Pen() {New Pen(Color.FromArgb(a, r, g, b))}), New List(Of Brush)(New Brush() {New SolidBrush(Color.FromArgb(a, r, g, b))}))
            newSymbol.Offset = New Point(offsetX, offsetY)
            newSymbol.Rotation = rotation
            ' A scale of 50 becomes 0.5 and a scale of 200 becomes 2.
            newSymbol.Scale = scale / 100
            Dim startIndex, endIndex As Integer
            startIndex = 1
            endIndex = 5
            If Not viewIndex = 0 Then
                startIndex = viewIndex
            End If
            If Not viewIndex = 0 Then
                endIndex = viewIndex
            End If
            For i = startIndex To endIndex
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(i)) Then
                    Dim vLayer As VectorLayer = FindVectorLayer(i, layername)
                    If Not vLayer Is Nothing Then
                        vLayer.Symbols.Add(newSymbol)
                    End If
                End If
            Next
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddSimpleSymbolInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Gives each matching layer a fresh empty brush list rather than clearing the existing one.
    ''' Another holder of the old list still sees the brushes it had.
    ''' </summary>
    Public Sub ClearBrushesInLayerStyle(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean)
        Try
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            Dim startIndex, endIndex As Integer
            startIndex = 1
            endIndex = 5
            If Not viewIndex = 0 Then
                startIndex = viewIndex
            End If
            If Not viewIndex = 0 Then
                endIndex = viewIndex
            End If
            For i = startIndex To endIndex
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(i)) Then
                    Dim vLayer As VectorLayer = FindVectorLayer(i, layername)
                    If Not vLayer Is Nothing Then
                        vLayer.Brushes = New List(Of Brush)
                    End If
                End If
            Next
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "ClearBrushesInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Appends a brush, so calling this twice leaves two solid brushes in the layer. Call
    ''' ClearBrushesInLayerStyle first to replace the fill instead.
    ''' </summary>
    Public Sub AddSolidBrushInLayerStyle(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer)
        Try
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            ' As with the symbols, a single brush instance is shared by every layer the loop
            ' reaches.
            Dim newSolidBrush As New SolidBrush(Color.FromArgb(a, r, g, b))
            Dim startIndex, endIndex As Integer
            startIndex = 1
            endIndex = 5
            If Not viewIndex = 0 Then
                startIndex = viewIndex
            End If
            If Not viewIndex = 0 Then
                endIndex = viewIndex
            End If
            For i = startIndex To endIndex
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(i)) Then
                    Dim vLayer As VectorLayer = FindVectorLayer(i, layername)
                    If Not vLayer Is Nothing Then
                        vLayer.Brushes.Add(newSolidBrush)
                    End If
                End If
            Next
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddSolidBrushInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Appends a brush that tiles the image file at path.
    ''' </summary>
    Public Sub AddTextureBrushInLayerStyle(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal path As String)
        Try
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            Dim newTextureBrush As TextureBrush
            ' The brush is created inside the Using block, so the loaded image is disposed before
            ' the loop runs. If the file cannot be loaded, nothing reaches any layer.
            Using image As Image = Bitmap.FromFile(path)
                newTextureBrush = New TextureBrush(image)
            End Using
            Dim startIndex, endIndex As Integer
            startIndex = 1
            endIndex = 5
            If Not viewIndex = 0 Then
                startIndex = viewIndex
            End If
            If Not viewIndex = 0 Then
                endIndex = viewIndex
            End If
            For i = startIndex To endIndex
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(i)) Then
                    Dim vLayer As VectorLayer = FindVectorLayer(i, layername)
                    If Not vLayer Is Nothing Then
                        vLayer.Brushes.Add(newTextureBrush)
                    End If
                End If
            Next
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddTextureBrushInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Appends a hatch brush. The type string picks the HatchStyle, and an unparsable value falls
    ''' back to Cross.
    ''' </summary>
    Public Sub AddHatchBrushInLayerStyle(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal type As String, ByVal backRed As Integer, ByVal backGreen As Integer, ByVal backBlue As Integer, ByVal backAlpha As Integer, ByVal foreRed As Integer, ByVal foreGreen As Integer, ByVal foreBlue As Integer, ByVal foreAlpha As Integer)
        Try
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            Dim parsedHatchStyle As Object = TryParseEnum(GetType(HatchStyle), type)
            Dim hatchStyleType As HatchStyle = HatchStyle.Cross
            If Not parsedHatchStyle Is Nothing Then
                hatchStyleType = CType(parsedHatchStyle, HatchStyle)
            End If
            Dim hatchBackColor As Color = Color.Red
            ' Passing -1 for all three background channels selects a transparent background and
            ' ignores backAlpha. For example, (-1, -1, -1, 255) is transparent, while (0, 0, 255,
            ' 128) is half-opaque blue. A -1 in only one channel goes to FromArgb, which throws.
            If backRed = -1 AndAlso backGreen = -1 AndAlso backBlue = -1 Then
                hatchBackColor = Color.Transparent
            Else
                hatchBackColor = Color.FromArgb(backAlpha, backRed, backGreen, backBlue)
            End If
            ' The foreground colour, built from the fore values, draws the hatch lines.
            ' hatchBackColor fills between them.
            Dim newHatchBrush As New HatchBrush(hatchStyleType, Color.FromArgb(foreAlpha, foreRed, foreGreen, foreBlue), hatchBackColor)
            Dim startIndex, endIndex As Integer
            startIndex = 1
            endIndex = 5
            If Not viewIndex = 0 Then
                startIndex = viewIndex
            End If
            If Not viewIndex = 0 Then
                endIndex = viewIndex
            End If
            For i = startIndex To endIndex
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(i)) Then
                    Dim vLayer As VectorLayer = FindVectorLayer(i, layername)
                    If Not vLayer Is Nothing Then
                        vLayer.Brushes.Add(newHatchBrush)
                    End If
                End If
            Next
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddHatchBrushInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Resets both the line and the polygon pen lists, matching AddPenInLayerStyle, which always
    ''' adds to both.
    ''' </summary>
    Public Sub ClearPensInLayerStyle(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean)
        Try
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            Dim startIndex, endIndex As Integer
            startIndex = 1
            endIndex = 5
            If Not viewIndex = 0 Then
                startIndex = viewIndex
            End If
            If Not viewIndex = 0 Then
                endIndex = viewIndex
            End If
            For i = startIndex To endIndex
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(i)) Then
                    Dim vLayer As VectorLayer = FindVectorLayer(i, layername)
                    If Not vLayer Is Nothing Then
                        vLayer.LinePens = New List(Of Pen)()
                        vLayer.PolygonPens = New List(Of Pen)()
                    End If
                End If
            Next
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "ClearPensInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one pen from a colour, a width and five enum names, and adds it to the layer's line
    ''' and polygon pens.
    ''' </summary>
    Public Sub AddPenInLayerStyle(ByVal layername As String, ByVal viewIndex As Integer, ByVal activeViews As Boolean, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer, ByVal dashCap As String, ByVal dashOffset As Integer, ByVal dashStyle As String, ByVal startCap As String, ByVal endCap As String, ByVal lineJoin As String, ByVal width As Integer)
        Try
            If viewIndex < 0 OrElse viewIndex > 5 Then Return
            ' Each name is parsed on its own. One that fails falls back to that property's
            ' default: Flat for DashCap and both LineCaps, Solid for DashStyle, Miter for
            ' LineJoin.
            Dim tryDashCap As Object = TryParseEnum(GetType(Drawing2D.DashCap), dashCap)
            Dim dashCapEnum As Drawing2D.DashCap = Drawing2D.DashCap.Flat
            If Not tryDashCap Is Nothing Then
                dashCapEnum = CType(tryDashCap, Drawing2D.DashCap)
            End If
            Dim tryDashStyle As Object = TryParseEnum(GetType(Drawing2D.DashStyle), dashStyle)
            Dim dashStyleEnum As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
            If Not tryDashStyle Is Nothing Then
                dashStyleEnum = CType(tryDashStyle, Drawing2D.DashStyle)
            End If
            Dim tryStartCap As Object = TryParseEnum(GetType(Drawing2D.LineCap), startCap)
            Dim startCapEnum As Drawing2D.LineCap = Drawing2D.LineCap.Flat
            If Not tryStartCap Is Nothing Then
                startCapEnum = CType(tryStartCap, Drawing2D.LineCap)
            End If
            Dim tryEndCap As Object = TryParseEnum(GetType(Drawing2D.LineCap), endCap)
            Dim endCapEnum As Drawing2D.LineCap = Drawing2D.LineCap.Flat
            If Not tryEndCap Is Nothing Then
                endCapEnum = CType(tryEndCap, Drawing2D.LineCap)
            End If
            Dim tryLineJoin As Object = TryParseEnum(GetType(Drawing2D.LineJoin), lineJoin)
            Dim lineJoinEnum As Drawing2D.LineJoin = Drawing2D.LineJoin.Miter
            If Not tryLineJoin Is Nothing Then
                lineJoinEnum = CType(tryLineJoin, Drawing2D.LineJoin)
            End If

            ' The Pen constructor takes width as a Single, so the Integer converts implicitly.
            ' Color.FromArgb throws on channels outside 0 to 255, and the catch logs it.
            Dim layerPen As New Pen(Color.FromArgb(a, r, g, b), width)
            layerPen.DashCap = dashCapEnum
            layerPen.DashOffset = dashOffset
            layerPen.DashStyle = dashStyleEnum
            layerPen.StartCap = startCapEnum
            layerPen.EndCap = endCapEnum
            layerPen.LineJoin = lineJoinEnum
            Dim startIndex, endIndex As Integer
            startIndex = 1
            endIndex = 5
            If Not viewIndex = 0 Then
                startIndex = viewIndex
            End If
            If Not viewIndex = 0 Then
                endIndex = viewIndex
            End If
            For i = startIndex To endIndex
                If Not activeViews OrElse (activeViews AndAlso IsViewActive(i)) Then
                    Dim vLayer As VectorLayer = FindVectorLayer(i, layername)
                    If Not vLayer Is Nothing Then
                        ' The same pen goes into both lists, so lines and polygon outlines of this
                        ' layer draw identically.
                        vLayer.LinePens.Add(layerPen)
                        vLayer.PolygonPens.Add(layerPen)
                    End If
                End If
            Next
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "AddPenInLayerStyle", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Works on exactly one view. Unlike the styling methods, 0 is rejected here.
    ''' </summary>
    Public Function GetFeatureCount(ByVal layername As String, ByVal viewIndex As Integer) As Integer
        ' An invalid index, a missing layer and a logged exception all return 0. A result of 0
        ' therefore cannot tell an empty layer from a failed lookup.
        If viewIndex < 1 OrElse viewIndex > 5 Then Return 0
        Try
            Dim vLayer As VectorLayer = FindVectorLayer(viewIndex, layername)
            If vLayer Is Nothing Then Return 0
            Return vLayer.FeatureCount
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "GetFeatureCount", ex.ToString), "Error")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Asks the view's map to refresh, and only for an active view in 1 to 5. Other indexes and
    ''' inactive views are ignored without logging.
    ''' </summary>
    Public Sub RedrawViewer(ByVal viewIndex As Integer)
        If viewIndex < 1 Then Return
        If viewIndex > 5 Then Return
        If Not IsViewActive(viewIndex) Then Return
        _viewframes(viewIndex - 1).MapMain.RefreshMap()
    End Sub

    ''' <summary>
    ''' Same guards as RedrawViewer, but calls OnRepaintEvent instead of RefreshMap.
    ''' </summary>
    Public Sub RepaintViewer(ByVal viewIndex As Integer)
        If viewIndex < 1 Then Return
        If viewIndex > 5 Then Return
        If Not IsViewActive(viewIndex) Then Return
        _viewframes(viewIndex - 1).MapMain.OnRepaintEvent()
    End Sub

    ''' <summary>
    ''' Callers address controls by these fixed numbers, so renumbering or reordering the cases
    ''' changes what existing callers hide or show. Numbers outside 1 to 21 do nothing.
    ''' </summary>
    Public Sub SetButtonVisibility(ByVal index As Integer, ByVal visible As Boolean)
        Select Case index
            Case 1
                ExportStripMenuItem.Visible = visible
            Case 2
                StartSavingMeasurementsToolStripMenuItem.Visible = visible
            Case 3
                PrintToolStripMenuItem.Visible = visible
            Case 4
                PrintPreviewToolStripMenuItem.Visible = visible
            Case 5
                PrintSetupToolStripMenuItem.Visible = visible
            Case 6
                ReloadStripButton.Visible = visible
            Case 7
                ZoomInStripButton.Visible = visible
            Case 8
                ZoomOutStripButton.Visible = visible
            Case 9
                XYStripButton.Visible = visible
            Case 10
                LocationStripButton.Visible = visible
            Case 11
                DistanceStripButton.Visible = visible
            Case 12
                BearingStripButton.Visible = visible
            Case 13
                AreaStripButton.Visible = visible
            Case 14
                HeightStripButton.Visible = visible
            Case 15
                ElevationStripButton.Visible = visible
            Case 16
                SettingsStripMenuItem.Visible = visible
            Case 17
                LanguageToolStripMenuItem.Visible = visible
            Case 18
                LayoutToolStripMenuItem.Visible = visible
            Case 19
                FentafenWebsiteToolStripMenuItem.Visible = visible
            Case 20
                SendFeedbackToolStripMenuItem.Visible = visible
            Case 21
                AboutToolStripMenuItem.Visible = visible
        End Select
    End Sub

    ''' <summary>
    ''' These four flags are read live from UserSettings.Settings on each get, so a later SetOptions
    ''' or LoadSettingsString call shows up immediately.
    ''' </summary>
    Public ReadOnly Property ShowTotalExtents() As Boolean
        Get
            Return UserSettings.Settings.ShowExtension
        End Get
    End Property

    Public ReadOnly Property ShowVisibleExtents() As Boolean
        Get
            Return UserSettings.Settings.ShowFootprint
        End Get
    End Property

    Public ReadOnly Property CenterViewAtMap() As Boolean
        Get
            Return UserSettings.Settings.CenterViewAtMap
        End Get
    End Property

    Public ReadOnly Property CenterMapAtView() As Boolean
        Get
            Return UserSettings.Settings.CenterMapAtView
        End Get
    End Property

    ''' <summary>
    ''' Reads the check state of the menu item that SetButtonVisibility addresses as number 2.
    ''' </summary>
    Public ReadOnly Property SaveButtonChecked() As Boolean
        Get
            Return StartSavingMeasurementsToolStripMenuItem.Checked
        End Get
    End Property

    ''' <summary>
    ''' Shorthand that moves the views using the link projection stored in settings, by way of the
    ''' five-argument overload.
    ''' </summary>
    Public Sub GoToCoord(ByVal x As Double, ByVal y As Double)
        GoToCoord(x, y, UserSettings.Settings.LinkEPSG, UserSettings.Settings.LinkEPSGName, UserSettings.Settings.LinkEPSGParams)
    End Sub

    ''' <summary>
    ''' Returns True when the point counts as close to the stored last position, using a square box
    ''' of half-width distance.
    ''' </summary>
    Public Function IsNearToLastCoord(ByVal x As Double, ByVal y As Double, ByVal distance As Double) As Boolean
        Dim sProjectionError As String = String.Empty
        Dim projector As New Projector2
        'To EPSG:3785 because we store Measurements this way
        projector.Reproject(UserSettings.Settings.LinkEPSG, 3785, UserSettings.Settings.LinkEPSGParams, Projector2.MERCATOR_PARAMS, x, y, sProjectionError)
        ' A projection error makes the method answer True, so a point that cannot be reprojected
        ' is treated as near.
        If sProjectionError <> String.Empty Then
            Return True
        Else
            ' Both axis differences must be strictly below distance. With distance 10, offsets of
            ' 9 and 9 pass even though the straight-line gap is about 12.7, while an offset of
            ' exactly 10 fails.
            If (Math.Abs(x - UserSettings.Settings.LastX) < distance) AndAlso (Math.Abs(y - UserSettings.Settings.LastY) < distance) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Applies a settings text on top of the current settings.
    ''' </summary>
    Public Sub LoadSettingsString(ByVal settings As String)
        Logger.WriteEntry("LoadSettingsString", "Information")
        ' The text is split on CRLF only to log one entry per line. A Nothing argument throws
        ' here, and nothing catches it.
        Logger.WriteEntries(settings.Split(New String() {vbCrLf}, StringSplitOptions.None), "Information")
        ' Starting from a copy of the current settings lets OpenString work on a full Options
        ' object. SetOptions then applies the result.
        Dim newOptions As Options = New Options()
        newOptions.CopyValues(UserSettings.Settings)
        newOptions.OpenString(settings)
        SetOptions(newOptions)
    End Sub

    ''' <summary>
    ''' Appends without checking for duplicates. RemoveAllTableInfo is the only removal shown.
    ''' </summary>
    Public Sub AddTableInfo(ByVal tableinfo As String)
        _tableinfos.Add(tableinfo)
    End Sub

    Public Sub RemoveAllTableInfo()
        _tableinfos.Clear()
    End Sub

    ''' <summary>
    ''' Like the Field properties below, returns a table or column name taken live from settings.
    ''' </summary>
    Public ReadOnly Property TableForSaving() As String
        Get
            Return UserSettings.Settings.Table
        End Get
    End Property

    Public ReadOnly Property FieldAreaForSaving() As String
        Get
            Return UserSettings.Settings.ColumnArea
        End Get
    End Property

    Public ReadOnly Property FieldBearingForSaving() As String
        Get
            Return UserSettings.Settings.ColumnBearing
        End Get
    End Property

    Public ReadOnly Property FieldDistanceForSaving() As String
        Get
            Return UserSettings.Settings.ColumnDistance
        End Get
    End Property

    Public ReadOnly Property FieldElevationForSaving() As String
        Get
            Return UserSettings.Settings.ColumnElevation
        End Get
    End Property

    Public ReadOnly Property FieldHeightForSaving() As String
        Get
            Return UserSettings.Settings.ColumnHeight
        End Get
    End Property

    Public ReadOnly Property FieldXForSaving() As String
        Get
            Return UserSettings.Settings.ColumnX
        End Get
    End Property

    Public ReadOnly Property FieldYForSaving() As String
        Get
            Return UserSettings.Settings.ColumnY
        End Get
    End Property

    ''' <summary>
    ''' Dispatches on the clicked item's Name string, so renaming a button in the designer requires
    ''' changing its Case to match. Items that are not ToolStripButtons are ignored.
    ''' </summary>
    Private Sub toolStrip1_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles toolStrip1.ItemClicked
        If Not TypeOf (e.ClickedItem) Is ToolStripButton Then Return
        Select Case e.ClickedItem.Name
            Case "ZoomInStripButton"
                ' Zoom steps OrthoZoom by one on every view frame, active or not.
                For Each frame As ViewFrame In _viewframes
                    frame.MapMain.OrthoZoom += 1
                Next
            Case "ZoomOutStripButton"
                For Each frame As ViewFrame In _viewframes
                    frame.MapMain.OrthoZoom -= 1
                Next
            Case "XYStripButton"
                ' The dialog opens on the last accepted coordinate. _lastCoordinates changes only when the user
                ' confirms with OK.
                Dim cf As New CoordinateForm(New Coordinates(_lastCoordinates.Y, _lastCoordinates.X, _lastCoordinates.EPSG, _lastCoordinates.EPSGName, _lastCoordinates.EPSGParams))
                ' The dialog is modal and owned by this control. Cancelling leaves both the map
                ' and _lastCoordinates unchanged.
                If cf.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    GoToCoord(cf.Coordinates.X, cf.Coordinates.Y, cf.Coordinates.EPSG, cf.Coordinates.EPSGName, cf.Coordinates.EPSGParams)
                    ' CopyValues gets Y before X, matching the Coordinates constructor order used
                    ' above.
                    _lastCoordinates.CopyValues(cf.Coordinates.Y, cf.Coordinates.X, cf.Coordinates.EPSG, cf.Coordinates.EPSGName, cf.Coordinates.EPSGParams)
                End If
            Case "LocationStripButton"
                ' Each measurement button is handed to UpdateButton by name.
                UpdateButton("LocationStripButton")
            Case "DistanceStripButton"
                UpdateButton("DistanceStripButton")
            Case "BearingStripButton"
                UpdateButton("BearingStripButton")
            Case "AreaStripButton"
                UpdateButton("AreaStripButton")
            Case "HeightStripButton"
                UpdateButton("HeightStripButton")
            Case "ElevationStripButton"
                UpdateButton("ElevationStripButton")
            Case "RubberStripButton"
                ' Every active frame leaves edit mode.
                _activeviewframes.PerformAction(Sub(c As ViewFrame)
                                                    c.ExitEdit()
                                                End Sub)
                ' Unchecks the previously used button unless none is recorded (empty) or it was
                ' the rubber button itself. toolStrip1.Items is looked up by that name.
                If Not _lastButton = "" And Not _lastButton = "RubberStripButton" Then
                    CType(toolStrip1.Items(_lastButton), ToolStripButton).Checked = False
                End If
            Case "ExportImageStripButton"
                UpdateButton("ExportImageStripButton")
        End Select
    End Sub

    ''' <summary>
    ''' Persists the new check state before raising the event, so handlers of
    ''' OverlaysPermissionChanged see the saved setting.
    ''' </summary>
    Private Sub LayerManagerStripButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LayerManagerStripButton.CheckedChanged
        UserSettings.Settings.Overlays = LayerManagerStripButton.Checked
        UserSettings.SaveSetting("Overlays", UserSettings.Settings.Overlays)
        Logger.WriteEntry("Raising event OverlaysPermissionChanged " & UserSettings.Settings.Overlays, "Information")
        RaiseEvent OverlaysPermissionChanged(UserSettings.Settings.Overlays)
    End Sub

    ''' <summary>
    ''' Only announces the click. Reloading overlays is left to whoever handles
    ''' ReloadOverlaysClicked.
    ''' </summary>
    Private Sub ReloadStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReloadStripButton.Click
        Logger.WriteEntry("Raising event ReloadOverlaysClicked", "Information")
        RaiseEvent ReloadOverlaysClicked()
    End Sub

End Class
