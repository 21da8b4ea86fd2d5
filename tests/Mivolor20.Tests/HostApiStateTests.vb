Imports Microsoft.Win32
Imports Mivolor20
Imports Xunit

' The host API as a COM host calls it on MivolorViewer: start and position, table and fields for
' saving, buttons, product name and cache files.
Public Class HostApiStateTests

    <Fact>
    Public Sub InitializeGoesOnlineToThePointAndLoadSettingsStringAppliesLikeTheDialog()
        ' Centring is off and no area column is set at the start. When LoadSettingsString switches
        ' them later, the change events can be heard.
        WithViewer(Wgs84Link.Concat({"LayoutType=Mono", "CenterMapAtView=False", "ColumnArea=<None>"}).ToArray(),
            Sub(v)
                Dim selected As Double() = Nothing
                Dim events As New List(Of String)
                AddHandler v.SelectedPointChanged, Sub(x, y) selected = {x, y}
                AddHandler v.CenterMapAtViewChanged, Sub(b) events.Add("CenterMapAtView " & b)
                AddHandler v.FieldAreaForSavingChanged, Sub(f) events.Add("Area " & f)
                AddHandler v.LayoutChanged, Sub(l) events.Add("Layout " & l)

                ' Initialize takes a token and a longitude and latitude. The asserts show the
                ' token becomes the map's only data source and is written to the current user's
                ' registry, and the point is selected and shown in view 3.
                v.Initialize("token-1", 10.5, 55.5)
                Assert.Equal({"blomurbex3dserver:token-1"}, MapOf(v, 3).DataLoader.DataSources)
                Assert.Equal("token-1", Registry.CurrentUser.OpenSubKey("Software\Fentafen\Mivolor 2.0").GetValue("UserToken"))
                Assert.Equal(10.5, selected(0), 6)
                ' The latitude must lie between the visible lower-left y and upper-left y of view
                ' 3.
                Assert.InRange(55.5, v.GetVisibleLLy(3), v.GetVisibleULy(3))
                ' The last point is kept in EPSG:3785 metres: the same point is near, 11 km off is not.
                Assert.True(v.IsNearToLastCoord(10.5, 55.5, 1))
                ' In Mercator metres, 0.1 degree of longitude is r·0.1·π/180 ≈ 11,132 m. That is
                ' far beyond the 1000 m tolerance.
                Assert.False(v.IsNearToLastCoord(10.6, 55.5, 1000))

                ' The settings lines are separated by CR LF. Here the change events arrive in the
                ' same order as the lines are written.
                v.LoadSettingsString("CenterMapAtView=True" & vbCrLf & "ColumnArea=Area" & vbCrLf & "LayoutType=Dual")
                Assert.Equal({"CenterMapAtView True", "Area Area", "Layout Dual"}, events)
                Assert.True(v.CenterMapAtView)
                ' The Dual layout makes view 1 active alongside view 3.
                Assert.True(v.IsViewActive(1))

                ' A point in a link projection that cannot be read moves no view and is not kept.
                Dim centre As Double = MapOf(v, 3).WorldPoint.X, lastX As String = Stored("LastX")
                ' The link projection is switched to a proj parameter string. The GoToCoord call
                ' that follows must neither move view 3's centre nor change the stored LastX.
                v.LoadSettingsString("LinkEPSG=54030" & vbCrLf & "LinkEPSGParams=+proj=robin +datum=WGS84")
                v.GoToCoord(20, 40)
                Assert.Equal(centre, MapOf(v, 3).WorldPoint.X)
                Assert.Equal(lastX, Stored("LastX"))
            End Sub)
    End Sub

    <Fact>
    Public Sub StartAppliesTheStoredYearFilters()
        ' A year filter for view 3 is stored before the viewer starts. The first oblique loaded
        ' for view 3 must carry the suffix that the regex below demands.
        WithViewer(Wgs84Link.Concat({"LayoutType=Mono", "MonoViewFrame3Mode=NORTH", "Year3=2012"}).ToArray(),
            Sub(v)
                Dim ids As New List(Of String)
                AddHandler v.ObliqueLoaded, Sub(id, w, h, ulx, uly, urx, ury, llx, lly, lrx, lry, view) ids.Add(view & " " & id)
                ' The point is one unit inside view 3's upper-left corner, so it falls within the
                ' view. It must trigger exactly one oblique load.
                v.GoToCoord(v.GetVisibleULx(3) + 1, v.GetVisibleULy(3))
                Assert.Matches("^3 N\d+_\d+_120601$", Assert.Single(ids))
            End Sub)
    End Sub

    <Fact>
    Public Sub CornersOfAHiddenViewFollowALinkProjectionChange()
        ' The viewer starts in the Mercator link projection with view 1 hidden, switches to WGS
        ' 84, and only then shows view 1. View 1's total corners must then be in degrees, within
        ' ±180 and ±90.
        WithViewer(MercatorLink.Concat({"LayoutType=Mono", "DualViewFrame1Mode=NORTH"}).ToArray(),
            Sub(v)
                ' String.Join with CR LF turns the settings array into the text that
                ' LoadSettingsString reads.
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
                ' Each entry is a table name followed by its fields. RemoveAllTableInfo drops the
                ' first entry, so only Roads and Parcels reach the dialog.
                v.AddTableInfo("Old,A")
                v.RemoveAllTableInfo()
                v.AddTableInfo("Roads,Length,Area")
                v.AddTableInfo("Parcels,Owner")
                Dim listed As String() = Nothing
                ' Set up before the menu click that opens the dialog. Choosing Roads first fills
                ' the area list with Roads' fields before both lists are captured.
                WhenShown(Function(x) x.GetType().Name = "OptionsForm", Sub(dialog)
                    Dim table As ComboBox = Find(Of ComboBox)(dialog, "cmbTable")
                    table.SelectedItem = "Roads"
                    Dim area As ComboBox = Find(Of ComboBox)(dialog, "cmbFieldArea")
                    listed = table.Items.Cast(Of String)().Concat(area.Items.Cast(Of String)()).ToArray()
                    area.SelectedItem = "Area"
                    Find(Of Button)(dialog, "cmdOK").PerformClick()
                End Sub)
                Item(v, "SettingsStripMenuItem").PerformClick()

                ' Each list starts with <None>. Parcels' Owner field is absent because Roads is
                ' the chosen table.
                Assert.Equal({"<None>", "Roads", "Parcels", "<None>", "Length", "Area"}, listed)
                ' The X field stays <None>, so no X event is raised.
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
                Dim about As ToolStripItem = Item(v, "AboutToolStripMenuItem")
                ' Two items are hidden by their number. The asserts below show which items these
                ' numbers reach.
                v.SetButtonVisibility(7, False)
                v.SetButtonVisibility(21, False)
                Assert.False(Item(v, "ZoomInStripButton").Available)
                Assert.False(about.Available)
                v.SetButtonVisibility(21, True)
                Assert.True(about.Available)

                v.SetProductNameAndVersion("Host GIS", "9.1")
                about.PerformClick()
                Using box As Form = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.GetType().Name = "AboutBoxForm")
                    Assert.Equal({"Host GIS", "9.1"}, FindAll(Of Label)(box).Take(2).Select(Function(l) l.Text))
                End Using
                v.SetProductNameAndVersion("FentafenMIVOLOR", "Version 2.0")

                ' Each call returns a path inside the cache folder. Once that file exists, the
                ' next call returns a different path.
                Dim first As String = v.GetNextCacheFile()
                Assert.StartsWith(v.CacheFolder, first)
                IO.File.WriteAllText(first, "")
                Try
                    Assert.NotEqual(first, v.GetNextCacheFile())
                Finally
                    ' The file is deleted in Finally, so it is removed even when the assert fails.
                    IO.File.Delete(first)
                End Try
            End Sub)
    End Sub

End Class
