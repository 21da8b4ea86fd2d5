''' <summary>
''' Option sets for choosing files or folders, license kinds, and license-check outcomes.
''' </summary>
Public Enum SelectionMode
    File
    Folder
End Enum


Public Enum LicenseType
    DOMAIN = 1
    APP_CODE = 2
End Enum


Friend Enum VerifyLicenseResult
    Success
    MetadataFileNotFound
    InvalidLicense
    MissingLicense
    PathNotExists
    Unknown
End Enum
