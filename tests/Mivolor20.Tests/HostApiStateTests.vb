Imports Microsoft.Win32
Imports Mivolor20
Imports Xunit

' The host API as a COM host calls it on MivolorViewer: start and position, table and fields for
' saving, buttons, product name and cache files.
Public Class HostApiStateTests

    Private Shared ReadOnly Wgs84Link As String() = {"LinkEPSG=4326", "LinkEPSGName=WGS 84", "LinkEPSGParams=+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs"}
    Private Shared ReadOnly MercatorLink As String() = {"LinkEPSG=3785", "LinkEPSGName=Mercator", "LinkEPSGParams=+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs"}

    Private Shared Function FindAll(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then found.Add(DirectCast(c, T))
            found.AddRange(FindAll(Of T)(c))
        Next
        Return found
    End Function

    Private Shared Function MapOf(ByVal v As MivolorViewer, ByVal view As Integer) As Mivolor.Controls.Map
        Return FindAll(Of Mivolor.Controls.Map)(FindAll(Of ViewFrame)(v).Single(Function(f) f.ViewIndex = view)).Single()
    End Function

    ' Stores the given Name=value settings, opens a viewer on them, runs the test and then puts
    ' every stored setting back as it was. (Mono drops an open key when the program closes its own
    ' handle on the same key, so the key is opened afresh each time.)
    Private Shared Sub WithViewer(ByVal stored As String(), ByVal test As Action(Of MivolorViewer))
        Const path As String = "Software\Fentafen\Mivolor 2.0"
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey(path)
        Dim saved As Dictionary(Of String, Object) = key.GetValueNames().ToDictionary(Function(n) n, Function(n) key.GetValue(n))
        For Each s As String In stored
            key.SetValue(s.Substring(0, s.IndexOf("="c)), s.Substring(s.IndexOf("="c) + 1))
        Next
        key.Close()
        Try
            Using f As New Form With {.Width = 1000, .Height = 700}
                Dim v As New MivolorViewer With {.Dock = DockStyle.Fill}
                f.Controls.Add(v)
                f.Show()
                test(v)
            End Using
        Finally
            key = Registry.CurrentUser.CreateSubKey(path)
            For Each n As String In key.GetValueNames().Except(saved.Keys).ToList()
                key.DeleteValue(n)
            Next
            For Each p As KeyValuePair(Of String, Object) In saved
                key.SetValue(p.Key, p.Value)
            Next
            key.Close()
        End Try
    End Sub

    <Fact>
    Public Sub InitializeGoesOnlineToThePointAndLoadSettingsStringAppliesLikeTheDialog()
        WithViewer(Wgs84Link.Concat({"LayoutType=Mono", "CenterMapAtView=False", "ColumnArea=<None>"}).ToArray(),
            Sub(v)
                Dim selected As Double() = Nothing
                Dim events As New List(Of String)
                AddHandler v.SelectedPointChanged, Sub(x, y) selected = {x, y}
                AddHandler v.CenterMapAtViewChanged, Sub(b) events.Add("CenterMapAtView " & b)
                AddHandler v.FieldAreaForSavingChanged, Sub(f) events.Add("Area " & f)
                AddHandler v.LayoutChanged, Sub(l) events.Add("Layout " & l)

                v.Initialize("token-1", 10.5, 55.5)
                Assert.Equal({"blomurbex3dserver:token-1"}, MapOf(v, 3).DataLoader.DataSources)
                Assert.Equal("token-1", Registry.CurrentUser.OpenSubKey("Software\Fentafen\Mivolor 2.0").GetValue("UserToken"))
                Assert.Equal(10.5, selected(0), 6)
                Assert.InRange(55.5, v.GetVisibleLLy(3), v.GetVisibleULy(3))
                ' The last point is kept in EPSG:3785 metres: the same point is near, 11 km off is not.
                Assert.True(v.IsNearToLastCoord(10.5, 55.5, 1))
                Assert.False(v.IsNearToLastCoord(10.6, 55.5, 1000))

                v.LoadSettingsString("CenterMapAtView=True" & vbCrLf & "ColumnArea=Area" & vbCrLf & "LayoutType=Dual")
                Assert.Equal({"CenterMapAtView True", "Area Area", "Layout Dual"}, events)
                Assert.True(v.CenterMapAtView)
                Assert.True(v.IsViewActive(1))
            End Sub)
    End Sub

    <Fact>
    Public Sub StartAppliesTheStoredYearFilters()
        WithViewer(Wgs84Link.Concat({"LayoutType=Mono", "MonoViewFrame3Mode=NORTH", "Year3=2012"}).ToArray(),
            Sub(v)
                Dim ids As New List(Of String)
                AddHandler v.ObliqueLoaded, Sub(id, w, h, ulx, uly, urx, ury, llx, lly, lrx, lry, view) ids.Add(view & " " & id)
                v.GoToCoord(v.GetVisibleULx(3) + 1, v.GetVisibleULy(3))
                Assert.Matches("^3 N\d+_\d+_120601$", Assert.Single(ids))
            End Sub)
    End Sub

    <Fact>
    Public Sub CornersOfAHiddenViewFollowALinkProjectionChange()
        WithViewer(MercatorLink.Concat({"LayoutType=Mono", "DualViewFrame1Mode=NORTH"}).ToArray(),
            Sub(v)
                v.LoadSettingsString(String.Join(vbCrLf, Wgs84Link))
                v.LoadSettingsString("LayoutType=Dual")
                Assert.Equal("DISCRETE", v.GetViewType(1))
                Assert.InRange(v.GetTotalULx(1), -180, 180)
                Assert.InRange(v.GetTotalULy(1), -90, 90)
            End Sub)
    End Sub

    <Fact>
    Public Sub TableInfoFeedsTheSettingsDialogAndTheChoiceComesBackToTheHost()
        WithViewer({"Table=<None>", "ColumnArea=<None>", "ColumnX=<None>"},
            Sub(v)
                Dim events As New List(Of String)
                AddHandler v.TableForSavingChanged, Sub(n) events.Add("Table " & n)
                AddHandler v.FieldAreaForSavingChanged, Sub(f) events.Add("Area " & f)
                AddHandler v.FieldXForSavingChanged, Sub(f) events.Add("X " & f)
                v.AddTableInfo("Old,A")
                v.RemoveAllTableInfo()
                v.AddTableInfo("Roads,Length,Area")
                v.AddTableInfo("Parcels,Owner")
                Dim listed As String() = Nothing
                Dim t As New Timer With {.Interval = 100}
                AddHandler t.Tick, Sub()
                                       Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "OptionsForm")
                                       If dialog Is Nothing Then Return
                                       t.Stop()
                                       Dim combos As List(Of ComboBox) = FindAll(Of ComboBox)(dialog)
                                       Dim table As ComboBox = combos.Single(Function(c) c.Name = "cmbTable")
                                       table.SelectedItem = "Roads"
                                       Dim area As ComboBox = combos.Single(Function(c) c.Name = "cmbFieldArea")
                                       listed = table.Items.Cast(Of String)().Concat(area.Items.Cast(Of String)()).ToArray()
                                       area.SelectedItem = "Area"
                                       FindAll(Of Button)(dialog).Single(Function(b) b.Name = "cmdOK").PerformClick()
                                   End Sub
                t.Start()
                Dim settings As ToolStripDropDownButton = DirectCast(FindAll(Of ToolStrip)(v).Single(Function(x) x.Name = "toolStrip1").Items("SettingsMenu"), ToolStripDropDownButton)
                settings.DropDownItems("SettingsStripMenuItem").PerformClick()

                Assert.Equal({"<None>", "Roads", "Parcels", "<None>", "Length", "Area"}, listed)
                Assert.Equal({"Table Roads", "Area Area"}, events)
                Assert.Equal("Roads", v.TableForSaving)
                Assert.Equal("Area", v.FieldAreaForSaving)
                Assert.Equal("<None>", v.FieldXForSaving)
            End Sub)
    End Sub

    <Fact>
    Public Sub ButtonVisibilityProductNameAndCacheFilesReachTheUser()
        WithViewer({},
            Sub(v)
                Dim bar As ToolStrip = FindAll(Of ToolStrip)(v).Single(Function(x) x.Name = "toolStrip1")
                Dim about As ToolStripItem = DirectCast(bar.Items("HelpMenu"), ToolStripDropDownButton).DropDownItems("AboutToolStripMenuItem")
                v.SetButtonVisibility(7, False)
                v.SetButtonVisibility(21, False)
                Assert.False(bar.Items("ZoomInStripButton").Available)
                Assert.False(about.Available)
                v.SetButtonVisibility(21, True)
                Assert.True(about.Available)

                v.SetProductNameAndVersion("Host GIS", "9.1")
                about.PerformClick()
                Using box As Form = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.GetType().Name = "AboutBoxForm")
                    Assert.Equal({"Host GIS", "9.1"}, FindAll(Of Label)(box).Take(2).Select(Function(l) l.Text))
                End Using
                v.SetProductNameAndVersion("FentafenMIVOLOR", "Version 2.0")

                Dim first As String = v.GetNextCacheFile()
                Assert.StartsWith(v.CacheFolder, first)
                IO.File.WriteAllText(first, "")
                Try
                    Assert.NotEqual(first, v.GetNextCacheFile())
                Finally
                    IO.File.Delete(first)
                End Try
            End Sub)
    End Sub

End Class
