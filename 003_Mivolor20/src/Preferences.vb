''' <summary>
''' Builds the per-user settings folder from ApplicationData plus this assembly's simple name;
''' LicenseOld uses the same name in its registry key for the machine GUID, and the Catch only
''' rethrows.
''' </summary>
<Serializable()>
Public Class Preferences

  Public Shared Function getDefaultPreferencesPath() As String
    Try
      Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), GetAssemblyName())
    Catch ex As Exception
      Throw
    End Try
  End Function

  Public Shared Function GetAssemblyName() As String
    Dim currentAssembly As Reflection.Assembly = Reflection.Assembly.GetAssembly(GetType(Preferences))
    Return currentAssembly.GetName().Name
  End Function

End Class
