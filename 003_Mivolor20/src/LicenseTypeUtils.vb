''' <summary>
''' Maps LicenseNew.LicenseType to the one-letter codes written into license lines, "D" for DOMAIN
''' and "A" for APP_CODE, and maps the codes back; any other value throws NotSupportedException in
''' either direction. The private constructor limits the class to its shared members.
''' </summary>
Public NotInheritable Class LicenseTypeUtils

  Public Const DOMAIN_CODE As String = "D"
  Public Const APP_CODE As String = "A"

  Private Sub New()
  End Sub

  Public Shared Function LibraryLicenseToString(ByVal p_LicenseType As LicenseNew.LicenseType) As String
    Select Case p_LicenseType
      Case LicenseNew.LicenseType.DOMAIN
        Return DOMAIN_CODE
      Case LicenseNew.LicenseType.APP_CODE
        Return APP_CODE
      Case Else
        Throw New NotSupportedException(p_LicenseType.ToString)
    End Select
  End Function

  Public Shared Function StringToLicenseType(ByVal p_LicenseType As String) As LicenseNew.LicenseType
    Select Case p_LicenseType
      Case DOMAIN_CODE
        Return LicenseNew.LicenseType.DOMAIN
      Case APP_CODE
        Return LicenseNew.LicenseType.APP_CODE
      Case Else
        Throw New NotSupportedException(p_LicenseType)
    End Select
  End Function

End Class
