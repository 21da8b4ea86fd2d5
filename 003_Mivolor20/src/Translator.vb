' Holds the application's user-interface texts as shared string fields that start out in English
' and are replaced by translations read from the Windows registry when a language is assigned.
' Assigning the Language property stores the new value and then refills each field that has a
' registry value name, each one through the two-argument GetTranslation. That overload returns the
' English default straight away for Language.en. For any other language it asks the one-argument
' overload, which opens the local-machine subkey named after the language and reads one value. An
' absent subkey or value, an empty value or any exception comes back as an empty string, which
' becomes the English default, so a text falls back to English instead of going empty. Other code
' reads the fields directly, so Language has to be set before the texts are read.
Imports Microsoft.Win32

''' <summary>
''' Has only shared members, so there is one current language and one set of texts for the whole
''' process, and changing Language in one place changes what every later reader of these fields
''' sees. Text already copied out of a field keeps its old value until the field is read again.
''' </summary>
Class Translator

    ''' <summary>
    ''' Registry path under the local machine hive, ending in a backslash so the language name can
    ''' be appended directly as the last subkey. For Language.en the full path would be
    ''' Software\Fentafen\Mivolor 2.0\en, though English texts are never read from there.
    ''' </summary>
    Private Const keyPath As String = "Software\Fentafen\Mivolor 2.0\"

    ''' <summary>
    ''' Backing store for Language. Until the property is first assigned, it holds the enum's zero
    ''' value, whichever member that is. The fields below still hold their English initialisers at
    ''' that point, because only the setter reloads them from the registry.
    ''' </summary>
    Private Shared _language As Language

    ''' <summary>
    ''' Top-level menu texts. HelpMenu is only a question mark, and the readable word is kept apart
    ''' in HelpMenuTooltip. Both are reloaded from registry values with the same names as the
    ''' fields.
    ''' </summary>
    Public Shared FileMenu As String = "File"
    Public Shared SettingsMenu As String = "Settings"
    Public Shared HelpMenu As String = "?"
    Public Shared HelpMenuTooltip As String = "Help"

    ''' <summary>
    ''' A stored translation replaces the whole text, so if the ellipsis that marks a command
    ''' opening a further step is wanted, the translation must carry its own.
    ''' </summary>
    Public Shared ExportButtonText As String = "Export image..."

    ''' <summary>
    ''' Opposite texts for starting and stopping the saving of measurements. Both are reloaded in
    ''' the same setter run from the same language subkey, though either one can fall back to
    ''' English on its own if its value is missing.
    ''' </summary>
    Public Shared SaveButtonText As String = "Start saving measurements"
    Public Shared NotSaveButtonText As String = "Stop saving measurements"

    ''' <summary>
    ''' Has the same English text as CoordinateFormCaption but is read from its own registry value,
    ''' XYButtonTooltip, so the two can be translated differently.
    ''' </summary>
    Public Shared XYButtonTooltip As String = "Go to coordinate"

    ''' <summary>
    ''' Texts for the settings, language, website, feedback and About commands. Each is reloaded
    ''' from a registry value spelled exactly like the field.
    ''' </summary>
    Public Shared SettingsButtonText As String = "Open settings dialog..."
    Public Shared LanguageButtonText As String = "Language"

    Public Shared FentafenWebsiteButtonText As String = "Fentafen website..."
    Public Shared SendFeedbackButtonText As String = "Send feedback..."
    Public Shared AboutButtonText As String = "Open About dialog..."

    ''' <summary>
    ''' Printing command texts. As in the group above, their registry value names equal the field
    ''' names.
    ''' </summary>
    Public Shared PrintButtonText As String = "Print..."
    Public Shared PrintPreviewButtonText As String = "Print preview..."
    Public Shared PageSetupButtonText As String = "Page setup..."

    ''' <summary>
    ''' Shares its English text with OptionsFormchkOverlays. The setter reads this one from
    ''' LayerManagerButtonTooltip and the other from OptionsForm.chkOverlays, so translating one
    ''' does not translate the other.
    ''' </summary>
    Public Shared LayerManagerButtonTooltip As String = "Overlay vector layers over FentafenMIVOLOR imagery"
    Public Shared ZoomInButtonTooltip As String = "Zoom in"
    Public Shared ZoomOutButtonTooltip As String = "Zoom  out"

    ''' <summary>
    ''' Tooltips for the six measuring tools. Their registry value names match the field names, and
    ''' each falls back to its English text on its own when its value is missing.
    ''' </summary>
    Public Shared LocationButtonTooltip As String = "Location tool"
    Public Shared DistanceButtonTooltip As String = "Distance tool"
    Public Shared BearingButtonTooltip As String = "Bearing tool"
    Public Shared AreaButtonTooltip As String = "Area tool"
    Public Shared HeightButtonTooltip As String = "Height tool"
    Public Shared ElevationButtonTooltip As String = "Elevation tool"

    ''' <summary>
    ''' The field name and the registry value name differ here: the setter fills RubberButtonTooltip
    ''' from a value named ClearButtonTooltip. A translation stored under RubberButtonTooltip is
    ''' never read.
    ''' </summary>
    Public Shared RubberButtonTooltip As String = "Clear map"

    ''' <summary>
    ''' Each text names a view as seen from one side toward the opposite side, so the South button's
    ''' text reads from south to north. A translation replaces the whole sentence and has to keep
    ''' that direction.
    ''' </summary>
    Public Shared SouthButtonTooltip As String = "View from south to north"
    Public Shared NorthButtonTooltip As String = "View from north to south"
    Public Shared WestButtonTooltip As String = "View from west to east"
    Public Shared EastButtonTooltip As String = "View from east to west"
    Public Shared OrthoButtonTooltip As String = "Ortho view"

    ''' <summary>
    ''' The properties, reload and region-export texts are each read from a value named exactly like
    ''' its field.
    ''' </summary>
    Public Shared PropertiesTooltip As String = "Image properties"

    Public Shared ReloadButtonTooltip As String = "Reload overlays"

    Public Shared ExportRegionButtonText As String = "Export image region"

    ''' <summary>
    ''' Its registry value name is CoordinateForm1, with no dot. The coordinate dialog's control
    ''' texts further down use dotted names such as CoordinateForm.Caption instead.
    ''' </summary>
    Public Shared CoordinateForm1 As String = "Numeric value required"

    ''' <summary>
    ''' Labels for the image properties listing. Each ends with a colon and a space so a value can
    ''' follow it directly. A stored translation replaces the whole label, so it has to include that
    ''' trailing space itself or the value runs into the colon.
    ''' </summary>
    Public Shared ImageProperties1 As String = "Filename: "
    Public Shared ImageProperties2 As String = "Per Pixel Resolution: "
    Public Shared ImageProperties3 As String = "Image Size: "

    Public Shared ImageProperties4 As String = "Upper Left Shot Corner: "
    Public Shared ImageProperties5 As String = "Upper Right Shot Corner: "
    Public Shared ImageProperties6 As String = "Lower Right Shot Corner: "
    Public Shared ImageProperties7 As String = "Lower Left Shot Corner: "

    ''' <summary>
    ''' The angle, orientation and shot-time labels follow the same colon-and-space rule as the
    ''' labels above.
    ''' </summary>
    Public Shared ImageProperties8 As String = "Image Angle: "
    Public Shared ImageProperties9 As String = "Image Orientation: "
    Public Shared ImageProperties10 As String = "Image Shot Date & Time: "
    ''' <summary>
    ''' Orientation words. These five are the only text fields that the Language setter does not
    ''' reassign, so they keep their English text whatever language is chosen, and no registry value
    ''' is read for them.
    ''' </summary>
    Public Shared ImagePropertiesE As String = "East"
    Public Shared ImagePropertiesN As String = "North"
    Public Shared ImagePropertiesO As String = "Ortho"
    Public Shared ImagePropertiesS As String = "South"
    Public Shared ImagePropertiesW As String = "West"

    ''' <summary>
    ''' Labels for the polygon listings, with the same trailing colon and space as the other
    ''' property labels.
    ''' </summary>
    Public Shared ImageProperties11 As String = "Bounding Polygon: "
    Public Shared ImageProperties12 As String = "Outer Image Bounding Polygon: "
    Public Shared ImageProperties13 As String = "Inner Shot Bounding Polygon: "
    Public Shared ImageProperties14 As String = "Full extent polygon: "
    Public Shared ImageProperties15 As String = "Visible extent polygon: "

    ''' <summary>
    ''' Result patterns with numbered placeholders. A stored translation replaces the whole pattern,
    ''' so it should use the same placeholder numbers as the English one. MainFormString12, for
    ''' example, has four placeholders, {0} to {3}, where the area, bearing and others have one or
    ''' two.
    ''' </summary>
    Public Shared MainFormString7 As String = "Area = {0} {1}"
    Public Shared MainFormString8 As String = "Bearing = {0} degrees"
    Public Shared MainFormString9 As String = "Distance = {0} {1}"
    Public Shared MainFormString10 As String = "Elevation = {0} {1}"
    Public Shared MainFormString11 As String = "Height = {0} {1}"
    Public Shared MainFormString12 As String = "Lon = {0} º; Lat = {1} º ({2}){3}"
    ''' <summary>
    ''' File dialog filters in description|pattern form. The JPEG one splits at its pipes into four
    ''' parts, giving two choices: JPEG files and all files. A translation may change the
    ''' descriptions but must keep the pipes and the patterns, or the filter no longer splits into
    ''' pairs.
    ''' </summary>
    Public Shared MainFormString13 As String = "Image file JPEG (*.jpg)|*.jpg|All files (*.*)|*.*"
    Public Shared MainFormString14 As String = "Image file BMP (*.bmp)|*.bmp|All files (*.*)|*.*"
    Public Shared MainFormString15 As String = "Image file TIF (*.tif)|*.tif|All files (*.*)|*.*"
    Public Shared MainFormString16 As String = "Image file JPEG2000 (*.jp2, j2k)|*.jp2;*.j2k|All files (*.*)|*.*"
    Public Shared MainFormString17 As String = "Walked distance = {0} {1}"

    ''' <summary>
    ''' Warning texts grouped with the main form strings. Their registry value names match the field
    ''' names.
    ''' </summary>
    Public Shared MainFormString18 As String = "Drag only one file"
    Public Shared MainFormString19 As String = "No warehouses selected"
    Public Shared MainFormString20 As String = "No license file selected or invalid"
    ''' <summary>
    ''' Filled from the value LayerManagerForm.Caption, with a dot, not from a value named like the
    ''' field.
    ''' </summary>
    Public Shared LayerManagerFormCaption As String = "Layer manager"

    ''' <summary>
    ''' Settings dialog messages. OptionsForm7 is a filter with a single description-and-pattern
    ''' pair, two parts split by one pipe, and OptionsForm8 is a prompt ending in a colon.
    ''' </summary>
    Public Shared OptionsForm4 As String = "EPSG file not found on installation"
    Public Shared OptionsForm7 As String = "Settings files (*.txt)|*.txt"
    Public Shared OptionsForm8 As String = "Select folder for logs:"

    ''' <summary>
    ''' Error texts for projection setup, listed in text order of their names, so ProjectorError10
    ''' follows ProjectorError1 and ProjectorError2 follows ProjectorError19. They quote parameter
    ''' names such as lat_1, lat_ts and lsat literally.
    ''' </summary>
    Public Shared ProjectorError1 As String = "no arguments in initialization list"
    Public Shared ProjectorError10 As String = "reciprocal flattening (1/f) = 0"
    Public Shared ProjectorError11 As String = "|radius reference latitude| > 90"
    Public Shared ProjectorError12 As String = "squared eccentricity < 0"
    Public Shared ProjectorError13 As String = "major axis or radius = 0 or not given"
    Public Shared ProjectorError14 As String = "latitude or longitude exceeded limits"
    Public Shared ProjectorError15 As String = "invalid x or y"
    Public Shared ProjectorError16 As String = "improperly formed DMS value"
    Public Shared ProjectorError17 As String = "non-convergent inverse meridinal dist"
    Public Shared ProjectorError18 As String = "non-convergent inverse phi2"
    Public Shared ProjectorError19 As String = "acos/asin: |arg| >1.+1e-14"
    Public Shared ProjectorError2 As String = "no options found in 'init' file"
    Public Shared ProjectorError20 As String = "tolerance condition error"
    Public Shared ProjectorError21 As String = "conic lat_1 = -lat_2"
    Public Shared ProjectorError22 As String = "lat_1 >= 90"
    Public Shared ProjectorError23 As String = "lat_1 = 0"
    Public Shared ProjectorError24 As String = "lat_ts >= 90"
    Public Shared ProjectorError25 As String = "no distance between control points"
    Public Shared ProjectorError26 As String = "projection not selected to be rotated"
    Public Shared ProjectorError27 As String = "W <= 0 or M <= 0"
    Public Shared ProjectorError28 As String = "lsat not in 1-5 range"
    Public Shared ProjectorError29 As String = "path not in range"
    Public Shared ProjectorError3 As String = "no colon in init= string"
    Public Shared ProjectorError30 As String = "h <= 0"
    Public Shared ProjectorError31 As String = "k <= 0"
    Public Shared ProjectorError32 As String = "lat_0 = 0 or 90 or alpha = 90"
    Public Shared ProjectorError33 As String = "lat_1=lat_2 or lat_1=0 or lat_2=90"
    Public Shared ProjectorError34 As String = "elliptical usage required"
    Public Shared ProjectorError35 As String = "invalid UTM zone number"
    Public Shared ProjectorError36 As String = "arg(s) out of range for Tcheby eval"
    Public Shared ProjectorError37 As String = "failed to find projection to be rotated"
    Public Shared ProjectorError38 As String = "failed to load NAD27-83 correction file"
    Public Shared ProjectorError39 As String = "both n & m must be spec'd and > 0"
    Public Shared ProjectorError4 As String = "projection not named"
    Public Shared ProjectorError40 As String = "n <= 0, n > 1 or not specified"
    Public Shared ProjectorError41 As String = "lat_1 or lat_2 not specified"
    Public Shared ProjectorError42 As String = "|lat_1| == |lat_2|"
    Public Shared ProjectorError43 As String = "lat_0 is pi/2 from mean lat"
    Public Shared ProjectorError44 As String = "unparseable coordinate system definition"
    Public Shared ProjectorError5 As String = "unknown projection id"
    Public Shared ProjectorError6 As String = "effective eccentricity = 1."
    Public Shared ProjectorError7 As String = "unknown unit conversion id"
    Public Shared ProjectorError8 As String = "invalid boolean param argument"
    Public Shared ProjectorError9 As String = "unknown elliptical parameter name"


    ''' <summary>
    ''' Settings dialog captions. Their registry value names put a dot between form and control, so
    ''' OptionsFormcmdOK is read from OptionsForm.cmdOK, and a value stored under the field's own
    ''' name is not read.
    ''' </summary>
    Public Shared OptionsFormcmdCancel As String = "Cancel"
    Public Shared OptionsFormcmdOK As String = "OK"
    Public Shared OptionsFormcmdOpen As String = "Open..."
    Public Shared OptionsFormcmdSave As String = "Save..."
    Public Shared OptionsFormlabel1 As String = "User Token:"
    Public Shared OptionsFormlabel2 As String = "FentafenMIVOLOR server:"
    Public Shared OptionsFormtabPageGeneral As String = "General"
    Public Shared OptionsFormrdoLocationOther As String = "in selected map projection"
    Public Shared OptionsFormrdoLocationWGS84 As String = "in Spherical Mercator projection"
    Public Shared OptionsFormgroupBox2 As String = "Save location measurements"
    Public Shared OptionsFormbtnSelectProj As String = "Select..."
    Public Shared OptionsFormlabel6 As String = "Projection in the map of the linked application:"
    Public Shared OptionsFormchkExtension As String = "Display image total extent on linked mapping application"
    Public Shared OptionsFormchkFootprint As String = "Display image visible extent on linked mapping application"
    Public Shared OptionsFormtabPageLayout As String = "Layout"
    Public Shared OptionsFormtabPageLinking As String = "Linking"
    Public Shared OptionsFormtabPagePrinting As String = "Printing"
    Public Shared OptionsFormtabPageSaving As String = "Saving"
    Public Shared OptionsFormlabel5 As String = "Log level:"
    Public Shared OptionsFormlabel9 As String = "Select interface language:"
    Public Shared OptionsFormgroupBox1 As String = "Units"
    Public Shared OptionsFormrdoFeet As String = "Feet"
    Public Shared OptionsFormrdoMeters As String = "Meters"
    Public Shared OptionsFormchkPrintDisplayDate As String = "Display Shot Date"
    Public Shared OptionsFormchkPrintDisplayResults As String = "Display Measurement Tool Results"
    Public Shared OptionsFormchkPrintDisplayFilename As String = "Display Image File Name"
    Public Shared OptionsFormchkPrintDisplayProperties As String = "Display Image Properties"
    Public Shared OptionsFormchkPrintDisplayVisibleExtent As String = "Display the visible extension of the image"
    Public Shared OptionsFormCaption As String = "Settings"
    Public Shared OptionsFormlabel12 As String = "Options for saving measurements:"
    Public Shared OptionsFormlabel13 As String = "Table:"
    Public Shared OptionsFormlabel14 As String = "Column for areas:"
    Public Shared OptionsFormlabel15 As String = "Column for distances:"
    Public Shared OptionsFormlabel16 As String = "Column for heights:"
    Public Shared OptionsFormlabel17 As String = "Column for elevations:"
    Public Shared OptionsFormlabel18 As String = "Column for X coords:"
    Public Shared OptionsFormlabel19 As String = "Column for Y coords:"
    Public Shared OptionsFormlabel20 As String = "Column for bearings:"
    ''' <summary>
    ''' Caption above the view layout choices that follow, which run from a single view to multiple
    ''' windows.
    ''' </summary>
    Public Shared OptionsFormlabel26 As String = "Layout of the views and year for the images:"
    Public Shared OptionsFormrdoMono As String = "Single view"
    Public Shared OptionsFormrdoDual As String = "Dual view"
    Public Shared OptionsFormrdoTri As String = "Three views"
    Public Shared OptionsFormrdoTetra As String = "Four views"
    Public Shared OptionsFormrdoPenta As String = "Penta view"
    Public Shared OptionsFormrdoMulti As String = "Multiple windows"
    Public Shared OptionsFormchkOverlays As String = "Overlay vector layers over FentafenMIVOLOR imagery"
    Public Shared OptionsFormlblCacheFolder As String = "Cache folder to store temporary images:"
    Public Shared OptionsFormchkSynchronizeViews As String = "Synchronize all views"
    Public Shared OptionsFormchkCenterViewAtMap As String = "Center main view at linked map center"
    Public Shared OptionsFormchkCenterMapAtView As String = "Center linked map at main view center"
    Public Shared OptionsFormlabel4 As String = "Main view"
    Public Shared OptionsFormbtnProxySettings As String = "Proxy settings..."
    Public Shared OptionsFormbtnDeleteCache As String = "Delete cache"
    ''' <summary>
    ''' The interpolation option and the label for its point count, read from
    ''' OptionsForm.chkFastObliqueOverlay and OptionsForm.lblFastObliqueOverlayNumPoints.
    ''' </summary>
    Public Shared OptionsFormchkFastObliqueOverlay As String = "Faster oblique overlays using interpolation"
    Public Shared OptionsFormlblFastObliqueOverlayNumPoints As String = "Points for interpolation:"
    Public Shared OptionsFormlblTileOverlayLayername As String = "Tile layer to overlay from server:"
    Public Shared OptionsFormlblBaseLayerPriority As String = "Baselayer priority"

    ''' <summary>
    ''' Projection picker texts, read from values under the ProjectionForm. prefix.
    ''' </summary>
    Public Shared ProjectionFormCaption As String = "Select projection"
    Public Shared ProjectionFormlabel1 As String = "Enter a word to filter related projections:"
    Public Shared ProjectionFormbtnFilter As String = "Filter"
    Public Shared ProjectionFormbtnOK As String = "OK"
    Public Shared ProjectionFormbtnCancel As String = "Cancel"
    ''' <summary>
    ''' Column headers for the code, name and parameter columns, followed by the three listing
    ''' modes: all, most used, and filtered.
    ''' </summary>
    Public Shared ProjectionFormHeader1 As String = "EPSG code"
    Public Shared ProjectionFormHeader2 As String = "Name"
    Public Shared ProjectionFormHeader3 As String = "PROJ4 params"
    Public Shared ProjectionFormMode1 As String = "Show all projections"
    Public Shared ProjectionFormMode2 As String = "Show most used projections"
    Public Shared ProjectionFormMode3 As String = "Use a filter"

    ''' <summary>
    ''' Texts for the coordinate dialog, read from values under the CoordinateForm. prefix.
    ''' </summary>
    Public Shared CoordinateFormCaption As String = "Go to coordinate"
    Public Shared CoordinateFormlabel1 As String = "X or Longitude:"
    Public Shared CoordinateFormlabel2 As String = "Y or Latitude:"
    Public Shared CoordinateFormbtnSelectProj As String = "Select..."
    Public Shared CoordinateFormbtnOK As String = "OK"
    Public Shared CoordinateFormbtnCancel As String = "Cancel"

    ''' <summary>
    ''' AboutBoxFormTitle holds one placeholder, and AboutBoxFormDescription uses {0} twice, between
    ''' its three sentences. A translated description should place {0} where the English text does.
    ''' </summary>
    Public Shared AboutBoxFormTitle As String = "About {0}"
    Public Shared AboutBoxFormDescription As String = "FentafenMIVOLOR is a Fentafen web service that publishes ortho and oblique imagery. {0}Developed using the Dot Spatial library public domain licence.{0}Developed using Microsoft Interop Toolkit 2.0 for COM/.NET interop."
    Public Shared AboutBoxFormOKButton As String = "OK"

    ''' <summary>
    ''' Proxy dialog texts, read from values under the ProxySettingsForm. prefix.
    ''' </summary>
    Public Shared ProxySettingsFormTitle As String = "Proxy settings"
    Public Shared ProxySettingsFormrdoProxyNone As String = "Dont´t use a proxy server"
    Public Shared ProxySettingsFormrdoProxyPrivate As String = "Use a private proxy server"
    Public Shared ProxySettingsFormtxtAddress As String = "Address:"
    Public Shared ProxySettingsFormtxtUser As String = "User:"
    Public Shared ProxySettingsFormtxtPassword As String = "Password:"
    Public Shared ProxySettingsFormbtnOK As String = "OK"
    Public Shared ProxySettingsFormbtnCancel As String = "Cancel"

    ''' <summary>
    ''' Library and license texts. The prefix here is OptionForm, without the s used by the settings
    ''' dialog strings above. The setter reads the first, second, fourth and fifth of these from
    ''' values under OptionForm. with a dot.
    ''' </summary>
    Public Shared OptionFormDataSource As String = "Data Source"
    Public Shared OptionFormFentafenLibraries As String = "Fentafen libraries"
    Public Shared OptionFormFentafenLibrary As String = "Fentafen library"
    Public Shared OptionFormAddNew As String = "add new"
    Public Shared OptionFormLicenses As String = "Licenses"
    ''' <summary>
    ''' LibraryNotLoaded ends with a colon and a space so that more text can follow on the same
    ''' line. A translation must keep that ending itself.
    ''' </summary>
    Public Shared InvalidLicense As String = "Invalid license. You need a valid license to use this library."
    Public Shared LibraryMetaFileNotFound As String = "Selected library does not contain metadata file."
    Public Shared LibraryNotLoaded As String = "Some libraries cannot be loaded because the license is not valid for this machine: "
    Public Shared LibraryNotLoadedTitle As String = "Library cannot be loaded"
    Public Shared SpecifyLicenseFile As String = "Please specify a license file. You need a valid license to use this library."
    Public Shared LibraryPathDoNotExists As String = "Library path is not valid or does not exist."
    Public Shared ErrorsInFentafenLibraries As String = "There are errors in one or more libraries you have added. To view the error hover the cursor over the error icon."
    ''' <summary>
    ''' Duplicate-entry messages, one for library paths and one for license paths, read from values
    ''' named like the fields.
    ''' </summary>
    Public Shared DuplicateLibraryPath As String = "Duplicate library path entry"
    Public Shared DuplicateLicensePath As String = "Duplicate license path entry"

    ''' <summary>
    ''' Assigning a language reloads every text below, including when the value assigned equals the
    ''' current one. Inside this class the name Language refers to this property, so the enum type
    ''' has to be written with its namespace, as Mivolor20.Language.
    ''' </summary>
    Public Shared Property Language() As Language
        Get
            ' Returns the stored value only. Reading the language never touches the registry.
            Return _language
        End Get
        Set(ByVal value As Language)
            ' Stored before any text is reloaded, because GetTranslation reads the current
            ' language back through this property to choose the subkey and to test for English. If
            ' it were assigned after the reloads, every text would come from the previous
            ' language.
            _language = value

            ' Each call opens the language subkey afresh and reads one value. A missing or
            ' unreadable value therefore affects only its own text, which falls back to the
            ' English default given as the second argument.
            FileMenu = GetTranslation("FileMenu", "File")
            SettingsMenu = GetTranslation("SettingsMenu", "Settings")
            HelpMenu = GetTranslation("HelpMenu", "?")
            HelpMenuTooltip = GetTranslation("HelpMenuTooltip", "Help")

            SaveButtonText = GetTranslation("SaveButtonText", "Start saving measurements")
            NotSaveButtonText = GetTranslation("NotSaveButtonText", "Stop saving measurements")

            ExportButtonText = GetTranslation("ExportButtonText", "Export image...")

            XYButtonTooltip = GetTranslation("XYButtonTooltip", "Go to coordinate")

            SettingsButtonText = GetTranslation("SettingsButtonText", _
                                                  "Open settings dialog...")
            LanguageButtonText = GetTranslation("LanguageButtonText", _
                                                 "Language")

            FentafenWebsiteButtonText = GetTranslation("FentafenWebsiteButtonText", _
                                                     "Fentafen website...")
            SendFeedbackButtonText = GetTranslation("SendFeedbackButtonText", _
                                                      "Send feedback...")
            AboutButtonText = GetTranslation("AboutButtonText", _
                                              "Open About dialog...")

            PrintButtonText = GetTranslation("PrintButtonText", "Print...")
            PrintPreviewButtonText = GetTranslation("PrintPreviewButtonText", _
                                                     "Print preview...")
            PageSetupButtonText = GetTranslation("PageSetupButtonText", _
                                                  "Page setup...")

            LayerManagerButtonTooltip = GetTranslation("LayerManagerButtonTooltip", _
                                           "Overlay vector layers over FentafenMIVOLOR imagery")
            ZoomInButtonTooltip = GetTranslation("ZoomInButtonTooltip", _
                                                  "Zoom in")
            ZoomOutButtonTooltip = GetTranslation("ZoomOutButtonTooltip", _
                                                   "Zoom  out")

            LocationButtonTooltip = GetTranslation("LocationButtonTooltip", _
                                                 "Location tool")
            DistanceButtonTooltip = GetTranslation("DistanceButtonTooltip", _
                                                    "Distance tool")
            BearingButtonTooltip = GetTranslation("BearingButtonTooltip", _
                                                   "Bearing tool")
            AreaButtonTooltip = GetTranslation("AreaButtonTooltip", _
                                                "Area tool")
            HeightButtonTooltip = GetTranslation("HeightButtonTooltip", _
                                                  "Height tool")
            ElevationButtonTooltip = GetTranslation("ElevationButtonTooltip", _
                                                     "Elevation tool")

            ' Reads the value ClearButtonTooltip into RubberButtonTooltip. Changing this value
            ' name would leave translations already stored under ClearButtonTooltip unread.
            RubberButtonTooltip = GetTranslation("ClearButtonTooltip", _
                                                  "Clear map")

            SouthButtonTooltip = GetTranslation("SouthButtonTooltip", _
                                                 "View from south to north")
            NorthButtonTooltip = GetTranslation("NorthButtonTooltip", _
                                                 "View from north to south")
            WestButtonTooltip = GetTranslation("WestButtonTooltip", _
                                                "View from west to east")
            EastButtonTooltip = GetTranslation("EastButtonTooltip", _
                                                "View from east to west")
            OrthoButtonTooltip = GetTranslation("OrthoButtonTooltip", _
                                                "Ortho view")

            PropertiesTooltip = GetTranslation("PropertiesTooltip", _
                                                "Image properties")

            ReloadButtonTooltip = GetTranslation("ReloadButtonTooltip", _
                                                  "Reload overlays")

            ExportRegionButtonText = GetTranslation("ExportRegionButtonText", _
                                                     "Export image region")

            ' The property labels are read from values named exactly like their fields, and their
            ' defaults match the field initialisers.
            ImageProperties1 = GetTranslation("ImageProperties1", "Filename: ")
            ImageProperties2 = GetTranslation("ImageProperties2", "Per Pixel Resolution: ")
            ImageProperties3 = GetTranslation("ImageProperties3", "Image Size: ")

            ImageProperties4 = GetTranslation("ImageProperties4", "Upper Left Shot Corner: ")
            ImageProperties5 = GetTranslation("ImageProperties5", "Upper Right Shot Corner: ")
            ImageProperties6 = GetTranslation("ImageProperties6", "Lower Right Shot Corner: ")
            ImageProperties7 = GetTranslation("ImageProperties7", "Lower Left Shot Corner: ")

            ImageProperties8 = GetTranslation("ImageProperties8", "Image Angle: ")
            ImageProperties9 = GetTranslation("ImageProperties9", "Image Orientation: ")
            ImageProperties10 = GetTranslation("ImageProperties10", "Image Shot Date & Time: ")

            ImageProperties11 = GetTranslation("ImageProperties11", "Bounding Polygon: ")
            ImageProperties12 = GetTranslation("ImageProperties12", "Outer Image Bounding Polygon: ")
            ImageProperties13 = GetTranslation("ImageProperties13", "Inner Shot Bounding Polygon: ")
            ImageProperties14 = GetTranslation("ImageProperties14", "Full extent polygon: ")
            ImageProperties15 = GetTranslation("ImageProperties15", "Visible extent polygon: ")

            ' These defaults match the field initialisers, so the English patterns read the same
            ' before and after the first assignment of Language.
            MainFormString7 = GetTranslation("MainFormString7", "Area = {0} {1}")
            MainFormString8 = GetTranslation("MainFormString8", "Bearing = {0} degrees")
            MainFormString9 = GetTranslation("MainFormString9", "Distance = {0} {1}")
            MainFormString10 = GetTranslation("MainFormString10", "Elevation = {0} {1}")
            MainFormString11 = GetTranslation("MainFormString11", "Height = {0} {1}")
            MainFormString12 = GetTranslation("MainFormString12", "Lon = {0} º; Lat = {1} º ({2}){3}")
            MainFormString13 = GetTranslation("MainFormString13", "Image file JPEG (*.jpg)|*.jpg|All files (*.*)|*.*")
            MainFormString14 = GetTranslation("MainFormString14", "Image file BMP (*.bmp)|*.bmp|All files (*.*)|*.*")
            MainFormString15 = GetTranslation("MainFormString15", "Image file TIF (*.tif)|*.tif|All files (*.*)|*.*")
            MainFormString16 = GetTranslation("MainFormString16", "Image file JPEG2000 (*.jp2, j2k)|*.jp2;*.j2k|All files (*.*)|*.*")
            MainFormString17 = GetTranslation("MainFormString17", "Walked distance = {0} {1}")

            MainFormString18 = GetTranslation("MainFormString18", "Drag only one file")
            MainFormString19 = GetTranslation("MainFormString19", "No warehouses selected")
            MainFormString20 = GetTranslation("MainFormString20", "No license file selected or invalid")
            ' A dotted value name, unlike the undotted names on the lines around it.
            LayerManagerFormCaption = GetTranslation("LayerManagerForm.Caption", "Layer manager")

            OptionsForm4 = GetTranslation("OptionsForm4", "EPSG file not found on installation")

            OptionsForm7 = GetTranslation("OptionsForm7", "Settings files (*.txt)|*.txt")

            OptionsForm8 = GetTranslation("OptionsForm8", "Select folder for logs:")

            CoordinateForm1 = GetTranslation("CoordinateForm1", "Numeric value required")

            ' Projector error texts, reloaded in the same name order as their fields are declared.
            ProjectorError1 = GetTranslation("ProjectorError1", "no arguments in initialization list")
            ProjectorError10 = GetTranslation("ProjectorError10", "reciprocal flattening (1/f) = 0")
            ProjectorError11 = GetTranslation("ProjectorError11", "|radius reference latitude| > 90")
            ProjectorError12 = GetTranslation("ProjectorError12", "squared eccentricity < 0")
            ProjectorError13 = GetTranslation("ProjectorError13", "major axis or radius = 0 or not given")
            ProjectorError14 = GetTranslation("ProjectorError14", "latitude or longitude exceeded limits")
            ProjectorError15 = GetTranslation("ProjectorError15", "invalid x or y")
            ProjectorError16 = GetTranslation("ProjectorError16", "improperly formed DMS value")
            ProjectorError17 = GetTranslation("ProjectorError17", "non-convergent inverse meridinal dist")
            ProjectorError18 = GetTranslation("ProjectorError18", "non-convergent inverse phi2")
            ProjectorError19 = GetTranslation("ProjectorError19", "acos/asin: |arg| >1.+1e-14")
            ProjectorError2 = GetTranslation("ProjectorError2", "no options found in 'init' file")
            ProjectorError20 = GetTranslation("ProjectorError20", "tolerance condition error")
            ' This default, conic lat_1 =-lat_2, has no space after the equals sign, while the
            ' field starts as conic lat_1 = -lat_2. After any assignment of Language, this is the
            ' English text, both for English and whenever no translation is stored.
            ProjectorError21 = GetTranslation("ProjectorError21", "conic lat_1 =-lat_2")
            ProjectorError22 = GetTranslation("ProjectorError22", "lat_1 >= 90")
            ProjectorError23 = GetTranslation("ProjectorError23", "lat_1 = 0")
            ProjectorError24 = GetTranslation("ProjectorError24", "lat_ts >= 90")
            ProjectorError25 = GetTranslation("ProjectorError25", "no distance between control points")
            ProjectorError26 = GetTranslation("ProjectorError26", "projection not selected to be rotated")
            ProjectorError27 = GetTranslation("ProjectorError27", "W <= 0 or M <= 0")
            ProjectorError28 = GetTranslation("ProjectorError28", "lsat not in 1-5 range")
            ProjectorError29 = GetTranslation("ProjectorError29", "path not in range")
            ProjectorError3 = GetTranslation("ProjectorError3", "no colon in init= string")
            ProjectorError30 = GetTranslation("ProjectorError30", "h <= 0")
            ' The same kind of difference applies here: the field starts as k <= 0, and after the
            ' first assignment the English text becomes k <=0.
            ProjectorError31 = GetTranslation("ProjectorError31", "k <=0")
            ProjectorError32 = GetTranslation("ProjectorError32", "lat_0 = 0 or 90 or alpha = 90")
            ProjectorError33 = GetTranslation("ProjectorError33", "lat_1=lat_2 or lat_1=0 or lat_2=90")
            ProjectorError34 = GetTranslation("ProjectorError34", "elliptical usage required")
            ProjectorError35 = GetTranslation("ProjectorError35", "invalid UTM zone number")
            ProjectorError36 = GetTranslation("ProjectorError36", "arg(s) out of range for Tcheby eval")
            ProjectorError37 = GetTranslation("ProjectorError37", "failed to find projection to be rotated")
            ProjectorError38 = GetTranslation("ProjectorError38", "failed to load NAD27-83 correction file")
            ProjectorError39 = GetTranslation("ProjectorError39", "both n & m must be spec'd and > 0")
            ProjectorError4 = GetTranslation("ProjectorError4", "projection not named")
            ProjectorError40 = GetTranslation("ProjectorError40", "n <= 0, n > 1 or not specified")
            ProjectorError41 = GetTranslation("ProjectorError41", "lat_1 or lat_2 not specified")
            ProjectorError42 = GetTranslation("ProjectorError42", "|lat_1| == |lat_2|")
            ProjectorError43 = GetTranslation("ProjectorError43", "lat_0 is pi/2 from mean lat")
            ProjectorError44 = GetTranslation("ProjectorError44", "unparseable coordinate system definition")
            ProjectorError5 = GetTranslation("ProjectorError5", "unknown projection id")
            ProjectorError6 = GetTranslation("ProjectorError6", "effective eccentricity = 1.")
            ProjectorError7 = GetTranslation("ProjectorError7", "unknown unit conversion id")
            ProjectorError8 = GetTranslation("ProjectorError8", "invalid boolean param argument")
            ProjectorError9 = GetTranslation("ProjectorError9", "unknown elliptical parameter name")

            ' From here on, values for dialog controls are named form, dot, control, as in
            ' OptionsForm.cmdCancel.
            OptionsFormcmdCancel = GetTranslation("OptionsForm.cmdCancel", "Cancel")
            OptionsFormcmdOK = GetTranslation("OptionsForm.cmdOK", "OK")
            OptionsFormcmdOpen = GetTranslation("OptionsForm.cmdOpen", "Open...")
            OptionsFormcmdSave = GetTranslation("OptionsForm.cmdSave", "Save...")
            OptionsFormlabel1 = GetTranslation("OptionsForm.label1", "User Token:")
            OptionsFormlabel2 = GetTranslation("OptionsForm.label2", "FentafenMIVOLOR server:")
            OptionsFormtabPageGeneral = GetTranslation("OptionsForm.tabPageGeneral", "General")
            OptionsFormrdoLocationOther = GetTranslation("OptionsForm.rdoLocationOther", "in selected map projection")
            OptionsFormrdoLocationWGS84 = GetTranslation("OptionsForm.rdoLocationWGS84", "in Spherical Mercator projection")
            OptionsFormgroupBox2 = GetTranslation("OptionsForm.groupBox2", "Save location measurements")
            OptionsFormbtnSelectProj = GetTranslation("OptionsForm.btnSelectProj", "Select...")
            OptionsFormlabel6 = GetTranslation("OptionsForm.label6", "Projection in the map of the linked application:")
            OptionsFormchkExtension = GetTranslation("OptionsForm.chkExtension", "Display image total extent on linked mapping application")
            OptionsFormchkFootprint = GetTranslation("OptionsForm.chkFootprint", "Display image visible extent on linked mapping application")
            OptionsFormtabPageLayout = GetTranslation("OptionsForm.tabPageLayout", "Layout")
            OptionsFormtabPageLinking = GetTranslation("OptionsForm.tabPageLinking", "Linking")
            OptionsFormtabPagePrinting = GetTranslation("OptionsForm.tabPagePrinting", "Printing")
            OptionsFormtabPageSaving = GetTranslation("OptionsForm.tabPageSaving", "Saving")
            OptionsFormlabel5 = GetTranslation("OptionsForm.label5", "Log level:")
            OptionsFormlabel9 = GetTranslation("OptionsForm.label9", "Select interface language:")
            OptionsFormgroupBox1 = GetTranslation("OptionsForm.groupBox1", "Units")
            OptionsFormrdoFeet = GetTranslation("OptionsForm.rdoFeet", "Feet")
            OptionsFormrdoMeters = GetTranslation("OptionsForm.rdoMeters", "Meters")
            OptionsFormchkPrintDisplayDate = GetTranslation("OptionsForm.chkPrintDisplayDate", "Display Shot Date")
            OptionsFormchkPrintDisplayResults = GetTranslation("OptionsForm.chkPrintDisplayResults", "Display Measurement Tool Results")
            OptionsFormchkPrintDisplayFilename = GetTranslation("OptionsForm.chkPrintDisplayFilename", "Display Image File Name")
            OptionsFormchkPrintDisplayProperties = GetTranslation("OptionsForm.chkPrintDisplayProperties", "Display Image Properties")
            OptionsFormchkPrintDisplayVisibleExtent = GetTranslation("OptionsForm.chkPrintDisplayVisibleExtent", "Display the visible extension of the image")
            OptionsFormCaption = GetTranslation("OptionsForm.Caption", "Settings")
            OptionsFormlabel12 = GetTranslation("OptionsForm.label12", "Options for saving measurements:")
            OptionsFormlabel13 = GetTranslation("OptionsForm.label13", "Table:")
            OptionsFormlabel14 = GetTranslation("OptionsForm.label14", "Column for areas:")
            OptionsFormlabel15 = GetTranslation("OptionsForm.label15", "Column for distances:")
            OptionsFormlabel16 = GetTranslation("OptionsForm.label16", "Column for heights:")
            OptionsFormlabel17 = GetTranslation("OptionsForm.label17", "Column for elevations:")
            OptionsFormlabel18 = GetTranslation("OptionsForm.label18", "Column for X coords:")
            OptionsFormlabel19 = GetTranslation("OptionsForm.label19", "Column for Y coords:")
            OptionsFormlabel20 = GetTranslation("OptionsForm.label20", "Column for bearings:")
            OptionsFormlabel26 = GetTranslation("OptionsForm.label26", "Layout of the views and year for the images:")
            OptionsFormrdoMono = GetTranslation("OptionsForm.rdoMono", "Single view")
            OptionsFormrdoDual = GetTranslation("OptionsForm.rdoDual", "Dual view")
            OptionsFormrdoTri = GetTranslation("OptionsForm.rdoTri", "Three views")
            OptionsFormrdoTetra = GetTranslation("OptionsForm.rdoTetra", "Four views")
            OptionsFormrdoPenta = GetTranslation("OptionsForm.rdoPenta", "Penta view")
            OptionsFormrdoMulti = GetTranslation("OptionsForm.rdoMulti", "Multiple windows")
            OptionsFormchkOverlays = GetTranslation("OptionsForm.chkOverlays", "Overlay vector layers over FentafenMIVOLOR imagery")
            OptionsFormlblCacheFolder = GetTranslation("OptionsForm.lblCacheFolder", "Cache folder to store temporary images:")
            OptionsFormchkSynchronizeViews = GetTranslation("OptionsForm.chkSynchronizeViews", "Synchronize all views")
            OptionsFormchkCenterViewAtMap = GetTranslation("OptionsForm.chkCenterViewAtMap", "Center main view at linked map center")
            OptionsFormchkCenterMapAtView = GetTranslation("OptionsForm.chkCenterMapAtView", "Center linked map at main view center")
            OptionsFormlabel4 = GetTranslation("OptionsForm.label4", "Main view")
            OptionsFormbtnProxySettings = GetTranslation("OptionsForm.btnProxySettings", "Proxy settings...")
            OptionsFormbtnDeleteCache = GetTranslation("OptionsForm.btnDeleteCache", "Delete cache")
            OptionsFormchkFastObliqueOverlay = GetTranslation("OptionsForm.chkFastObliqueOverlay", "Faster oblique overlays using interpolation")
            OptionsFormlblFastObliqueOverlayNumPoints = GetTranslation("OptionsForm.lblFastObliqueOverlayNumPoints", "Points for interpolation:")
            OptionsFormlblTileOverlayLayername = GetTranslation("OptionsForm.lblTileOverlayLayername", "Tile layer to overlay from server:")
            OptionsFormlblBaseLayerPriority = GetTranslation("OptionsForm.lblBaseLayerPriority", "Baselayer priority")

            ' Projection picker values, each named ProjectionForm. followed by the control or
            ' header name.
            ProjectionFormCaption = GetTranslation("ProjectionForm.Caption", "Select projection")
            ProjectionFormlabel1 = GetTranslation("ProjectionForm.label1", "Enter a word to filter related projections:")
            ProjectionFormbtnFilter = GetTranslation("ProjectionForm.btnFilter", "Filter")
            ProjectionFormbtnOK = GetTranslation("ProjectionForm.btnOK", "OK")
            ProjectionFormbtnCancel = GetTranslation("ProjectionForm.btnCancel", "Cancel")
            ProjectionFormHeader1 = GetTranslation("ProjectionForm.Header1", "EPSG code")
            ProjectionFormHeader2 = GetTranslation("ProjectionForm.Header2", "Name")
            ProjectionFormHeader3 = GetTranslation("ProjectionForm.Header3", "PROJ4 params")
            ProjectionFormMode1 = GetTranslation("ProjectionForm.Mode1", "Show all projections")
            ProjectionFormMode2 = GetTranslation("ProjectionForm.Mode2", "Show most used projections")
            ProjectionFormMode3 = GetTranslation("ProjectionForm.Mode3", "Use a filter")

            ' Coordinate dialog values, each named CoordinateForm. followed by the control name.
            CoordinateFormCaption = GetTranslation("CoordinateForm.Caption", "Go to coordinate")
            CoordinateFormlabel1 = GetTranslation("CoordinateForm.label1", "X or Longitude:")
            CoordinateFormlabel2 = GetTranslation("CoordinateForm.label2", "Y or Latitude:")
            CoordinateFormbtnSelectProj = GetTranslation("CoordinateForm.btnSelectProj", "Select...")
            CoordinateFormbtnOK = GetTranslation("CoordinateForm.btnOK", "OK")
            CoordinateFormbtnCancel = GetTranslation("CoordinateForm.btnCancel", "Cancel")

            ' The defaults keep the {0} placeholders, so they remain in the text whenever no
            ' translation is stored.
            AboutBoxFormTitle = GetTranslation("AboutBoxForm.Title", "About {0}")
            AboutBoxFormDescription = GetTranslation("AboutBoxForm.Description", "FentafenMIVOLOR is a Fentafen web service that publishes ortho and oblique imagery. {0}Developed using the Dot Spatial library public domain licence.{0}Developed using Microsoft Interop Toolkit 2.0 for COM/.NET interop.")
            AboutBoxFormOKButton = GetTranslation("AboutBoxForm.OKButton", "OK")

            ' Proxy dialog values, each named ProxySettingsForm. followed by the control name.
            ProxySettingsFormTitle = GetTranslation("ProxySettingsForm.Title", "Proxy settings")
            ProxySettingsFormrdoProxyNone = GetTranslation("ProxySettingsForm.rdoProxyNone", "Dont´t use a proxy server")
            ProxySettingsFormrdoProxyPrivate = GetTranslation("ProxySettingsForm.rdoProxyPrivate", "Use a private proxy server")
            ProxySettingsFormtxtAddress = GetTranslation("ProxySettingsForm.txtAddress", "Address:")
            ProxySettingsFormtxtUser = GetTranslation("ProxySettingsForm.txtUser", "User:")
            ProxySettingsFormtxtPassword = GetTranslation("ProxySettingsForm.txtPassword", "Password:")
            ProxySettingsFormbtnOK = GetTranslation("ProxySettingsForm.btnOK", "OK")
            ProxySettingsFormbtnCancel = GetTranslation("ProxySettingsForm.btnCancel", "Cancel")

            ' OptionForm.DataSource and OptionForm.FentafenLibraries follow the form-dot-name
            ' pattern of the lines above.
            OptionFormDataSource = GetTranslation("OptionForm.DataSource", "Data Source")
            OptionFormFentafenLibraries = GetTranslation("OptionForm.FentafenLibraries", "Fentafen libraries")
            ' This value name is read exactly as written, OptionFormFentafen.Library. A
            ' translation stored under any other spelling is ignored.
            OptionFormFentafenLibrary = GetTranslation("OptionFormFentafen.Library", "Fentafen library")
            OptionFormAddNew = GetTranslation("OptionForm.AddNew", "add new")
            OptionFormLicenses = GetTranslation("OptionForm.Licenses", "Licenses")
            ' InvalidLicense is read from the value OptionFormInvalid.License, a name unlike the
            ' field's own, so its translation has to be stored under that exact spelling.
            InvalidLicense = GetTranslation("OptionFormInvalid.License", "Invalid license. You need a valid license to use this library.")
            ' The remaining library and license messages use undotted value names equal to their
            ' field names.
            LibraryMetaFileNotFound = GetTranslation("LibraryMetaFileNotFound", "Selected library does not contain metadata file.")
            LibraryNotLoaded = GetTranslation("LibraryNotLoaded", "Some libraries cannot be loaded because the license is not valid for this machine: ")
            LibraryNotLoadedTitle = GetTranslation("LibraryNotLoadedTitle", "Library cannot be loaded")
            SpecifyLicenseFile = GetTranslation("SpecifyLicenseFile", "Please specify a license file. You need a valid license to use this library.")
            LibraryPathDoNotExists = GetTranslation("LibraryPathDoNotExists", "Library path is not valid or does not exist.")
            ErrorsInFentafenLibraries = GetTranslation("ErrorsInFentafenLibraries", "There are errors in one or more libraries you have added. To view the error hover the cursor over the error icon.")
            DuplicateLibraryPath = GetTranslation("DuplicateLibraryPath", "Duplicate library path entry")
            DuplicateLicensePath = GetTranslation("DuplicateLicensePath", "Duplicate license path entry")
        End Set
    End Property

    ''' <summary>
    ''' Reads one translated text for the current language from the registry and returns an empty
    ''' string when there is none. Inside this class it is reached only through the two-argument
    ''' overload, which turns the empty string into the English default. A caller using this
    ''' overload directly gets the empty string and has to supply its own fallback.
    ''' </summary>
    Public Shared Function GetTranslation(ByVal keyname As String) As String
        Try
            Dim key As RegistryKey
            ' Opens the subkey read-only under HKEY_LOCAL_MACHINE. Its name is keyPath plus the
            ' enum member name that ToString gives, so the stored subkey names must match the
            ' member names. A value of the enum with no named member would turn into its number
            ' instead.
            key = Registry.LocalMachine.OpenSubKey(keyPath & _
                                                     Mivolor20.Translator.Language.ToString(), _
                                                     False)
            ' A language with no subkey yields an empty string here, which the two-argument
            ' overload replaces with English for every text.
            If key Is Nothing Then Return String.Empty
            ' GetValue returns String.Empty when the value is absent. A value of another registry
            ' type, such as a number, comes back as its text form through ToString.
            Dim result As String = key.GetValue(keyname, String.Empty).ToString()
            ' The key is closed once the value has been read. The early return above has no key to
            ' close.
            key.Close()
            Return result
        Catch ex As Exception
            ' Any failure while opening or reading, such as missing access rights, is treated like
            ' a missing translation. Callers cannot tell the two apart, and no error reaches the
            ' Language setter.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the text to show for one value name: the English default for English or when no
    ''' usable translation exists, otherwise the registry text. For example, with a non-English
    ''' language whose subkey holds FileMenu, FileMenu gets that stored text, and a missing FileMenu
    ''' value gives back File.
    ''' </summary>
    Public Shared Function GetTranslation(ByVal keyname As String, _
                                           ByVal englishDefault As String) _
                                       As String
        ' Short-circuit for English. The registry is not opened, so setting English does no
        ' registry work at all.
        If Mivolor20.Translator.Language = Mivolor20.Language.en Then
            Return englishDefault
        End If

        ' Calls the one-argument overload, which reads the current language again through the
        ' property.
        Dim translation As String = Mivolor20.Translator.GetTranslation(keyname)
        ' An empty result covers a missing subkey, a missing value, a read failure and a value
        ' stored as an empty string. A stored translation can therefore never make a text empty,
        ' and each of these cases falls back to englishDefault.
        If translation = String.Empty Then
            Return englishDefault
        Else
            Return translation
        End If
    End Function

End Class
