Imports BSDKW

''' <summary>
''' Holds one license record filled in by LicenseFileReader; anyone can read the properties, but the
''' Friend setters limit writing to this assembly.
''' </summary>
Public Class LicenseAttributes

  Private m_ExpirationDate As DateTime
  Private m_LibraryName As String
  Private m_LicenseType As LicenseType
  Private m_LicenseResult As BLerror

  Public Property ExpirationDate() As DateTime
    Get
      Return m_ExpirationDate
    End Get
    Friend Set(ByVal value As DateTime)
      m_ExpirationDate = value
    End Set
  End Property

  Public Property LibraryName() As String
    Get
      Return m_LibraryName
    End Get
    Friend Set(ByVal value As String)
      m_LibraryName = value
    End Set
  End Property

  Public Property LicenseType() As LicenseType
    Get
      Return m_LicenseType
    End Get
    Friend Set(ByVal value As LicenseType)
      m_LicenseType = value
    End Set
  End Property

  ''' <summary>
  ''' Status code the license SDK reported for this record; LicenseNew.CheckIfLibraryHaveLicense
  ''' accepts a record only when it equals BLerror.BL_OK.
  ''' </summary>
  Public Property LicenseResult() As BLerror
    Get
      Return m_LicenseResult
    End Get
    Friend Set(ByVal value As BLerror)
      m_LicenseResult = value
    End Set
  End Property

End Class
