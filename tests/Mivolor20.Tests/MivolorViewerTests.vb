Imports Mivolor20
Imports Xunit

''' <summary>
''' Each check finds the viewer's controls by their designer names, so renaming a frame, toolbar or
''' menu item breaks the lookup here rather than an assertion.
''' </summary>
Public Class MivolorViewerTests

    <Fact>
    Public Sub ViewerOpensWithTheStoredLayoutToolbarAndMenus()
        ' No stored layout: the default, Mono, shows view 3 alone.
        WithViewer({"LayoutType"},
            Sub(v)
                ' All five view frames exist whatever the layout, and only their visibility sets
                ' one layout apart from another, so the indices are sorted before being compared.
                Dim frames As List(Of ViewFrame) = FindAll(Of ViewFrame)(v)
                Assert.Equal({1, 2, 3, 4, 5}, frames.Select(Function(x) x.ViewIndex).OrderBy(Function(i) i))
                Assert.Equal({3}, frames.Where(Function(x) x.Visible).Select(Function(x) x.ViewIndex))
                Assert.True(v.IsViewActive(3))
                Assert.False(v.IsViewActive(1))

                Dim bar As ToolStrip = FindAll(Of ToolStrip)(v).Single(Function(x) x.Name = "toolStrip1")
                Assert.Equal("File", bar.Items("FileMenu").Text)
                Assert.Equal("Location tool", bar.Items("LocationStripButton").ToolTipText)
                Assert.All(bar.Items.OfType(Of ToolStripButton)(), Sub(b) Assert.NotNull(b.Image))
                Dim settings As ToolStripDropDownButton = DirectCast(bar.Items("SettingsMenu"), ToolStripDropDownButton)
                Assert.Equal("Open settings dialog...", settings.DropDownItems("SettingsStripMenuItem").Text)
                Assert.NotNull(settings.DropDownItems("SettingsStripMenuItem").Image)
                Dim layouts As ToolStripMenuItem = DirectCast(settings.DropDownItems("LayoutToolStripMenuItem"), ToolStripMenuItem)
                ' With the default Mono layout, the checked item is the one named Single, so the
                ' stored layout name and the menu item name differ.
                Assert.True(DirectCast(layouts.DropDownItems("SingleToolStripMenuItem"), ToolStripMenuItem).Checked)
                Assert.Equal("Single view", layouts.DropDownItems("SingleToolStripMenuItem").Text)
            End Sub)
    End Sub

End Class
