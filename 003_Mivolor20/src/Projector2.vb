' Offers the same Reproject entry points as the native-library converter, but in managed code.
' DotSpatial.Projections handles arbitrary parameter strings, a Helmert routine from the OSGB
' namespace handles British National Grid (27700), and closed-form formulas cover WGS84 (4326) to
' and from Mercator (3785). The array Reproject dispatches on the EPSG pair. Apart from the
' other-to-other case, it pivots through WGS84 degrees by chaining two private helpers that each
' rewrite the arrays in place. There is no lock here, and err is set only when an exception
' escapes a helper.
Option Strict On
Option Explicit On
Option Infer Off

Imports DotSpatial.Projections
Imports OSGB

Friend Class Projector2
    Public Const DEG_TO_RAD As Double = Math.PI / 180.0
    Public Const RAD_TO_DEG As Double = 180.0 / Math.PI
    Public Const MERCATOR_A As Double = 6378137.0
    Public Const WGS84_PARAMS As String = "+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs"
    Public Const MERCATOR_PARAMS As String = "+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs"
    ''' <summary>
    ''' ESRI well-known-text definition of British National Grid: Airy 1830 ellipsoid and a
    ''' transverse Mercator projection. It uses central meridian −2, scale 0.999601272 and origin
    ''' latitude 49, with false easting 400000 and false northing −100000 metres.
    ''' </summary>
    Public Const ESRI_BNG As String = "PROJCS[""British_National_Grid"",GEOGCS[""GCS_OSGB_1936"",DATUM[""D_OSGB_1936"",SPHEROID[""Airy_1830"",6377563.396,299.3249646]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",400000.0],PARAMETER[""False_Northing"",-100000.0],PARAMETER[""Central_Meridian"",-2.0],PARAMETER[""Scale_Factor"",0.999601272],PARAMETER[""Latitude_Of_Origin"",49.0],UNIT[""Meter"",1.0]]"

    ''' <summary>
    ''' Wraps one point in one-element arrays so the array overload does the work, then copies the
    ''' results back.
    ''' </summary>
    Public Sub Reproject(ByVal initialEPSG As Integer, ByVal finalEPSG As Integer, ByVal initialParams As String, ByVal finalParams As String, ByRef x As Double, ByRef y As Double, ByRef err As String)
        Dim xs() As Double = {x}
        Dim ys() As Double = {y}
        Reproject(initialEPSG, finalEPSG, initialParams, finalParams, xs, ys, err)
        x = xs(0)
        y = ys(0)
    End Sub

    ''' <summary>
    ''' Leaves the arrays and err untouched when the lengths differ or the codes match. Example:
    ''' 27700 to 3785 runs OSGB36 to WGS84 through Helmert, then applies the closed-form Mercator
    ''' step to the resulting degrees.
    ''' </summary>
    Public Sub Reproject(ByVal initialEPSG As Integer, ByVal finalEPSG As Integer, ByVal initialParams As String, ByVal finalParams As String, ByRef x() As Double, ByRef y() As Double, ByRef err As String)
        If x.Length <> y.Length Then Return
        If initialEPSG = finalEPSG Then Return
        Try
            Select Case initialEPSG
                Case 4326
                    Select Case finalEPSG
                        Case 3785
                            ReprojectWGS84ToMERCATOR(x, y, err)
                        Case 27700
                            ReprojectWGS84ToOSGB36(x, y, err)
                        Case Else
                            ReprojectWGS84ToOther(x, y, err, finalParams)
                    End Select
                Case 3785
                    Select Case finalEPSG
                        Case 4326
                            ReprojectMERCATORToWGS84(x, y, err)
                        ' There is no direct Mercator-to-grid step, so the points pass through
                        ' WGS84 degrees first.
                        Case 27700
                            ReprojectMERCATORToWGS84(x, y, err)
                            ReprojectWGS84ToOSGB36(x, y, err)
                        Case Else
                            ReprojectMERCATORToWGS84(x, y, err)
                            ReprojectWGS84ToOther(x, y, err, finalParams)
                    End Select
                Case 27700
                    Select Case finalEPSG
                        Case 4326
                            ReprojectOSGB36ToWGS84(x, y, err)
                        Case 3785
                            ReprojectOSGB36ToWGS84(x, y, err)
                            ReprojectWGS84ToMERCATOR(x, y, err)
                        Case Else
                            ReprojectOSGB36ToWGS84(x, y, err)
                            ReprojectWGS84ToOther(x, y, err, finalParams)
                    End Select
                Case Else
                    Select Case finalEPSG
                        Case 4326
                            ReprojectOtherToWGS84(x, y, err, initialParams)
                        Case 3785
                            ReprojectOtherToWGS84(x, y, err, initialParams)
                            ReprojectWGS84ToMERCATOR(x, y, err)
                        Case 27700
                            ReprojectOtherToWGS84(x, y, err, initialParams)
                            ReprojectWGS84ToOSGB36(x, y, err)
                        ' Only this pair, with neither code recognised, skips the WGS84 pivot: one
                        ' DotSpatial call goes straight between the two parameter strings.
                        Case Else
                            ReprojectOtherToOther(x, y, err, initialParams, finalParams)
                    End Select
            End Select
        Catch ex As Exception
            ' The arrays keep whatever earlier steps or points already wrote before the exception.
            err = ex.Message
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Converts every point in place with the closed-form formula; err is not assigned here.
    ''' </summary>
    Private Sub ReprojectWGS84ToMERCATOR(ByRef x() As Double, ByRef y() As Double, ByRef err As String)
        For i As Integer = 0 To x.Length - 1
            FromWGS84ToMERCATOR(x(i), y(i))
        Next
    End Sub

    Private Sub ReprojectMERCATORToWGS84(ByRef x() As Double, ByRef y() As Double, ByRef err As String)
        For i As Integer = 0 To x.Length - 1
            FromMERCATORToWGS84(x(i), y(i))
        Next
    End Sub

    Private Sub ReprojectWGS84ToOSGB36(ByRef x() As Double, ByRef y() As Double, ByRef err As String)
        For i As Integer = 0 To x.Length - 1
            Dim osgbX, osgbY As Double
            ' Takes the longitude/latitude pair from x and y; the grid values come back through
            ' the last two arguments and replace the inputs.
            Helmert.FromWGS84ToOSGB36(x(i), y(i), osgbX, osgbY)
            x(i) = osgbX
            y(i) = osgbY
        Next
    End Sub

    Private Sub ReprojectOSGB36ToWGS84(ByRef x() As Double, ByRef y() As Double, ByRef err As String)
        For i As Integer = 0 To x.Length - 1
            Dim lon, lat As Double
            ' The reverse direction: grid values go in, and longitude and latitude come back into
            ' x and y.
            Helmert.FromOSGB36ToWGS84(x(i), y(i), lon, lat)
            x(i) = lon
            y(i) = lat
        Next
    End Sub

    Private Sub ReprojectWGS84ToOther(ByRef x() As Double, ByRef y() As Double, ByRef err As String, ByVal params As String)
        ' DotSpatial expects coordinates interleaved in one array, x at even and y at odd indices,
        ' so three points need six slots; all heights are zero.
        Dim values(2 * x.Length - 1) As Double
        Dim zs(x.Length - 1) As Double
        For i As Integer = 0 To x.Length - 1
            values(2 * i) = x(i)
            values(2 * i + 1) = y(i)
            zs(i) = 0.0
        Next
        ' The WGS1984 geographic system works in degrees, so unlike the native path no radian
        ' scaling is needed.
        Dim srcCRS As ProjectionInfo = KnownCoordinateSystems.Geographic.World.WGS1984
        Dim dstCRS As New ProjectionInfo(params)
        ' Offset 0 and count x.Length convert every point in a single call, overwriting values in
        ' place before they are copied back.
        DotSpatial.Projections.Reproject.ReprojectPoints(values, zs, srcCRS, dstCRS, 0, x.Length)
        For i As Integer = 0 To x.Length - 1
            x(i) = values(2 * i)
            y(i) = values(2 * i + 1)
        Next
    End Sub

    Private Sub ReprojectOtherToWGS84(ByRef x() As Double, ByRef y() As Double, ByRef err As String, ByVal params As String)
        Dim values(2 * x.Length - 1) As Double
        Dim zs(x.Length - 1) As Double
        For i As Integer = 0 To x.Length - 1
            values(2 * i) = x(i)
            values(2 * i + 1) = y(i)
            zs(i) = 0.0
        Next
        ' Mirrors ReprojectWGS84ToOther with source and destination swapped.
        Dim srcCRS As New ProjectionInfo(params)
        Dim dstCRS As ProjectionInfo = KnownCoordinateSystems.Geographic.World.WGS1984
        DotSpatial.Projections.Reproject.ReprojectPoints(values, zs, srcCRS, dstCRS, 0, x.Length)
        For i As Integer = 0 To x.Length - 1
            x(i) = values(2 * i)
            y(i) = values(2 * i + 1)
        Next
    End Sub

    Private Sub ReprojectOtherToOther(ByRef x() As Double, ByRef y() As Double, ByRef err As String, ByVal initialParams As String, ByVal finalParams As String)
        Dim values(2 * x.Length - 1) As Double
        Dim zs(x.Length - 1) As Double
        For i As Integer = 0 To x.Length - 1
            values(2 * i) = x(i)
            values(2 * i + 1) = y(i)
            zs(i) = 0.0
        Next
        ' Uses the same packing, but both systems are built from caller-supplied parameter
        ' strings.
        Dim srcCRS As New ProjectionInfo(initialParams)
        Dim dstCRS As New ProjectionInfo(finalParams)
        DotSpatial.Projections.Reproject.ReprojectPoints(values, zs, srcCRS, dstCRS, 0, x.Length)
        For i As Integer = 0 To x.Length - 1
            x(i) = values(2 * i)
            y(i) = values(2 * i + 1)
        Next
    End Sub


    Public Sub FromWGS84ToMERCATOR(ByRef x As Double, ByRef y As Double)
        ' Longitude 90 gives 111319.4907932736 × 90, about 10018754.17 m.
        x = 111319.4907932736 * x
        y = MERCATOR_A * Math.Log(Math.Tan((Math.PI / 4.0) + DEG_TO_RAD * (y) / 2.0))
    End Sub

    Public Sub FromMERCATORToWGS84(ByRef x As Double, ByRef y As Double)
        x = RAD_TO_DEG * x / MERCATOR_A
        ' The arc tangent term doubled gives latitude 2·atan(e^(y/A)) − 90° in degrees.
        y = RAD_TO_DEG * (Math.Atan(Math.Exp(y / MERCATOR_A)) - (Math.PI / 4.0)) / 0.5
    End Sub
End Class
