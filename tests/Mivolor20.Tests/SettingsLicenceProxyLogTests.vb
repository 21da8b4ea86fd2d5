Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports BSDKW
Imports Microsoft.Win32
Imports Mivolor.Controls
Imports Mivolor20
Imports Xunit

''' <summary>
''' Settings persistence, local libraries behind the licence check, proxy credentials and the log.
''' Run with MONO_IOMAP=all: the library checks join paths with backslashes.
''' </summary>
Public Class SettingsLicenceProxyLogTests
    Implements IDisposable

    ''' <summary>
    ''' Per-user key holding the proxy values that the proxy test sets and then puts back.
    ''' </summary>
    Private Const InternetKey As String = "Software\Microsoft\Windows\CurrentVersion\Internet Settings"
    Private Shared ReadOnly Asm As Assembly = GetType(MivolorViewer).Assembly
    ''' <summary>
    ''' xUnit builds a new instance for each test, so this snapshot is taken before every test and
    ''' Dispose restores it afterwards.
    ''' </summary>
    Private ReadOnly _saved As Dictionary(Of String, Object) = Snapshot(Key)
    ''' <summary>
    ''' A fresh folder per instance keeps tests apart, and Dispose deletes it with everything below
    ''' it.
    ''' </summary>
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "i9-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _lib As String = Path.Combine(_root, "lib")

    Public Sub New()
        ' Creating lib/metadata also creates lib and the root, while "bare" stays empty so that it
        ' lacks the metadata file.
        Directory.CreateDirectory(Path.Combine(_lib, "metadata"))
        Directory.CreateDirectory(Path.Combine(_root, "bare"))
        ' Only "lib" gets the metadata file, which is why the "bare" case reports
        ' MetadataFileNotFound and the "lib" cases go on to the licence check.
        File.WriteAllText(Path.Combine(_lib, "metadata", "library_info.bdb"), "library metadata")
        ' All three licence files hold the same 40-character text and differ only by extension,
        ' and the theory expects each one to give InvalidLicense.
        For Each name As String In {"lic.bll", "lic.bfslic", "lic.txt"}
            File.WriteAllText(Path.Combine(_lib, name), "0123456789abcdef0123456789abcdef01234567")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Restore(Key, _saved)
        Directory.Delete(_root, True)
    End Sub

    ''' <summary>
    ''' Options is reached through the assembly by name and used late bound through Object, so its
    ''' members are resolved only at run time.
    ''' </summary>
    Private Shared Function NewOptions() As Object
        Return Activator.CreateInstance(Asm.GetType("Mivolor20.Options"))
    End Function

    ''' <summary>Answers each new dialog of the given type, as a user would, once it is shown.</summary>
    Private Shared Function Answer(ByVal typeName As String, ByVal act As Action(Of Form)) As Timer
        ' A Tick handler and an Interval mean this is the Windows Forms timer, so ticks run on the
        ' UI thread and still arrive while a modal dialog runs its own message loop.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   ' Setting the Tag marks a form as answered so that later ticks
                                   ' skip it; a form whose Tag was already set is never answered.
                                   If f.GetType().Name = typeName AndAlso f.Tag Is Nothing Then
                                       f.Tag = "answered"
                                       ' BeginInvoke queues the answer to run after this tick
                                       ' returns, on the form's own thread.
                                       f.BeginInvoke(Sub() act(f))
                                   End If
                               Next
                           End Sub
        t.Start()
        ' The caller disposes the returned timer, which ends the answering; dialogs shown after
        ' that stay unanswered.
        Return t
    End Function

    <Fact>
    Public Sub SettingsComeBackFromRegistryFileAndString()
        ' One Options object is filled three times, and each round trip compares the full ToString
        ' text.
        Dim opt As Object = NewOptions()
        ' Each round gets its own tag in every value, so a round cannot pass on values left over
        ' from the round before.
        Dim fill = Sub(tag As String)
                       opt.MivolorServer = tag & ".server.example"
                       opt.FentafenLocalLibPaths = New List(Of String) From {"/libs/" & tag & "1", "/libs/" & tag & "2"}
                       opt.FentafenLicenseFilePaths = New List(Of String) From {"/lic/" & tag & ".bll"}
                       opt.LogLevel = "Warning"
                   End Sub
        fill("registry")
        ' The later assertion passes only if a newly built Options starts from what this call
        ' stored.
        opt.SaveGeneralUserSettings()
        Assert.Equal(opt.ToString(), NewOptions().ToString())

        fill("file")
        Dim settingsFile As String = Path.Combine(_root, "settings.txt")
        ' The file is written from ToString output, so the same text is the format that
        ' OpenFilename reads.
        File.WriteAllText(settingsFile, opt.ToString())
        Dim fromFile As Object = NewOptions()
        fromFile.OpenFilename(settingsFile)
        Assert.Equal(opt.ToString(), fromFile.ToString())

        fill("string")
        Dim fromString As Object = NewOptions()
        ' The same text loaded straight from a string must also give back an equal object.
        fromString.OpenString(opt.ToString())
        Assert.Equal(opt.ToString(), fromString.ToString())
    End Sub

    ''' <summary>
    ''' The cases are: a folder that was never created, an empty licence path, a folder without
    ''' metadata, each licence extension, and Nothing, which leaves the licence list empty and gives
    ''' Unknown.
    ''' </summary>
    <Theory>
    <InlineData("none", "lic.bll", "PathNotExists")>
    <InlineData("lib", "", "MissingLicense")>
    <InlineData("bare", "lic.bll", "MetadataFileNotFound")>
    <InlineData("lib", "lic.txt", "InvalidLicense")>
    <InlineData("lib", "lic.bll", "InvalidLicense")>
    <InlineData("lib", "lic.bfslic", "InvalidLicense")>
    <InlineData("lib", Nothing, "Unknown")>
    Public Sub EachLibraryCheckGivesItsResultAndNoLicenceFilePasses(ByVal folder As String, ByVal licence As String, ByVal expected As String)
        ' Remembering whether the key existed lets the Finally block delete only a key this test
        ' created.
        Dim hadMachineKey As Boolean = Registry.LocalMachine.OpenSubKey("SOFTWARE\Mivolor20") IsNot Nothing
        Dim licences As New List(Of String)
        ' Nothing adds no entry, "" adds one empty string, and any other name becomes a full path
        ' inside the lib folder.
        If licence IsNot Nothing Then licences.Add(If(licence = "", "", Path.Combine(_lib, licence)))
        ' VerifyLicense is private and Shared, so it is found with NonPublic and Static flags and
        ' invoked with no target.
        Dim verify As MethodInfo = Asm.GetType("Mivolor20.LicenseUtilities").GetMethod("VerifyLicense", BindingFlags.NonPublic Or BindingFlags.Static)
        Try
            ' The result's ToString gives the name compared with the InlineData text, for example
            ' "PathNotExists" when the folder is "none".
            Assert.Equal(expected, verify.Invoke(Nothing, {Path.Combine(_root, folder), licences}).ToString())
        Finally
            ' The old-style check creates the machine-id key it then finds empty (no UuidCreate here).
            If Not hadMachineKey AndAlso Registry.LocalMachine.OpenSubKey("SOFTWARE\Mivolor20") IsNot Nothing Then
                ' DeleteSubKeyTree removes the whole tree, so it runs only when the key was absent
                ' before the test.
                Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Mivolor20")
            End If
        End Try
    End Sub

    <Fact>
    Public Sub LocalLibraryWithLicenceFileIsRefusedWithBothMessages()
        ' Collects "caption: body" for each message box that appears while the settings load.
        Dim messages As New List(Of String)
        Using f As New Form With {.Width = 800, .Height = 600}
            Dim v As New MivolorViewer With {.Dock = DockStyle.Fill}
            f.Controls.Add(v)
            f.Show()
            ' The timer must stay alive across LoadSettingsString, because the message boxes open
            ' while that call runs.
            Using t As Timer = Answer("MessageBoxForm", Sub(box)
                                                            ' The box's Text holds only the caption, so the body
                                                            ' is read from the private msgbox_text field.
                                                            Dim text As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                                            messages.Add(box.Text & ": " & CStr(text.GetValue(box)))
                                                            box.Close()
                                                        End Sub)
                ' The settings text is key=value lines joined with CRLF, naming local-library
                ' mode, the lib folder and its licence file.
                v.LoadSettingsString("MapDataMode=FentafenLocalLib" & vbCrLf & "FentafenLocalLibPath=" & _lib & vbCrLf & "FentafenLicenseFilePath=" & Path.Combine(_lib, "lic.bll"))
            End Using
            ' The library path is still stored in the shared settings even though the library is
            ' refused.
            Assert.Equal(_lib, UserSettings_Settings().FentafenLocalLibPaths(0))
        End Using
        Assert.Contains("Invalid license: Invalid license. You need a valid license to use this library.", messages)
        ' The second message must end with the lib folder path, so its wording before the path is
        ' not fixed here.
        Assert.Contains(messages, Function(m) m.StartsWith("Library cannot be loaded: ") AndAlso m.EndsWith(_lib))
    End Sub

    ''' <summary>
    ''' Settings is a public Shared field, read by reflection with no instance.
    ''' </summary>
    Private Shared Function UserSettings_Settings() As Object
        Return Asm.GetType("Mivolor20.UserSettings").GetField("Settings").GetValue(Nothing)
    End Function

    ''' <summary>
    ''' Writes a 64×64 solid-colour JPEG and a world file with the same base name into the lib
    ''' folder.
    ''' </summary>
    Private Sub WriteImage(ByVal name As String, ByVal colour As Color, ByVal world As Double())
        Using bmp As New Bitmap(64, 64), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(colour)
            bmp.Save(Path.Combine(_lib, name & ".jpg"), Imaging.ImageFormat.Jpeg)
        End Using
        ' The six world-file lines are: pixel width, two rotation terms, negative pixel height,
        ' then the x and y of the upper-left pixel. "R" with the invariant culture gives
        ' round-trip digits and a decimal point.
        File.WriteAllLines(Path.Combine(_lib, name & ".jgw"), world.Select(Function(d) d.ToString("R", Globalization.CultureInfo.InvariantCulture)))
    End Sub

    <Fact>
    Public Sub LibraryImagesBecomeOverlaysInTheirProjectionAndAreRemoved()
        ' A 400×400 ortho map; its centre and extent place both images relative to the screen.
        Using map As New Map(BSDK.CreateNewDataLoader(), New MapSnapshot With {.MapViewType = ViewType.Ortho}) With {.Width = 400, .Height = 400}
            Dim c As XY = map.WorldPoint
            ' The centre is converted to lon/lat so that the red image can be placed in degrees.
            Dim lonLat As XY = ProjectionOsr.SphericalMercator.ToLatLon(c)
            ' Metres per screen pixel; the blue image uses it as its pixel size, so one image
            ' pixel covers one screen pixel.
            Dim res As Double = (map.Extent.Right - map.Extent.Left) / 400
            ' Behind the licence check (the stand-in SDK loads no library): red.jpg in WGS84 degrees
            ' (red.prj beside it) over the centre, blue.jpg without .prj in spherical Mercator metres
            ' to the left of it.
            WriteImage("red", Color.Red, {0.0001, 0, 0, -0.0001, lonLat.X - 0.0032, lonLat.Y + 0.0032})
            ' The corner lies 140 pixels left of and 32 above the centre, and the 64-pixel image
            ' spans screen x 60 to 124 and y 168 to 232, so pixel (90, 200) falls inside it. The
            ' red image is 64 × 0.0001° starting 0.0032° from the centre, so it is centred on
            ' (200, 200).
            WriteImage("blue", Color.Blue, {res, 0, 0, -res, c.X - 140 * res, c.Y + 32 * res})
            File.WriteAllText(Path.Combine(_lib, "red.prj"), "GEOGCS[""WGS 84"",DATUM[""WGS_1984"",SPHEROID[""WGS 84"",6378137,298.257223563]],PRIMEM[""Greenwich"",0],UNIT[""degree"",0.0174532925199433]]")

            ' The returned layers are also added to the map, which the layer count then confirms.
            Dim overlays As List(Of Layer) = FentafenDataHelper.GetOverlays(map, _lib)
            Assert.Equal({"blue", "red"}, overlays.Select(Function(l) l.LayerName).OrderBy(Function(n) n))
            Assert.Equal(2, map.GetLayerCount())
            Using shot As Bitmap = map.ExportMapToBitmap(False)
                ' The loose thresholds leave room for JPEG colour artefacts.
                Assert.True(shot.GetPixel(200, 200).R > 200 AndAlso shot.GetPixel(200, 200).B < 60, "red in WGS84 at the centre")
                Assert.True(shot.GetPixel(90, 200).B > 200 AndAlso shot.GetPixel(90, 200).R < 60, "blue in Mercator to the left")
            End Using

            ' Removal empties the list it is given as well as taking the layers off the map.
            FentafenDataHelper.RemovePreviousLibraryOverlays(map, overlays)
            Assert.Empty(overlays)
            Assert.Equal(0, map.GetLayerCount())
        End Using
    End Sub

    <Fact>
    Public Sub ProxyCredentialsAreAskedForSavedUsedOnceThenAskedAgain()
        ' Creating the Internet Settings key can create Software\Microsoft itself, so its earlier
        ' absence decides whether the whole tree is removed at the end.
        Dim hadInternetKey As Boolean = Registry.CurrentUser.OpenSubKey("Software\Microsoft") IsNot Nothing
        Dim internet As Dictionary(Of String, Object) = Snapshot(InternetKey)
        Dim asked As New List(Of String)
        ' The first dialog is answered with ann/pw1 and the second is cancelled (Nothing).
        Dim answers As New Queue(Of String)({"ann:pw1", Nothing})
        Try
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(InternetKey)
                key.SetValue("ProxyEnable", 1)
                ' An http-only proxy at port 3128; the dialog is expected to show the address and
                ' the port in separate fields.
                key.SetValue("ProxyServer", "http=proxy.example:3128")
            End Using
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(ViewerTestSupport.Key)
                ' Stored credentials that the first request should use without opening a dialog.
                key.SetValue("ProxyUser", "sam")
                key.SetValue("ProxyPassword", "pw0")
            End Using
            Using f As New Form, v As New MivolorViewer
                f.Controls.Add(v)
                Using t As Timer = Answer("ProxySettings", Sub(dlg)
                                                               ' Records the "address:port" shown in each dialog,
                                                               ' so asked counts the dialogs too.
                                                               asked.Add(dlg.Controls.Find("txtAddress", True)(0).Text & ":" & dlg.Controls.Find("txtPort", True)(0).Text)
                                                               Dim answer As String = answers.Dequeue()
                                                               If answer Is Nothing Then
                                                                   DirectCast(dlg.Controls.Find("btnCancel", True)(0), Button).PerformClick()
                                                               Else
                                                                   dlg.Controls.Find("txtUser", True)(0).Text = answer.Split(":"c)(0)
                                                                   dlg.Controls.Find("txtPassword", True)(0).Text = answer.Split(":"c)(1)
                                                                   DirectCast(dlg.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                                               End If
                                                           End Sub)
                    ' The SDK's part: it asks for credentials each time the proxy refuses it.
                    Dim sdk As BProxySettings = BSDK.ProxySettings
                    ' Each call stands for one refusal by the proxy asking for Basic credentials.
                    Dim ask = Function() sdk.GetProxyAuthorization(BProxySettings.BLAuthenticationScheme.Basic, "proxy")
                    ' The Basic value is base64 of the UTF-8 bytes of "user:password".
                    Dim basic = Function(credentials As String) Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(credentials))
                    ' The first refusal is answered from the stored sam/pw0 without a dialog.
                    Assert.Equal(basic("sam:pw0"), ask())
                    Assert.Empty(asked)
                    ' The second refusal opens the dialog once, and the first queued answer
                    ' supplies ann/pw1.
                    Assert.Equal(basic("ann:pw1"), ask())
                    Assert.Equal({"proxy.example:3128"}, asked)
                    ' A fresh Options reads ann, so the entered credentials were saved.
                    Assert.Equal("ann", NewOptions().ProxyUser)
                    ' The fresh credentials are used once more without a dialog; a dialog here
                    ' would have taken the cancel answer and returned Nothing.
                    Assert.Equal(basic("ann:pw1"), ask())
                    ' The next refusal asks again, the queued Nothing cancels it, and the result
                    ' is Nothing.
                    Assert.Null(ask())
                    Assert.Equal(2, asked.Count)
                End Using
            End Using
        Finally
            Restore(InternetKey, internet)
            ' Restore puts back the values, and the tree is removed only when this test created
            ' it.
            If Not hadInternetKey Then Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft")
        End Try
    End Sub

    <Fact>
    Public Sub LogKeepsEntriesAtOrAboveItsLevelWithTheirTagAndTheMapsNotifications()
        ' A unique id picks this run's lines out of a log file that other runs share.
        Dim id As String = Guid.NewGuid().ToString("N")
        Using f As New Form, v As New MivolorViewer
            f.Controls.Add(v)
            ' Settings is shared state, so the log level is saved here and put back in Finally.
            Dim settings As Object = UserSettings_Settings()
            Dim level As String = settings.LogLevel
            Try
                Dim map As Map = FindAll(Of Map)(v)(0)
                ' At Information level the map's layer-added notification reaches the log.
                settings.LogLevel = "Information"
                map.AddOverlay(New VectorLayer(map, False) With {.LayerName = id})
                ' At Warning level the info entry below is dropped and the warning and error
                ' entries are kept.
                settings.LogLevel = "Warning"
                Logger.WriteEntry(id & " info", "Information")
                Logger.WriteEntry(id & " warning", "Warning")
                Logger.WriteEntry(id & " error", "Error")
                ' None drops even an Error entry.
                settings.LogLevel = "None"
                Logger.WriteEntry(id & " none", "Error")
            Finally
                settings.LogLevel = level
            End Try
        End Using
        ' Each line is cut at its first " <", so whatever comes before the level tag is ignored.
        Dim lines As String() = File.ReadAllLines(Logger.GetFilename()).Where(Function(l) l.Contains(id)).Select(Function(l) l.Substring(l.IndexOf(" <") + 1)).ToArray()
        Assert.Equal(3, lines.Length)
        ' The map's notification carries a BMAP tag with a number and the layer's name.
        Assert.Matches("^<INFO> : BMAP<\d+> Layer added: " & id & "$", lines(0))
        Assert.Equal({"<WARN> : " & id & " warning", "<ERRO> : " & id & " error"}, lines.Skip(1))
    End Sub

End Class
