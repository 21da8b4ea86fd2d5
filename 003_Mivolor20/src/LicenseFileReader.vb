Imports System.Globalization
Imports System.Text
Imports BSDKW

''' <summary>
''' Receives attribute callbacks from BSDK.AddLicenseFile and groups them into LicenseAttributes
''' records: string attributes fill the record being built, and the integer "result" attribute
''' closes it.
''' </summary>
Friend Class LicenseFileReader
  Inherits BAttributesReceiver

  Private _current As LicenseAttributes = Nothing
  Private _licenceAttributesList As List(Of LicenseAttributes) = Nothing
  ''' <summary>
  ''' Rebuilt for each new record, so GetLog returns only the attributes of the most recent one.
  ''' </summary>
  Private ReadValuesForLog As New StringBuilder

  Public ReadOnly Property LicenceAttributesList() As List(Of LicenseAttributes)
    Get
      Return _licenceAttributesList
    End Get
  End Property

  Public Function GetLog() As String
    Return ReadValuesForLog.ToString
  End Function

  Public Sub New()
    _licenceAttributesList = New List(Of LicenseAttributes)
  End Sub

  Public Overrides Sub SetAttribute(ByVal varname As String, ByVal value() As String)
    Try
      ' Only single-value attributes are used; the first one after a closed record starts a new
      ' record.
      If value.Length = 1 Then
        If _current Is Nothing Then
          _current = New LicenseAttributes()
          ReadValuesForLog = New StringBuilder()
          ReadValuesForLog.Append("Read License Attibutes:")
        End If

        Try
          ReadValuesForLog.AppendFormat(" {0}:{1}", varname, value(0))
        Catch logEx As Exception
          Logger.WriteEntry("Unable to read attibutes from SetAttribute, " & logEx.Message, "Warning")
        End Try

        Select Case varname
          Case "expiration-date"
            ' Expects the yyyy/MM/dd pattern whatever the machine culture; a mismatch throws, is
            ' logged below, and leaves the field at its default while the record carries on.
            _current.ExpirationDate = DateTime.ParseExact(value(0), "yyyy/MM/dd", CultureInfo.InvariantCulture)
          Case "library-name"
            _current.LibraryName = value(0)
          Case "library-type"
            _current.LicenseType = value(0).ToLicenseType
        End Select
      End If
    Catch ex As Exception
      Logger.WriteException(ex)
    End Try
  End Sub

  Public Overrides Sub SetAttribute(ByVal varname As String, ByVal value() As Double)
  End Sub

  Public Overrides Sub SetAttribute(ByVal varname As String, ByVal value() As Integer)
    If varname = "result" Then
      If _current Is Nothing Then
        _current = New LicenseAttributes()
      End If
      ' Only the first value is read; a result with no preceding string attributes produces a
      ' record with default fields.
      _current.LicenseResult = CType(value(0), BLerror)

      If Not _licenceAttributesList.Contains(_current) Then
        ' A copy is stored so the list keeps its own instance after _current is cleared below for
        ' the next record.
        Dim attributes As New LicenseAttributes()
        attributes.ExpirationDate = _current.ExpirationDate
        attributes.LibraryName = _current.LibraryName
        attributes.LicenseType = _current.LicenseType
        attributes.LicenseResult = _current.LicenseResult
        _licenceAttributesList.Add(attributes)
      End If

      _current = Nothing
    End If
  End Sub

  Public Overrides Sub SetAttribute(ByVal varname As String, ByVal value() As Byte)
  End Sub

  Public Overrides Sub SetAttribute(ByVal varname As String, ByVal value() As Boolean)
  End Sub

End Class
