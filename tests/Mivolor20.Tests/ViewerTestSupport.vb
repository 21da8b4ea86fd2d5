Imports Microsoft.Win32
Imports Mivolor.Controls
Imports Mivolor20

' What the viewer tests share: finding controls, views, toolbar items and dialogs, and opening a
' viewer on stored settings that are put back afterwards.
Friend Module ViewerTestSupport

    Friend Const Key As String = "Software\Fentafen\Mivolor 2.0"
    Friend ReadOnly Wgs84Link As String() = {"LinkEPSG=4326", "LinkEPSGName=WGS 84", "LinkEPSGParams=+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs"}
    Friend ReadOnly MercatorLink As String() = {"LinkEPSG=3785", "LinkEPSGName=Mercator", "LinkEPSGParams=+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs"}

    Friend Function FindAll(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then found.Add(DirectCast(c, T))
            found.AddRange(FindAll(Of T)(c))
        Next
        Return found
    End Function

    Friend Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).Single(), T)
    End Function

    Friend Function Frame(ByVal v As MivolorViewer, ByVal view As Integer) As ViewFrame
        Return FindAll(Of ViewFrame)(v).Single(Function(f) f.ViewIndex = view)
    End Function

    Friend Function MapOf(ByVal v As MivolorViewer, ByVal view As Integer) As Map
        Return FindAll(Of Map)(Frame(v, view)).Single()
    End Function

    Private Function Items(ByVal c As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
        Return c.Cast(Of ToolStripItem)().SelectMany(Function(i) {i}.Concat(If(TypeOf i Is ToolStripDropDownItem, Items(DirectCast(i, ToolStripDropDownItem).DropDownItems), {})))
    End Function

    ' A toolbar button or menu item of the viewer by name.
    Friend Function Item(ByVal v As MivolorViewer, ByVal name As String) As ToolStripItem
        Return Items(FindAll(Of ToolStrip)(v).Single(Function(x) x.Name = "toolStrip1").Items).Single(Function(i) i.Name = name)
    End Function

    Friend Function Stored(ByVal name As String) As String
        Return CStr(Registry.CurrentUser.OpenSubKey(Key).GetValue(name))
    End Function

    ' Answers the next form that fits as soon as it is shown.
    Friend Sub WhenShown(ByVal fits As Func(Of Form, Boolean), ByVal answer As Action(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim d As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso fits(f))
                               If d Is Nothing Then Return
                               t.Dispose()
                               answer(d)
                           End Sub
        t.Start()
    End Sub

    ' Answers the next dialog whose Name or Text is name as soon as it is shown.
    Friend Sub WhenShown(ByVal name As String, ByVal answer As Action(Of Form))
        WhenShown(Function(f) f.Name = name OrElse f.Text = name, answer)
    End Sub

    ' The values of an HKCU key, for Restore. (Mono drops an open key when the program closes its
    ' own handle on the same key, so the key is opened afresh each time.)
    Friend Function Snapshot(ByVal keyPath As String) As Dictionary(Of String, Object)
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(keyPath)
            Return k.GetValueNames().ToDictionary(Function(n) n, Function(n) k.GetValue(n))
        End Using
    End Function

    ' Puts the HKCU key's values back as Snapshot found them: added ones go, the others get their old value.
    Friend Sub Restore(ByVal keyPath As String, ByVal saved As Dictionary(Of String, Object))
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(keyPath)
            For Each name As String In k.GetValueNames().Where(Function(n) Not saved.ContainsKey(n))
                k.DeleteValue(name)
            Next
            For Each pair In saved
                k.SetValue(pair.Key, pair.Value)
            Next
        End Using
    End Sub

    Friend Function OpenViewer() As MivolorViewer
        Dim f As New Form With {.Width = 1000, .Height = 700}
        Dim v As New MivolorViewer With {.Dock = DockStyle.Fill}
        f.Controls.Add(v)
        f.Show()
        Application.DoEvents()
        Return v
    End Function

    ' Stores the given Name=value settings (a bare Name deletes the value), opens a viewer on them,
    ' runs the test and then puts every stored setting back as it was.
    Friend Sub WithViewer(ByVal settings As IEnumerable(Of String), ByVal test As Action(Of MivolorViewer))
        Dim saved As Dictionary(Of String, Object) = Snapshot(Key)
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(Key)
            For Each s As String In settings
                If s.Contains("=") Then k.SetValue(s.Substring(0, s.IndexOf("="c)), s.Substring(s.IndexOf("="c) + 1)) Else k.DeleteValue(s, False)
            Next
        End Using
        Try
            Dim v As MivolorViewer = OpenViewer()
            Using f As Form = v.FindForm()
                test(v)
            End Using
        Finally
            Restore(Key, saved)
        End Try
    End Sub

    ' Points HKLM Path at the shipped epsg file's folder for the test, then puts it back.
    Friend Sub WithShippedEpsg(ByVal test As Action)
        Dim k As RegistryKey = Registry.LocalMachine.CreateSubKey(Key)
        Dim saved As Object = k.GetValue("Path")
        k.SetValue("Path", IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../003_Mivolor20/src")))
        Try
            test()
        Finally
            If saved Is Nothing Then k.DeleteValue("Path") Else k.SetValue("Path", saved)
            k.Close()
        End Try
    End Sub

End Module
