Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Mivolor.Controls
Imports Mivolor20
Imports Xunit

' Print, settings dialog, language, help, layer manager and view status-bar jobs, driven through the
' viewer's own menu items, buttons and dialogs as a user drives them. Mono opens its print dialogs
' only where a printer is installed (CUPS with its PDF printer will do).
Public Class MenuAndDialogJobsTests

    ''' <summary>
    ''' Non-public instance members. They are used to reach the print document, a row's error
    ''' provider and protected handlers through reflection.
    ''' </summary>
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' Reads the viewer's non-public print document, so the tests can see the texts and files that
    ''' the menu items produce.
    ''' </summary>
    Private Shared Function Doc(ByVal v As MivolorViewer) As MivolorPrintDocument
        Return DirectCast(GetType(MivolorViewer).GetProperty("MivolorPrintDocument1", Hidden).GetValue(v), MivolorPrintDocument)
    End Function

    ' The error a path row of the settings dialog shows beside its text box.
    Private Shared Function RowError(ByVal row As MultiFileBrowserControlItem) As String
        ' Reads the row's non-public ErrorProvider. An empty string means the row's text box shows
        ' no error.
        Dim ep As ErrorProvider = DirectCast(GetType(MultiFileBrowserControlItem).GetProperty("epInputError", Hidden).GetValue(row), ErrorProvider)
        Return ep.GetError(Find(Of TextBox)(row, "txtSelectedPath"))
    End Function

    ' Opens Settings > Open settings dialog..., lets change work on it and presses button.
    Private Shared Sub InSettings(ByVal v As MivolorViewer, ByVal change As Action(Of Form), ByVal button As String)
        ' Registered before the menu click that opens the modal dialog. Once change has run,
        ' pressing the named button closes the dialog.
        WhenShown(Function(f) f.Name = "OptionsForm", Sub(f)
                                                          change(f)
                                                          Find(Of Button)(f, button).PerformClick()
                                                      End Sub)
        Item(v, "SettingsStripMenuItem").PerformClick()
    End Sub

    ' Types path into the next Save As or Open file dialog and accepts it.
    Private Shared Sub AnswerFile(ByVal path As String)
        ' Both file dialogs are matched by their English captions and button texts.
        WhenShown(Function(f) f.Text = "Save As" OrElse f.Text = "Open", Sub(f)
                                                                            ' The first editable combo box, the one with
                                                                            ' DropDown style, receives the path.
                                                                            FindAll(Of ComboBox)(f).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                                                                            FindAll(Of Button)(f).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                                                                        End Sub)
    End Sub

    ' WithViewer on the settings these tests start from, with the given ones on top.
    Private Shared Sub WithViewer(ByVal settings As String(), ByVal test As Action(Of MivolorViewer))
        ' The base settings are English, the single-view layout, no token, data mode 0 and no
        ' logging. A test's own value for the same name, such as LayoutType=Dual, comes after
        ' them, and the Dual tests show that value is the one that holds.
        ViewerTestSupport.WithViewer({"Language=en", "LayoutType=Mono", "UserToken=", "MapDataMode=0", "LogLevel=None"}.Concat(settings), test)
    End Sub

    '' File menu: print, print preview, page setup

    <Fact>
    Public Sub PrintGivesOnePagePerActiveViewWithItsImageAndPropertiesText()
        ' A PreviewPrintController keeps the print from reaching a printer. The Dual layout gives
        ' two active views, 1 and 3, and each is expected to contribute one image file and one
        ' properties text.
        WithViewer({"LayoutType=Dual", "PrintDisplayVisibleExtent=True"},
            Sub(v)
                Dim d As MivolorPrintDocument = Doc(v)
                d.PrintController = New PreviewPrintController()
                Item(v, "PrintToolStripMenuItem").PerformClick()
                ' The page texts follow view order: view 1 first, then view 3.
                Assert.Equal({Frame(v, 1).GetImageProperties(), Frame(v, 3).GetImageProperties()}, d.Texts)
                ' PrintDisplayVisibleExtent adds the visible extent polygon to view 3's text.
                Assert.Contains("Visible extent polygon", d.Texts(1))
                Assert.All(d.FileNames, Sub(n) Assert.True(File.Exists(n)))
                ' The pages as the document draws them, on paper of its own (Mono prints on none without a printer).
                Dim pages As New List(Of Bitmap), more As Boolean = True
                ' OnBeginPrint and OnPrintPage are protected, so they are invoked through
                ' reflection with hand-made event arguments. OnBeginPrint runs once before the
                ' page loop starts.
                GetType(MivolorPrintDocument).GetMethod("OnBeginPrint", Hidden).Invoke(d, {New PrintEventArgs()})
                While more
                    ' Each page is 850 × 1100 with a 650 × 900 margin box starting at 100, 100.
                    ' Pixel 150, 150 lies inside the box, where each page's image is expected.
                    pages.Add(New Bitmap(850, 1100))
                    Using g As Graphics = Graphics.FromImage(pages.Last())
                        g.Clear(Color.White)
                        Dim e As New PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), Nothing)
                        GetType(MivolorPrintDocument).GetMethod("OnPrintPage", Hidden).Invoke(d, {e})
                        ' HasMorePages drives the loop. With two active views it stops after the
                        ' second page.
                        more = e.HasMorePages
                    End Using
                End While
                Assert.Equal(2, pages.Count)
                Assert.All(pages, Sub(p) Assert.NotEqual(Color.White.ToArgb(), p.GetPixel(150, 150).ToArgb()))
            End Sub)
    End Sub

    <Fact>
    Public Sub PrintPreviewShowsTheDocumentOfEveryActiveViewAndLeavesItToThePrinter()
        ' The Tri layout has three active views. The third page text matches view 5.
        WithViewer({"LayoutType=Tri"},
            Sub(v)
                Dim shown As PrintDocument = Nothing
                ' Closes the preview once it has drawn its pages, and before it the box Mono shows in it
                ' when no printer is installed.
                Dim t As New Timer With {.Interval = 50}
                AddHandler t.Tick, Sub()
                                       ' False sorts before True, so any message box is closed
                                       ' before the preview dialog.
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).OrderBy(Function(x) TypeOf x Is PrintPreviewDialog).ToList()
                                           ' Refresh makes the preview control draw its pages
                                           ' before the dialog is closed.
                                           If TypeOf f Is PrintPreviewDialog Then shown = DirectCast(f, PrintPreviewDialog).Document : FindAll(Of PrintPreviewControl)(f).Single().Refresh()
                                           If TypeOf f Is PrintPreviewDialog OrElse f.GetType().Name = "MessageBoxForm" Then f.Close()
                                       Next
                                   End Sub
                t.Start()
                Item(v, "PrintPreviewToolStripMenuItem").PerformClick()
                ' Disposed once the preview has closed, so no further tick runs into the asserts.
                t.Dispose()
                Assert.Same(Doc(v), shown)
                Assert.Equal(3, Doc(v).FileNames.Length)
                Assert.Equal(Frame(v, 5).GetImageProperties(), Doc(v).Texts(2))
                ' After the preview, the document's controller is a StandardPrintController again.
                Assert.IsType(Of StandardPrintController)(Doc(v).PrintController)
            End Sub)
    End Sub

    <Fact>
    Public Sub PageSetupKeepsMarginsAndPrinterForTheNextPrint()
        ' With no printer installed the test returns early and passes.
        If PrinterSettings.InstalledPrinters.Count = 0 Then Return ' Mono has no page setup dialog without a printer.
        WithViewer({},
            Sub(v)
                WhenShown(Function(f) f.Text = "Page Setup", Sub(f)
                                                                 ' 40 is typed into the left margin box. The margin
                                                                 ' read back afterwards is compared with 157.
                                                                 Find(Of TextBox)(f, "textbox_left").Text = "40"
                                                                 Find(Of Button)(f, "button_ok").PerformClick()
                                                             End Sub)
                Item(v, "PrintSetupToolStripMenuItem").PerformClick()
                Assert.Equal(157, Doc(v).DefaultPageSettings.Margins.Left)
                ' The default printer stays the selected printer.
                Assert.Equal(New PrinterSettings().PrinterName, Doc(v).PrinterSettings.PrinterName)
            End Sub)
    End Sub

    '' Settings dialog

    <Fact>
    Public Sub SettingsOkAppliesTheDialogToTheRunningViewerAndSavesIt()
        ' Starts in the Mercator link projection with meters, no tile overlays, no table, no area
        ' column and no year for view 1. Every value changed in the dialog therefore differs from
        ' the start.
        WithShippedEpsg(Sub() WithViewer({"DistanceUnits=Meters", "TileOverlays=", "Table=<None>", "ColumnArea=<None>", "Year1=", "PrintDisplayProperties=False"}.Concat(MercatorLink).ToArray(),
            Sub(v)
                Dim heard As New List(Of String)
                AddHandler v.TableForSavingChanged, Sub(t) heard.Add(t)
                AddHandler v.FieldAreaForSavingChanged, Sub(c) heard.Add(c)
                v.AddTableInfo("Roads,Area,Length")
                InSettings(v, Sub(f)
                                  Dim token As TextBox = Find(Of TextBox)(f, "txtLicense")
                                  token.Text = "tok9"
                                  ' OnLeave is protected, so it is invoked on Control through
                                  ' reflection.
                                  GetType(Control).GetMethod("OnLeave", Hidden).Invoke(token, {EventArgs.Empty}) ' leaving the token lists the server's tile layers
                                  Dim tiles As ListBox = Find(Of ListBox)(f, "ListBoxOverlays")
                                  ' Streets is picked from the list that leaving the token box
                                  ' filled.
                                  tiles.SetSelected(tiles.Items.IndexOf("Streets"), True)
                                  Find(Of RadioButton)(f, "rdoFeet").Checked = True
                                  ' Layout index 1 is stored as Dual, as the stored values below
                                  ' show.
                                  Find(Of ComboBox)(f, "cmbLayout").SelectedIndex = 1
                                  Find(Of TextBox)(f, "txtYear1").Text = "2012"
                                  Find(Of ComboBox)(f, "cmbTable").SelectedItem = "Roads"
                                  Find(Of ComboBox)(f, "cmbFieldArea").SelectedItem = "Area"
                                  Find(Of CheckBox)(f, "chkPrintDisplayProperties").Checked = True
                                  Find(Of ComboBox)(f, "cmbLogLevel").SelectedItem = "Warning"
                                  ' The projection dialog is answered before btnSelectProj is
                                  ' clicked: list mode index 0 is used and EPSG 4326 is selected.
                                  WhenShown(Function(p) p.Name = "ProjectionForm", Sub(p)
                                                                                       Find(Of ComboBox)(p, "cmbMode").SelectedIndex = 0
                                                                                       Find(Of ListView)(p, "lvwProjections").Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "4326").Selected = True
                                                                                       Find(Of Button)(p, "btnOK").PerformClick()
                                                                                   End Sub)
                                  Find(Of TabControl)(f, "tabControl1").SelectedTab = Find(Of TabPage)(f, "tabPageLinking")
                                  Find(Of Button)(f, "btnSelectProj").PerformClick()
                              End Sub, "cmdOK")
                ' OK applies everything to the running viewer: the Dual layout, feet as the
                ' imperial system, the year filter on view 1's map, Streets on view 3's map, the
                ' table and area events, and WGS 84 corners in degrees.
                Assert.True(v.IsViewActive(1) AndAlso v.IsViewActive(3))
                Assert.Equal(SystemOfUnits.ImperialSystem, Frame(v, 3).MetricSystem)
                Assert.Equal("2012", FindAll(Of Map)(Frame(v, 1)).Single().DateFilter)
                Assert.NotNull(FindAll(Of Map)(Frame(v, 3)).Single().FindLayerByName("Streets"))
                Assert.Equal({"Roads", "Area"}, heard)
                Assert.InRange(v.GetVisibleULx(3), -180, 180)
                ' Each stored registry value is compared with what was set in the dialog, in the
                ' same order as the names.
                Assert.Equal({"tok9", "Feet", "Dual", "2012", "Roads", "Area", "True", "Warning", "Streets", "4326"},
                             {"UserToken", "DistanceUnits", "LayoutType", "Year1", "Table", "ColumnArea", "PrintDisplayProperties", "LogLevel", "TileOverlays", "LinkEPSG"}.Select(AddressOf Stored))
            End Sub))
    End Sub

    <Fact>
    Public Sub SettingsCancelChangesNothing()
        WithViewer({"DistanceUnits=Meters"},
            Sub(v)
                ' A snapshot of every stored value under the key, taken before the dialog opens.
                Dim before As String() = Registry.CurrentUser.OpenSubKey(Key).GetValueNames().Select(AddressOf Stored).ToArray()
                InSettings(v, Sub(f)
                                  Find(Of RadioButton)(f, "rdoFeet").Checked = True
                                  ' Units, layout and language are all changed and then cancelled.
                                  ' None of them may be applied or saved.
                                  Find(Of ComboBox)(f, "cmbLayout").SelectedIndex = 4
                                  Find(Of ComboBox)(f, "cmbLanguage").SelectedIndex = 2
                              End Sub, "cmdCancel")
                Assert.Equal(before, Registry.CurrentUser.OpenSubKey(Key).GetValueNames().Select(AddressOf Stored).ToArray())
                Assert.Equal(SystemOfUnits.MetricSystem, Frame(v, 3).MetricSystem)
                Assert.False(v.IsViewActive(1))
                ' Language is read from the Translator type through reflection. It must still be
                ' 0, its value at the start.
                Assert.Equal(0, CInt(GetType(MivolorViewer).Assembly.GetType("Mivolor20.Translator").GetProperty("Language").GetValue(Nothing)))
            End Sub)
    End Sub

    <Fact>
    Public Sub SettingsSaveAndOpenWriteAndReadASettingsFile()
        ' A fresh GUID file name, so runs never share a settings file.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        WithViewer({"DistanceUnits=Meters", "Year3="},
            Sub(v)
                Dim feet As Boolean, year As String = Nothing
                ' Save writes the dialog's current values, and the fields are then set back. Open
                ' reads the file, so the saved values must reappear in the dialog before Cancel is
                ' pressed.
                InSettings(v, Sub(f)
                                  Find(Of RadioButton)(f, "rdoFeet").Checked = True
                                  Find(Of TextBox)(f, "txtYear3").Text = "2011"
                                  AnswerFile(file)
                                  ' The AnswerFile handler is in place before the click that opens
                                  ' the Save As dialog.
                                  Find(Of Button)(f, "cmdSave").PerformClick()
                                  Find(Of RadioButton)(f, "rdoMeters").Checked = True
                                  Find(Of TextBox)(f, "txtYear3").Text = ""
                                  AnswerFile(file)
                                  Find(Of Button)(f, "cmdOpen").PerformClick()
                                  feet = Find(Of RadioButton)(f, "rdoFeet").Checked
                                  year = Find(Of TextBox)(f, "txtYear3").Text
                              End Sub, "cmdCancel")
                ' The file holds one name=value line per setting, each ended by CR LF.
                Assert.Contains("DistanceUnits=Feet" & vbCrLf, IO.File.ReadAllText(file))
                Assert.True(feet)
                Assert.Equal("2011", year)
                ' The path of the last settings file is stored even though the dialog ends with
                ' Cancel.
                Assert.Equal(file, Stored("LastSettings"))
            End Sub)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub SettingsOkShowsTheDuplicatePathAndMissingLicenceMessages()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' The library and licence path lists start empty.
        WithViewer({"FentafenLocalLibPath=", "FentafenLicenseFilePath="},
            Sub(v)
                Dim boxes As New List(Of String), errors As New List(Of String)
                ' Sets up a handler that records and closes the library error box, then presses
                ' OK.
                Dim ok = Sub(f As Form)
                             WhenShown(Function(b) b.Text = "Libray error", Sub(b)
                                                                                boxes.Add(b.Text)
                                                                                b.Close()
                                                                            End Sub)
                             Find(Of Button)(f, "cmdOK").PerformClick()
                         End Sub
                InSettings(v, Sub(f)
                                  ' Data mode index 1 is chosen here, but it is never stored,
                                  ' because both OK presses fail their checks and the dialog is
                                  ' cancelled.
                                  Find(Of ComboBox)(f, "cmdDataMode").SelectedIndex = 1
                                  Dim libs As Control = Find(Of Control)(f, "fentafenLibsControls"), lics As Control = Find(Of Control)(f, "licensFilesControl")
                                  Find(Of Button)(libs, "btnAddNew").PerformClick()
                                  Find(Of Button)(lics, "btnAddNew").PerformClick()
                                  ' Each list now has two rows, all set to the same path, so the
                                  ' second row of each list is a duplicate.
                                  FindAll(Of MultiFileBrowserControlItem)(libs).ForEach(Sub(r) r.SelectedPath = folder)
                                  FindAll(Of MultiFileBrowserControlItem)(lics).ForEach(Sub(r) r.SelectedPath = Path.Combine(folder, "a.bll"))
                                  ok(f)
                                  ' The errors of all four rows are taken in form order. The
                                  ' licence rows come first, and only each list's second row is
                                  ' marked.
                                  errors.AddRange(FindAll(Of MultiFileBrowserControlItem)(f).Select(AddressOf RowError))
                                  ' One library and an empty licence row: a library without a licence.
                                  Find(Of Button)(FindAll(Of MultiFileBrowserControlItem)(libs).Last(), "btnDelete").PerformClick()
                                  Find(Of Button)(FindAll(Of MultiFileBrowserControlItem)(lics).Last(), "btnDelete").PerformClick()
                                  FindAll(Of MultiFileBrowserControlItem)(lics).Single().SelectedPath = ""
                                  ok(f)
                                  ' The single remaining library row carries the missing-licence
                                  ' message.
                                  errors.Add(RowError(FindAll(Of MultiFileBrowserControlItem)(libs).Single()))
                              End Sub, "cmdCancel")
                ' The error box appears once for each OK press.
                Assert.Equal({"Libray error", "Libray error"}, boxes)
                Assert.Equal({"", "Duplicate license path entry", "", "Duplicate library path entry", "Please specify a license file. You need a valid license to use this library."}, errors)
                ' MapDataMode keeps its start value because neither OK succeeded.
                Assert.Equal("0", Stored("MapDataMode"))
            End Sub)
        Directory.Delete(folder)
    End Sub

    '' Language, help, layer manager, view status bar

    <Fact>
    Public Sub LanguageMenuRelabelsFromTheMachineTranslationsMovesTheCheckAndIsSaved()
        ' Whether the fi key already existed decides the cleanup: either its old values are
        ' restored or the key is deleted.
        Dim had As Boolean = Registry.LocalMachine.OpenSubKey(Key & "\fi") IsNot Nothing
        ' Finnish translations are written machine-wide, so the test needs write access to
        ' LocalMachine.
        Dim fi As RegistryKey = Registry.LocalMachine.CreateSubKey(Key & "\fi")
        ' A snapshot of the key's existing values, restored in Finally.
        Dim saved As Dictionary(Of String, Object) = fi.GetValueNames().ToDictionary(Function(n) n, Function(n) fi.GetValue(n))
        ' Four strings are translated. The expected result shows that untranslated entries, such
        ' as Print preview..., stay in English.
        For Each pair In {({"FileMenu", "Tiedosto"}), ({"PrintButtonText", "Tulosta..."}), ({"OptionsForm.cmdCancel", "Peruuta"}), ({"CoordinateForm1", "Numero vaaditaan"})}
            fi.SetValue(pair(0), pair(1))
        Next
        Try
            WithViewer({},
                Sub(v)
                    Dim menu As ToolStripMenuItem = DirectCast(Item(v, "LanguageToolStripMenuItem"), ToolStripMenuItem)
                    ' Picking Suomi relabels the menus, the settings dialog and Translator's
                    ' fields at once.
                    menu.DropDownItems("SuomiToolStripMenuItem").PerformClick()
                    Dim cancel As String = Nothing
                    InSettings(v, Sub(f) cancel = Find(Of Button)(f, "cmdCancel").Text, "cmdCancel")
                    ' The field is static, so it is read through reflection with Nothing as the
                    ' target.
                    Dim coordinateError As Object = GetType(MivolorViewer).Assembly.GetType("Mivolor20.Translator").GetField("CoordinateForm1").GetValue(Nothing)
                    Assert.Equal({"Tiedosto", "Tulosta...", "Print preview...", "Peruuta", "Numero vaaditaan"},
                                 {Item(v, "FileMenu").Text, Item(v, "PrintToolStripMenuItem").Text, Item(v, "PrintPreviewToolStripMenuItem").Text, cancel, coordinateError})
                    ' Afterwards only the Suomi item is checked.
                    Assert.Equal({"SuomiToolStripMenuItem"}, menu.DropDownItems.Cast(Of ToolStripMenuItem)().Where(Function(m) m.Checked).Select(Function(m) m.Name))
                    Assert.Equal("fi", Stored("Language"))
                    ' Switching back to English restores the labels.
                    menu.DropDownItems("EnglishToolStripMenuItem").PerformClick()
                    Assert.Equal("File", Item(v, "FileMenu").Text)
                End Sub)
        Finally
            If had Then
                ' Values the test added are removed before the old values are written back.
                For Each n As String In fi.GetValueNames().Except(saved.Keys).ToList()
                    fi.DeleteValue(n)
                Next
                For Each pair In saved
                    fi.SetValue(pair.Key, pair.Value)
                Next
                fi.Close()
            Else
                fi.Close()
                Registry.LocalMachine.DeleteSubKeyTree(Key & "\fi")
            End If
        End Try
    End Sub

    <Fact>
    Public Sub HelpLogsAMissingUrlHandlerAndAboutShowsProductNameAndVersion()
        ' The log file in the user's application-data folder. Only the text appended after its old
        ' length is inspected.
        Dim log As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "FentafenMIVOLOR2D", "LogMivolor.txt")
        WithViewer({"LogLevel=Error"},
            Sub(v)
                ' The log's length before the clicks, or 0 when no log exists yet.
                Dim before As Long = If(File.Exists(log), New FileInfo(log).Length, 0)
                Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
                Environment.SetEnvironmentVariable("PATH", "/nonexistent") ' no browser or mail program to hand the link to
                Try
                    Item(v, "FentafenWebsiteToolStripMenuItem").PerformClick()
                    Item(v, "SendFeedbackToolStripMenuItem").PerformClick()
                Finally
                    ' PATH is restored in Finally, even if a click throws.
                    Environment.SetEnvironmentVariable("PATH", searchPath)
                End Try
                Dim added As String = File.ReadAllText(log).Substring(CInt(before))
                ' Each click handler logs a Win32Exception when the link cannot be handed to a
                ' program.
                Assert.Contains("FentafenWebsiteToolStripMenuItem_Click System.ComponentModel.Win32Exception", added)
                Assert.Contains("SendFeedbackToolStripMenuItem_Click System.ComponentModel.Win32Exception", added)

                v.SetProductNameAndVersion("Test GIS", "7.6.5")
                Dim labels As String() = Nothing
                ' The About box caption carries the product name set just above.
                WhenShown(Function(f) f.Text = "About Test GIS", Sub(f)
                                                                     labels = FindAll(Of Label)(f).Select(Function(l) l.Text).ToArray()
                                                                     f.Close()
                                                                 End Sub)
                Item(v, "AboutToolStripMenuItem").PerformClick()
                ' Waits up to ten seconds, pumping messages, for the About box to be read. If the
                ' box never appears, labels stays Nothing and the assert fails.
                Dim t As DateTime = DateTime.Now.AddSeconds(10)
                While labels Is Nothing AndAlso DateTime.Now < t
                    Application.DoEvents()
                End While
                Assert.Equal({"Test GIS", "7.6.5"}, labels.Take(2))
            End Sub)
    End Sub

    <Fact>
    Public Sub LayerManagerAndReloadReachTheHostAndThePermissionIsSaved()
        ' The permission starts False, so one click on the layer manager button turns it on.
        WithViewer({"Overlays=False"},
            Sub(v)
                Dim heard As New List(Of String)
                AddHandler v.OverlaysPermissionChanged, Sub(a) heard.Add("overlays " & a)
                AddHandler v.ReloadOverlaysClicked, Sub() heard.Add("reload")
                Item(v, "LayerManagerStripButton").PerformClick()
                Item(v, "ReloadStripButton").PerformClick()
                ' The host hears of the new permission first, then of the reload.
                Assert.Equal({"overlays True", "reload"}, heard)
                Assert.Equal("True", Stored("Overlays"))
                ' A second viewer in the same process reads the saved permission.
                Using again As New MivolorViewer ' the next start shows the saved permission
                    Assert.True(DirectCast(Item(again, "LayerManagerStripButton"), ToolStripButton).Checked)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub StatusBarPropertiesItemShowsTheViewsImagePropertiesWithItsOrientation()
        ' The Dual layout with view 1 north ortho and view 3 east. The status item toggles view
        ' 3's properties box.
        WithViewer({"LayoutType=Dual", "DualViewFrame1Mode=NORTHORTHO", "DualViewFrame3Mode=EAST", "PrintDisplayProperties=True"},
            Sub(v)
                Dim props As ToolStripItem = FindAll(Of StatusStrip)(Frame(v, 3)).Single().Items("ToolStripStatusProperties")
                Dim box As TextBox = Find(Of TextBox)(Frame(v, 3), "txtImageProperties")
                ' The first click shows the box filled with view 3's properties text, and the
                ' second click hides it again.
                props.PerformClick()
                Assert.True(box.Visible)
                Assert.Equal(Frame(v, 3).GetImageProperties(), box.Text)
                Assert.Contains("Image Size: 4008x3672 (pixel)", box.Text)
                Assert.Contains("Image Orientation: East" & vbCrLf, box.Text)
                ' View 1's text names its own orientation, North - Ortho.
                Assert.Contains("Image Orientation: North - Ortho" & vbCrLf, Frame(v, 1).GetImageProperties())
                props.PerformClick()
                Assert.False(box.Visible)
            End Sub)
    End Sub

End Class
