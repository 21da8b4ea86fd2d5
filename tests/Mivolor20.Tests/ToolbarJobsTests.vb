Imports System.Reflection
Imports Microsoft.Win32
Imports Mivolor.Controls
Imports Mivolor20
Imports Xunit

' The viewer's toolbar and File/Layout menu jobs, driven through its own buttons, menu items,
' map mouse handlers and dialogs as a user drives them.
Public Class ToolbarJobsTests

    Private Const Key As String = "Software\Fentafen\Mivolor 2.0"

    Private Shared Function FindAll(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then found.Add(DirectCast(c, T))
            found.AddRange(FindAll(Of T)(c))
        Next
        Return found
    End Function

    Private Shared Function Frame(ByVal v As MivolorViewer, ByVal view As Integer) As ViewFrame
        Return FindAll(Of ViewFrame)(v).Single(Function(f) f.ViewIndex = view)
    End Function

    Private Shared Function MapOf(ByVal v As MivolorViewer, ByVal view As Integer) As Map
        Return FindAll(Of Map)(Frame(v, view)).Single()
    End Function

    Private Shared Function Status(ByVal v As MivolorViewer, ByVal view As Integer) As String
        Return FindAll(Of StatusStrip)(Frame(v, view)).Single().Items("toolStripStatusMeasure").Text
    End Function

    Private Shared Function Item(ByVal v As MivolorViewer, ByVal name As String) As ToolStripItem
        Dim bar As ToolStrip = FindAll(Of ToolStrip)(v).Single(Function(x) x.Name = "toolStrip1")
        Return bar.Items.Find(name, True).Single()
    End Function

    Private Shared Function Stored(ByVal name As String) As String
        Return CStr(Registry.CurrentUser.OpenSubKey(Key).GetValue(name))
    End Function

    ' Clicks at pixel (x, y) of a map, twice for a double click, through the map's own mouse handlers.
    Private Shared Sub ClickMap(ByVal m As Map, ByVal x As Integer, ByVal y As Integer, Optional ByVal twice As Boolean = False)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        Dim steps As String() = If(twice, {"OnMouseDown", "OnMouseClick", "OnMouseUp", "OnMouseDown", "OnMouseDoubleClick", "OnMouseUp"}, {"OnMouseDown", "OnMouseClick", "OnMouseUp"})
        For Each s As String In steps
            GetType(Map).GetMethod(s, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, {e})
        Next
    End Sub

    ' Answers the next dialog whose Name or Text is name as soon as it is shown.
    Private Shared Sub WhenShown(ByVal name As String, ByVal answer As Action(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim d As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) (f.Name = name OrElse f.Text = name) AndAlso f.Visible)
                               If d Is Nothing Then Return
                               t.Dispose()
                               answer(d)
                           End Sub
        t.Start()
    End Sub

    ' Stores the given Name=value settings, opens a viewer on them, runs the test and then puts the
    ' stored settings back as they were.
    Private Shared Sub WithViewer(ByVal settings As String(), ByVal test As Action(Of MivolorViewer))
        Dim k As RegistryKey = Registry.CurrentUser.CreateSubKey(Key)
        Dim saved As Dictionary(Of String, Object) = k.GetValueNames().ToDictionary(Function(n) n, Function(n) k.GetValue(n))
        For Each s As String In settings.Concat({"Language=en", "LastX=1491681.18", "LastY=6891041.72"})
            k.SetValue(s.Substring(0, s.IndexOf("="c)), s.Substring(s.IndexOf("="c) + 1))
        Next
        k.Close()
        Try
            Using f As New Form With {.Width = 1000, .Height = 700}
                Dim v As New MivolorViewer With {.Dock = DockStyle.Fill}
                f.Controls.Add(v)
                f.Show()
                Application.DoEvents()
                test(v)
            End Using
        Finally
            k = Registry.CurrentUser.CreateSubKey(Key)
            For Each n As String In k.GetValueNames().Except(saved.Keys).ToList()
                k.DeleteValue(n)
            Next
            For Each p As KeyValuePair(Of String, Object) In saved
                k.SetValue(p.Key, p.Value)
            Next
            k.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ZoomButtonsStepEveryViewSaveTheLayoutZoomsAndTellTheHost()
        WithViewer({"LayoutType=Dual", "DualViewFrame1Mode=ORTHO", "DualViewFrame1Zoom=16", "DualViewFrame3Mode=NORTH", "DualViewFrame3Zoom=18"},
            Sub(v)
                Dim zooms As New List(Of String)
                AddHandler v.ZoomChanged, Sub(z, i) zooms.Add(i & ":" & z)
                Dim before As Integer() = {1, 2, 3, 4, 5}.Select(Function(i) MapOf(v, i).OrthoZoom).ToArray()
                Item(v, "ZoomInStripButton").PerformClick()
                Assert.Equal(before.Select(Function(z) z + 1), {1, 2, 3, 4, 5}.Select(Function(i) MapOf(v, i).OrthoZoom))
                Assert.Contains("1:17", zooms)
                Assert.Contains("3:19", zooms)
                Assert.Equal({"17", "19"}, {Stored("DualViewFrame1Zoom"), Stored("DualViewFrame3Zoom")})
                Item(v, "ZoomOutStripButton").PerformClick()
                Assert.Equal({"16", "18"}, {Stored("DualViewFrame1Zoom"), Stored("DualViewFrame3Zoom")})
            End Sub)
    End Sub

End Class
