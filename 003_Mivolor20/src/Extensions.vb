Imports Mivolor.Controls

Public Module Extensions

  ''' <summary>
  ''' Find layer by name
  ''' </summary>
  <System.Runtime.CompilerServices.Extension()>
  Function FindLayerByName(ByVal map As Map, ByVal layerName As String) As Layer
    ' Scans layers by index and returns the first whose LayerName matches; returns Nothing when no
    ' layer matches or the map has no layers.
    Dim layerCount As Integer = map.GetLayerCount
    For i As Integer = 0 To layerCount - 1
      If map.GetLayer(i).LayerName = layerName Then
        Return map.GetLayer(i)
      End If
    Next
    Return Nothing
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Sub PerformAction(ByVal activeviewframes() As ViewFrame, ByVal frameAction As Action(Of ViewFrame))
    ' A Nothing array is a no-op; otherwise the action runs once per frame, in array order.
    If activeviewframes IsNot Nothing Then
      For k As Integer = 0 To activeviewframes.Length - 1
        Dim frame As ViewFrame = activeviewframes(k)
        frameAction.Invoke(frame)
      Next
    End If
  End Sub

  <System.Runtime.CompilerServices.Extension()>
  Function ToLicenseType(ByVal licenseTypeString As String) As LicenseType
    ' Reverses LicenseTypeUtils.LibraryLicenseToString: "D" and "A" are the only accepted codes,
    ' and anything else throws NotSupportedException carrying the input.
    Select Case licenseTypeString
      Case "D"
        Return LicenseType.DOMAIN
      Case "A"
        Return LicenseType.APP_CODE
      Case Else
        Throw New NotSupportedException(licenseTypeString)
    End Select
  End Function


  <System.Runtime.CompilerServices.Extension()>
  Public Function ArrayEqualTo(ByVal array1 As List(Of String), ByVal array2 As List(Of String)) As Boolean
    Dim equal As Boolean = False
    ' Both Nothing counts as equal and exactly one Nothing as unequal; otherwise both lists are
    ' sorted and compared element by element, so {"b","a"} equals {"a","b"} but {"a","a"} differs
    ' from {"a"}.
    If array1 Is Nothing And array2 Is Nothing Then
      equal = True
    ElseIf (array1 Is Nothing = False) And (array2 Is Nothing = False) Then
      Dim ascArray1 = From value In array1 Order By value
      Dim ascArray2 = From value In array2 Order By value

      equal = ascArray1.SequenceEqual(ascArray2)

    End If

    Return equal
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function PipeSplit(ByVal value As String) As List(Of String)
    ' Nothing gives an empty list, but an empty string gives one empty element, and "a||b" gives
    ' "a", "", "b".
    If value Is Nothing Then
      Return New List(Of String)
    Else
      Return value.Split("|"c).ToList
    End If
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function PipeJoin(ByVal array As List(Of String)) As String
    If array Is Nothing Then
      Return String.Empty
    Else
      Return String.Join("|", array.ToArray)
    End If
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function PathEquals(ByVal str1 As String, ByVal str2 As String) As Boolean
    ' Compares trimmed, lower-cased text, so " C:\Data " equals "c:\data"; when exactly one side
    ' is Nothing no branch returns and the result is the default False.
    If (str1 Is Nothing) And (str2 Is Nothing) Then
      Return True
    ElseIf (str1 Is Nothing = False) And (str2 Is Nothing = False) Then
      Return str1.Trim.ToLower().Equals(str2.Trim.ToLower)
    End If
  End Function

  Function GetFullCacheFolder() As String
    Dim commonFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Return IO.Path.Combine(commonFolder, "FentafenMIVOLOR2D", "cache")
  End Function

  Public Sub DeleteCache()
    'Delete all session files
    Dim cachePath As String = Extensions.GetFullCacheFolder()
    ' The recursive delete removes every file and subfolder, and the Exists check skips the call
    ' when no cache was ever created.
    If System.IO.Directory.Exists(cachePath) Then
      System.IO.Directory.Delete(cachePath, True)
    End If
  End Sub

End Module
