Imports System.Text
Imports System.IO
Imports DotSpatial.Projections
Imports System.Windows.Forms

''' <summary>
''' Holds every viewer preference with its default. It loads values from stored user settings, a
''' settings file or a text block, writes them back in groups, and can list or copy them. The text
''' form is one "Name=value" line per setting, used by ToString, GetChanges, OpenFilename and
''' OpenString alike. A new or renamed setting therefore needs matching changes in the field list,
''' ToString, GetChanges, the ReadUserSettings name list, the Save method for its group, AsignValue
''' and CopyValues.
''' </summary>
Class Options

#Region "DECLARATIONS"

    ''' <summary>
    ''' Doubles are always written and read with this fixed en-US format, so a stored value does not
    ''' depend on the user's culture. For example, 33.5 is kept as "33.5", where a comma-decimal
    ''' culture would give "33,5". Passing False ignores any changes the user made to the en-US
    ''' culture settings.
    ''' </summary>
    Private _numberFormat_EnUS As Globalization.NumberFormatInfo = New Globalization.CultureInfo("en-US", False).NumberFormat

    ''' <summary>
    ''' These initial values are the defaults. They are in place before New calls ReadUserSettings,
    ''' and any setting that is not stored keeps them.
    ''' </summary>
    Dim _mivolorServer As String = "www.mapviewer.example"
    ''' <summary>
    ''' The token starts empty, so when no token is stored it is still empty after New. It is saved
    ''' with the other general settings and compared and copied like any other text value.
    ''' </summary>
    Dim _userToken As String = String.Empty
    ''' <summary>
    ''' A value that TryParseEnum cannot read leaves FentafenMivolor, or whatever value the field
    ''' already holds, in place. The mode survives both the numeric user-settings form and the named
    ''' text form that ToString writes.
    ''' </summary>
    Dim _mapDataMode As Mivolor20.DataMode = DataMode.FentafenMivolor
    ''' <summary>
    ''' The two path lists are handed out by reference through their properties and CopyValues. Code
    ''' that edits a returned list changes this object too.
    ''' </summary>
    Dim _fentafenLocalLibPaths As New List(Of String)
    ''' <summary>
    ''' ToString, GetChanges and the user settings write this list under the singular name
    ''' FentafenLicenseFilePath. AsignValue and ReadUserSettings use the same singular name; only
    ''' the property is plural.
    ''' </summary>
    Dim _fentafenLicenseFilePaths As New List(Of String)
    ''' <summary>
    ''' DistanceUnits is stored by name in both the user settings and the text form. If a
    ''' DistanceUnits member is renamed, older stored text no longer matches it, TryParseEnum
    ''' returns Nothing, and the field keeps Meters or its previous value.
    ''' </summary>
    Dim _distanceUnits As DistanceUnits = Mivolor20.DistanceUnits.Meters
    ''' <summary>
    ''' On load, a Boolean value that Boolean.TryParse cannot read resets the field to False, not to
    ''' these defaults.
    ''' </summary>
    Dim _showFootprint As Boolean = True
    Dim _showExtension As Boolean = True
    ''' <summary>
    ''' Language is written to user settings only by SaveLanguageSettings, not by
    ''' SaveGeneralUserSettings, but ReadUserSettings loads it on every New. So a changed language
    ''' comes back on the next New only if SaveLanguageSettings was called.
    ''' </summary>
    Dim _language As Mivolor20.Language = Mivolor20.Language.en
    Dim _printDisplayProperties As Boolean = True
    Dim _printDisplayVisibleExtent As Boolean = True
    Dim _printDisplayResults As Boolean = True
    Dim _printDisplayDate As Boolean = True
    ''' <summary>
    ''' The EPSG code, its display name and the proj4 parameter string are stored, compared and
    ''' copied as three separate values. Nothing in this class checks that they describe the same
    ''' coordinate system, so they should be set together.
    ''' </summary>
    Dim _linkEPSG As Integer = 3785
    Dim _linkEPSGName As String = "Mercator Spheric"
    Dim _linkEPSGParams As String = "+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs"
    ''' <summary>
    ''' AsignValue keeps only "None", "Full", "Information", "Warning" or "Error" here. The LogLevel
    ''' property setter does no such check.
    ''' </summary>
    Dim _logLevel As String = "None"
    ''' <summary>
    ''' LocationProj is loaded through TryParseEnum and saved by name. As with DistanceUnits, a name
    ''' that matches no member keeps Other or the previous value.
    ''' </summary>
    Dim _locationProj As LocationMeasurementProjection = LocationMeasurementProjection.Other

    ''' <summary>
    ''' "&lt;None&gt;" is stored as ordinary text; nothing in this class treats it specially.
    ''' </summary>
    Dim _table As String = "<None>"
    ''' <summary>
    ''' Like Table, each column name falls back to its "&lt;None&gt;" default when its stored value
    ''' is empty. Saving "" and then creating a new Options gives "&lt;None&gt;" again, because
    ''' ReadUserSettings skips empty values.
    ''' </summary>
    Dim _columnArea As String = "<None>"
    Dim _columnDistance As String = "<None>"
    Dim _columnHeight As String = "<None>"
    Dim _columnElevation As String = "<None>"
    Dim _columnX As String = "<None>"
    Dim _columnY As String = "<None>"
    Dim _columnBearing As String = "<None>"

    ''' <summary>
    ''' Splitter positions are Doubles, written and read with the en-US format. The five-pane layout
    ''' starts its first two at 33 and the others at 50.
    ''' </summary>
    Dim _layoutType As Layout = Layout.Mono
    ''' <summary>
    ''' Splitter positions reach the user settings only through SaveSplitterDistances. Nothing
    ''' limits their range, so a stored 120 or -5 loads into the field unchanged.
    ''' </summary>
    Dim _dualSplitContainer1 As Double = 50.0
    Dim _triSplitContainer2 As Double = 50.0
    Dim _triSplitContainer4 As Double = 50.0
    Dim _tetraSplitContainer1 As Double = 50.0
    Dim _tetraSplitContainer3 As Double = 50.0
    Dim _tetraSplitContainer4 As Double = 50.0
    Dim _pentaSplitContainer1 As Double = 33.0
    Dim _pentaSplitContainer2 As Double = 33.0
    Dim _pentaSplitContainer3 As Double = 50.0
    Dim _pentaSplitContainer4 As Double = 50.0
    ''' <summary>
    ''' View modes are kept upper case. AsignValue accepts only ORTHO, NORTH, SOUTH, WEST, EAST and
    ''' the four direction names followed by ORTHO. The property setters upper-case the text but
    ''' accept anything.
    ''' </summary>
    Dim _monoViewFrame3Mode As String = "ORTHO"
    Dim _dualViewFrame1Mode As String = "ORTHO"
    Dim _dualViewFrame3Mode As String = "NORTH"
    Dim _triViewFrame3Mode As String = "ORTHO"
    Dim _triViewFrame4Mode As String = "NORTH"
    Dim _triViewFrame5Mode As String = "SOUTH"
    Dim _tetraViewFrame1Mode As String = "ORTHO"
    Dim _tetraViewFrame2Mode As String = "WEST"
    Dim _tetraViewFrame4Mode As String = "NORTH"
    Dim _tetraViewFrame5Mode As String = "SOUTH"
    Dim _pentaViewFrame1Mode As String = "WEST"
    Dim _pentaViewFrame2Mode As String = "EAST"
    Dim _pentaViewFrame3Mode As String = "ORTHO"
    Dim _pentaViewFrame4Mode As String = "NORTH"
    Dim _pentaViewFrame5Mode As String = "SOUTH"

    ''' <summary>
    ''' Zoom levels are saved only by SaveZoomSettings and loaded with IsNumeric and CInt. No range
    ''' is enforced, so "0" or "-3" loads as stored, while non-numeric text keeps the current value,
    ''' which is 18 by default.
    ''' </summary>
    Dim _monoViewFrame3Zoom As Integer = 18
    Dim _dualViewFrame1Zoom As Integer = 18
    Dim _dualViewFrame3Zoom As Integer = 18
    Dim _triViewFrame3Zoom As Integer = 18
    Dim _triViewFrame4Zoom As Integer = 18
    Dim _triViewFrame5Zoom As Integer = 18
    Dim _tetraViewFrame1Zoom As Integer = 18
    Dim _tetraViewFrame2Zoom As Integer = 18
    Dim _tetraViewFrame4Zoom As Integer = 18
    Dim _tetraViewFrame5Zoom As Integer = 18
    Dim _pentaViewFrame1Zoom As Integer = 18
    Dim _pentaViewFrame2Zoom As Integer = 18
    Dim _pentaViewFrame3Zoom As Integer = 18
    Dim _pentaViewFrame4Zoom As Integer = 18
    Dim _pentaViewFrame5Zoom As Integer = 18
    ''' <summary>
    ''' Last map coordinate. Unlike the other numbers, a loaded value that is not numeric or fails
    ''' to parse resets it to 0.
    ''' </summary>
    Dim _lastX As Double = 0
    ''' <summary>
    ''' LastY is saved together with LastX, and only by SaveLastCoord, in the en-US format. For
    ''' example, -12.75 is stored as "-12.75".
    ''' </summary>
    Dim _lastY As Double = 0
    ''' <summary>
    ''' Overlays is saved with the general settings and by the layer-manager button.
    ''' </summary>
    Dim _overlays As Boolean = False
    ''' <summary>
    ''' The cache folder is plain text. AsignValue trims it, so a path ending in a space loads
    ''' without that space. Nothing in this class checks that the folder exists.
    ''' </summary>
    Dim _cacheFolder As String = String.Empty
    ''' <summary>
    ''' SynchronizeViews, CenterViewAtMap and CenterMapAtView are independent flags. This class
    ''' accepts any combination of them, including both centering flags True at once.
    ''' </summary>
    Dim _synchronizeViews As Boolean = False
    Dim _centerViewAtMap As Boolean = False
    Dim _centerMapAtView As Boolean = False
    ''' <summary>
    ''' The five year values are kept as text and never parsed or validated here. Each one is
    ''' loaded, saved, compared and copied on its own.
    ''' </summary>
    Dim _year1 As String = ""
    Dim _year2 As String = ""
    Dim _year3 As String = ""
    Dim _year4 As String = ""
    Dim _year5 As String = ""

    ''' <summary>
    ''' ProxyNone defaults to True. The address, user and password that follow are kept while it is
    ''' True; nothing in this class clears them when ProxyNone changes.
    ''' </summary>
    Dim _proxyNone As Boolean = True
    Dim _proxyAddress As String = ""
    Dim _proxyUser As String = ""
    ''' <summary>
    ''' The proxy password is stored by SaveGeneralUserSettings and written by ToString and
    ''' GetChanges exactly as held. No encoding is applied to it anywhere in this class.
    ''' </summary>
    Dim _proxyPassword As String = ""

    Dim _fastObliqueOverlay As Boolean = True
    ''' <summary>
    ''' The point count defaults to 100 and is loaded through IsNumeric and CInt, which rounds a
    ''' half to the even neighbour. So "100.5" loads as 100 and "101.5" as 102.
    ''' </summary>
    Dim _fastObliqueOverlayNumPoints As Integer = 100


    ''' <summary>
    ''' Base layer priority and tile overlays are opaque strings here. They are stored, compared and
    ''' copied whole, with no splitting or parsing.
    ''' </summary>
    Dim _baseLayerPriority As String = String.Empty
    Dim _tileOverlays As String = ""
