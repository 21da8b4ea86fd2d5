' Handles the viewer's menu commands. It exports each active view to a JPEG, adding a world file
' for orthographic views, and it prints or previews through one shared print document that is fed
' by ExportAllToCache. It also covers page setup, the options dialog, layout and language choices,
' and the help entries. Options flow from the dialog into SetOptions, which compares each new
' value with UserSettings.Settings before copying it over, then raises events and rebuilds views
' only for what differs. ChangeLanguage sets the translator's language first, then re-reads every
' caption and tooltip and passes the change to each view frame.
Imports System.IO
Imports Mivolor.Controls

Partial Public Class MivolorViewer
    Inherits UserControl

    '' File Menu

    ''' <summary>
    ''' Export the screen map renderer to an image
    ''' </summary>
    ''' <remarks>
    ''' All active views are exported to JPEG images
    ''' </remarks>
    Private Sub ExportStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportStripMenuItem.Click
        ' An exception ends the loop. Images and world files already written for earlier views
        ' stay on disk, and the error is logged and shown.
        Try
            Dim dia As New SaveFileDialog

            ' The filter string comes from the translator, and FilterIndex 1 preselects its first
            ' entry.
            dia.Filter = Translator.MainFormString13
            dia.FilterIndex = 1

            ' Cancelling returns before any file is created.
            If dia.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub


            ' Every active view writes its own file, named from the one base name the user chose.
            Dim fbase As String = dia.FileName, fname As String
            For i = 0 To _activeviewframes.Length - 1
                ' For ViewIndex 2 in EastOriented, the suffix is "_view2_EastOriented", so
                ' "map.jpg" becomes "map_view2_EastOriented.jpg". EndsWith is case-sensitive here,
                ' so "map.JPG" becomes "map.JPG_view2_EastOriented.jpg".
                Dim viewSuffix As String = "_view" & _activeviewframes(i).ViewIndex & "_" & _activeviewframes(i).MapMain.Orientation.ToString
                If fbase.EndsWith(".jpg") Then
                    fname = fbase.Replace(".jpg", viewSuffix & ".jpg")
                Else
                    fname = fbase & viewSuffix & ".jpg"
                End If

                Dim b As Bitmap
                ' The bitmap is saved as JPEG and disposed right away, so only one view's image is
                ' held in memory at a time.
                b = _activeviewframes(i).MapMain.ExportMapToBitmap(False)
                b.Save(fname, System.Drawing.Imaging.ImageFormat.Jpeg)
                b.Dispose()

                ' Only orthographic views get a .jgw world file. Other view types get just the
                ' JPEG.
                If _activeviewframes(i).MapMain.View = ViewType.Ortho Then
                    'Saved world file for georeferencing
                    Dim m As Map = _activeviewframes(i).MapMain
                    Dim vr As Bounds = m.Bounds
                    ' Ground units per pixel are the bounds width divided by the map's Width. For
                    ' example, 500 units across a Width of 1000 gives 0.5. The same value is used
                    ' for both axes.
                    Dim pixelSize As Double = vr.Width / m.Width
                    Dim xScale As Double = pixelSize
                    ' In the default case, rows run downward while y grows upward, so the row step
                    ' is negative.
                    Dim yScale As Double = -pixelSize
                    ' b1 and b2 are the world file's two rotation terms. They are zero unless the
                    ' orientation turns the axes by a quarter.
                    Dim b1 As Double = 0, b2 As Double = 0

                    ' Half a pixel is added or subtracted, towards the inside of the extent, because a
                    ' world file gives the centre of the upper-left pixel, not its corner.
                    Dim mb As Bounds = _activeviewframes(i).MapMain.Extent,
                    x0 As Double = mb.Left + pixelSize / 2,
                    y0 As Double = mb.Top - pixelSize / 2

                    ' In the East case, columns step toward smaller x and rows toward larger y,
                    ' and the origin moves to the bottom-right. With pixel size 0.5, Right 100 and
                    ' Bottom 0, this gives x0 = 99.75 and y0 = 0.25.
                    If _activeviewframes(i).MapMain.Orientation = OrientationType.EastOriented Then
                        xScale = -pixelSize
                        yScale = pixelSize
                        b1 = 0
                        b2 = 0
                        x0 = mb.Right - pixelSize / 2
                        y0 = mb.Bottom + pixelSize / 2
                    ElseIf _activeviewframes(i).MapMain.Orientation = OrientationType.SouthOriented Then
                        ' In the South case, the x and y scales are zero, so each column lowers y
                        ' by a pixel and each row lowers x by a pixel. The reference pixel is
                        ' top-right.
                        xScale = 0
                        yScale = 0
                        b1 = -pixelSize
                        b2 = -pixelSize
                        x0 = mb.Right - pixelSize / 2
                        y0 = mb.Top - pixelSize / 2
                    ElseIf _activeviewframes(i).MapMain.Orientation = OrientationType.WestOriented Then
                        ' In the West case, each column raises y and each row raises x by a pixel,
                        ' with the reference pixel at the bottom-left.
                        xScale = 0
                        yScale = 0
                        b1 = pixelSize
                        b2 = pixelSize
                        x0 = mb.Left + pixelSize / 2
                        y0 = mb.Bottom + pixelSize / 2
                    End If

                    ' The world file sits beside the image with the same name and the .jgw
                    ' extension, which is how GIS tools pair it with the JPEG.
                    Dim worldFilePath As String = System.IO.Path.ChangeExtension(fname, "jgw")
                    Dim fss As New System.IO.FileStream(worldFilePath, System.IO.FileMode.Create)
                    Dim sw As New System.IO.StreamWriter(fss)
                    ' The six values are written in the standard world file order: x scale, the
                    ' two rotation terms, y scale, then the x and y of the reference pixel. The
                    ' en-US format keeps a dot as the decimal separator whatever the user's
                    ' culture is.
                    sw.WriteLine(xScale.ToString(_numberFormat_EnUS))
                    sw.WriteLine(b1.ToString(_numberFormat_EnUS))
                    sw.WriteLine(b2.ToString(_numberFormat_EnUS))
                    sw.WriteLine(yScale.ToString(_numberFormat_EnUS))
                    sw.WriteLine(x0.ToString(_numberFormat_EnUS))
                    sw.WriteLine(y0.ToString(_numberFormat_EnUS))
                    ' The file is flushed and closed before the next view is handled, so the world
                    ' file is complete as soon as its image is.
                    sw.Flush()
                    sw.Close()
                    sw.Dispose()
                    fss.Dispose()
                End If

                ' One log entry is written per view, only after its image (and world file, if any)
                ' were written without error.
                Logger.WriteEntry("Exporting to image " & fname, "Information")
            Next

        Catch ex As Exception
            ' Unlike the print handlers, export failures are both logged and shown to the user.
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "ExportStripMenuItem_Click", ex.ToString), "Error")
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts saving measurements to database usin the controls
    ''' </summary>
    Private Sub StartSavingMeasurementsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StartSavingMeasurementsToolStripMenuItem.Click
        ' The menu item works as a toggle. Its checked state is what the event carries, and the
        ' caption switches to the opposite action.
        StartSavingMeasurementsToolStripMenuItem.Checked = Not StartSavingMeasurementsToolStripMenuItem.Checked
        If StartSavingMeasurementsToolStripMenuItem.Checked Then
            StartSavingMeasurementsToolStripMenuItem.Text = Translator.NotSaveButtonText
        Else
            StartSavingMeasurementsToolStripMenuItem.Text = Translator.SaveButtonText
        End If
        Logger.WriteEntry("Raising event SaveButtonChanged " & StartSavingMeasurementsToolStripMenuItem.Checked, "Information")
        ' The event reports the new checked state to handlers outside this control.
        RaiseEvent SaveButtonChanged(StartSavingMeasurementsToolStripMenuItem.Checked)

    End Sub
    ''' <summary>
    ''' Print the current view
    ''' </summary>
    ''' <remarks>
    ''' Prints all active views
    ''' </remarks>
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintToolStripMenuItem.Click
        Try
            Dim fnames() As String
            Dim texts() As String
            ' There is one caption text per active view, in the same order as _activeviewframes.
            ' With no active views, the array is empty.
            ReDim texts(_activeviewframes.Length - 1)

            For i = 0 To _activeviewframes.Length - 1
                texts(i) = _activeviewframes(i).GetImageProperties
            Next
            ' The texts are set on the document before the export, so they stay assigned even when
            ' the export returns Nothing and printing stops.
            MivolorPrintDocument1.Texts = texts

            ' ExportAllToCache supplies the image files to print. Nothing means there is nothing
            ' to print, and the method leaves quietly.
            fnames = ExportAllToCache()

            If fnames Is Nothing Then Exit Sub

            MivolorPrintDocument1.FileNames = fnames
            ' Printing starts without a printer dialog and uses the document's current printer and
            ' page settings. Errors are only logged.
            MivolorPrintDocument1.Print()

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "PrintToolStripMenuItem_Click", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Preview the printing of the current image
    ''' </summary>
    Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintPreviewToolStripMenuItem.Click
        Try
            Dim fnames() As String
            Dim texts() As String
            ReDim texts(_activeviewframes.Length - 1)
            Dim i As Integer

            For i = 0 To _activeviewframes.Length - 1
                texts(i) = _activeviewframes(i).GetImageProperties
            Next
            ' This is the same preparation as printing: the texts first, then the cached image
            ' files, both on the shared print document.
            MivolorPrintDocument1.Texts = texts

            fnames = ExportAllToCache()

            If fnames Is Nothing Then Exit Sub

            MivolorPrintDocument1.FileNames = fnames

            Dim preview As New PrintPreviewDialog()

            With preview
                .Document = MivolorPrintDocument1
                ' ShowDialog is modal, so the controller is reset only after the preview window
                ' closes.
                .ShowDialog()
            End With
            ' Mono's preview leaves its own controller on the document, so printing goes through the
            ' standard one again.
            MivolorPrintDocument1.PrintController = New Printing.StandardPrintController()

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "PrintPreviewToolStripMenuItem_Click", ex.ToString), "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Change printing page setup
    ''' </summary>
    Private Sub PrintSetupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintSetupToolStripMenuItem.Click
        Try
            Dim pageDiag As New System.Windows.Forms.PageSetupDialog

            With pageDiag
                .Document = MivolorPrintDocument1

                ' The document's margins and printer name are assigned only when the user confirms
                ' with OK.
                If .ShowDialog = DialogResult.OK Then
                    MivolorPrintDocument1.DefaultPageSettings.Margins = pageDiag.PageSettings.Margins
                    MivolorPrintDocument1.PrinterSettings.PrinterName = pageDiag.PrinterSettings.PrinterName
                End If
            End With

        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "PrintSetupToolStripMenuItem_Click", ex.ToString), "Error")
        End Try
    End Sub

    '' Settings Menu

    Private Sub SettingsStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SettingsStripMenuItem.Click
        ' A copy of the current settings is taken before the dialog opens. It is the baseline that
        ' GetChanges compares the confirmed options against.
        Dim opt As New Options
        opt.CopyValues(UserSettings.Settings)

        Dim dia As New OptionsForm(_tableinfos, UserSettings.Settings)

        If dia.ShowDialog(Me) = DialogResult.OK Then
            ' The options are applied first, and then the differences from the snapshot are logged
            ' one line per change, with empty lines dropped by the split.
            SetOptions(dia.Options)
            Logger.WriteEntry("Changing settings", "Information")
            Dim chan As String = dia.Options.GetChanges(opt)
            Logger.WriteEntries(chan.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries), "Information")
        End If

    End Sub

    Private Sub LayoutStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SingleToolStripMenuItem.Click, DualToolStripMenuItem.Click,
        ThreeViewsToolStripMenuItem.Click, FourViewsToolStripMenuItem.Click, PentaViewToolStripMenuItem.Click

        ' The layout is chosen by the sender's control name. A sender not listed exits without any
        ' change.
        Dim tsmi As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim newLayout As Mivolor20.Layout

        Select Case tsmi.Name
            Case "SingleToolStripMenuItem"
                newLayout = Mivolor20.Layout.Mono
            Case "DualToolStripMenuItem"
                newLayout = Mivolor20.Layout.Dual
            Case "ThreeViewsToolStripMenuItem"
                newLayout = Mivolor20.Layout.Tri
            Case "FourViewsToolStripMenuItem"
                newLayout = Mivolor20.Layout.Tetra
            Case "PentaViewToolStripMenuItem"
                newLayout = Mivolor20.Layout.Penta
            Case Else
                Exit Sub
        End Select

        ' Choosing the layout that is already active does nothing. Otherwise the setting is
        ' updated before ChangeLayout runs, then saved, and the views are re-initialised with
        ' False. SetOptions passes True instead.
        If UserSettings.Settings.LayoutType <> newLayout Then
            UserSettings.Settings.LayoutType = newLayout
            ChangeLayout(newLayout)
            UserSettings.Settings.SaveLayoutSettings()

            InitializeDefault(False)
        End If
    End Sub

    Private Sub LanguageToolStripMenuItem_DropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles LanguageToolStripMenuItem.DropDownItemClicked

        Dim l As Language
        'Determine what language to use
        Select Case e.ClickedItem.Name
            Case "EnglishToolStripMenuItem"
                l = Language.en
            Case "EspañolToolStripMenuItem"
                l = Language.es
            Case "DeutschToolStripMenuItem"
                l = Language.de
            Case "FrançaisToolStripMenuItem"
                l = Language.fr
            Case "ItalianoToolStripMenuItem"
                l = Language.it
            Case "NederlandsToolStripMenuItem"
                l = Language.nl
            Case "PortuguésToolStripMenuItem"
                l = Language.pt
            Case "DanskToolStripMenuItem"
                l = Language.da
            Case "NorskToolStripMenuItem"
                l = Language.no
            Case "SuomiToolStripMenuItem"
                l = Language.fi
            Case "RomânaToolStripMenuItem"
                l = Language.ro
        End Select

        ' Only a real change switches the language and saves it. Clicking the current language
        ' does nothing.
        If UserSettings.Settings.Language <> l Then
            UserSettings.Settings.Language = l
            ChangeLanguage(l)
            UserSettings.Settings.SaveLanguageSettings()
        End If
    End Sub

    ''' <summary>
    ''' Send a feedback email
    ''' </summary>
    Private Sub SendFeedbackToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SendFeedbackToolStripMenuItem.Click
        ' Create the message to the recipient
        Const recipientAddress As String = "feedback@mail.example"
        Const subject As String = "Suggestion for Mivolor plug-in 3.2.0"
        Const body As String = "Add your suggestion or error report here"
        ' A mailto URI is built, with the subject and body given as query parameters.
        Dim message As String = [String].Format("mailto:{0}?subject={1}&body={2}", recipientAddress, subject, body)
        ' The URI is cut to at most 1024 characters. Shorter messages pass through unchanged.
        message = message.Substring(0, Math.Min(1024, message.Length))

        Try
            ' Starting a mailto URI hands it to the system's default mail handler. Failures, such
            ' as no handler being registered, are only logged.
            System.Diagnostics.Process.Start(message)
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "SendFeedbackToolStripMenuItem_Click", ex.ToString), "Error")
        End Try
    End Sub
    Private Sub FentafenWebsiteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FentafenWebsiteToolStripMenuItem.Click
        Try
            ' This opens the address in the default browser. Any failure is only logged.
            System.Diagnostics.Process.Start("http://www.company.example")
        Catch ex As Exception
            Logger.WriteEntry(String.Format("{0} : {1} {2}", "MivolorViewer.vb", "FentafenWebsiteToolStripMenuItem_Click", ex.ToString), "Error")
        End Try
    End Sub
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim f As New AboutBoxForm
        ' The about box is modeless and owned by this control, so the viewer stays usable while it
        ' is open.
        f.Show(Me)
    End Sub

    Private Sub ChangeLanguage(ByVal l As Language)

        ' The translator's language must change first, because every caption read below takes its
        ' text from the Translator properties.
        Translator.Language = l

        Dim itemToolStrip As ToolStripItem

        ' Every drop-down item is cast to ToolStripMenuItem, so any other item type in this menu
        ' would throw InvalidCastException. All checks are cleared first, so only the chosen
        ' language ends up checked.
        For Each itemToolStrip In LanguageToolStripMenuItem.DropDownItems
            CType(itemToolStrip, ToolStripMenuItem).Checked = False
        Next
        Select Case l
            Case Language.da
                DanskToolStripMenuItem.Checked = True
            Case Language.de
                DeutschToolStripMenuItem.Checked = True
            Case Language.en
                EnglishToolStripMenuItem.Checked = True
            Case Language.es
                EspañolToolStripMenuItem.Checked = True
            Case Language.fi
                SuomiToolStripMenuItem.Checked = True
            Case Language.fr
                FrançaisToolStripMenuItem.Checked = True
            Case Language.it
                ItalianoToolStripMenuItem.Checked = True
            Case Language.nl
                NederlandsToolStripMenuItem.Checked = True
            Case Language.no
                NorskToolStripMenuItem.Checked = True
            Case Language.pt
                PortuguésToolStripMenuItem.Checked = True
            Case Language.ro
                RomânaToolStripMenuItem.Checked = True
        End Select

        '' File menu
        FileMenu.Text = Translator.FileMenu
        SettingsMenu.Text = Translator.SettingsMenu
        HelpMenu.Text = Translator.HelpMenu
        HelpMenu.ToolTipText = Translator.HelpMenuTooltip

        ' The save toggle's caption depends on its current state, matching the rule in its click
        ' handler.
        If StartSavingMeasurementsToolStripMenuItem.Checked Then
            StartSavingMeasurementsToolStripMenuItem.Text = Translator.NotSaveButtonText
        Else
            StartSavingMeasurementsToolStripMenuItem.Text = Translator.SaveButtonText
        End If
        ExportStripMenuItem.Text = Translator.ExportButtonText
        PrintToolStripMenuItem.Text = Translator.PrintButtonText
        PrintPreviewToolStripMenuItem.Text = Translator.PrintPreviewButtonText
        PrintSetupToolStripMenuItem.Text = Translator.PageSetupButtonText

        LayerManagerStripButton.ToolTipText = Translator.LayerManagerButtonTooltip
        ZoomInStripButton.ToolTipText = Translator.ZoomInButtonTooltip
        ZoomOutStripButton.ToolTipText = Translator.ZoomOutButtonTooltip
        XYStripButton.ToolTipText = Translator.XYButtonTooltip
        LocationStripButton.ToolTipText = Translator.LocationButtonTooltip
        DistanceStripButton.ToolTipText = Translator.DistanceButtonTooltip
        BearingStripButton.ToolTipText = Translator.BearingButtonTooltip
        AreaStripButton.ToolTipText = Translator.AreaButtonTooltip
        HeightStripButton.ToolTipText = Translator.HeightButtonTooltip
        ElevationStripButton.ToolTipText = Translator.ElevationButtonTooltip

        '' Settings menu
        SettingsStripMenuItem.Text = Translator.SettingsButtonText

        LayoutToolStripMenuItem.Text = Translator.OptionsFormtabPageLayout
        SingleToolStripMenuItem.Text = Translator.OptionsFormrdoMono
        DualToolStripMenuItem.Text = Translator.OptionsFormrdoDual
        ThreeViewsToolStripMenuItem.Text = Translator.OptionsFormrdoTri
        FourViewsToolStripMenuItem.Text = Translator.OptionsFormrdoTetra
        PentaViewToolStripMenuItem.Text = Translator.OptionsFormrdoPenta

        LanguageToolStripMenuItem.Text = Translator.LanguageButtonText

        FentafenWebsiteToolStripMenuItem.Text = Translator.FentafenWebsiteButtonText
        SendFeedbackToolStripMenuItem.Text = Translator.SendFeedbackButtonText
        AboutToolStripMenuItem.Text = Translator.AboutButtonText

        ReloadStripButton.ToolTipText = Translator.ReloadButtonTooltip
        RubberStripButton.ToolTipText = Translator.RubberButtonTooltip
        ExportImageStripButton.ToolTipText = Translator.ExportRegionButtonText

        'Change now language for all views
        Dim view As ViewFrame
        ' All view frames are updated, not only the active ones, so hidden frames already show the
        ' new language when a layout reveals them.
        For Each view In _viewframes
            view.ChangeLanguage()
        Next

    End Sub

    Private Sub SetOptions(ByVal opt As Options)

        ' Every change flag must be computed before CopyValues below. After the copy, the settings
        ' equal opt, and every comparison would be false.
        Dim chLang As Boolean = Not UserSettings.Settings.Language = opt.Language
        Dim chTable As Boolean = Not UserSettings.Settings.Table = opt.Table
        Dim chAreaCol As Boolean = Not UserSettings.Settings.ColumnArea = opt.ColumnArea
        Dim chBearingCol As Boolean = Not UserSettings.Settings.ColumnBearing = opt.ColumnBearing
        Dim chDistanceCol As Boolean = Not UserSettings.Settings.ColumnDistance = opt.ColumnDistance
        Dim chElevationCol As Boolean = Not UserSettings.Settings.ColumnElevation = opt.ColumnElevation
        Dim chHeightCol As Boolean = Not UserSettings.Settings.ColumnHeight = opt.ColumnHeight
        Dim chXCol As Boolean = Not UserSettings.Settings.ColumnX = opt.ColumnX
        Dim chYCol As Boolean = Not UserSettings.Settings.ColumnY = opt.ColumnY
        Dim chLayout As Boolean = Not UserSettings.Settings.LayoutType = opt.LayoutType
        Dim chToken As Boolean = Not UserSettings.Settings.UserToken = opt.UserToken
        Dim chMapDataMode As Boolean = Not UserSettings.Settings.MapDataMode = opt.MapDataMode
        ' The library and license paths are arrays, so they are compared through
        ' Extensions.ArrayEqualTo.
        Dim chLocalLibs As Boolean = Not Extensions.ArrayEqualTo(UserSettings.Settings.FentafenLocalLibPaths, opt.FentafenLocalLibPaths)
        Dim chLicenseFiles As Boolean = Not Extensions.ArrayEqualTo(UserSettings.Settings.FentafenLicenseFilePaths, opt.FentafenLicenseFilePaths)
        Dim chServer As Boolean = Not UserSettings.Settings.MivolorServer = opt.MivolorServer
        Dim chOverlays As Boolean = Not UserSettings.Settings.Overlays = opt.Overlays
        Dim chCntMapVw As Boolean = Not UserSettings.Settings.CenterMapAtView = opt.CenterMapAtView
        Dim chCntVwMap As Boolean = Not UserSettings.Settings.CenterViewAtMap = opt.CenterViewAtMap
        Dim chLinkP As Boolean = Not UserSettings.Settings.LinkEPSGParams = opt.LinkEPSGParams

        Dim chY1 As Boolean = Not UserSettings.Settings.Year1 = opt.Year1
        Dim chY2 As Boolean = Not UserSettings.Settings.Year2 = opt.Year2
        Dim chY3 As Boolean = Not UserSettings.Settings.Year3 = opt.Year3
        Dim chY4 As Boolean = Not UserSettings.Settings.Year4 = opt.Year4
        Dim chY5 As Boolean = Not UserSettings.Settings.Year5 = opt.Year5
        ' A change to any one of the four proxy fields counts as a proxy change.
        Dim chDownPrx As Boolean = Not UserSettings.Settings.ProxyNone = opt.ProxyNone OrElse
                                   Not UserSettings.Settings.ProxyAddress = opt.ProxyAddress OrElse
                                   Not UserSettings.Settings.ProxyUser = opt.ProxyUser OrElse
                                   Not UserSettings.Settings.ProxyPassword = opt.ProxyPassword
        Dim chFastOverlay As Boolean = Not UserSettings.Settings.FastObliqueOverlay = opt.FastObliqueOverlay
        Dim chFastOverlayNumPoints As Boolean = Not UserSettings.Settings.FastObliqueOverlayNumPoints = opt.FastObliqueOverlayNumPoints
        Dim chTileLayer As Boolean = Not UserSettings.Settings.TileOverlays = opt.TileOverlays
        Dim chBaseMapLayer As Boolean = Not UserSettings.Settings.BaseLayerPriority = opt.BaseLayerPriority

        ' UpdateExtents needs both the old and the new LinkEPSG values and parameters, so it runs
        ' before the settings are overwritten. Only a change in LinkEPSGParams triggers it.
        If chLinkP Then
            ''This function updates the references of the map to the new system, hidden frames too
            For Each frame As ViewFrame In _viewframes
                frame.UpdateExtents(UserSettings.Settings.LinkEPSG,
                                   opt.LinkEPSG,
                                   UserSettings.Settings.LinkEPSGParams,
                                   opt.LinkEPSGParams)
            Next
        End If

        ' From here on, UserSettings.Settings holds the new values, so event handlers and the
        ' calls below read the updated settings.
        UserSettings.Settings.CopyValues(opt)
        UserSettings.Settings.SaveGeneralUserSettings()
        If chCntMapVw Then RaiseEvent CenterMapAtViewChanged(UserSettings.Settings.CenterMapAtView)
        If chCntVwMap Then RaiseEvent CenterViewAtMapChanged(UserSettings.Settings.CenterViewAtMap)

        ' The language is applied through ChangeLanguage and saved apart from the general
        ' settings.
        If chLang Then
            ChangeLanguage(opt.Language)
            UserSettings.Settings.SaveLanguageSettings()
        End If
        ' Each storage target (table and field names) raises its own event, and only when it
        ' changed.
        If chTable Then RaiseEvent TableForSavingChanged(opt.Table)
        If chAreaCol Then RaiseEvent FieldAreaForSavingChanged(opt.ColumnArea)
        If chBearingCol Then RaiseEvent FieldBearingForSavingChanged(opt.ColumnBearing)
        If chDistanceCol Then RaiseEvent FieldDistanceForSavingChanged(opt.ColumnDistance)
        If chElevationCol Then RaiseEvent FieldElevationForSavingChanged(opt.ColumnElevation)
        If chHeightCol Then RaiseEvent FieldHeightForSavingChanged(opt.ColumnHeight)
        If chXCol Then RaiseEvent FieldXForSavingChanged(opt.ColumnX)
        If chYCol Then RaiseEvent FieldYForSavingChanged(opt.ColumnY)

        If chLayout Then
            ChangeLayout(opt.LayoutType)
            UserSettings.Settings.SaveLayoutSettings()
        End If

        ' Each year setting maps to one fixed view frame: Year1 to ViewFrame1, and so on up to
        ' Year5.
        If chY1 Then
            ViewFrame1.SetDateFilter(UserSettings.Settings.Year1)
        End If
        If chY2 Then
            ViewFrame2.SetDateFilter(UserSettings.Settings.Year2)
        End If
        If chY3 Then
            ViewFrame3.SetDateFilter(UserSettings.Settings.Year3)
        End If

        If chY4 Then
            ViewFrame4.SetDateFilter(UserSettings.Settings.Year4)
        End If
        If chY5 Then
            ViewFrame5.SetDateFilter(UserSettings.Settings.Year5)
        End If


        ' The views are re-initialised with True after ChangeLayout, and only when the layout,
        ' token, server, proxy, map data mode, library paths or license paths changed.
        If chLayout OrElse chToken OrElse chServer OrElse chDownPrx OrElse chMapDataMode OrElse chLocalLibs OrElse chLicenseFiles Then
            InitializeDefault(True)
        End If

        Dim view As ViewFrame
        ' Every frame, active or hidden, re-reads the settings after any re-initialisation.
        For Each view In _viewframes
            view.SetSettings()
        Next

        If chOverlays Then
            ' The layer manager button mirrors the overlay permission before the event reports it.
            LayerManagerStripButton.Checked = UserSettings.Settings.Overlays
            RaiseEvent OverlaysPermissionChanged(UserSettings.Settings.Overlays)
        End If

        Dim v As ViewFrame
        ' Only active frames get the new tile overlay and base layer values. A base layer change
        ' alone causes no refresh here.
        For Each v In _activeviewframes
            If chTileLayer Then v.SetTileOverlays(opt.TileOverlays)
            If chBaseMapLayer Then v.SetBaseLayerPriority(UserSettings.Settings.BaseLayerPriority)
        Next
        ' The maps are refreshed in a second pass, after every active frame has its new tile
        ' setting.
        If chTileLayer Then
            For Each v In _activeviewframes
                v.MapMain.RefreshMap()
            Next
        End If

    End Sub

End Class
