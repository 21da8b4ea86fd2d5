''' <summary>
''' Decides whether a library folder is licensed by trying each candidate license file in order and
''' returning Success at the first one that passes; otherwise the result reflects the last
''' candidate. A missing folder gives PathNotExists, an empty list Unknown, an empty entry
''' MissingLicense, and a missing metadata file MetadataFileNotFound. Files are routed by suffix to
''' LicenseNew or LicenseOld, and any other suffix stays InvalidLicense, so {"", "x.bll"} with a
''' failing second file yields InvalidLicense.
''' </summary>
Friend Class LicenseUtilities

  Friend Shared Function VerifyLicense(ByVal fentafenLocalLibPath As String, ByVal licenses As List(Of String)) As VerifyLicenseResult
    Dim result As VerifyLicenseResult = VerifyLicenseResult.Unknown

    If IO.Directory.Exists(fentafenLocalLibPath) Then
      For Each license As String In licenses
        Dim licenseCheck As VerifyLicenseResult = VerifyLicenseResult.InvalidLicense

        If Not String.IsNullOrEmpty(license) Then
          If LicenseOld.CheckIfLibraryHaveMetadata(fentafenLocalLibPath) Then
            If license.EndsWith(LicenseNew.LICENSE_EXTENSION) Then
              If LicenseNew.CheckIfLibraryHaveLicense(fentafenLocalLibPath, New String() {license}) Then
                licenseCheck = VerifyLicenseResult.Success
              End If
            ElseIf license.EndsWith(LicenseOld.LICENSE_EXTENSION) Then
              If LicenseOld.CheckIfLibraryHaveLicense(fentafenLocalLibPath, New String() {license}) Then
                licenseCheck = VerifyLicenseResult.Success
              End If
            End If
          Else
            licenseCheck = VerifyLicenseResult.MetadataFileNotFound
          End If
        Else
          licenseCheck = VerifyLicenseResult.MissingLicense
        End If

        If licenseCheck = VerifyLicenseResult.Success Then
          Return licenseCheck
        End If

        result = licenseCheck
      Next
    Else
      result = VerifyLicenseResult.PathNotExists
    End If

    Return result
  End Function

End Class