#End Region

    ''' <summary>
    ''' Field initializers have already set the defaults when this runs. ReadUserSettings then
    ''' overwrites each setting that has a non-empty stored value. Exceptions from that call are not
    ''' caught here and leave New.
    ''' </summary>
    Public Sub New()
        ' Every new Options loads the same stored values. Two instances created one after the
        ' other, with no save in between, give an empty GetChanges until one of them is modified.
        ReadUserSettings()
    End Sub

#Region "PROPERTIES"
    Property MivolorServer() As String
        Get
            Return _mivolorServer
        End Get
        Set(ByVal value As String)
            _mivolorServer = value
        End Set
    End Property

    Property UserToken() As String
        Get
            Return _userToken
        End Get
        Set(ByVal value As String)
            _userToken = value
        End Set
    End Property

    Property MapDataMode() As DataMode
        Get
            Return _mapDataMode
        End Get
        Set(ByVal value As DataMode)
            _mapDataMode = value
        End Set
    End Property

    ''' <summary>
    ''' Get returns the stored list itself, not a copy, and Set keeps the caller's list.
    ''' </summary>
    Property FentafenLocalLibPaths() As List(Of String)
        Get
            Return _fentafenLocalLibPaths
        End Get
        Set(ByVal value As List(Of String))
            _fentafenLocalLibPaths = value
        End Set
    End Property

    ''' <summary>
    ''' Like FentafenLocalLibPaths, this property hands out and keeps the list reference itself
    ''' rather than a copy.
    ''' </summary>
    Property FentafenLicenseFilePaths() As List(Of String)
        Get
            Return _fentafenLicenseFilePaths
        End Get
        Set(ByVal value As List(Of String))
            _fentafenLicenseFilePaths = value
        End Set
    End Property


    Property DistanceUnits() As DistanceUnits
        Get
            Return _distanceUnits
        End Get
        Set(ByVal value As DistanceUnits)
            _distanceUnits = value
        End Set
    End Property

    Property ShowFootprint() As Boolean
        Get
            Return _showFootprint
        End Get
        Set(ByVal value As Boolean)
            _showFootprint = value
        End Set
    End Property

    Property ShowExtension() As Boolean
        Get
            Return _showExtension
        End Get
        Set(ByVal value As Boolean)
            _showExtension = value
        End Set
    End Property

    Property Language() As Mivolor20.Language
        Get
            Return _language
        End Get
        Set(ByVal value As Mivolor20.Language)
            _language = value
        End Set
    End Property

    Property PrintDisplayProperties() As Boolean
        Get
            Return _printDisplayProperties
        End Get
        Set(ByVal value As Boolean)
            _printDisplayProperties = value
        End Set
    End Property

    Property PrintDisplayVisibleExtent() As Boolean
        Get
            Return _printDisplayVisibleExtent
        End Get
        Set(ByVal value As Boolean)
            _printDisplayVisibleExtent = value
        End Set
    End Property

    Property PrintDisplayResults() As Boolean
        Get
            Return _printDisplayResults
        End Get
        Set(ByVal value As Boolean)
            _printDisplayResults = value
        End Set
    End Property

    Property PrintDisplayDate() As Boolean
        Get
            Return _printDisplayDate
        End Get
        Set(ByVal value As Boolean)
            _printDisplayDate = value
        End Set
    End Property

    Property LinkEPSG() As Integer
        Get
            Return _linkEPSG
        End Get
        Set(ByVal value As Integer)
            _linkEPSG = value
        End Set
    End Property

    Property LinkEPSGName() As String
        Get
            Return _linkEPSGName
        End Get
        Set(ByVal value As String)
            _linkEPSGName = value
        End Set
    End Property

    Property LinkEPSGParams() As String
        Get
            Return _linkEPSGParams
        End Get
        Set(ByVal value As String)
            _linkEPSGParams = value
        End Set
    End Property

    Property LocationProj() As LocationMeasurementProjection
        Get
            Return _locationProj
        End Get
        Set(ByVal value As LocationMeasurementProjection)
            _locationProj = value
        End Set
    End Property

    Property LogLevel() As String
        Get
            Return _logLevel
        End Get
        Set(ByVal value As String)
            _logLevel = value
        End Set
    End Property

    ''' <summary>
    ''' LayoutType is saved on its own by SaveLayoutSettings, not with the general settings.
    ''' </summary>
    Property LayoutType() As Layout
        Get
            Return _layoutType
        End Get
        Set(ByVal value As Layout)
            _layoutType = value
        End Set
    End Property

    Property Table() As String
        Get
            Return _table
        End Get
        Set(ByVal value As String)
            _table = value
        End Set
    End Property

    Property ColumnArea() As String
        Get
            Return _columnArea
        End Get
        Set(ByVal value As String)
            _columnArea = value
        End Set
    End Property

    Property ColumnBearing() As String
        Get
            Return _columnBearing
        End Get
        Set(ByVal value As String)
            _columnBearing = value
        End Set
    End Property

    Property ColumnDistance() As String
        Get
            Return _columnDistance
        End Get
        Set(ByVal value As String)
            _columnDistance = value
        End Set
    End Property

    Property ColumnElevation() As String
        Get
            Return _columnElevation
        End Get
        Set(ByVal value As String)
            _columnElevation = value
        End Set
    End Property

    Property ColumnHeight() As String
        Get
            Return _columnHeight
        End Get
        Set(ByVal value As String)
            _columnHeight = value
        End Set
    End Property

    Property ColumnX() As String
        Get
            Return _columnX
        End Get
        Set(ByVal value As String)
            _columnX = value
        End Set
    End Property

    Property ColumnY() As String
        Get
            Return _columnY
        End Get
        Set(ByVal value As String)
            _columnY = value
        End Set
    End Property

    ''' <summary>
    ''' The splitter setters store any Double as given. No range check is made here or when saving,
    ''' only when loading through IsNumeric.
    ''' </summary>
    Property DualSplitContainer1() As Double
        Get
            Return _dualSplitContainer1
        End Get
        Set(ByVal value As Double)
            _dualSplitContainer1 = value
        End Set
    End Property

    Property TriSplitContainer2() As Double
        Get
            Return _triSplitContainer2
        End Get
        Set(ByVal value As Double)
            _triSplitContainer2 = value
        End Set
    End Property

    Property TriSplitContainer4() As Double
        Get
            Return _triSplitContainer4
        End Get
        Set(ByVal value As Double)
            _triSplitContainer4 = value
        End Set
    End Property

    Property TetraSplitContainer1() As Double
        Get
            Return _tetraSplitContainer1
        End Get
        Set(ByVal value As Double)
            _tetraSplitContainer1 = value
        End Set
    End Property

    Property TetraSplitContainer3() As Double
        Get
            Return _tetraSplitContainer3
        End Get
        Set(ByVal value As Double)
            _tetraSplitContainer3 = value
        End Set
    End Property

    Property TetraSplitContainer4() As Double
        Get
            Return _tetraSplitContainer4
        End Get
        Set(ByVal value As Double)
            _tetraSplitContainer4 = value
        End Set
    End Property

    Property PentaSplitContainer1() As Double
        Get
            Return _pentaSplitContainer1
        End Get
        Set(ByVal value As Double)
            _pentaSplitContainer1 = value
        End Set
    End Property

    Property PentaSplitContainer2() As Double
        Get
            Return _pentaSplitContainer2
        End Get
        Set(ByVal value As Double)
            _pentaSplitContainer2 = value
        End Set
    End Property

    Property PentaSplitContainer3() As Double
        Get
            Return _pentaSplitContainer3
        End Get
        Set(ByVal value As Double)
            _pentaSplitContainer3 = value
        End Set
    End Property

    Property PentaSplitContainer4() As Double
        Get
            Return _pentaSplitContainer4
        End Get
        Set(ByVal value As Double)
            _pentaSplitContainer4 = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the upper-cased text, so "north" is kept as "NORTH", the same form AsignValue stores.
    ''' The value is not checked against the accepted mode names; the other mode setters behave the
    ''' same way.
    ''' </summary>
    Property MonoViewFrame3Mode() As String
        Get
            Return _monoViewFrame3Mode
        End Get
        Set(ByVal value As String)
            _monoViewFrame3Mode = UCase(value)
        End Set
    End Property

    Property DualViewFrame1Mode() As String
        Get
            Return _dualViewFrame1Mode
        End Get
        Set(ByVal value As String)
            _dualViewFrame1Mode = UCase(value)
        End Set
    End Property

    Property DualViewFrame3Mode() As String
        Get
            Return _dualViewFrame3Mode
        End Get
        Set(ByVal value As String)
            _dualViewFrame3Mode = UCase(value)
        End Set
    End Property

    Property TriViewFrame3Mode() As String
        Get
            Return _triViewFrame3Mode
        End Get
        Set(ByVal value As String)
            _triViewFrame3Mode = UCase(value)
        End Set
    End Property

    Property TriViewFrame4Mode() As String
        Get
            Return _triViewFrame4Mode
        End Get
        Set(ByVal value As String)
            _triViewFrame4Mode = UCase(value)
        End Set
    End Property

    Property TriViewFrame5Mode() As String
        Get
            Return _triViewFrame5Mode
        End Get
        Set(ByVal value As String)
            _triViewFrame5Mode = UCase(value)
        End Set
    End Property

    Property TetraViewFrame1Mode() As String
        Get
            Return _tetraViewFrame1Mode
        End Get
        Set(ByVal value As String)
            _tetraViewFrame1Mode = UCase(value)
        End Set
    End Property

    Property TetraViewFrame2Mode() As String
        Get
            Return _tetraViewFrame2Mode
        End Get
        Set(ByVal value As String)
            _tetraViewFrame2Mode = UCase(value)
        End Set
    End Property

    Property TetraViewFrame4Mode() As String
        Get
            Return _tetraViewFrame4Mode
        End Get
        Set(ByVal value As String)
            _tetraViewFrame4Mode = UCase(value)
        End Set
    End Property

    Property TetraViewFrame5Mode() As String
        Get
            Return _tetraViewFrame5Mode
        End Get
        Set(ByVal value As String)
            _tetraViewFrame5Mode = UCase(value)
        End Set
    End Property

    Property PentaViewFrame1Mode() As String
        Get
            Return _pentaViewFrame1Mode
        End Get
        Set(ByVal value As String)
            _pentaViewFrame1Mode = UCase(value)
        End Set
    End Property

    Property PentaViewFrame2Mode() As String
        Get
            Return _pentaViewFrame2Mode
        End Get
        Set(ByVal value As String)
            _pentaViewFrame2Mode = UCase(value)
        End Set
    End Property

    Property PentaViewFrame3Mode() As String
        Get
            Return _pentaViewFrame3Mode
        End Get
        Set(ByVal value As String)
            _pentaViewFrame3Mode = UCase(value)
        End Set
    End Property

    Property PentaViewFrame4Mode() As String
        Get
            Return _pentaViewFrame4Mode
        End Get
        Set(ByVal value As String)
            _pentaViewFrame4Mode = UCase(value)
        End Set
    End Property

    Property PentaViewFrame5Mode() As String
        Get
            Return _pentaViewFrame5Mode
        End Get
        Set(ByVal value As String)
            _pentaViewFrame5Mode = UCase(value)
        End Set
    End Property

    ''' <summary>
    ''' The zoom setters, like the splitter setters, take any Integer without a range check.
    ''' SaveZoomSettings writes the value unchanged.
    ''' </summary>
    Property MonoViewFrame3Zoom() As Integer
        Get
            Return _monoViewFrame3Zoom
        End Get
        Set(ByVal value As Integer)
            _monoViewFrame3Zoom = value
        End Set
    End Property

    Property DualViewFrame1Zoom() As Integer
        Get
            Return _dualViewFrame1Zoom
        End Get
        Set(ByVal value As Integer)
            _dualViewFrame1Zoom = value
        End Set
    End Property

    Property DualViewFrame3Zoom() As Integer
        Get
            Return _dualViewFrame3Zoom
        End Get
        Set(ByVal value As Integer)
            _dualViewFrame3Zoom = value
        End Set
    End Property

    Property TriViewFrame3Zoom() As Integer
        Get
            Return _triViewFrame3Zoom
        End Get
        Set(ByVal value As Integer)
            _triViewFrame3Zoom = value
        End Set
    End Property

    Property TriViewFrame4Zoom() As Integer
        Get
            Return _triViewFrame4Zoom
        End Get
        Set(ByVal value As Integer)
            _triViewFrame4Zoom = value
        End Set
    End Property

    Property TriViewFrame5Zoom() As Integer
        Get
            Return _triViewFrame5Zoom
        End Get
        Set(ByVal value As Integer)
            _triViewFrame5Zoom = value
        End Set
    End Property

    Property TetraViewFrame1Zoom() As Integer
        Get
            Return _tetraViewFrame1Zoom
        End Get
        Set(ByVal value As Integer)
            _tetraViewFrame1Zoom = value
        End Set
    End Property

    Property TetraViewFrame2Zoom() As Integer
        Get
            Return _tetraViewFrame2Zoom
        End Get
        Set(ByVal value As Integer)
            _tetraViewFrame2Zoom = value
        End Set
    End Property

    Property TetraViewFrame4Zoom() As Integer
        Get
            Return _tetraViewFrame4Zoom
        End Get
        Set(ByVal value As Integer)
            _tetraViewFrame4Zoom = value
        End Set
    End Property

    Property TetraViewFrame5Zoom() As Integer
        Get
            Return _tetraViewFrame5Zoom
        End Get
        Set(ByVal value As Integer)
            _tetraViewFrame5Zoom = value
        End Set
    End Property

    Property PentaViewFrame1Zoom() As Integer
        Get
            Return _pentaViewFrame1Zoom
        End Get
        Set(ByVal value As Integer)
            _pentaViewFrame1Zoom = value
        End Set
    End Property

    Property PentaViewFrame2Zoom() As Integer
        Get
            Return _pentaViewFrame2Zoom
        End Get
        Set(ByVal value As Integer)
            _pentaViewFrame2Zoom = value
        End Set
    End Property

    Property PentaViewFrame3Zoom() As Integer
        Get
            Return _pentaViewFrame3Zoom
        End Get
        Set(ByVal value As Integer)
            _pentaViewFrame3Zoom = value
        End Set
    End Property

    Property PentaViewFrame4Zoom() As Integer
        Get
            Return _pentaViewFrame4Zoom
        End Get
        Set(ByVal value As Integer)
            _pentaViewFrame4Zoom = value
        End Set
    End Property

    Property PentaViewFrame5Zoom() As Integer
        Get
            Return _pentaViewFrame5Zoom
        End Get
        Set(ByVal value As Integer)
            _pentaViewFrame5Zoom = value
        End Set
    End Property

    ''' <summary>
    ''' LastX and LastY can be set separately, but SaveLastCoord always writes both together.
    ''' </summary>
    Property LastX() As Double
        Get
            Return _lastX
        End Get
        Set(ByVal value As Double)
            _lastX = value
        End Set
    End Property

    Property LastY() As Double
        Get
            Return _lastY
        End Get
        Set(ByVal value As Double)
            _lastY = value
        End Set
    End Property

    Property Overlays() As Boolean
        Get
            Return _overlays
        End Get
        Set(ByVal value As Boolean)
            _overlays = value
        End Set
    End Property

    Property CacheFolder() As String
        Get
            Return _cacheFolder
        End Get
        Set(ByVal value As String)
            _cacheFolder = value
        End Set
    End Property

    Property SynchronizeViews() As Boolean
        Get
            Return _synchronizeViews
        End Get
        Set(ByVal value As Boolean)
            _synchronizeViews = value
        End Set
    End Property

    Property CenterViewAtMap() As Boolean
        Get
            Return _centerViewAtMap
        End Get
        Set(ByVal value As Boolean)
            _centerViewAtMap = value
        End Set
    End Property

    Property CenterMapAtView() As Boolean
        Get
            Return _centerMapAtView
        End Get
        Set(ByVal value As Boolean)
            _centerMapAtView = value
        End Set
    End Property

    Property Year1() As String
        Get
            Return _year1
        End Get
        Set(ByVal value As String)
            _year1 = value
        End Set
    End Property

    Property Year2() As String
        Get
            Return _year2
        End Get
        Set(ByVal value As String)
            _year2 = value
        End Set
    End Property

    Property Year3() As String
        Get
            Return _year3
        End Get
        Set(ByVal value As String)
            _year3 = value
        End Set
    End Property

    Property Year4() As String
        Get
            Return _year4
        End Get
        Set(ByVal value As String)
            _year4 = value
        End Set
    End Property

    Property Year5() As String
        Get
            Return _year5
        End Get
        Set(ByVal value As String)
            _year5 = value
        End Set
    End Property

    Property ProxyNone() As Boolean
        Get
            Return _proxyNone
        End Get
        Set(ByVal value As Boolean)
            _proxyNone = value
        End Set
    End Property

    Property ProxyAddress() As String
        Get
            Return _proxyAddress
        End Get

        Set(ByVal value As String)
            _proxyAddress = value
        End Set
    End Property

    Property ProxyUser() As String
        Get
            Return _proxyUser
        End Get
        Set(ByVal value As String)
            _proxyUser = value
        End Set
    End Property

    Property ProxyPassword() As String
        Get
            Return _proxyPassword
        End Get
        Set(ByVal value As String)
            _proxyPassword = value
        End Set
    End Property

    Property FastObliqueOverlay() As Boolean
        Get
            Return _fastObliqueOverlay
        End Get
        Set(ByVal value As Boolean)
            _fastObliqueOverlay = value
        End Set
    End Property

    Property FastObliqueOverlayNumPoints() As Integer
        Get
            Return _fastObliqueOverlayNumPoints
        End Get
        Set(ByVal value As Integer)
            _fastObliqueOverlayNumPoints = value
        End Set
    End Property


    Property BaseLayerPriority() As String
        Get
            Return _baseLayerPriority
        End Get
        Set(ByVal value As String)
            _baseLayerPriority = value
        End Set
    End Property

    Property TileOverlays() As String
        Get
            Return _tileOverlays
        End Get
        Set(ByVal value As String)
            _tileOverlays = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Writes every setting as "Name=value" followed by CRLF, in the form OpenString and
    ''' OpenFilename read back. Doubles use the en-US format, Booleans come out as "True" or "False"
    ''' and enums by name, all of which AsignValue parses. The text includes the user token and
    ''' proxy password as stored.
    ''' </summary>
    Overrides Function ToString() As String
        ' Lines follow the order of the field list. Readers do not depend on that order, because
        ' OpenString and OpenFilename match each line by name.
        Dim sb As New StringBuilder
        ' Values are appended as they are, with no escaping. A value that holds a CRLF is read
        ' back as two separate lines, and AsignValue drops any leading or trailing spaces from a
        ' value on load.
        sb.Append("MivolorServer=" & _mivolorServer & vbCrLf)
        sb.Append("UserToken=" & _userToken & vbCrLf)
        sb.Append("MapDataMode=" & _mapDataMode.ToString & vbCrLf)
        ' The local library list is written under the singular name FentafenLocalLibPath, which is
        ' the name AsignValue and ReadUserSettings match. The property name is plural.
        sb.Append("FentafenLocalLibPath=" & _fentafenLocalLibPaths.PipeJoin & vbCrLf)
        sb.Append("FentafenLicenseFilePath=" & _fentafenLicenseFilePaths.PipeJoin & vbCrLf)
        ' An enum's ToString gives the member name, so the default writes "DistanceUnits=Meters".
        ' TryParseEnum reads that back, ignoring case.
        sb.Append("DistanceUnits=" & _distanceUnits.ToString & vbCrLf)
        sb.Append("ShowFootprint=" & _showFootprint & vbCrLf)
        sb.Append("ShowExtension=" & _showExtension & vbCrLf)
        sb.Append("Language=" & _language.ToString & vbCrLf)
        sb.Append("PrintDisplayProperties=" & _printDisplayProperties & vbCrLf)
        sb.Append("PrintDisplayVisibleExtent=" & _printDisplayVisibleExtent & vbCrLf)
        sb.Append("PrintDisplayResults=" & _printDisplayResults & vbCrLf)
        sb.Append("PrintDisplayDate=" & _printDisplayDate & vbCrLf)
        ' The EPSG code is concatenated directly. As an Integer it has no decimal separator that a
        ' culture could change, and it is read back with IsNumeric and CInt.
        sb.Append("LinkEPSG=" & _linkEPSG & vbCrLf)
        sb.Append("LinkEPSGName=" & _linkEPSGName & vbCrLf)
        sb.Append("LinkEPSGParams=" & _linkEPSGParams & vbCrLf)
        sb.Append("LogLevel=" & _logLevel & vbCrLf)
        sb.Append("LocationProj=" & _locationProj.ToString & vbCrLf)

        sb.Append("Table=" & _table & vbCrLf)
        sb.Append("ColumnArea=" & _columnArea & vbCrLf)
        sb.Append("ColumnDistance=" & _columnDistance & vbCrLf)
        sb.Append("ColumnHeight=" & _columnHeight & vbCrLf)
        sb.Append("ColumnElevation=" & _columnElevation & vbCrLf)
        sb.Append("ColumnX=" & _columnX & vbCrLf)
        sb.Append("ColumnY=" & _columnY & vbCrLf)
        sb.Append("ColumnBearing=" & _columnBearing & vbCrLf)

        ' The layout is written by name here and by SaveLayoutSettings, and both forms load
        ' through TryParseEnum.
        sb.Append("LayoutType=" & _layoutType.ToString & vbCrLf)
        ' With the default of 50.0 this line is "DualSplitContainer1=50". A position of 33.5 is
        ' written as "33.5" with a dot, which AsignValue parses back with the same en-US format.
        sb.Append("DualSplitContainer1=" & _dualSplitContainer1.ToString(_numberFormat_EnUS) & vbCrLf)
        sb.Append("TriSplitContainer2=" & _triSplitContainer2.ToString(_numberFormat_EnUS) & vbCrLf)
        sb.Append("TriSplitContainer4=" & _triSplitContainer4.ToString(_numberFormat_EnUS) & vbCrLf)
        sb.Append("TetraSplitContainer1=" & _tetraSplitContainer1.ToString(_numberFormat_EnUS) & vbCrLf)
        sb.Append("TetraSplitContainer3=" & _tetraSplitContainer3.ToString(_numberFormat_EnUS) & vbCrLf)
        sb.Append("TetraSplitContainer4=" & _tetraSplitContainer4.ToString(_numberFormat_EnUS) & vbCrLf)
        sb.Append("PentaSplitContainer1=" & _pentaSplitContainer1.ToString(_numberFormat_EnUS) & vbCrLf)
        sb.Append("PentaSplitContainer2=" & _pentaSplitContainer2.ToString(_numberFormat_EnUS) & vbCrLf)
        sb.Append("PentaSplitContainer3=" & _pentaSplitContainer3.ToString(_numberFormat_EnUS) & vbCrLf)
        sb.Append("PentaSplitContainer4=" & _pentaSplitContainer4.ToString(_numberFormat_EnUS) & vbCrLf)
        ' Mode strings are written as held, which is upper case when they were set through a
        ' setter or AsignValue. On the way back AsignValue accepts any case.
        sb.Append("MonoViewFrame3Mode=" & _monoViewFrame3Mode & vbCrLf)
        sb.Append("DualViewFrame1Mode=" & _dualViewFrame1Mode & vbCrLf)
        sb.Append("DualViewFrame3Mode=" & _dualViewFrame3Mode & vbCrLf)
        sb.Append("TriViewFrame3Mode=" & _triViewFrame3Mode & vbCrLf)
        sb.Append("TriViewFrame4Mode=" & _triViewFrame4Mode & vbCrLf)
        sb.Append("TriViewFrame5Mode=" & _triViewFrame5Mode & vbCrLf)
        sb.Append("TetraViewFrame1Mode=" & _tetraViewFrame1Mode & vbCrLf)
        sb.Append("TetraViewFrame2Mode=" & _tetraViewFrame2Mode & vbCrLf)
        sb.Append("TetraViewFrame4Mode=" & _tetraViewFrame4Mode & vbCrLf)
        sb.Append("TetraViewFrame5Mode=" & _tetraViewFrame5Mode & vbCrLf)
        sb.Append("PentaViewFrame1Mode=" & _pentaViewFrame1Mode & vbCrLf)
        sb.Append("PentaViewFrame2Mode=" & _pentaViewFrame2Mode & vbCrLf)
        sb.Append("PentaViewFrame3Mode=" & _pentaViewFrame3Mode & vbCrLf)
        sb.Append("PentaViewFrame4Mode=" & _pentaViewFrame4Mode & vbCrLf)
        sb.Append("PentaViewFrame5Mode=" & _pentaViewFrame5Mode & vbCrLf)

        ' Zoom levels are Integers and are concatenated directly, like LinkEPSG.
        sb.Append("MonoViewFrame3Zoom=" & _monoViewFrame3Zoom & vbCrLf)
        sb.Append("DualViewFrame1Zoom=" & _dualViewFrame1Zoom & vbCrLf)
        sb.Append("DualViewFrame3Zoom=" & _dualViewFrame3Zoom & vbCrLf)
        sb.Append("TriViewFrame3Zoom=" & _triViewFrame3Zoom & vbCrLf)
        sb.Append("TriViewFrame4Zoom=" & _triViewFrame4Zoom & vbCrLf)
        sb.Append("TriViewFrame5Zoom=" & _triViewFrame5Zoom & vbCrLf)
        sb.Append("TetraViewFrame1Zoom=" & _tetraViewFrame1Zoom & vbCrLf)
        sb.Append("TetraViewFrame2Zoom=" & _tetraViewFrame2Zoom & vbCrLf)
        sb.Append("TetraViewFrame4Zoom=" & _tetraViewFrame4Zoom & vbCrLf)
        sb.Append("TetraViewFrame5Zoom=" & _tetraViewFrame5Zoom & vbCrLf)
        sb.Append("PentaViewFrame1Zoom=" & _pentaViewFrame1Zoom & vbCrLf)
        sb.Append("PentaViewFrame2Zoom=" & _pentaViewFrame2Zoom & vbCrLf)
        sb.Append("PentaViewFrame3Zoom=" & _pentaViewFrame3Zoom & vbCrLf)
        sb.Append("PentaViewFrame4Zoom=" & _pentaViewFrame4Zoom & vbCrLf)
        sb.Append("PentaViewFrame5Zoom=" & _pentaViewFrame5Zoom & vbCrLf)
        sb.Append("LastX=" & _lastX.ToString(_numberFormat_EnUS) & vbCrLf)
        sb.Append("LastY=" & _lastY.ToString(_numberFormat_EnUS) & vbCrLf)
        ' Overlays is read back with CBool rather than Boolean.TryParse. CBool also accepts the
        ' "True" or "False" produced here, so this line round-trips.
        sb.Append("Overlays=" & _overlays & vbCrLf)
        sb.Append("CacheFolder=" & _cacheFolder & vbCrLf)
        sb.Append("SynchronizeViews=" & _synchronizeViews & vbCrLf)
        sb.Append("CenterViewAtMap=" & _centerViewAtMap & vbCrLf)
        sb.Append("CenterMapAtView=" & _centerMapAtView & vbCrLf)
        sb.Append("Year1=" & _year1 & vbCrLf)
        sb.Append("Year2=" & _year2 & vbCrLf)
        sb.Append("Year3=" & _year3 & vbCrLf)
        sb.Append("Year4=" & _year4 & vbCrLf)
        sb.Append("Year5=" & _year5 & vbCrLf)
        sb.Append("ProxyNone=" & _proxyNone & vbCrLf)
        sb.Append("ProxyAddress=" & _proxyAddress & vbCrLf)
        sb.Append("ProxyUser=" & _proxyUser & vbCrLf)
        sb.Append("ProxyPassword=" & _proxyPassword & vbCrLf)
        sb.Append("FastObliqueOverlay=" & _fastObliqueOverlay & vbCrLf)
        sb.Append("FastObliqueOverlayNumPoints=" & _fastObliqueOverlayNumPoints & vbCrLf)
        sb.Append("BaseLayerPriority=" & _baseLayerPriority & vbCrLf)
        sb.Append("TileOverlays=" & _tileOverlays & vbCrLf)
        ' The whole block, passed to OpenString on another Options, sets every setting whose line
        ' AsignValue accepts. Empty values follow the rules given in OpenFilename.
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Lists only the settings whose value in this object differs from options, always writing this
    ''' object's value. The output has the same "Name=value" CRLF form as ToString, and is an empty
    ''' string when nothing differs. options must not be Nothing.
    ''' </summary>
    Function GetChanges(ByVal options As Options) As String
        ' Settings are tested in the same order as in ToString, so a change list is a subset of
        ' ToString's lines in the same order.
        Dim sb As New StringBuilder

        ' VB string comparison treats Nothing as equal to an empty string. So Nothing on one side
        ' and "" on the other produce no change line for any text setting.
        If Me._mivolorServer <> options.MivolorServer Then
            sb.Append("MivolorServer=" & Me._mivolorServer & vbCrLf)
        End If

        If Me._userToken <> options.UserToken Then
            sb.Append("UserToken=" & Me._userToken & vbCrLf)
        End If

        ' Enums are compared by value. A DataMode loaded from its number and one loaded from its
        ' name are therefore equal when they denote the same member.
        If Me._mapDataMode <> options.MapDataMode Then
            sb.Append("MapDataMode=" & Me._mapDataMode.ToString & vbCrLf)
        End If

        ' The two lists are compared with ArrayEqualTo. When they differ, the whole list is
        ' written, not only the added or removed paths.
        If Not Me._fentafenLocalLibPaths.ArrayEqualTo(options.FentafenLocalLibPaths) Then
            sb.Append("FentafenLocalLibPath=" & Me._fentafenLocalLibPaths.PipeJoin & vbCrLf)
        End If

        If Not Me._fentafenLicenseFilePaths.ArrayEqualTo(options.FentafenLicenseFilePaths) Then
            sb.Append("FentafenLicenseFilePath=" & Me._fentafenLicenseFilePaths.PipeJoin & vbCrLf)
        End If

        If Me._distanceUnits <> options.DistanceUnits Then
            sb.Append("DistanceUnits=" & Me._distanceUnits.ToString & vbCrLf)
        End If

        If Me._showFootprint <> options.ShowFootprint Then
            sb.Append("ShowFootprint=" & Me._showFootprint & vbCrLf)
        End If

        If Me._showExtension <> options.ShowExtension Then
            sb.Append("ShowExtension=" & Me._showExtension & vbCrLf)
        End If

        If Me._language <> options.Language Then
            sb.Append("Language=" & Me._language.ToString & vbCrLf)
        End If

        If Me._printDisplayProperties <> options.PrintDisplayProperties Then
            sb.Append("PrintDisplayProperties=" & Me._printDisplayProperties & vbCrLf)
        End If

        If Me._printDisplayVisibleExtent <> options.PrintDisplayVisibleExtent Then
            sb.Append("PrintDisplayVisibleExtent=" & Me._printDisplayVisibleExtent & vbCrLf)
        End If

        If Me._printDisplayResults <> options.PrintDisplayResults Then
            sb.Append("PrintDisplayResults=" & Me._printDisplayResults & vbCrLf)
        End If

        If Me._printDisplayDate <> options.PrintDisplayDate Then
            sb.Append("PrintDisplayDate=" & Me._printDisplayDate & vbCrLf)
        End If

        If Me._linkEPSG <> options.LinkEPSG Then
            sb.Append("LinkEPSG=" & Me._linkEPSG & vbCrLf)
        End If

        If Me._linkEPSGName <> options.LinkEPSGName Then
            sb.Append("LinkEPSGName=" & Me._linkEPSGName & vbCrLf)
        End If

        If Me._linkEPSGParams <> options.LinkEPSGParams Then
            sb.Append("LinkEPSGParams=" & Me._linkEPSGParams & vbCrLf)
        End If

        If Me._logLevel <> options.LogLevel Then
            sb.Append("LogLevel=" & Me._logLevel & vbCrLf)
        End If

        If Me._locationProj <> options.LocationProj Then
            sb.Append("LocationProj=" & Me._locationProj.ToString & vbCrLf)
        End If

        If Me._table <> options.Table Then
            sb.Append("Table=" & _table & vbCrLf)
        End If

        If Me._columnArea <> options.ColumnArea Then
            sb.Append("ColumnArea=" & _columnArea & vbCrLf)
        End If

        If Me._columnDistance <> options.ColumnDistance Then
            sb.Append("ColumnDistance=" & _columnDistance & vbCrLf)
        End If

        If Me._columnHeight <> options.ColumnHeight Then
            sb.Append("ColumnHeight=" & _columnHeight & vbCrLf)
        End If

        If Me._columnElevation <> options.ColumnElevation Then
            sb.Append("ColumnElevation=" & _columnElevation & vbCrLf)
        End If

        If Me._columnX <> options.ColumnX Then
            sb.Append("ColumnX=" & _columnX & vbCrLf)
        End If

        If Me._columnY <> options.ColumnY Then
            sb.Append("ColumnY=" & _columnY & vbCrLf)
        End If

        If Me._columnBearing <> options.ColumnBearing Then
            sb.Append("ColumnBearing=" & _columnBearing & vbCrLf)
        End If

        If Me._layoutType <> options.LayoutType Then
            sb.Append("LayoutType=" & Me._layoutType.ToString & vbCrLf)
        End If

        ' Doubles are compared exactly, so a splitter moved by any fraction counts as a change.
        ' The value is written with the en-US format so that it parses back.
        If Me._dualSplitContainer1 <> options.DualSplitContainer1 Then
            sb.Append("DualSplitContainer1=" & Me._dualSplitContainer1.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._triSplitContainer2 <> options.TriSplitContainer2 Then
            sb.Append("TriSplitContainer2=" & Me._triSplitContainer2.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._triSplitContainer4 <> options.TriSplitContainer4 Then
            sb.Append("TriSplitContainer4=" & Me._triSplitContainer4.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._tetraSplitContainer1 <> options.TetraSplitContainer1 Then
            sb.Append("TetraSplitContainer1=" & Me._tetraSplitContainer1.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._tetraSplitContainer3 <> options.TetraSplitContainer3 Then
            sb.Append("TetraSplitContainer3=" & Me._tetraSplitContainer3.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._tetraSplitContainer4 <> options.TetraSplitContainer4 Then
            sb.Append("TetraSplitContainer4=" & Me._tetraSplitContainer4.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._pentaSplitContainer1 <> options.PentaSplitContainer1 Then
            sb.Append("PentaSplitContainer1=" & Me._pentaSplitContainer1.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._pentaSplitContainer2 <> options.PentaSplitContainer2 Then
            sb.Append("PentaSplitContainer2=" & Me._pentaSplitContainer2.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._pentaSplitContainer3 <> options.PentaSplitContainer3 Then
            sb.Append("PentaSplitContainer3=" & Me._pentaSplitContainer3.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._pentaSplitContainer4 <> options.PentaSplitContainer4 Then
            sb.Append("PentaSplitContainer4=" & Me._pentaSplitContainer4.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        ' Both sides hold upper-case text when set through the setters or AsignValue, so a
        ' difference in case alone does not produce a change line.
        If Me._monoViewFrame3Mode <> options.MonoViewFrame3Mode Then
            sb.Append("MonoViewFrame3Mode=" & Me._monoViewFrame3Mode & vbCrLf)
        End If

        If Me._dualViewFrame1Mode <> options.DualViewFrame1Mode Then
            sb.Append("DualViewFrame1Mode=" & Me._dualViewFrame1Mode & vbCrLf)
        End If

        If Me._dualViewFrame3Mode <> options.DualViewFrame3Mode Then
            sb.Append("DualViewFrame3Mode=" & Me._dualViewFrame3Mode & vbCrLf)
        End If

        If Me._triViewFrame3Mode <> options.TriViewFrame3Mode Then
            sb.Append("TriViewFrame3Mode=" & Me._triViewFrame3Mode & vbCrLf)
        End If

        If Me._triViewFrame4Mode <> options.TriViewFrame4Mode Then
            sb.Append("TriViewFrame4Mode=" & Me._triViewFrame4Mode & vbCrLf)
        End If

        If Me._triViewFrame5Mode <> options.TriViewFrame5Mode Then
            sb.Append("TriViewFrame5Mode=" & Me._triViewFrame5Mode & vbCrLf)
        End If

        If Me._tetraViewFrame1Mode <> options.TetraViewFrame1Mode Then
            sb.Append("TetraViewFrame1Mode=" & Me._tetraViewFrame1Mode & vbCrLf)
        End If

        If Me._tetraViewFrame2Mode <> options.TetraViewFrame2Mode Then
            sb.Append("TetraViewFrame2Mode=" & Me._tetraViewFrame2Mode & vbCrLf)
        End If

        If Me._tetraViewFrame4Mode <> options.TetraViewFrame4Mode Then
            sb.Append("TetraViewFrame4Mode=" & Me._tetraViewFrame4Mode & vbCrLf)
        End If

        If Me._tetraViewFrame5Mode <> options.TetraViewFrame5Mode Then
            sb.Append("TetraViewFrame5Mode=" & Me._tetraViewFrame5Mode & vbCrLf)
        End If

        If Me._pentaViewFrame1Mode <> options.PentaViewFrame1Mode Then
            sb.Append("PentaViewFrame1Mode=" & Me._pentaViewFrame1Mode & vbCrLf)
        End If

        If Me._pentaViewFrame2Mode <> options.PentaViewFrame2Mode Then
            sb.Append("PentaViewFrame2Mode=" & Me._pentaViewFrame2Mode & vbCrLf)
        End If

        If Me._pentaViewFrame3Mode <> options.PentaViewFrame3Mode Then
            sb.Append("PentaViewFrame3Mode=" & Me._pentaViewFrame3Mode & vbCrLf)
        End If

        If Me._pentaViewFrame4Mode <> options.PentaViewFrame4Mode Then
            sb.Append("PentaViewFrame4Mode=" & Me._pentaViewFrame4Mode & vbCrLf)
        End If

        If Me._pentaViewFrame5Mode <> options.PentaViewFrame5Mode Then
            sb.Append("PentaViewFrame5Mode=" & Me._pentaViewFrame5Mode & vbCrLf)
        End If

        ' Zoom levels are compared exactly as Integers. If this object holds 18 and options holds
        ' 19, the line "MonoViewFrame3Zoom=18" is written.
        If Me._monoViewFrame3Zoom <> options.MonoViewFrame3Zoom Then
            sb.Append("MonoViewFrame3Zoom=" & Me._monoViewFrame3Zoom & vbCrLf)
        End If

        If Me._dualViewFrame1Zoom <> options.DualViewFrame1Zoom Then
            sb.Append("DualViewFrame1Zoom=" & Me._dualViewFrame1Zoom & vbCrLf)
        End If

        If Me._dualViewFrame3Zoom <> options.DualViewFrame3Zoom Then
            sb.Append("DualViewFrame3Zoom=" & Me._dualViewFrame3Zoom & vbCrLf)
        End If

        If Me._triViewFrame3Zoom <> options.TriViewFrame3Zoom Then
            sb.Append("TriViewFrame3Zoom=" & Me._triViewFrame3Zoom & vbCrLf)
        End If

        If Me._triViewFrame4Zoom <> options.TriViewFrame4Zoom Then
            sb.Append("TriViewFrame4Zoom=" & Me._triViewFrame4Zoom & vbCrLf)
        End If

        If Me._triViewFrame5Zoom <> options.TriViewFrame5Zoom Then
            sb.Append("TriViewFrame5Zoom=" & Me._triViewFrame5Zoom & vbCrLf)
        End If

        If Me._tetraViewFrame1Zoom <> options.TetraViewFrame1Zoom Then
            sb.Append("TetraViewFrame1Zoom=" & Me._tetraViewFrame1Zoom & vbCrLf)
        End If

        If Me._tetraViewFrame2Zoom <> options.TetraViewFrame2Zoom Then
            sb.Append("TetraViewFrame2Zoom=" & Me._tetraViewFrame2Zoom & vbCrLf)
        End If

        If Me._tetraViewFrame4Zoom <> options.TetraViewFrame4Zoom Then
            sb.Append("TetraViewFrame4Zoom=" & Me._tetraViewFrame4Zoom & vbCrLf)
        End If

        If Me._tetraViewFrame5Zoom <> options.TetraViewFrame5Zoom Then
            sb.Append("TetraViewFrame5Zoom=" & Me._tetraViewFrame5Zoom & vbCrLf)
        End If

        If Me._pentaViewFrame1Zoom <> options.PentaViewFrame1Zoom Then
            sb.Append("PentaViewFrame1Zoom=" & Me._pentaViewFrame1Zoom & vbCrLf)
        End If

        If Me._pentaViewFrame2Zoom <> options.PentaViewFrame2Zoom Then
            sb.Append("PentaViewFrame2Zoom=" & Me._pentaViewFrame2Zoom & vbCrLf)
        End If

        If Me._pentaViewFrame3Zoom <> options.PentaViewFrame3Zoom Then
            sb.Append("PentaViewFrame3Zoom=" & Me._pentaViewFrame3Zoom & vbCrLf)
        End If

        If Me._pentaViewFrame4Zoom <> options.PentaViewFrame4Zoom Then
            sb.Append("PentaViewFrame4Zoom=" & Me._pentaViewFrame4Zoom & vbCrLf)
        End If

        If Me._pentaViewFrame5Zoom <> options.PentaViewFrame5Zoom Then
            sb.Append("PentaViewFrame5Zoom=" & Me._pentaViewFrame5Zoom & vbCrLf)
        End If

        ' The last coordinate is compared exactly, like the splitters. A move from 0 to 0.001
        ' produces "LastX=0.001".
        If Me._lastX <> options.LastX Then
            sb.Append("LastX=" & Me._lastX.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._lastY <> options.LastY Then
            sb.Append("LastY=" & Me._lastY.ToString(Me._numberFormat_EnUS) & vbCrLf)
        End If

        If Me._overlays <> options.Overlays Then
            sb.Append("Overlays=" & Me._overlays & vbCrLf)
        End If

        If Me._cacheFolder <> options.CacheFolder Then
            sb.Append("CacheFolder=" & Me._cacheFolder & vbCrLf)
        End If

        If Me._synchronizeViews <> options.SynchronizeViews Then
            sb.Append("SynchronizeViews=" & Me._synchronizeViews & vbCrLf)
        End If

        If Me._centerViewAtMap <> options.CenterViewAtMap Then
            sb.Append("CenterViewAtMap=" & Me._centerViewAtMap & vbCrLf)
        End If

        If Me._centerMapAtView <> options.CenterMapAtView Then
            sb.Append("CenterMapAtView=" & Me._centerMapAtView & vbCrLf)
        End If

        If Me._year1 <> options.Year1 Then
            sb.Append("Year1=" & Me._year1 & vbCrLf)
        End If

        If Me._year2 <> options.Year2 Then
            sb.Append("Year2=" & Me._year2 & vbCrLf)
        End If

        If Me._year3 <> options.Year3 Then
            sb.Append("Year3=" & Me._year3 & vbCrLf)
        End If

        If Me._year4 <> options.Year4 Then
            sb.Append("Year4=" & Me._year4 & vbCrLf)
        End If

        If Me._year5 <> options.Year5 Then
            sb.Append("Year5=" & Me._year5 & vbCrLf)
        End If

        If Me._proxyNone <> options.ProxyNone Then
            sb.Append("ProxyNone=" & Me._proxyNone & vbCrLf)
        End If

        If Me._proxyAddress <> options.ProxyAddress Then
            sb.Append("ProxyAddress=" & Me._proxyAddress & vbCrLf)
        End If

        If Me._proxyUser <> options.ProxyUser Then
            sb.Append("ProxyUser=" & Me._proxyUser & vbCrLf)
        End If

        If Me._proxyPassword <> options.ProxyPassword Then
            sb.Append("ProxyPassword=" & Me._proxyPassword & vbCrLf)
        End If

        If Me._fastObliqueOverlay <> options.FastObliqueOverlay Then
            sb.Append("FastObliqueOverlay=" & Me._fastObliqueOverlay & vbCrLf)
        End If

        If Me._fastObliqueOverlayNumPoints <> options.FastObliqueOverlayNumPoints Then
            sb.Append("FastObliqueOverlayNumPoints=" & Me._fastObliqueOverlayNumPoints & vbCrLf)
        End If

        If Me._baseLayerPriority <> options.BaseLayerPriority Then
            sb.Append("BaseLayerPriority=" & Me._baseLayerPriority & vbCrLf)
        End If

        If Me._tileOverlays <> options.TileOverlays Then
            sb.Append("TileOverlays=" & Me._tileOverlays & vbCrLf)
        End If

        ' Only differing settings are appended, so two objects with identical values give an empty
        ' string, and OpenString on that string changes nothing.
        Return sb.ToString
    End Function

#Region "OPEN/SAVE SETTINGS"
    ''' <summary>
    ''' Reopens the settings file whose path is stored under "LastSettings". An empty value means no
    ''' path was stored. Any exception, including one from reading the setting, is swallowed, so the
    ''' call never fails and the current values stay.
    ''' </summary>
    Public Sub OpenLastFilename()
        Try
            ' The stored path is used as given. A relative path is resolved by the file calls in
            ' OpenFilename against the process's current directory.
            Dim sLastFile As String = UserSettings.ReadSetting("LastSettings")
            If sLastFile <> String.Empty Then
                ' OpenFilename swallows its own exceptions, so only ReadSetting can send one to
                ' the Catch below.
                Me.OpenFilename(sLastFile)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads a settings file line by line. A missing file is a silent no-op. Errors are caught
    ''' without reporting, and settings applied before the error stay applied, so the object can be
    ''' left partly loaded.
    ''' </summary>
    Public Sub OpenFilename(ByVal filename As String)
        Try
            ' File.Exists also returns False for a Nothing, empty or malformed path and for a file
            ' that cannot be accessed. All of these end here without a message.
            If Not IO.File.Exists(filename) Then
                Return
            End If

            ' File.OpenText reads the file as UTF-8 and still honours a byte-order mark. The Using
            ' block closes the reader even when AsignValue throws partway through the file.
            Using reader As StreamReader = File.OpenText(filename)
                Dim settingName As String
                Dim settingValue As String

                ' Unlike OpenString, ReadLine splits on CR, LF or CRLF, so a file with any of
                ' these line endings is read line by line.
                Dim line As String = reader.ReadLine
                While Not (line Is Nothing)
                    ' Lines without "=" are skipped, such as blank lines or section headers.
                    If line.Contains("=") Then
                        ' The line is split at the first "=" only, so values may themselves
                        ' contain "=". "LinkEPSGParams=+proj=merc +a=6378137" gives the name
                        ' "LinkEPSGParams" and the value "+proj=merc +a=6378137". A line starting
                        ' with "=" gives an empty name, which matches no case in AsignValue.
                        Dim index As Integer = line.IndexOf("="c)
                        ' The name keeps any surrounding spaces at this point. AsignValue trims
                        ' and upper-cases it, so " LinkEPSG =3785" still sets LinkEPSG to 3785.
                        settingName = line.Substring(0, index)
                        ' For "Name=" the value is an empty string. Text settings are cleared,
                        ' Boolean.TryParse settings become False, LastX and LastY become 0,
                        ' LogLevel becomes "None" and Overlays throws. Enum, view-mode and other
                        ' numeric settings keep their value.
                        settingValue = line.Substring(index + 1)
                        ' Lines are applied in file order, so when a name appears twice the value
                        ' on the later line wins.
                        AsignValue(settingName, settingValue)
                    End If
                    line = reader.ReadLine
                End While
                reader.Close()
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Applies settings from text in the form ToString and GetChanges produce. Lines must be
    ''' separated by CRLF. With bare LF separators the whole text is one line, so only its first
    ''' name is assigned and the rest of the text becomes that value. A Nothing argument throws
    ''' inside the Try and is ignored. An exception from AsignValue ends the loop, and lines applied
    ''' before it stay applied.
    ''' </summary>
    Public Sub OpenString(ByVal settingsString As String)
        Try
            Dim settingName As String
            Dim settingValue As String

            ' StringSplitOptions.None keeps empty entries, such as the one after the final CRLF.
            ' They contain no "=" and are skipped below.
            Dim lines As String() = settingsString.Split(New String() {vbCrLf}, StringSplitOptions.None)
            ' Lines are applied in order, as in OpenFilename, so a later duplicate name overrides
            ' an earlier one. A name that matches no case in AsignValue is passed over without
            ' error.
            For Each line As String In lines
                If line.Contains("=") Then
                    Dim index As Integer = line.IndexOf("="c)
                    settingName = line.Substring(0, index)
                    settingValue = line.Substring(index + 1)
                    AsignValue(settingName, settingValue)
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Loads each listed name from the stored user settings and applies it through AsignValue, so
    ''' stored values get the same checks as file lines. A name left out of this list is never read
    ''' back, even if a Save method writes it. There is no Try here, so an exception from AsignValue
    ''' or ReadSetting reaches the caller, including New.
    ''' </summary>
    Public Sub ReadUserSettings()
        Dim settingName As String
        Dim settingValue As String
        ' Each name must equal an AsignValue case label once upper-cased, and the name a Save
        ' method writes. Order matters only when a call throws, because names after the failing
        ' one are then not read. Overlays, whose CBool can throw, comes last.
        For Each settingName In {"MivolorServer", "UserToken", "MapDataMode", "FentafenLocalLibPath", "FentafenLicenseFilePath", "DistanceUnits", "ShowFootprint", "ShowExtension", "Language",
                                 "PrintDisplayProperties", "PrintDisplayVisibleExtent", "PrintDisplayResults", "PrintDisplayDate", "PrintDisplayDate", "LinkEPSG", "LinkEPSGName", "LinkEPSGParams",
                                 "LogLevel", "LocationProj", "Table", "ColumnArea", "ColumnDistance", "ColumnHeight", "ColumnElevation", "ColumnX", "ColumnY", "ColumnBearing",
                                 "LayoutType", "DualSplitContainer1", "TriSplitContainer2", "TriSplitContainer4", "TetraSplitContainer1", "TetraSplitContainer3", "TetraSplitContainer4",
                                 "PentaSplitContainer1", "PentaSplitContainer2", "PentaSplitContainer3", "PentaSplitContainer4",
                                 "MonoViewFrame3Mode", "DualViewFrame1Mode", "DualViewFrame3Mode", "TriViewFrame3Mode", "TriViewFrame4Mode", "TriViewFrame5Mode",
                                 "TetraViewFrame1Mode", "TetraViewFrame2Mode", "TetraViewFrame4Mode", "TetraViewFrame5Mode", "PentaViewFrame1Mode", "PentaViewFrame2Mode",
                                 "PentaViewFrame3Mode", "PentaViewFrame4Mode", "PentaViewFrame5Mode",
                                 "MonoViewFrame3Zoom", "DualViewFrame1Zoom", "DualViewFrame3Zoom", "TriViewFrame3Zoom", "TriViewFrame4Zoom", "TriViewFrame5Zoom",
                                 "TetraViewFrame1Zoom", "TetraViewFrame2Zoom", "TetraViewFrame4Zoom", "TetraViewFrame5Zoom", "PentaViewFrame1Zoom", "PentaViewFrame2Zoom",
                                 "PentaViewFrame3Zoom", "PentaViewFrame4Zoom", "PentaViewFrame5Zoom",
                                 "LastX", "LastY", "CacheFolder", "SynchronizeViews", "CenterViewAtMap", "CenterMapAtView",
                                 "Year1", "Year2", "Year3", "Year4", "Year5",
                                 "ProxyNone", "ProxyAddress", "ProxyUser", "ProxyPassword",
                                 "FastObliqueOverlay", "FastObliqueOverlayNumPoints", "BaseLayerPriority",
                                 "TileOverlays", "Overlays"}
            ' ReadSetting is called once per name, and nothing is cached here, so each new Options
            ' reads the store again.
            settingValue = UserSettings.ReadSetting(settingName)
            ' An empty stored string cannot be told apart from a missing one, so the field keeps
            ' its current value. A setting saved as empty is therefore not restored as empty.
            If settingValue <> String.Empty Then
                ' VB's <> treats Nothing as equal to an empty string. So a Nothing returned by
                ' ReadSetting is skipped as well and never reaches the Trim at the start of
                ' AsignValue.
                AsignValue(settingName, settingValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the general preferences. Language, layout type, splitter positions, view modes, zooms
    ''' and the last coordinate are not written here; each has its own Save method that callers must
    ''' call separately.
    ''' </summary>
    Public Sub SaveGeneralUserSettings()
        ' Each setting has its own SaveSetting call and there is no Try. If one call throws, the
        ' settings before it are already stored and the rest are not.
        UserSettings.SaveSetting("MivolorServer", _mivolorServer)
        UserSettings.SaveSetting("UserToken", _userToken)
        ' MapDataMode is stored as its number rather than its name. TryParseEnum reads either form
        ' back, because Enum.Parse accepts a numeric string. DistanceUnits and LocationProj are
        ' stored by name.
        UserSettings.SaveSetting("MapDataMode", CInt(_mapDataMode))
        ' Each path list is stored as a single PipeJoin text and rebuilt by PipeSplit in
        ' AsignValue when loaded.
        UserSettings.SaveSetting("FentafenLocalLibPath", _fentafenLocalLibPaths.PipeJoin)
        UserSettings.SaveSetting("FentafenLicenseFilePath", _fentafenLicenseFilePaths.PipeJoin)
        UserSettings.SaveSetting("DistanceUnits", _distanceUnits.ToString)
        ' Booleans are passed to SaveSetting as values and loaded back through Boolean.TryParse.
        ' The stored text therefore has to read "True" or "False", in any case, for the value to
        ' come back unchanged.
        UserSettings.SaveSetting("ShowFootprint", _showFootprint)
        UserSettings.SaveSetting("ShowExtension", _showExtension)
        UserSettings.SaveSetting("PrintDisplayProperties", _printDisplayProperties)
        UserSettings.SaveSetting("PrintDisplayVisibleExtent", _printDisplayVisibleExtent)
        UserSettings.SaveSetting("PrintDisplayResults", _printDisplayResults)
        UserSettings.SaveSetting("PrintDisplayDate", _printDisplayDate)
        ' LinkEPSG is read back with IsNumeric and CInt, so stored text that is not numeric leaves
        ' the current code in place.
        UserSettings.SaveSetting("LinkEPSG", _linkEPSG)
        UserSettings.SaveSetting("LinkEPSGName", _linkEPSGName)
        UserSettings.SaveSetting("LinkEPSGParams", _linkEPSGParams)
        ' Only five LogLevel spellings survive a reload. Any other text set through the property
        ' is saved as it is but loads as "None".
        UserSettings.SaveSetting("LogLevel", _logLevel)
        UserSettings.SaveSetting("LocationProj", _locationProj.ToString)

        ' The table and column names are stored even when they hold "<None>". That text loads back
        ' like any other name.
        UserSettings.SaveSetting("Table", _table)
        UserSettings.SaveSetting("ColumnArea", _columnArea)
        UserSettings.SaveSetting("ColumnDistance", _columnDistance)
        UserSettings.SaveSetting("ColumnHeight", _columnHeight)
        UserSettings.SaveSetting("ColumnElevation", _columnElevation)
        UserSettings.SaveSetting("ColumnX", _columnX)
        UserSettings.SaveSetting("ColumnY", _columnY)
        UserSettings.SaveSetting("ColumnBearing", _columnBearing)

        UserSettings.SaveSetting("SynchronizeViews", _synchronizeViews)
        UserSettings.SaveSetting("CenterViewAtMap", _centerViewAtMap)
        UserSettings.SaveSetting("CenterMapAtView", _centerMapAtView)
        UserSettings.SaveSetting("CacheFolder", _cacheFolder)

        UserSettings.SaveSetting("Year1", _year1)
        UserSettings.SaveSetting("Year2", _year2)
        UserSettings.SaveSetting("Year3", _year3)
        UserSettings.SaveSetting("Year4", _year4)
        UserSettings.SaveSetting("Year5", _year5)

        UserSettings.SaveSetting("ProxyNone", _proxyNone)
        UserSettings.SaveSetting("ProxyAddress", _proxyAddress)
        UserSettings.SaveSetting("ProxyUser", _proxyUser)
        UserSettings.SaveSetting("ProxyPassword", _proxyPassword)

        UserSettings.SaveSetting("FastObliqueOverlay", _fastObliqueOverlay)
        UserSettings.SaveSetting("FastObliqueOverlayNumPoints", _fastObliqueOverlayNumPoints)
        UserSettings.SaveSetting("BaseLayerPriority", _baseLayerPriority)
        UserSettings.SaveSetting("TileOverlays", _tileOverlays)
        ' On load, Overlays goes through CBool, and ReadUserSettings has no Try. A stored Overlays
        ' text that CBool rejects therefore makes New throw.
        UserSettings.SaveSetting("Overlays", _overlays)
    End Sub

    ''' <summary>
    ''' The language is saved apart from the general settings, but ReadUserSettings still loads
    ''' Language on every New.
    ''' </summary>
    Public Sub SaveLanguageSettings()
        UserSettings.SaveSetting("Language", _language.ToString)
    End Sub

    ''' <summary>
    ''' The layout type is saved on its own, and ReadUserSettings loads it with everything else.
    ''' </summary>
    Public Sub SaveLayoutSettings()
        UserSettings.SaveSetting("LayoutType", _layoutType.ToString)
    End Sub

    ''' <summary>
    ''' Splitter positions are written with the en-US format so AsignValue, which parses with the
    ''' same format, reads them back under any current culture.
    ''' </summary>
    Public Sub SaveSplitterDistances()
        UserSettings.SaveSetting("DualSplitContainer1", _dualSplitContainer1.ToString(_numberFormat_EnUS))
        UserSettings.SaveSetting("TriSplitContainer2", _triSplitContainer2.ToString(_numberFormat_EnUS))
        UserSettings.SaveSetting("TriSplitContainer4", _triSplitContainer4.ToString(_numberFormat_EnUS))
        UserSettings.SaveSetting("TetraSplitContainer1", _tetraSplitContainer1.ToString(_numberFormat_EnUS))
        UserSettings.SaveSetting("TetraSplitContainer3", _tetraSplitContainer3.ToString(_numberFormat_EnUS))
        UserSettings.SaveSetting("TetraSplitContainer4", _tetraSplitContainer4.ToString(_numberFormat_EnUS))
        ' With the five-pane defaults this stores "33" for the first two splitters and "50" for
        ' the last two.
        UserSettings.SaveSetting("PentaSplitContainer1", _pentaSplitContainer1.ToString(_numberFormat_EnUS))
        UserSettings.SaveSetting("PentaSplitContainer2", _pentaSplitContainer2.ToString(_numberFormat_EnUS))
        UserSettings.SaveSetting("PentaSplitContainer3", _pentaSplitContainer3.ToString(_numberFormat_EnUS))
        UserSettings.SaveSetting("PentaSplitContainer4", _pentaSplitContainer4.ToString(_numberFormat_EnUS))
    End Sub

    ''' <summary>
    ''' Modes are saved as held. A mode set through a property to a name AsignValue rejects, such as
    ''' "UP", is saved but ignored on reload, leaving the default such as "ORTHO".
    ''' </summary>
    Public Sub SaveModeSettings()
        UserSettings.SaveSetting("MonoViewFrame3Mode", _monoViewFrame3Mode)
        UserSettings.SaveSetting("DualViewFrame1Mode", _dualViewFrame1Mode)
        UserSettings.SaveSetting("DualViewFrame3Mode", _dualViewFrame3Mode)
        UserSettings.SaveSetting("TriViewFrame3Mode", _triViewFrame3Mode)
        UserSettings.SaveSetting("TriViewFrame4Mode", _triViewFrame4Mode)
        UserSettings.SaveSetting("TriViewFrame5Mode", _triViewFrame5Mode)
        UserSettings.SaveSetting("TetraViewFrame1Mode", _tetraViewFrame1Mode)
        UserSettings.SaveSetting("TetraViewFrame2Mode", _tetraViewFrame2Mode)
        UserSettings.SaveSetting("TetraViewFrame4Mode", _tetraViewFrame4Mode)
        UserSettings.SaveSetting("TetraViewFrame5Mode", _tetraViewFrame5Mode)
        UserSettings.SaveSetting("PentaViewFrame1Mode", _pentaViewFrame1Mode)
        UserSettings.SaveSetting("PentaViewFrame2Mode", _pentaViewFrame2Mode)
        UserSettings.SaveSetting("PentaViewFrame3Mode", _pentaViewFrame3Mode)
        UserSettings.SaveSetting("PentaViewFrame4Mode", _pentaViewFrame4Mode)
        UserSettings.SaveSetting("PentaViewFrame5Mode", _pentaViewFrame5Mode)
    End Sub

    ''' <summary>
    ''' Zoom levels are passed as Integers and read back through IsNumeric and CInt.
    ''' </summary>
    Public Sub SaveZoomSettings()
        UserSettings.SaveSetting("MonoViewFrame3Zoom", _monoViewFrame3Zoom)
        UserSettings.SaveSetting("DualViewFrame1Zoom", _dualViewFrame1Zoom)
        UserSettings.SaveSetting("DualViewFrame3Zoom", _dualViewFrame3Zoom)
        UserSettings.SaveSetting("TriViewFrame3Zoom", _triViewFrame3Zoom)
        UserSettings.SaveSetting("TriViewFrame4Zoom", _triViewFrame4Zoom)
        UserSettings.SaveSetting("TriViewFrame5Zoom", _triViewFrame5Zoom)
        UserSettings.SaveSetting("TetraViewFrame1Zoom", _tetraViewFrame1Zoom)
        UserSettings.SaveSetting("TetraViewFrame2Zoom", _tetraViewFrame2Zoom)
        UserSettings.SaveSetting("TetraViewFrame4Zoom", _tetraViewFrame4Zoom)
        UserSettings.SaveSetting("TetraViewFrame5Zoom", _tetraViewFrame5Zoom)
        UserSettings.SaveSetting("PentaViewFrame1Zoom", _pentaViewFrame1Zoom)
        UserSettings.SaveSetting("PentaViewFrame2Zoom", _pentaViewFrame2Zoom)
        UserSettings.SaveSetting("PentaViewFrame3Zoom", _pentaViewFrame3Zoom)
        UserSettings.SaveSetting("PentaViewFrame4Zoom", _pentaViewFrame4Zoom)
        UserSettings.SaveSetting("PentaViewFrame5Zoom", _pentaViewFrame5Zoom)
    End Sub

    ''' <summary>
    ''' On reload, a value that cannot be parsed becomes 0 rather than the previous coordinate.
    ''' </summary>
    Public Sub SaveLastCoord()
        ' The coordinate is written with the en-US format, so -3.5 is stored as "-3.5", the form
        ' AsignValue parses with the same format.
        UserSettings.SaveSetting("LastX", _lastX.ToString(_numberFormat_EnUS))
        UserSettings.SaveSetting("LastY", _lastY.ToString(_numberFormat_EnUS))
    End Sub

    ''' <summary>
    ''' Applies one name and value pair to its field. The name is trimmed and upper-cased, so "
    ''' lastx " matches "LASTX". The value is trimmed too, so leading or trailing spaces in any
    ''' value, including ProxyPassword and the paths, are dropped. Names matching no case are
    ''' ignored.
    ''' </summary>
    Private Sub AsignValue(ByVal SettingName As String, ByVal SettingValue As String)
        ' In this class, callers pass a value from Substring or a ReadSetting value that passed
        ' the empty check. So SettingValue is never Nothing here.
        SettingValue = SettingValue.Trim
        ' The upper-cased copy is used only by the view-mode cases, which store the upper-case
        ' form.
        Dim settingUpperValue As String = UCase(SettingValue)
        ' parsedValue holds the boxed enum from TryParseEnum, or Nothing when the text names no
        ' member.
        Dim parsedValue As Object

        Select Case SettingName.Trim.ToUpper 'HERE THE SETTINGS FROM THE INI FILE THAT ARE ASIGNED TO VARIABLES
            Case "MIVOLORSERVER"
                _mivolorServer = SettingValue
            Case "USERTOKEN"
                _userToken = SettingValue
            Case "MAPDATAMODE"
                ' TryParseEnum ignores case and returns Nothing when the text names no member; the
                ' field then keeps its value. The boxed enum passes through CInt and is then
                ' assigned to the enum field.
                parsedValue = TryParseEnum(GetType(DataMode), SettingValue)
                If Not parsedValue Is Nothing Then
                    _mapDataMode = CInt(parsedValue)
                End If
            Case "FENTAFENLOCALLIBPATH"
                ' PipeSplit builds a new list that replaces the field's instance. A list shared
                ' earlier through the property or CopyValues keeps its old contents and is no
                ' longer this object's list.
                _fentafenLocalLibPaths = SettingValue.PipeSplit
            Case "FENTAFENLICENSEFILEPATH"
                _fentafenLicenseFilePaths = SettingValue.PipeSplit
            Case "DISTANCEUNITS"
                parsedValue = TryParseEnum(GetType(DistanceUnits), SettingValue)
                If Not parsedValue Is Nothing Then
                    _distanceUnits = CInt(parsedValue)
                End If
            Case "SHOWFOOTPRINT"
                ' Boolean.TryParse sets its out argument to False when it fails. So text other
                ' than "True" or "False" (any case), such as "yes" or "1", turns this setting off
                ' instead of keeping its previous value. Every Boolean.TryParse case below behaves
                ' the same way.
                Boolean.TryParse(SettingValue, _showFootprint)
            Case "SHOWEXTENSION"
                Boolean.TryParse(SettingValue, _showExtension)
            Case "LANGUAGE"
                parsedValue = TryParseEnum(GetType(Language), SettingValue)
                If Not parsedValue Is Nothing Then
                    _language = CInt(parsedValue)
                End If
            Case "PRINTDISPLAYPROPERTIES"
                Boolean.TryParse(SettingValue, _printDisplayProperties)
            Case "PRINTDISPLAYVISIBLEEXTENT"
                Boolean.TryParse(SettingValue, _printDisplayVisibleExtent)
            Case "PRINTDISPLAYRESULTS"
                Boolean.TryParse(SettingValue, _printDisplayResults)
            Case "PRINTDISPLAYDATE"
                Boolean.TryParse(SettingValue, _printDisplayDate)
            Case "LINKEPSG"
                ' IsNumeric lets through text with a fraction, which CInt rounds to even: "3785.5"
                ' becomes 3786 and "3784.5" becomes 3784. A number outside the Integer range makes
                ' CInt throw. AsignValue has no handler, so the caller's Try, if any, decides what
                ' happens.
                If IsNumeric(SettingValue) Then
                    _linkEPSG = CInt(SettingValue)
                End If
            Case "LINKEPSGNAME"
                ' The EPSG name is taken as any trimmed text, with no link to the value LinkEPSG
                ' holds.
                _linkEPSGName = SettingValue
            Case "LINKEPSGPARAMS"
                _linkEPSGParams = SettingValue
            Case "LOGLEVEL"
                ' Only these five spellings are kept. Any other value, e.g. "Debug", is stored as
                ' "None".
                If SettingValue <> "None" AndAlso SettingValue <> "Full" AndAlso SettingValue <> "Information" AndAlso SettingValue <> "Warning" AndAlso SettingValue <> "Error" Then
                    SettingValue = "None"
                End If
                ' Trimming happens before the check, so " Warning " is kept as "Warning".
                _logLevel = SettingValue
            Case "LOCATIONPROJ"
                parsedValue = TryParseEnum(GetType(LocationMeasurementProjection), SettingValue)
                If Not parsedValue Is Nothing Then
                    _locationProj = CInt(parsedValue)
                End If

            Case "TABLE"
                _table = SettingValue
            Case "COLUMNAREA"
                _columnArea = SettingValue
            Case "COLUMNDISTANCE"
                _columnDistance = SettingValue
            Case "COLUMNHEIGHT"
                _columnHeight = SettingValue
            Case "COLUMNELEVATION"
                _columnElevation = SettingValue
            Case "COLUMNX"
                _columnX = SettingValue
            Case "COLUMNY"
                _columnY = SettingValue
            Case "COLUMNBEARING"
                _columnBearing = SettingValue

            Case "LAYOUTTYPE"
                parsedValue = TryParseEnum(GetType(Layout), SettingValue)
                If Not parsedValue Is Nothing Then
                    ' The layout is parsed like the other enums. A value that names no Layout
                    ' member keeps the current layout, which is Mono by default.
                    _layoutType = CInt(parsedValue)
                End If
            Case "DUALSPLITCONTAINER1"
                If IsNumeric(SettingValue) Then
                    ' IsNumeric is checked first. If Double.TryParse then fails with the en-US
                    ' format, it writes 0 into the field, so the splitter becomes 0 rather than
                    ' keeping its default. NumberStyles.Any also accepts thousands separators,
                    ' signs, currency symbols and exponents: "1,250.5" parses to 1250.5.
                    Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _dualSplitContainer1)
                End If
            Case "TRISPLITCONTAINER2"
                If IsNumeric(SettingValue) Then
                    ' Each splitter case repeats the DualSplitContainer1 rule: IsNumeric first,
                    ' then the en-US parse straight into the field.
                    Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _triSplitContainer2)
                End If
            Case "TRISPLITCONTAINER4"
                If IsNumeric(SettingValue) Then
                    Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _triSplitContainer4)
                End If
            Case "TETRASPLITCONTAINER1"
                If IsNumeric(SettingValue) Then
                    Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _tetraSplitContainer1)
                End If
            Case "TETRASPLITCONTAINER3"
                If IsNumeric(SettingValue) Then
                    Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _tetraSplitContainer3)
                End If
            Case "TETRASPLITCONTAINER4"
                If IsNumeric(SettingValue) Then
                    Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _tetraSplitContainer4)
                End If
            Case "PENTASPLITCONTAINER1"
                If IsNumeric(SettingValue) Then
                    Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _pentaSplitContainer1)
                End If
            Case "PENTASPLITCONTAINER2"
                If IsNumeric(SettingValue) Then
                    Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _pentaSplitContainer2)
                End If
            Case "PENTASPLITCONTAINER3"
                If IsNumeric(SettingValue) Then
                    Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _pentaSplitContainer3)
                End If
            Case "PENTASPLITCONTAINER4"
                If IsNumeric(SettingValue) Then
                    Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _pentaSplitContainer4)
                End If
            Case "MONOVIEWFRAME3MODE"
                ' Only these nine mode names are accepted, in any case. Anything else leaves the
                ' mode unchanged.
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _monoViewFrame3Mode = settingUpperValue
                End If
            Case "DUALVIEWFRAME1MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _dualViewFrame1Mode = settingUpperValue
                End If
            Case "DUALVIEWFRAME3MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _dualViewFrame3Mode = settingUpperValue
                End If
            Case "TRIVIEWFRAME3MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _triViewFrame3Mode = settingUpperValue
                End If
            Case "TRIVIEWFRAME4MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _triViewFrame4Mode = settingUpperValue
                End If
            Case "TRIVIEWFRAME5MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _triViewFrame5Mode = settingUpperValue
                End If
            Case "TETRAVIEWFRAME1MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _tetraViewFrame1Mode = settingUpperValue
                End If
            Case "TETRAVIEWFRAME2MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _tetraViewFrame2Mode = settingUpperValue
                End If
            Case "TETRAVIEWFRAME4MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _tetraViewFrame4Mode = settingUpperValue
                End If
            Case "TETRAVIEWFRAME5MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _tetraViewFrame5Mode = settingUpperValue
                End If
            Case "PENTAVIEWFRAME1MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _pentaViewFrame1Mode = settingUpperValue
                End If
            Case "PENTAVIEWFRAME2MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _pentaViewFrame2Mode = settingUpperValue
                End If
            Case "PENTAVIEWFRAME3MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _pentaViewFrame3Mode = settingUpperValue
                End If
            Case "PENTAVIEWFRAME4MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _pentaViewFrame4Mode = settingUpperValue
                End If
            Case "PENTAVIEWFRAME5MODE"
                If settingUpperValue = "ORTHO" Or settingUpperValue = "NORTH" Or settingUpperValue = "SOUTH" Or settingUpperValue = "WEST" Or settingUpperValue = "EAST" Or _
                            settingUpperValue = "NORTHORTHO" Or settingUpperValue = "SOUTHORTHO" Or settingUpperValue = "WESTORTHO" Or settingUpperValue = "EASTORTHO" Then
                    _pentaViewFrame5Mode = settingUpperValue
                End If
            Case "MONOVIEWFRAME3ZOOM"
                ' This uses the same CInt conversion as LinkEPSG: "18.5" becomes 18 and "19.5"
                ' becomes 20.
                If IsNumeric(SettingValue) Then
                    _monoViewFrame3Zoom = CInt(SettingValue)
                End If
            Case "DUALVIEWFRAME1ZOOM"
                If IsNumeric(SettingValue) Then
                    _dualViewFrame1Zoom = CInt(SettingValue)
                End If
            Case "DUALVIEWFRAME3ZOOM"
                If IsNumeric(SettingValue) Then
                    _dualViewFrame3Zoom = CInt(SettingValue)
                End If
            Case "TRIVIEWFRAME3ZOOM"
                If IsNumeric(SettingValue) Then
                    _triViewFrame3Zoom = CInt(SettingValue)
                End If
            Case "TRIVIEWFRAME4ZOOM"
                If IsNumeric(SettingValue) Then
                    _triViewFrame4Zoom = CInt(SettingValue)
                End If
            Case "TRIVIEWFRAME5ZOOM"
                If IsNumeric(SettingValue) Then
                    _triViewFrame5Zoom = CInt(SettingValue)
                End If
            Case "TETRAVIEWFRAME1ZOOM"
                If IsNumeric(SettingValue) Then
                    _tetraViewFrame1Zoom = CInt(SettingValue)
                End If
            Case "TETRAVIEWFRAME2ZOOM"
                If IsNumeric(SettingValue) Then
                    _tetraViewFrame2Zoom = CInt(SettingValue)
                End If
            Case "TETRAVIEWFRAME4ZOOM"
                If IsNumeric(SettingValue) Then
                    _tetraViewFrame4Zoom = CInt(SettingValue)
                End If
            Case "TETRAVIEWFRAME5ZOOM"
                If IsNumeric(SettingValue) Then
                    _tetraViewFrame5Zoom = CInt(SettingValue)
                End If
            Case "PENTAVIEWFRAME1ZOOM"
                If IsNumeric(SettingValue) Then
                    _pentaViewFrame1Zoom = CInt(SettingValue)
                End If
            Case "PENTAVIEWFRAME2ZOOM"
                If IsNumeric(SettingValue) Then
                    _pentaViewFrame2Zoom = CInt(SettingValue)
                End If
            Case "PENTAVIEWFRAME3ZOOM"
                If IsNumeric(SettingValue) Then
                    _pentaViewFrame3Zoom = CInt(SettingValue)
                End If
            Case "PENTAVIEWFRAME4ZOOM"
                If IsNumeric(SettingValue) Then
                    _pentaViewFrame4Zoom = CInt(SettingValue)
                End If
            Case "PENTAVIEWFRAME5ZOOM"
                If IsNumeric(SettingValue) Then
                    _pentaViewFrame5Zoom = CInt(SettingValue)
                End If
            Case "LASTX"
                If IsNumeric(SettingValue) Then
                    ' Both non-numeric text and a failed en-US parse leave 0 here, not the
                    ' previous coordinate.
                    If Not Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _lastX) Then
                        _lastX = 0
                    End If
                Else
                    ' Text such as "abc" sets the coordinate to 0, whereas the zoom and splitter
                    ' cases keep their value for such text.
                    _lastX = 0
                End If
            Case "LASTY"
                If IsNumeric(SettingValue) Then
                    If Not Double.TryParse(SettingValue, Globalization.NumberStyles.Any, _numberFormat_EnUS, _lastY) Then
                        _lastY = 0
                    End If
                Else
                    _lastY = 0
                End If
            Case "OVERLAYS"
                ' CBool throws InvalidCastException for text that is neither a Boolean word nor a
                ' number, e.g. "yes". Unlike the Boolean.TryParse cases, an empty value also
                ' throws here. Numbers are accepted: 0 gives False and any other number gives
                ' True.
                _overlays = CBool(SettingValue)
            Case "CACHEFOLDER"
                _cacheFolder = SettingValue
            Case "SYNCHRONIZEVIEWS"
                Boolean.TryParse(SettingValue, _synchronizeViews)
            Case "CENTERVIEWATMAP"
                Boolean.TryParse(SettingValue, _centerViewAtMap)
            Case "CENTERMAPATVIEW"
                Boolean.TryParse(SettingValue, _centerMapAtView)
            Case "YEAR1"
                _year1 = SettingValue
            Case "YEAR2"
                _year2 = SettingValue
            Case "YEAR3"
                _year3 = SettingValue
            Case "YEAR4"
                _year4 = SettingValue
            Case "YEAR5"
                _year5 = SettingValue
            Case "PROXYNONE"
                ' ProxyNone follows the Boolean.TryParse rule. An unreadable value loads as False,
                ' even though the default is True.
                Boolean.TryParse(SettingValue, _proxyNone)
            Case "PROXYADDRESS"
                _proxyAddress = SettingValue
            Case "PROXYUSER"
                _proxyUser = SettingValue
            Case "PROXYPASSWORD"
                _proxyPassword = SettingValue

            Case "FASTOBLIQUEOVERLAY"
                Boolean.TryParse(SettingValue, _fastObliqueOverlay)
            Case "FASTOBLIQUEOVERLAYNUMPOINTS"
                If IsNumeric(SettingValue) Then
                    ' Zero and negative counts pass this check unchanged.
                    _fastObliqueOverlayNumPoints = CInt(SettingValue)
                End If

            Case "BASELAYERPRIORITY"
                _baseLayerPriority = SettingValue
            Case "TILEOVERLAYS"
                ' Tile overlays are taken as one trimmed text, the same way as BaseLayerPriority.
                _tileOverlays = SettingValue
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Returns the enum member named by value, ignoring case. Returns Nothing when Enum.Parse
    ''' throws, i.e. for Nothing, empty or unknown text. Numeric text is accepted even when no
    ''' member has that number, because Enum.Parse does not check that it is defined.
    ''' </summary>
    Private Function TryParseEnum(ByVal enumType As Type, ByVal value As String) As Object
        Try
            ' Enum.Parse also trims surrounding spaces and accepts a comma-separated list of
            ' names, whose values it combines with a bitwise OR.
            Return [Enum].Parse(enumType, value, True)
        Catch ex As Exception
            ' Every exception maps to Nothing, so callers cannot tell empty text from an unknown
            ' name. In both cases the field keeps its value.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies every setting from opt into this object through opt's properties. opt must not be
    ''' Nothing. Mode strings are copied as opt holds them, without upper-casing them again.
    ''' </summary>
    Public Sub CopyValues(ByVal opt As Options)
        ' Values are assigned straight to the fields, so the checks in AsignValue and the
        ' upper-casing in the mode setters are skipped. Nothing is written to user settings; a
        ' Save method has to be called for that.
        _mivolorServer = opt.MivolorServer
        _userToken = opt.UserToken

        _mapDataMode = opt.MapDataMode
        ' The two path lists are not cloned. After the call both objects hold the same List
        ' instances, so adding or removing a path through either object changes the other.
        _fentafenLocalLibPaths = opt.FentafenLocalLibPaths
        _fentafenLicenseFilePaths = opt.FentafenLicenseFilePaths
        _distanceUnits = opt.DistanceUnits
        _showFootprint = opt.ShowFootprint
        _showExtension = opt.ShowExtension
        _language = opt.Language
        _printDisplayProperties = opt.PrintDisplayProperties
        _printDisplayVisibleExtent = opt.PrintDisplayVisibleExtent
        _printDisplayResults = opt.PrintDisplayResults
        _printDisplayDate = opt.PrintDisplayDate
        ' The three EPSG values are copied one after another. After the call they match opt's
        ' values together, whatever those are.
        _linkEPSG = opt.LinkEPSG
        _linkEPSGName = opt.LinkEPSGName
        _linkEPSGParams = opt.LinkEPSGParams
        ' LogLevel is copied as held, including a spelling that AsignValue would have turned into
        ' "None".
        _logLevel = opt.LogLevel
        _locationProj = opt.LocationProj

        ' The layout is copied before the splitter positions and modes. Each copy is a plain field
        ' assignment, so this order has no effect.
        _layoutType = opt.LayoutType
        _table = opt.Table
        _columnArea = opt.ColumnArea
        _columnBearing = opt.ColumnBearing
        _columnDistance = opt.ColumnDistance
        _columnElevation = opt.ColumnElevation
        _columnHeight = opt.ColumnHeight
        _columnX = opt.ColumnX
        _columnY = opt.ColumnY

        _dualSplitContainer1 = opt.DualSplitContainer1
        _triSplitContainer2 = opt.TriSplitContainer2
        _triSplitContainer4 = opt.TriSplitContainer4
        _tetraSplitContainer1 = opt.TetraSplitContainer1
        _tetraSplitContainer3 = opt.TetraSplitContainer3
        _tetraSplitContainer4 = opt.TetraSplitContainer4
        _pentaSplitContainer1 = opt.PentaSplitContainer1
        _pentaSplitContainer2 = opt.PentaSplitContainer2
        _pentaSplitContainer3 = opt.PentaSplitContainer3
        _pentaSplitContainer4 = opt.PentaSplitContainer4
        _monoViewFrame3Mode = opt.MonoViewFrame3Mode
        _dualViewFrame1Mode = opt.DualViewFrame1Mode
        _dualViewFrame3Mode = opt.DualViewFrame3Mode
        _triViewFrame3Mode = opt.TriViewFrame3Mode
        _triViewFrame4Mode = opt.TriViewFrame4Mode
        _triViewFrame5Mode = opt.TriViewFrame5Mode
        _tetraViewFrame1Mode = opt.TetraViewFrame1Mode
        _tetraViewFrame2Mode = opt.TetraViewFrame2Mode
        _tetraViewFrame4Mode = opt.TetraViewFrame4Mode
        _tetraViewFrame5Mode = opt.TetraViewFrame5Mode
        _pentaViewFrame1Mode = opt.PentaViewFrame1Mode
        _pentaViewFrame2Mode = opt.PentaViewFrame2Mode
        _pentaViewFrame3Mode = opt.PentaViewFrame3Mode
        _pentaViewFrame4Mode = opt.PentaViewFrame4Mode
        _pentaViewFrame5Mode = opt.PentaViewFrame5Mode

        _monoViewFrame3Zoom = opt.MonoViewFrame3Zoom
        _dualViewFrame1Zoom = opt.DualViewFrame1Zoom
        _dualViewFrame3Zoom = opt.DualViewFrame3Zoom
        _triViewFrame3Zoom = opt.TriViewFrame3Zoom
        _triViewFrame4Zoom = opt.TriViewFrame4Zoom
        _triViewFrame5Zoom = opt.TriViewFrame5Zoom
        _tetraViewFrame1Zoom = opt.TetraViewFrame1Zoom
        _tetraViewFrame2Zoom = opt.TetraViewFrame2Zoom
        _tetraViewFrame4Zoom = opt.TetraViewFrame4Zoom
        _tetraViewFrame5Zoom = opt.TetraViewFrame5Zoom
        _pentaViewFrame1Zoom = opt.PentaViewFrame1Zoom
        _pentaViewFrame2Zoom = opt.PentaViewFrame2Zoom
        _pentaViewFrame3Zoom = opt.PentaViewFrame3Zoom
        _pentaViewFrame4Zoom = opt.PentaViewFrame4Zoom
        _pentaViewFrame5Zoom = opt.PentaViewFrame5Zoom
        ' The last coordinate is copied as well. Copying back from an instance taken earlier
        ' restores that earlier position.
        _lastX = opt.LastX
        _lastY = opt.LastY
        _overlays = opt.Overlays
        _cacheFolder = opt.CacheFolder
        _synchronizeViews = opt.SynchronizeViews
        _centerViewAtMap = opt.CenterViewAtMap
        _centerMapAtView = opt.CenterMapAtView
        _year1 = opt.Year1
        _year2 = opt.Year2
        _year3 = opt.Year3
        _year4 = opt.Year4
        _year5 = opt.Year5

        _proxyNone = opt.ProxyNone
        _proxyAddress = opt.ProxyAddress
        _proxyUser = opt.ProxyUser
        _proxyPassword = opt.ProxyPassword
        _fastObliqueOverlay = opt.FastObliqueOverlay
        _fastObliqueOverlayNumPoints = opt.FastObliqueOverlayNumPoints
        _baseLayerPriority = opt.BaseLayerPriority
        _tileOverlays = opt.TileOverlays
    End Sub
End Class
