Imports System.Security.Cryptography
Imports System.Text
Imports BSDKW

Public Class LicenseNew

  Private Const MASTER As String = "MASTER_KEY_PLACEHOLDER"
  ''' <summary>
  ''' A line from GetLicenseLine has five space-separated fields: license hash, type code, expiry
  ''' value, metadata and control hash.
  ''' </summary>
  Private Const LICENSE_FIELD_COUNT As Integer = 5
  Private Const DELIMITER As String = " "

  Private centuryBegin As DateTime
  Public Shared oldLicenseExpires As DateTime
  Public Shared LICENSE_EXTENSION As String = ".bll"
  Public Const METADATA_RELATIVE_PATH As String = "\metadata\library_info.bdb"

  Private _LicenseHash As String
  Private _LicenseType As String
  Private _VaidUntil As Long?
  Private _Metadata As String
  Private _Metadatapath As String
  Private _ControlHash As String

  Private _FieldLicenseHash As String
  Private _FieldLicenseType As LicenseType
  Private _FieldMetadata As String
  Private _FieldExpiresTicks As Long
  Private _FieldHashControl As String
  Private _LicenseLine As String

  Public IsCheckIntegrity As Boolean

  Public Property FieldLicenseHash() As String
    Get
      Return _FieldLicenseHash
    End Get
    Set(ByVal value As String)
      _FieldLicenseHash = value
    End Set
  End Property

  Private Function CheckControlHash() As Boolean
    ' Rebuilds the first four fields from the Field values, for example "abc D 123 meta" for hash
    ' "abc", DOMAIN, ticks 123 and metadata "meta", and passes only if its lowercase-hex SHA-1
    ' equals the stored control hash exactly.
    Dim controlLine As String = _FieldLicenseHash & DELIMITER _
                              & LicenseTypeUtils.LibraryLicenseToString(_FieldLicenseType) & DELIMITER _
                              & CStr(_FieldExpiresTicks) & DELIMITER _
                              & _FieldMetadata
    _ControlHash = GetSHA1(controlLine)
    If _ControlHash.Equals(_FieldHashControl) Then
      Return True
    End If
    Return False
  End Function

  Public Function CheckHash(ByVal p_hash As String) As Boolean
    ' Ordinal, case-sensitive comparison of the whole string; a Nothing argument throws.
    Return p_hash.Equals(_FieldLicenseHash)
  End Function

  Public Function Metadata() As String
    Return _FieldMetadata
  End Function

  Public Function CheckIntegrity() As Boolean
    Return IsCheckIntegrity
  End Function

  Public Function IsNeverExpired() As Boolean
    Dim neverExpires As New DateTime(2001, 1, 1)
    ' The expiry field holds DateTime ticks, and this fixed DateTime's tick count is treated as
    ' "never expires".
    If _FieldExpiresTicks = neverExpires.Ticks Then
      Return True
    End If
    Return False
  End Function

  Public Function GetLicenseFields(ByVal p_LicenseLine As String) As List(Of String)
    ' Splits on single spaces, so doubled spaces produce empty fields and the count can exceed
    ' LICENSE_FIELD_COUNT.
    Dim fields() As String = p_LicenseLine.Split(" "c)
    Dim fieldList As New List(Of String)
    For i As Integer = 0 To fields.Count - 1
      fieldList.Add(fields(i))
    Next
    Return fieldList
  End Function

  Public Function checkLicence() As Boolean
    Return True
  End Function

  Public Function GetLicenseLine() As String
    ' Joins the four data fields in the layout CheckControlHash recomputes, then appends their
    ' SHA-1 as the fifth field and also caches it in _ControlHash.
    Dim line As String = _LicenseHash & DELIMITER _
                       & _LicenseType & DELIMITER _
                       & Convert.ToString(_VaidUntil) & DELIMITER _
                       & _Metadata
    _ControlHash = GetSHA1(line)
    Return line & DELIMITER & _ControlHash
  End Function

  Public Shared Function GetMetadataHasH(ByVal p_Path As String) As String
    ' Uppercase-hex SHA-1 of the file's contents, which differs from GetSHA1, a string hash
    ' written in lowercase hex.
    Return DTHasher.GetSHA1Hash(p_Path)
  End Function

  Public Shared Function GetSHA1(ByVal str As String) As String
    Dim SHA1Gen As SHA1 = SHA1.Create
    ' ASCII encoding turns any non-ASCII character into '?' before hashing; the x2 format then
    ' gives 40 lowercase hex characters.
    Dim ae As New System.Text.ASCIIEncoding()
    Dim mHash As Byte() = Nothing
    Dim sb As New StringBuilder

    'Compute the hash
    mHash = SHA1Gen.ComputeHash(ae.GetBytes(str))

    For i As Integer = 0 To mHash.Length - 1
      sb.AppendFormat("{0:x2}", mHash(i))
    Next

    Return sb.ToString
  End Function

  Public Shared Function CheckIfLibraryHaveLicense(ByVal p_Path As String, ByVal LicenseFiles() As String) As Boolean
    Dim MetadataFileInfo As New IO.FileInfo(p_Path & METADATA_RELATIVE_PATH)

    If Not MetadataFileInfo.Exists Then
      Return False
    End If

    BSDK.ClearAllLicenses()

    For Each licenseFile As String In LicenseFiles
      ' Each file gets a fresh reader; a failed AddLicenseFile skips that file, and the first
      ' record from any file with a BL_OK result returns True.
      Dim reader As New LicenseFileReader()
      Dim addResult As BLerror = BSDK.AddLicenseFile(licenseFile, reader)
      If addResult = BLerror.BL_OK Then
        For Each attributes As LicenseAttributes In reader.LicenceAttributesList
          If attributes.LicenseResult = BLerror.BL_OK Then
            Return True
          End If
        Next
      End If
    Next

    Return False
  End Function

  Public Enum LicenseType As Integer
    ''' <summary>
    ''' LicenseTypeUtils writes these values into license lines as the codes "D" and "A".
    ''' </summary>
    DOMAIN = 1
    APP_CODE = 2
  End Enum

End Class
