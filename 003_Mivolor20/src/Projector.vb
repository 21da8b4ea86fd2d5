Option Strict On
Option Explicit On
Option Infer Off

Friend Class Projector
    ''' <summary>
    ''' Returns an integer handle to a native projection built from a PROJ.4 parameter string; the
    ''' code here releases each handle it obtains through Free.
    ''' </summary>
    Public Declare Function InitPlus Lib "proj.dll" Alias "pj_init_plus" (ByVal [definition] As String) As Integer
    Public Declare Function Transform Lib "proj.dll" Alias "pj_transform" (ByVal srcPointer As Integer, ByVal dstPointer As Integer, ByVal count As Integer, ByVal offset As Integer, ByRef xs As Double, ByRef ys As Double, ByRef zs As Double) As Integer
    Public Declare Function IsProjLatLong Lib "proj.dll" Alias "pj_is_latlong" (ByVal srcPointer As Integer) As Integer
    Public Declare Sub Free Lib "proj.dll" Alias "pj_free" (ByVal [pjPointer] As Integer)
    Public Const DEG_TO_RAD As Double = Math.PI / 180.0
    Public Const RAD_TO_DEG As Double = 180.0 / Math.PI
    ''' <summary>
    ''' Sphere radius in metres used by both closed-form Mercator formulas.
    ''' </summary>
    Public Const MERCATOR_A As Double = 6378137.0
    Public Const WGS84_PARAMS As String = "+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs"
    Public Const MERCATOR_PARAMS As String = "+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs"
    ''' <summary>
    ''' Shared by every instance, so array conversions from different instances never run
    ''' concurrently against the native library.
    ''' </summary>
    Private Shared lockObj As Object = New Object

    ''' <summary>
    ''' Wraps one point in one-element arrays, delegates to the array overload and copies the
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
    ''' Converts x and y in place. When the lengths differ or both EPSG codes match, it returns with
    ''' the arrays and err untouched. On the closed-form paths err keeps its incoming value.
    ''' </summary>
    Public Sub Reproject(ByVal initialEPSG As Integer, ByVal finalEPSG As Integer, ByVal initialParams As String, ByVal finalParams As String, ByRef x() As Double, ByRef y() As Double, ByRef err As String)
        SyncLock lockObj
            If x.Length <> y.Length Then Return
            If initialEPSG = finalEPSG Then Return
            Dim needed As Boolean = False
            ' Example: 4326 to 3785 converts each point with FromWGS84ToMERCATOR and never touches
            ' the native library.
            If initialEPSG = 4326 Then
                If finalEPSG = 3785 Then
                    For i As Integer = 0 To x.Length - 1
                        FromWGS84ToMERCATOR(x(i), y(i))
                    Next
                Else
                    needed = True
                End If
            ElseIf initialEPSG = 3785 Then
                ' Mercator input is first turned into WGS84 degrees. For any target other than
                ' 4326, those degrees then go through the library with WGS84_PARAMS replacing
                ' initialParams.
                For i As Integer = 0 To x.Length - 1
                    FromMERCATORToWGS84(x(i), y(i))
                Next
                If finalEPSG = 4326 Then Return
                initialParams = WGS84_PARAMS
                needed = True
            Else
                needed = True
            End If
            If needed Then
                Dim z As Double = 0.0
                ' Integer.MinValue marks a handle that was never created, so the Finally block
                ' frees only handles that InitPlus actually returned.
                Dim pjPtr1 As Integer = Integer.MinValue
                Dim pjPtr2 As Integer = Integer.MinValue
                Try
                    pjPtr1 = InitPlus(initialParams)
                    pjPtr2 = InitPlus(finalParams)
                    Dim initialLL As Boolean = Convert.ToBoolean(IsProjLatLong(pjPtr1))
                    Dim finalLL As Boolean = Convert.ToBoolean(IsProjLatLong(pjPtr2))

                    For i As Integer = 0 To x.Length - 1
                        Dim xx As Double = x(i)
                        Dim yy As Double = y(i)

                        ' pj_transform works in radians for geographic systems. Degree input is
                        ' therefore scaled before the call, and geographic output is scaled back
                        ' afterwards.
                        If initialLL Then
                            xx = x(i) * DEG_TO_RAD
                            yy = y(i) * DEG_TO_RAD
                        End If
                        ' Each point is transformed alone (count 1) with zero height. A non-empty
                        ' error stops the loop, so earlier points stay converted and later ones
                        ' stay unchanged.
                        Dim retcod As Integer = Transform(pjPtr1, pjPtr2, 1, 1, xx, yy, z)
                        err = ErrNoToString(retcod)
                        If err <> String.Empty Then Exit For
                        If finalLL Then
                            xx *= RAD_TO_DEG
                            yy *= RAD_TO_DEG
                        End If
                        x(i) = xx
                        y(i) = yy
                    Next
                Catch ex As Exception
                    ' Exceptions from the native calls are reported through err instead of
                    ' propagating.
                    err = ex.Message
                Finally
                    If pjPtr1 <> Integer.MinValue Then
                        Free(pjPtr1)
                    End If
                    If pjPtr2 <> Integer.MinValue Then
                        Free(pjPtr2)
                    End If
                End Try
            End If
        End SyncLock
    End Sub


    Public Sub FromWGS84ToMERCATOR(ByRef x As Double, ByRef y As Double)
        ' 111319.4907932736 equals MERCATOR_A times DEG_TO_RAD, the metres per degree of longitude
        ' at the equator; 180 degrees gives about 20037508.34 m.
        x = 111319.4907932736 * x
        ' Computes y = A·ln(tan(π/4 + φ/2)); latitude 0 gives 0, and the value grows without bound
        ' toward ±90 degrees.
        y = MERCATOR_A * Math.Log(Math.Tan((Math.PI / 4.0) + DEG_TO_RAD * (y) / 2.0))
    End Sub

    Public Sub FromMERCATORToWGS84(ByRef x As Double, ByRef y As Double)
        x = RAD_TO_DEG * x / MERCATOR_A
        ' Dividing by 0.5 doubles the angle, which gives 2·atan(e^(y/A)) − π/2 converted to
        ' degrees; this inverts the formula above, so y = 0 returns latitude 0.
        y = RAD_TO_DEG * (Math.Atan(Math.Exp(y / MERCATOR_A)) - (Math.PI / 4.0)) / 0.5
    End Sub

    ''' <summary>
    ''' Asks the library whether a parameter string describes a geographic system; any exception
    ''' yields True.
    ''' </summary>
    Public Function IsLatLong(ByVal otherParams As String) As Boolean
        Try
            Dim pjPtr As Integer = InitPlus(otherParams)
            Dim isLL As Boolean = Convert.ToBoolean(IsProjLatLong(pjPtr))
            Free(pjPtr)
            Return isLL
        Catch ex As Exception
            Return True
        End Try
    End Function

    Private Function ErrNoToString(ByVal errno As Integer) As String
        ' Codes −1 to −44 become translation keys, so −5 looks up "ProjectorError5", with "Error
        ' unknown" used when the lookup comes back empty. Zero means success and returns the empty
        ' string that Reproject tests for. Any other code gets a generic message.
        If (errno < 0 AndAlso errno > -45) Then
            errno = Math.Abs(errno)
            Dim err As String = Translator.GetTranslation("ProjectorError" + errno.ToString)
            If err <> String.Empty Then
                Return err
            Else
                Return "Error unknown"
            End If
        ElseIf (errno = 0) Then
            Return String.Empty
        Else
            Return "Projection error: " + errno.ToString
        End If
    End Function
End Class
