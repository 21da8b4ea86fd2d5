' Options dialog that edits a private working copy of an Options object. The constructor fills the
' table list, copies the caller's options into `_opt` and pushes them to the controls through
' UpdateControls. From then on the control event handlers write each change straight back into
' `_opt`, and callers read the result through the Options property, which hands out a fresh copy.
' The UI language switches immediately through the shared Translator and is put back on Cancel. OK
' closes at once unless library or license settings changed, in which case VerifyLicense must pass
' first.
Imports System.Text
Imports BSDKW
Imports Mivolor.Controls
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing


''' <summary>
''' Opening the dialog is meant to be followed by reading Options after an OK result, because the
''' caller's object passed to the constructor is never written to.
''' </summary>
Friend Class OptionsForm
    ''' <summary>
    ''' Working copy edited live by the event handlers. UpdateControls reads from it, and
    ''' cmdOpen_Click replaces its contents.
    ''' </summary>
    Private _opt As New Options()
    ''' <summary>
    ''' Language in effect when the dialog was created. cmdCancel_Click restores it because
    ''' cmbLanguage changes the global Translator.Language immediately.
    ''' </summary>
    Private _language As Language = Translator.Language
    ''' <summary>
    ''' Each entry is "table,column1,column2,...". Entry i appears in cmbTable at index i + 1
    ''' because "&lt;None&gt;" occupies index 0.
    ''' </summary>
    Private _tableinfos As New List(Of String)
    ''' <summary>
    ''' Set only when the data mode, library paths or license paths actually change. It decides
    ''' whether cmdOK_Click runs VerifyLicense.
    ''' </summary>
    Private _localLibOptionsChanged As Object = False
    ''' <summary>
    ''' True while UpdateTileOverlays rebuilds the list. It stops
    ''' ListBoxOverlays_SelectedIndexChanged from overwriting `_opt.TileOverlays` with a partial
    ''' selection.
    ''' </summary>
    Private _suspandListBoxOverlaysChanged As Object = False

    ''' <summary>
    ''' Constructor for the options dialog.
    ''' </summary>
    ''' <param name="tableinfos">
    ''' List of strings with the column names of the tables in the loaded
    ''' datastore. The first item should be the name of the table and the rest
    ''' are the names of the columns in the table separated with comma.
    ''' </param>
    Public Sub New(ByVal tableinfos As List(Of String), ByVal opt As Options)
        InitializeComponent()


        ' For Language.en the texts set by InitializeComponent are kept as they are.
        If Translator.Language <> Language.en Then
            ChangeLanguage()
        End If

        ' cmbTable is filled before UpdateControls runs so that `_opt.Table` can be found among
        ' its items. For example, "Roads,Area,X,Y" adds "Roads" at index 1.
        _tableinfos = tableinfos
        cmbTable.Items.Clear()
        cmbTable.Items.Add("<None>")
        For i As Integer = 0 To _tableinfos.Count - 1
            Dim items() As String = _tableinfos(i).Split(","c)
            If items.Length >= 1 Then
                cmbTable.Items.Add(items(0))
            End If
        Next
        ListBoxOverlays.Items.Clear()

        ' Copying happens after ChangeLanguage and the list setup. Any handler that fired during
        ' that setup, such as cmbLayout's, wrote into `_opt` before this line, and those values
        ' are overwritten here by the caller's options.
        _opt.CopyValues(opt)
        Me.UpdateControls()
    End Sub

    ''' <summary>
    ''' Returns a new Options filled with CopyValues from `_opt`, so each read produces a separate
    ''' object reflecting the current edits.
    ''' </summary>
    Public ReadOnly Property Options() As Options
        Get
            Dim o As New Options()
            o.CopyValues(_opt)
            Return o
        End Get
    End Property

    ''' <summary>
    ''' Reapplies every caption from Translator. It runs from the constructor and again each time
    ''' the user picks another language in cmbLanguage.
    ''' </summary>
    Public Sub ChangeLanguage()

        Me.cmdCancel.Text = Translator.OptionsFormcmdCancel
        Me.cmdOK.Text = Translator.OptionsFormcmdOK
        Me.cmdOpen.Text = Translator.OptionsFormcmdOpen
        Me.cmdSave.Text = Translator.OptionsFormcmdSave

        Me.label1.Text = Translator.OptionsFormlabel1
        Me.Label2.Text = Translator.OptionsFormlabel2

        Me.tabPageGeneral.Text = Translator.OptionsFormtabPageGeneral
        Me.rdoLocationOther.Text = Translator.OptionsFormrdoLocationOther
        Me.rdoLocationOriginal.Text = Translator.OptionsFormrdoLocationWGS84
        Me.groupBox2.Text = Translator.OptionsFormgroupBox2
        Me.btnSelectProj.Text = Translator.OptionsFormbtnSelectProj

        Me.label6.Text = Translator.OptionsFormlabel6

        Me.chkExtension.Text = Translator.OptionsFormchkExtension
        Me.chkFootprint.Text = Translator.OptionsFormchkFootprint
        Me.tabPageLayout.Text = Translator.OptionsFormtabPageLayout
        Me.tabPageLinking.Text = Translator.OptionsFormtabPageLinking
        Me.tabPagePrinting.Text = Translator.OptionsFormtabPagePrinting
        Me.tabPageSaving.Text = Translator.OptionsFormtabPageSaving
        Me.Label5.Text = Translator.OptionsFormlabel5
        Me.label9.Text = Translator.OptionsFormlabel9
        Me.groupBox1.Text = Translator.OptionsFormgroupBox1
        Me.rdoFeet.Text = Translator.OptionsFormrdoFeet
        Me.rdoMeters.Text = Translator.OptionsFormrdoMeters
        Me.chkPrintDisplayDate.Text = Translator.OptionsFormchkPrintDisplayDate
        Me.chkPrintDisplayResults.Text = Translator.OptionsFormchkPrintDisplayResults
        Me.chkPrintDisplayProperties.Text = Translator.OptionsFormchkPrintDisplayProperties
        Me.chkPrintDisplayVisibleExtent.Text = Translator.OptionsFormchkPrintDisplayVisibleExtent
        Me.Text = Translator.OptionsFormCaption
        Me.Label12.Text = Translator.OptionsFormlabel12
        Me.Label13.Text = Translator.OptionsFormlabel13
        Me.Label14.Text = Translator.OptionsFormlabel14
        Me.Label15.Text = Translator.OptionsFormlabel15
        Me.Label16.Text = Translator.OptionsFormlabel16
        Me.Label17.Text = Translator.OptionsFormlabel17
        Me.Label18.Text = Translator.OptionsFormlabel18
        Me.Label19.Text = Translator.OptionsFormlabel19
        Me.Label20.Text = Translator.OptionsFormlabel20
        Me.Label26.Text = Translator.OptionsFormlabel26
        ' Clearing the items resets the selection, so the index is saved here and restored after
        ' the translated layout names are added. The five entries must stay in the order that
        ' LayoutChanged maps to Mono…Penta.
        Dim selectedLayoutTypeIndex As Integer = cmbLayout.SelectedIndex
        Me.cmbLayout.Items.Clear()
        cmbLayout.Items.Add(Translator.OptionsFormrdoMono)
        cmbLayout.Items.Add(Translator.OptionsFormrdoDual)
        cmbLayout.Items.Add(Translator.OptionsFormrdoTri)
        cmbLayout.Items.Add(Translator.OptionsFormrdoTetra)
        cmbLayout.Items.Add(Translator.OptionsFormrdoPenta)
        cmbLayout.SelectedIndex = selectedLayoutTypeIndex

        chkOverlays.Text = Translator.OptionsFormchkOverlays
        lblCacheFolder.Text = Translator.OptionsFormlblCacheFolder

        chkSynchronizeViews.Text = Translator.OptionsFormchkSynchronizeViews
        chkCenterMapAtView.Text = Translator.OptionsFormchkCenterMapAtView
        chkCenterViewAtMap.Text = Translator.OptionsFormchkCenterViewAtMap
        Label4.Text = Translator.OptionsFormlabel4
        btnProxySettings.Text = Translator.OptionsFormbtnProxySettings
        btnDeleteCache.Text = Translator.OptionsFormbtnDeleteCache
        chkFastObliqueOverlay.Text = Translator.OptionsFormchkFastObliqueOverlay
        lblFastObliqueOverlayNumPoints.Text = Translator.OptionsFormlblFastObliqueOverlayNumPoints
        lblTileOverlayLayername.Text = Translator.OptionsFormlblTileOverlayLayername
        lblBaseLayerPriority.Text = Translator.OptionsFormlblBaseLayerPriority

        'Local Libraries
        lblDataSource.Text = Translator.OptionFormDataSource
        licensFilesControl.Title = Translator.OptionFormLicenses
        fentafenLibsControls.Title = Translator.OptionFormFentafenLibraries
        licensFilesControl.ChangeLanguage()
        fentafenLibsControls.ChangeLanguage()
        ' The two data-mode entries are replaced in place by index. Index 0 must remain the mode
        ' that cmdDataMode_SelectedIndexChanged maps to `DataMode.FentafenMivolor`.
        cmdDataMode.Items(0) = "FentafenMIVOLOR"
        cmdDataMode.Items(1) = Translator.OptionFormFentafenLibrary

    End Sub

    Private Sub txtMivolorServer_TextChanged(sender As Object, e As EventArgs) Handles txtMivolorServer.TextChanged
        _opt.MivolorServer = txtMivolorServer.Text
    End Sub

    Private Sub txtLicense_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtLicense.TextChanged
        _opt.UserToken = txtLicense.Text
    End Sub

    ''' <summary>
    ''' Index 0 selects one data mode and any other index selects the local-library mode, swapping
    ''' which panel is visible. The change flag is raised only when the mode really differs, so
    ''' UpdateControls re-selecting the stored mode does not force license verification.
    ''' </summary>
    Private Sub cmdDataMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmdDataMode.SelectedIndexChanged
        If cmdDataMode.SelectedIndex = 0 Then
            If _opt.MapDataMode <> DataMode.FentafenMivolor Then _localLibOptionsChanged = True
            _opt.MapDataMode = DataMode.FentafenMivolor
            pnlFentafenMivolor.Visible = True
            pnlLocalLib.Visible = False
        Else
            If _opt.MapDataMode <> DataMode.FentafenLocalLib Then _localLibOptionsChanged = True
            _opt.MapDataMode = DataMode.FentafenLocalLib
            pnlFentafenMivolor.Visible = False
            pnlLocalLib.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The paths are compared element by element with ArrayEqualTo, so a PathsChanged event that
    ''' leaves the list identical does not mark the local-library options as changed.
    ''' </summary>
    Private Sub fentafenLibsControls_PathsChanged(sender As Object, e As EventArgs) Handles fentafenLibsControls.PathsChanged
        If Not _opt.FentafenLocalLibPaths.ArrayEqualTo(fentafenLibsControls.SelectedPaths) Then
            _opt.FentafenLocalLibPaths = fentafenLibsControls.SelectedPaths
            _localLibOptionsChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Same change detection as the library paths, applied to the license file list.
    ''' </summary>
    Private Sub licensFilesControl_PathsChanged(sender As Object, e As EventArgs) Handles licensFilesControl.PathsChanged
        If Not _opt.FentafenLicenseFilePaths.ArrayEqualTo(licensFilesControl.SelectedPaths) Then
            _opt.FentafenLicenseFilePaths = licensFilesControl.SelectedPaths
            _localLibOptionsChanged = True
        End If
    End Sub


    ''' <summary>
    ''' Each radio handler writes a unit on both check and uncheck. Whichever of the pair fires
    ''' last, the unit ends up matching the checked button.
    ''' </summary>
    Private Sub rdoMeters_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdoMeters.CheckedChanged
        If rdoMeters.Checked Then
            _opt.DistanceUnits = DistanceUnits.Meters
        Else
            _opt.DistanceUnits = DistanceUnits.Feet
        End If
    End Sub

    Private Sub rdoFeet_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdoFeet.CheckedChanged
        If rdoFeet.Checked Then
            _opt.DistanceUnits = DistanceUnits.Feet
        Else
            _opt.DistanceUnits = DistanceUnits.Meters
        End If
    End Sub

    Private Sub chkFootprint_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkFootprint.CheckedChanged
        _opt.ShowFootprint = chkFootprint.Checked
    End Sub

    Private Sub chkExtension_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkExtension.CheckedChanged
        _opt.ShowExtension = chkExtension.Checked
    End Sub

    ''' <summary>
    ''' The enum value is taken directly from the combo index, so the order of the language items
    ''' must match the Language enum. The language is switched globally right away, not when OK is
    ''' pressed.
    ''' </summary>
    Private Sub cmbLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLanguage.SelectedIndexChanged
        _opt.Language = CType(cmbLanguage.SelectedIndex, Language)
        Translator.Language = _opt.Language
        Me.ChangeLanguage()
    End Sub

    Private Sub chkPrintDisplayProperties_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPrintDisplayProperties.CheckedChanged
        _opt.PrintDisplayProperties = chkPrintDisplayProperties.Checked
    End Sub

    Private Sub chkPrintDisplayVisibleExtent_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPrintDisplayVisibleExtent.CheckedChanged
        _opt.PrintDisplayVisibleExtent = chkPrintDisplayVisibleExtent.Checked
    End Sub

    Private Sub chkPrintDisplayResults_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPrintDisplayResults.CheckedChanged
        _opt.PrintDisplayResults = chkPrintDisplayResults.Checked
    End Sub

    Private Sub chkPrintDisplayDate_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPrintDisplayDate.CheckedChanged
        _opt.PrintDisplayDate = chkPrintDisplayDate.Checked
    End Sub


    ''' <summary>
    ''' The projection picker requires the folder in the machine setting "Path" to exist and to
    ''' contain a file named "epsg". Both failures show the same message and leave the options
    ''' untouched.
    ''' </summary>
    Private Sub btnSelectProj_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectProj.Click
        'Check if the path exists and points to a folder
        Dim epsgPath As String = MachineSettings.ReadSetting("Path")
        Dim message As String = Translator.OptionsForm4
        If Not System.IO.Directory.Exists(epsgPath) Then
            MessageBox.Show(message)
            Exit Sub
        End If
        'Check if the path contains the projection file
        If epsgPath.EndsWith("\") Then
            epsgPath += "epsg"
        Else
            epsgPath += "\epsg"
        End If
        If Not System.IO.File.Exists(epsgPath) Then
            MessageBox.Show(message)
            Exit Sub
        End If
        Dim form As New ProjectionForm(_opt.LinkEPSG, _opt.LinkEPSGName, _opt.LinkEPSGParams)
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        Me.Cursor = Windows.Forms.Cursors.Default
        ' The three EPSG fields and the display text are updated only on OK. The text has the same
        ' "name (EPSG:code)" form that UpdateControls builds.
        If (form.ShowDialog(Me)) = Windows.Forms.DialogResult.OK Then
            Me.txtEPSGLink.Text = String.Format("{0} (EPSG:{1})", form.EPSGName, form.EPSG.ToString())
            _opt.LinkEPSG = form.EPSG
            _opt.LinkEPSGName = form.EPSGName
            _opt.LinkEPSGParams = form.EPSGParams
        End If
    End Sub


    ''' <summary>
    ''' Both location handlers derive the value from rdoLocationOriginal alone, so either event
    ''' leaves the same projection setting.
    ''' </summary>
    Private Sub rdoLocationWGS84_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdoLocationOriginal.CheckedChanged
        If rdoLocationOriginal.Checked Then
            _opt.LocationProj = LocationMeasurementProjection.WGS84LatLon
        Else
            _opt.LocationProj = LocationMeasurementProjection.Other
        End If
    End Sub

    Private Sub rdoLocationOther_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdoLocationOther.CheckedChanged
        If rdoLocationOriginal.Checked Then
            _opt.LocationProj = LocationMeasurementProjection.WGS84LatLon
        Else
            _opt.LocationProj = LocationMeasurementProjection.Other
        End If
    End Sub


    ''' <summary>
    ''' Pushes every `_opt` value into its control. Setting a control usually raises its handler,
    ''' which writes the same value back. Where an assignment may not raise an event because the
    ''' value is unchanged, the handler or helper is called explicitly afterwards.
    ''' </summary>
    Private Sub UpdateControls()
        txtMivolorServer.Text = _opt.MivolorServer

        txtLicense.Text = _opt.UserToken

        ' Any mode other than `DataMode.FentafenMivolor` is shown as index 1, the local-library
        ' entry.
        If _opt.MapDataMode = DataMode.FentafenMivolor Then
            cmdDataMode.SelectedIndex = 0
        Else
            cmdDataMode.SelectedIndex = 1
        End If

        ' An empty path list still gets one blank row, so the user always has a row to type into.
        fentafenLibsControls.RemoveAllItems()
        If _opt.FentafenLocalLibPaths.Count = 0 Then
            fentafenLibsControls.AddNewItem("")
        Else
            For Each path As String In _opt.FentafenLocalLibPaths
                fentafenLibsControls.AddNewItem(path)
            Next
        End If

        licensFilesControl.RemoveAllItems()
        If _opt.FentafenLicenseFilePaths.Count = 0 Then
            licensFilesControl.AddNewItem("")
        Else
            For Each path As String In _opt.FentafenLicenseFilePaths
                licensFilesControl.AddNewItem(path)
            Next
        End If


        ' The overlay list is rebuilt only if txtLicense already holds the token set two lines
        ' above.
        UpdateTileOverlays()

        rdoFeet.Checked = _opt.DistanceUnits = DistanceUnits.Feet
        rdoMeters.Checked = _opt.DistanceUnits = DistanceUnits.Meters

        chkFootprint.Checked = _opt.ShowFootprint

        chkExtension.Checked = _opt.ShowExtension

        cmbLanguage.SelectedIndex = CInt(_opt.Language)

        chkPrintDisplayProperties.Checked = _opt.PrintDisplayProperties
        chkPrintDisplayVisibleExtent.Checked = _opt.PrintDisplayVisibleExtent
        chkPrintDisplayResults.Checked = _opt.PrintDisplayResults
        chkPrintDisplayDate.Checked = _opt.PrintDisplayDate

        txtEPSGLink.Text = String.Format("{0} (EPSG:{1})", _opt.LinkEPSGName, _opt.LinkEPSG)

        ' When LogLevel is "Full", the combo selection is left as it is.
        If (_opt.LogLevel <> "Full") Then
            cmbLogLevel.SelectedIndex = cmbLogLevel.Items.IndexOf(_opt.LogLevel)
        End If

        rdoLocationOriginal.Checked = (_opt.LocationProj = LocationMeasurementProjection.WGS84LatLon)
        rdoLocationOther.Checked = (_opt.LocationProj = LocationMeasurementProjection.Other)

        ' The layout combo index is the integer value of `_opt.LayoutType`. LayoutChanged is then
        ' called directly because the selection event does not fire when the index is unchanged.
        cmbLayout.SelectedIndex = CInt(_opt.LayoutType)

        LayoutChanged()
        txtYear1.Text = _opt.Year1
        txtYear2.Text = _opt.Year2
        txtYear3.Text = _opt.Year3
        txtYear4.Text = _opt.Year4
        txtYear5.Text = _opt.Year5

        ' A stored table that is not in the list falls back to index 0, "<None>". The handler is
        ' then invoked directly so the column combos are rebuilt and matched even when the
        ' selection did not change.
        Dim tableIndex = cmbTable.Items.IndexOf(_opt.Table)
        If tableIndex = -1 Then
            tableIndex = 0
        End If
        If cmbTable.Items.Count >= tableIndex + 1 Then
            cmbTable.SelectedIndex = tableIndex
            cmbTable_SelectedIndexChanged(Nothing, Nothing)
        End If
        chkOverlays.Checked = _opt.Overlays
        txtCacheFolder.Text = _opt.CacheFolder

        chkSynchronizeViews.Checked = _opt.SynchronizeViews
        chkCenterMapAtView.Checked = _opt.CenterMapAtView
        chkCenterViewAtMap.Checked = _opt.CenterViewAtMap

        chkFastObliqueOverlay.Checked = _opt.FastObliqueOverlay
        ' The stored point count is clamped to 4..400 before it is assigned to the up-down
        ' control. For example, 2 becomes 4 and 1000 becomes 400. The explicit handler call writes
        ' the clamped value back into `_opt`.
        Dim npoints As Decimal = _opt.FastObliqueOverlayNumPoints
        If npoints < 4 Then
            npoints = 4
        End If
        If npoints > 400 Then
            npoints = 400
        End If
        updFastObliqueOverlayNumPoints.Value = npoints
        updFastObliqueOverlayNumPoints_ValueChanged(Nothing, Nothing)

        txtBaseLayerPriority.Text = _opt.BaseLayerPriority

    End Sub

    ''' <summary>
    ''' Maps combo indexes 0–4 to Mono, Dual, Tri, Tetra and Penta. With no selection (-1),
    ''' `_opt.LayoutType` is left unchanged.
    ''' </summary>
    Private Sub LayoutChanged()
        If cmbLayout.SelectedIndex = 0 Then
            _opt.LayoutType = Mivolor20.Layout.Mono
        ElseIf cmbLayout.SelectedIndex = 1 Then
            _opt.LayoutType = Mivolor20.Layout.Dual
        ElseIf cmbLayout.SelectedIndex = 2 Then
            _opt.LayoutType = Mivolor20.Layout.Tri
        ElseIf cmbLayout.SelectedIndex = 3 Then
            _opt.LayoutType = Mivolor20.Layout.Tetra
        ElseIf cmbLayout.SelectedIndex = 4 Then
            _opt.LayoutType = Mivolor20.Layout.Penta
        End If
    End Sub

  
    ''' <summary>
    ''' Writes `_opt.ToString()` to the chosen file. The dialog starts in the folder of the last
    ''' saved or opened settings file, if that file still exists. Errors while reading or storing
    ''' that remembered path are ignored so they cannot block the save.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        Dim saveDlg As New SaveFileDialog()
        saveDlg.Filter = Translator.OptionsForm7
        saveDlg.FilterIndex = 0
        Try
            Dim lastFullFilename As String = UserSettings.ReadSetting("LastSettings")
            If lastFullFilename <> String.Empty AndAlso System.IO.File.Exists(lastFullFilename) Then
                saveDlg.InitialDirectory = System.IO.Directory.GetParent(lastFullFilename).FullName
            End If
        Catch
        End Try
        If saveDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Using file = New StreamWriter(saveDlg.FileName)
                file.Write(_opt.ToString())
                file.Close()
            End Using

            Try
                UserSettings.SaveSetting("LastSettings", saveDlg.FileName)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the file into `_opt` with OpenFilename and then calls UpdateControls, because the
    ''' controls do not observe `_opt` and would otherwise show the old values.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOpen.Click
        Dim openDlg As New OpenFileDialog()
        openDlg.Filter = Translator.OptionsForm7
        openDlg.FilterIndex = 0
        Try
            Dim lastFullFilename As String = UserSettings.ReadSetting("LastSettings")
            If lastFullFilename <> String.Empty AndAlso System.IO.File.Exists(lastFullFilename) Then
                openDlg.InitialDirectory = System.IO.Directory.GetParent(lastFullFilename).FullName
            End If
        Catch
        End Try
        If openDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            _opt.OpenFilename(openDlg.FileName)
            UpdateControls()
            Try
                UserSettings.SaveSetting("LastSettings", openDlg.FileName)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Only the global language needs undoing here, because edits were made to `_opt` and never to
    ''' the caller's Options.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Translator.Language = _language
    End Sub


    ''' <summary>
    ''' Stores the chosen table name, which may be "&lt;None&gt;", then rebuilds the seven column
    ''' combos from that table's column list, each with "&lt;None&gt;" first. For example, selecting
    ''' index 1 reads `_tableinfos(0)` = "Roads,Area,X,Y" and offers "&lt;None&gt;", Area, X and Y.
    ''' </summary>
    Private Sub cmbTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbTable.SelectedIndexChanged
        Dim selected = cmbTable.SelectedIndex
        If selected < 0 Then
            Return
        End If

        _opt.Table = cmbTable.Items.Item(selected).ToString()

        cmbFieldArea.Items.Clear()
        cmbFieldBearing.Items.Clear()
        cmbFieldDistance.Items.Clear()
        cmbFieldElevation.Items.Clear()
        cmbFieldHeight.Items.Clear()
        cmbFieldX.Items.Clear()
        cmbFieldY.Items.Clear()

        cmbFieldArea.Items.Add("<None>")
        cmbFieldBearing.Items.Add("<None>")
        cmbFieldDistance.Items.Add("<None>")
        cmbFieldElevation.Items.Add("<None>")
        cmbFieldHeight.Items.Add("<None>")
        cmbFieldX.Items.Add("<None>")
        cmbFieldY.Items.Add("<None>")
        If selected > 0 Then
            Dim items() As String = _tableinfos.Item(selected - 1).Split(","c)
            If items.Length >= 1 Then
                For i = 1 To items.Length - 1
                    cmbFieldArea.Items.Add(items(i))
                    cmbFieldBearing.Items.Add(items(i))
                    cmbFieldDistance.Items.Add(items(i))
                    cmbFieldElevation.Items.Add(items(i))
                    cmbFieldHeight.Items.Add(items(i))
                    cmbFieldX.Items.Add(items(i))
                    cmbFieldY.Items.Add(items(i))
                Next i
            End If
        End If
        ' The lookups use the column names still held in `_opt`. They survive the Clear calls
        ' above because each column handler ignores a selection of -1.
        Dim areaIndex As Integer = cmbFieldArea.Items.IndexOf(_opt.ColumnArea)
        Dim bearingIndex As Integer = cmbFieldBearing.Items.IndexOf(_opt.ColumnBearing)
        Dim distanceIndex As Integer = cmbFieldDistance.Items.IndexOf(_opt.ColumnDistance)
        Dim elevationIndex As Integer = cmbFieldElevation.Items.IndexOf(_opt.ColumnElevation)
        Dim heightIndex As Integer = cmbFieldHeight.Items.IndexOf(_opt.ColumnHeight)
        Dim xIndex As Integer = cmbFieldX.Items.IndexOf(_opt.ColumnX)
        Dim yIndex As Integer = cmbFieldY.Items.IndexOf(_opt.ColumnY)

        ' A saved column missing from this table selects "<None>". The handler calls below then
        ' store "<None>" as the column; for example, ColumnX "Easting" becomes "<None>" for a
        ' table without that column.
        If areaIndex = -1 Then
            cmbFieldArea.SelectedIndex = 0
        Else
            cmbFieldArea.SelectedIndex = areaIndex
        End If
        If bearingIndex = -1 Then
            cmbFieldBearing.SelectedIndex = 0
        Else
            cmbFieldBearing.SelectedIndex = bearingIndex
        End If
        If distanceIndex = -1 Then
            cmbFieldDistance.SelectedIndex = 0
        Else
            cmbFieldDistance.SelectedIndex = distanceIndex
        End If
        If elevationIndex = -1 Then
            cmbFieldElevation.SelectedIndex = 0
        Else
            cmbFieldElevation.SelectedIndex = elevationIndex
        End If
        If heightIndex = -1 Then
            cmbFieldHeight.SelectedIndex = 0
        Else
            cmbFieldHeight.SelectedIndex = heightIndex
        End If
        If xIndex = -1 Then
            cmbFieldX.SelectedIndex = 0
        Else
            cmbFieldX.SelectedIndex = xIndex
        End If
        If yIndex = -1 Then
            cmbFieldY.SelectedIndex = 0
        Else
            cmbFieldY.SelectedIndex = yIndex
        End If
        ' Called explicitly because assigning an index equal to the current one raises no event,
        ' and `_opt` must reflect every final selection.
        cmbFieldArea_SelectedIndexChanged(Nothing, Nothing)
        cmbFieldBearing_SelectedIndexChanged(Nothing, Nothing)
        cmbFieldDistance_SelectedIndexChanged(Nothing, Nothing)
        cmbFieldHeight_SelectedIndexChanged(Nothing, Nothing)
        cmbFieldElevation_SelectedIndexChanged(Nothing, Nothing)
        cmbFieldX_SelectedIndexChanged(Nothing, Nothing)
        cmbFieldY_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' The guard skips the moment the items are cleared and no item is selected, so
    ''' `_opt.ColumnArea` keeps its value for the lookup in cmbTable_SelectedIndexChanged. The other
    ''' column handlers follow the same rule.
    ''' </summary>
    Private Sub cmbFieldArea_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFieldArea.SelectedIndexChanged
        If (cmbFieldArea.SelectedIndex >= 0) Then
            _opt.ColumnArea = cmbFieldArea.Items.Item(cmbFieldArea.SelectedIndex).ToString()
        End If
    End Sub


    Private Sub cmbFieldDistance_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFieldDistance.SelectedIndexChanged
        If (cmbFieldDistance.SelectedIndex >= 0) Then
            _opt.ColumnDistance = cmbFieldDistance.Items.Item(cmbFieldDistance.SelectedIndex).ToString()
        End If
    End Sub

    Private Sub cmbFieldHeight_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFieldHeight.SelectedIndexChanged
        If (cmbFieldHeight.SelectedIndex >= 0) Then
            _opt.ColumnHeight = cmbFieldHeight.Items.Item(cmbFieldHeight.SelectedIndex).ToString()
        End If
    End Sub

    Private Sub cmbFieldElevation_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFieldElevation.SelectedIndexChanged
        If (cmbFieldElevation.SelectedIndex >= 0) Then
            _opt.ColumnElevation = cmbFieldElevation.Items.Item(cmbFieldElevation.SelectedIndex).ToString()
        End If
    End Sub

    Private Sub cmbFieldX_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFieldX.SelectedIndexChanged
        If (cmbFieldX.SelectedIndex >= 0) Then
            _opt.ColumnX = cmbFieldX.Items.Item(cmbFieldX.SelectedIndex).ToString()
        End If
    End Sub

    Private Sub cmbFieldY_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFieldY.SelectedIndexChanged
        If (cmbFieldY.SelectedIndex >= 0) Then
            _opt.ColumnY = cmbFieldY.Items.Item(cmbFieldY.SelectedIndex).ToString()
        End If
    End Sub

    Private Sub cmbFieldBearing_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFieldBearing.SelectedIndexChanged
        If (cmbFieldBearing.SelectedIndex >= 0) Then
            _opt.ColumnBearing = cmbFieldBearing.Items.Item(cmbFieldBearing.SelectedIndex).ToString()
        End If
    End Sub


    Private Sub chkOverlays_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkOverlays.CheckedChanged
        _opt.Overlays = chkOverlays.Checked
    End Sub

    Private Sub txtCacheFolder_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCacheFolder.TextChanged
        _opt.CacheFolder = txtCacheFolder.Text
    End Sub

    ''' <summary>
    ''' The folder is stored in `_opt` directly, and the text box is then updated. Its TextChanged
    ''' handler writes the same value again.
    ''' </summary>
    Private Sub btnBrowseIconCacheFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowseIconCacheFolder.Click
        Dim foldrBrowseDlg As New FolderBrowserDialog
        foldrBrowseDlg.ShowNewFolderButton = False
        If foldrBrowseDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            _opt.CacheFolder = foldrBrowseDlg.SelectedPath
            txtCacheFolder.Text = _opt.CacheFolder
        End If
    End Sub

    Private Sub chkCenterMapAtView_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCenterMapAtView.CheckedChanged
        _opt.CenterMapAtView = chkCenterMapAtView.Checked
    End Sub

    Private Sub chkCenterViewAtMap_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCenterViewAtMap.CheckedChanged
        _opt.CenterViewAtMap = chkCenterViewAtMap.Checked
    End Sub

    Private Sub chkSynchronizeViews_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSynchronizeViews.CheckedChanged
        _opt.SynchronizeViews = chkSynchronizeViews.Checked
    End Sub

    ''' <summary>
    ''' Besides updating `_opt.LayoutType`, this shows the year boxes for each layout and moves
    ''' txtYear3 horizontally. Mono shows only box 3 at x 157. Dual shows boxes 1 and 3, with 3 at x
    ''' 230. Tri shows 3, 4 and 5, with 3 at x 50. Tetra shows 1, 2, 4 and 5. Penta shows all five.
    ''' </summary>
    Private Sub cmbLayout_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmbLayout.SelectedIndexChanged
        LayoutChanged()
        If cmbLayout.SelectedIndex = 0 Then
            layoutPicture.BackgroundImage = My.Resources.Resources.mono
            txtYear1.Visible = False
            txtYear2.Visible = False
            txtYear3.Visible = True
            txtYear4.Visible = False
            txtYear5.Visible = False
            txtYear3.Location = New Point(157, 150)
        ElseIf cmbLayout.SelectedIndex = 1 Then
            layoutPicture.BackgroundImage = My.Resources.Resources.dual
            txtYear1.Visible = True
            txtYear2.Visible = False
            txtYear3.Visible = True
            txtYear4.Visible = False
            txtYear5.Visible = False
            txtYear3.Location = New Point(230, 150)
        ElseIf cmbLayout.SelectedIndex = 2 Then
            layoutPicture.BackgroundImage = My.Resources.Resources.tri
            txtYear1.Visible = False
            txtYear2.Visible = False
            txtYear3.Visible = True
            txtYear4.Visible = True
            txtYear5.Visible = True
            txtYear3.Location = New Point(50, 150)
        ElseIf cmbLayout.SelectedIndex = 3 Then
            layoutPicture.BackgroundImage = My.Resources.Resources.tetra
            txtYear1.Visible = True
            txtYear2.Visible = True
            txtYear3.Visible = False
            txtYear4.Visible = True
            txtYear5.Visible = True
            txtYear3.Location = New Point(157, 150)
        ElseIf cmbLayout.SelectedIndex = 4 Then
            layoutPicture.BackgroundImage = My.Resources.Resources.penta
            txtYear1.Visible = True
            txtYear2.Visible = True
            txtYear3.Visible = True
            txtYear4.Visible = True
            txtYear5.Visible = True
            txtYear3.Location = New Point(157, 150)
        End If
    End Sub
    Private Sub cmbLogLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLogLevel.SelectedIndexChanged
        _opt.LogLevel = cmbLogLevel.SelectedItem.ToString()
    End Sub

    Private Sub txtYear1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtYear1.TextChanged
        _opt.Year1 = txtYear1.Text
    End Sub
    Private Sub txtYear2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtYear2.TextChanged
        _opt.Year2 = txtYear2.Text
    End Sub
    Private Sub txtYear3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtYear3.TextChanged
        _opt.Year3 = txtYear3.Text
    End Sub
    Private Sub txtYear4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtYear4.TextChanged
        _opt.Year4 = txtYear4.Text
    End Sub
    Private Sub txtYear5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtYear5.TextChanged
        _opt.Year5 = txtYear5.Text
    End Sub

    ''' <summary>
    ''' Any exception while creating or showing the proxy form is reported in a message box rather
    ''' than propagated. The four proxy fields change only on OK.
    ''' </summary>
    Private Sub btnProxySettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnProxySettings.Click
        Try
            Dim form As New ProxySettingsForm(_opt.ProxyNone, _opt.ProxyAddress, _opt.ProxyUser, _opt.ProxyPassword)
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            Me.Cursor = Windows.Forms.Cursors.Default
            If (form.ShowDialog(Me)) = Windows.Forms.DialogResult.OK Then
                _opt.ProxyNone = form.ProxyNone
                _opt.ProxyAddress = form.ProxyAddress
                _opt.ProxyUser = form.ProxyUser
                _opt.ProxyPassword = form.ProxyPassword
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub btnDeleteCache_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteCache.Click
        Cursor = Cursors.WaitCursor
        DeleteCache()
        Cursor = Cursors.Default
    End Sub
    Private Sub txtBaseLayerPriority_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBaseLayerPriority.TextChanged
        _opt.BaseLayerPriority = txtBaseLayerPriority.Text
    End Sub

    Private Sub chkFastObliqueOverlay_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkFastObliqueOverlay.CheckedChanged
        _opt.FastObliqueOverlay = chkFastObliqueOverlay.Checked
    End Sub

    ''' <summary>
    ''' Convert.ToInt32 rounds the Decimal value of the up-down control to a whole point count.
    ''' </summary>
    Private Sub updFastObliqueOverlayNumPoints_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles updFastObliqueOverlayNumPoints.ValueChanged
        _opt.FastObliqueOverlayNumPoints = Convert.ToInt32(updFastObliqueOverlayNumPoints.Value)
    End Sub

    ''' <summary>
    ''' With an empty token the list is left untouched. Otherwise it is refilled from
    ''' GetAvailableOverlays, skipping the "empty" entry, and the entries named in the
    ''' comma-separated `_opt.TileOverlays` are preselected. For example, "a,c" with a, b and c
    ''' available selects a and c.
    ''' </summary>
    Private Sub UpdateTileOverlays()
        Try
            ' Suspending the selection handler stops each SetSelected call from rewriting
            ' TileOverlays to only the items added so far. Finally makes sure the flag is reset
            ' and painting is resumed even if the refill throws.
            _suspandListBoxOverlaysChanged = True
            ListBoxOverlays.BeginUpdate()
            If (txtLicense.Text <> "") Then
                Dim availableOverlays As List(Of String) = GetAvailableOverlays()
                Dim i As Integer
                ListBoxOverlays.Items.Clear()
                For i = 0 To availableOverlays.Count - 1
                    If availableOverlays(i) <> "empty" Then
                        Dim index = ListBoxOverlays.Items.Add(availableOverlays(i))
                        If _opt.TileOverlays.Split(","c).Contains(availableOverlays(i)) Then
                            ListBoxOverlays.SetSelected(index, True)
                        End If
                    End If
                Next
            End If
        Finally
            _suspandListBoxOverlaysChanged = False
            ListBoxOverlays.EndUpdate()
        End Try
    End Sub


    ''' <summary>
    ''' Queries the data loader with the current user token for layer data and returns the distinct
    ''' layer names in the order they are first seen. On any exception the error is logged and the
    ''' names gathered before the failure are returned, which may be an empty list.
    ''' </summary>
    Public Function GetAvailableOverlays() As List(Of String)
        Dim layers As New List(Of String)

        Try
            Dim loader As BSDKW.BDataLoader = BSDK.CreateNewDataLoader()
            loader.AddDataSource(DataSourceFlags.RegisteredUrl, String.Format("blomurbex3dserver:{0}", _opt.UserToken))
            Dim dataInfo() As AvailableData = Nothing
            loader.GetAvailableData(dataInfo, BLdatatype.BLayer)
            For Each data As AvailableData In dataInfo
                If Not layers.Contains(data.Layer) Then
                    layers.Add(data.Layer)
                End If
            Next
        Catch exp As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "OptionsForm.vb", "GetAvailableOverlays", exp.ToString()), "Error")
        End Try
        Return layers

    End Function


    ''' <summary>
    ''' The overlay query runs when focus leaves the license box, not on each keystroke, because
    ''' TextChanged only stores the token.
    ''' </summary>
    Private Sub txtLicense_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtLicense.Leave
        UpdateTileOverlays()
    End Sub

    ''' <summary>
    ''' Rebuilds TileOverlays as the selected items joined by commas, for example "a,b". A selection
    ''' of nothing gives an empty string.
    ''' </summary>
    Private Sub ListBoxOverlays_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxOverlays.SelectedIndexChanged
        If Not _suspandListBoxOverlaysChanged Then
            Dim sb As New StringBuilder()
            Dim appendComma As Boolean = False
            For Each item As String In ListBoxOverlays.SelectedItems
                If appendComma Then
                    sb.Append(",")
                End If
                sb.Append(item)
                appendComma = True
            Next
            _opt.TileOverlays = sb.ToString()
        End If
    End Sub

    ''' <summary>
    ''' If no library-related option changed, the dialog closes with OK without verification.
    ''' Otherwise a failed VerifyLicense keeps the dialog open after the error message, with the
    ''' per-row errors already shown in the controls.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click

        If _localLibOptionsChanged = False OrElse VerifyLicense() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show(Translator.ErrorsInFentafenLibraries, "Libray error")
        End If
    End Sub

    ''' <summary>
    ''' Verification applies only in local-library mode and returns True in every other mode. The
    ''' mode is read through the Options property, which reflects `_opt`.
    ''' </summary>
    Private Function VerifyLicense() As Boolean
        Dim success As Boolean = True
        If Options.MapDataMode = DataMode.FentafenLocalLib Then
            Try
                ' And is used instead of AndAlso so that both lists are checked and every
                ' duplicate row in either control gets its error, even when the first check
                ' already failed.
                success = success And Not CheckForDuplicates(_opt.FentafenLocalLibPaths, fentafenLibsControls, Translator.DuplicateLibraryPath)
                success = success And Not CheckForDuplicates(_opt.FentafenLicenseFilePaths, licensFilesControl, Translator.DuplicateLicensePath)
                If success Then
                    Dim index As Integer
                    Dim licenseres As VerifyLicenseResult
                    ' Row index in fentafenLibsControls is assumed to match the position in
                    ' FentafenLocalLibPaths.
                    For index = 0 To _opt.FentafenLocalLibPaths.Count - 1
                        ' Each library path is checked against the full list of license files.
                        ' Every row has its error either cleared or set, and the loop continues
                        ' after a failure so all bad rows are marked in one pass.
                        licenseres = LicenseUtilities.VerifyLicense(_opt.FentafenLocalLibPaths(index), _opt.FentafenLicenseFilePaths)
                        If licenseres = VerifyLicenseResult.Success Then
                            fentafenLibsControls.ShowError(index, Nothing)
                        Else
                            fentafenLibsControls.ShowError(index, GetMessage(licenseres))
                            success = False
                        End If
                    Next
                End If
            Catch exp As Exception
                ' Probably wrong license file syntax
                MessageBox.Show(GetMessage(VerifyLicenseResult.Unknown), "License error")
                ' VerifyLicenseResult.Unknown maps through GetMessage's Case Else to the
                ' invalid-license text.
                success = False
            End Try
        Else
            success = True
        End If
        Return success
    End Function


    ''' <summary>
    ''' Converts a verification result into translated text. Unknown and any result not listed here
    ''' share the invalid-license message.
    ''' </summary>
    Private Function GetMessage(result As VerifyLicenseResult) As String
        Select Case result
            Case VerifyLicenseResult.InvalidLicense
                Return Translator.InvalidLicense
            Case VerifyLicenseResult.MetadataFileNotFound
                Return Translator.LibraryMetaFileNotFound
            Case VerifyLicenseResult.MissingLicense
                Return Translator.SpecifyLicenseFile
            Case VerifyLicenseResult.PathNotExists
                Return Translator.LibraryPathDoNotExists
            Case Else
                Return Translator.InvalidLicense
        End Select
    End Function

    ''' <summary>
    ''' Returns True if any path equals an earlier one under PathEquals. Only the later occurrence
    ''' is marked. For example, with paths A, B and A, row 2 shows the message and row 0 does not.
    ''' </summary>
    Private Function CheckForDuplicates(paths As List(Of String), controls As MultiFileBrowserControl, message As String) As Boolean
        Dim success As Boolean = False
        For i = 0 To paths.Count - 1
            For j = 0 To i - 1
                If paths(i).PathEquals(paths(j)) Then
                    success = True
                    controls.ShowError(i, message)
                End If
            Next
        Next
        Return success

    End Function

End Class
