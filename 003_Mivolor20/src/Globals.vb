''' <summary>
''' Option sets for distance units, view angle, layout, watermark strength, extracted image format,
''' data mode, location projection and interface language.
''' </summary>
Friend Enum DistanceUnits
    Meters
    Feet
End Enum


Friend Enum View
    ORTHO
    OBLIQUE
End Enum


Friend Enum Layout
    Mono
    Dual
    Tri
    Tetra
    Penta
End Enum


Friend Enum Watermark
    None
    Light
    Medium
    Heavy
End Enum


Friend Enum ExtractFileType
    JPEG
    BMP
    TIF
    JPEG2000
End Enum


Friend Enum DataMode
    FentafenMivolor
    FentafenLocalLib
End Enum


Friend Enum LocationMeasurementProjection
    WGS84LatLon
    Other
End Enum


''' <summary>
''' Member names are lowercase two-letter codes, so their text matches these codes exactly.
''' </summary>
Friend Enum Language
    en
    es
    de
    fr
    it
nl
pt
da
no
fi
ro
End Enum
