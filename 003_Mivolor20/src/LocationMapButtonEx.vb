' Extends the point-drawing map button so that each finished point gets a text label with its
' coordinates on the vector layer and is then reported through LocationMeasured. The constructor
' hooks the base DrawPointEvent. The handler builds the label with GetLocationString, adds it as a
' feature, and raises the event with the point's X, Y and the map.
Imports Mivolor.Controls
Imports Mivolor.Controls.Geometries

'light extension for the DrawPointMapButton, displaying the coordinates in the coordinate systems selected.
Public Class LocationMapButtonEx
    Inherits DrawPointMapButton
    Public Event LocationMeasured As PointMeasuredEventHandler

    Public SystemOfUnits As SystemOfUnits = SystemOfUnits.MetricSystem

    Public Sub New(ByVal map As Map)
        MyBase.New(map)
        AddHandler Me.DrawPointEvent, AddressOf OnLocationMeasured
    End Sub

    Private Sub OnLocationMeasured(ByVal sender As Object, ByVal e As DrawPointEventArgs)
        Dim measuredPoint As Point = e.Point
        ' A Nothing point means drawing was aborted, so no label is added and no event is raised.
        If measuredPoint Is Nothing Then   'aborted by user
        Else
            Me.VectorLayer.AddFeature(New Feature(New GeographicText(measuredPoint, GetLocationString(measuredPoint))))

            RaiseEvent LocationMeasured(Me, New PointMeasuredEventArgs(measuredPoint.X, measuredPoint.Y, Map))
        End If
    End Sub

    Private Function GetLocationString(ByVal measuredPoint As Point) As String
            Dim pj = New Projector2()
            Dim x As Double = measuredPoint.X
            Dim lonLat As Mivolor.Controls.XY
            Dim y As Double = measuredPoint.Y
            Dim errorMsg As String = ""
            ' Lon and Lat come from the unchanged point via spherical Mercator. X and Y are
            ' whatever x and y hold after Reproject, which goes from EPSG 3785 to the user's link
            ' EPSG.
            pj.Reproject(3785, UserSettings.Settings.LinkEPSG, _
                         Projector2.MERCATOR_PARAMS _
                         , UserSettings.Settings.LinkEPSGParams, x, y, errorMsg)
            lonLat = ProjectionOsr.SphericalMercator.ToLatLon(measuredPoint.XY)
            Return String.Format("Lon: {0}" & vbLf & "Lat: {1}" & vbLf & "X: {2}" & vbLf & "Y: {3}", _
                                     lonLat.X, lonLat.Y, x, y)
    End Function

    'Legacy - do not use - All invalidating and drawing is performed in the base classes.
    Public Sub InvalidateCurrentOperation()
    End Sub
End Class
