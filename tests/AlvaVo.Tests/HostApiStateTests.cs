/*
 * Sets up the viewer's state through LoadSettingsString and user clicks, then reads it back
 * through the Controller. WithSettings shows the shared viewer and snapshots the HKCU settings
 * key. It runs the test, then restores each changed setting and the key's values, and hides the
 * form. Clicks are simulated by invoking the protected mouse handlers through reflection, either
 * on a toolbar item's centre or at a pixel on one view's Map control.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Win32;
using Mivolor20;
using Xunit;

namespace AlvaVo.Tests
{
    // The viewer's state as a GIS host reads it through the Controller's one shared viewer.
    public class HostApiStateTests
    {
        private static readonly Form Host = new Form { Text = "GIS host" };
        private const string SettingsKey = @"Software\Fentafen\Mivolor 2.0";
        // The program's defaults of the settings changed here, for a registry that holds none of them.
        private static readonly string[] Defaults = { "LayoutType=Mono", "DualViewFrame1Mode=ORTHO", "DualViewFrame3Mode=NORTH",
            "LinkEPSG=3785", "LinkEPSGName=Mercator Spheric", "LinkEPSGParams=+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs",
            "Table=<None>", "ColumnBearing=<None>", "ColumnX=<None>", "ShowFootprint=True", "CenterViewAtMap=False", "Overlays=False" };

        /// <summary>
        /// Walks the control tree depth first, yielding each control and then all of its
        /// descendants.
        /// </summary>
        private static IEnumerable<Control> All(Control parent) =>
            parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));

        /// <summary>
        /// Returns the text before the first '='. A setting with no '=' gives IndexOf -1, and
        /// Substring then throws.
        /// </summary>
        private static string Name(string setting) => setting.Substring(0, setting.IndexOf('='));

        // A user's click: on a toolbar item, or (x, y) on a view's map.
        private static void Click(Control control, int x, int y)
        {
            var e = new MouseEventArgs(MouseButtons.Left, 1, x, y, 0);
            // Calls the handlers in the order a real click raises them, move before down, up and
            // click, so hover-dependent code sees the pointer first.
            foreach (string m in new[] { "OnMouseMove", "OnMouseDown", "OnMouseUp", "OnMouseClick" })
                control.GetType().GetMethod(m, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { e });
        }

        /// <summary>
        /// Item bounds are relative to the owning ToolStrip, so the click goes to the owner at the
        /// item's centre. For example, X 25 and width 23 give x 36 with integer division.
        /// </summary>
        private static void Click(ToolStripItem item) =>
            Click(item.Owner, item.Bounds.X + item.Bounds.Width / 2, item.Bounds.Y + item.Bounds.Height / 2);

        private static ToolStripItem ToolbarItem(MivolorViewer viewer, string name) =>
            All(viewer).OfType<ToolStrip>().Single(t => t.Name == "toolStrip1").Items[name];

        /// <summary>
        /// Picks the ViewFrame whose ViewIndex matches, then its single descendant whose type is
        /// named Map.
        /// </summary>
        private static Control MapOf(MivolorViewer viewer, int view) =>
            All(All(viewer).OfType<ViewFrame>().Single(f => f.ViewIndex == view)).Single(c => c.GetType().Name == "Map");

        // Opens the shared viewer with these settings for one test; then the viewer and the registry get
        // their values back, and the viewer is hidden again for the next test's host to show it.
        private static void WithSettings(string[] settings, Action<MivolorViewer> test)
        {
            Controller.ShowViewerForm((int)Host.Handle, 1500);
            var viewer = Application.OpenForms.OfType<ViewerForm>().Single().Controls.OfType<MivolorViewer>().Single();
            Dictionary<string, object> saved;
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(SettingsKey))
                saved = key.GetValueNames().ToDictionary(n => n, n => key.GetValue(n));
            try
            {
                viewer.LoadSettingsString(string.Join("\r\n", settings));
                test(viewer);
            }
            finally
            {
                // Each changed setting takes back its saved registry value, or else its entry in
                // Defaults. A test that changes a setting missing from Defaults makes Single throw
                // here.
                viewer.LoadSettingsString(string.Join("\r\n", settings.Select(s => saved.TryGetValue(Name(s), out object v)
                    ? Name(s) + "=" + v : Defaults.Single(d => Name(d) == Name(s)))));
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(SettingsKey))
                {
                    // Deletes any value that was not in the snapshot and rewrites every saved one,
                    // so the key ends exactly as it was captured.
                    foreach (string n in key.GetValueNames().Except(saved.Keys).ToList()) key.DeleteValue(n);
                    foreach (var p in saved) key.SetValue(p.Key, p.Value);
                }
                viewer.FindForm().Hide();
            }
        }

        [Fact]
        public void ViewStateFollowsTheLayoutThePanAndTheMeasuresInTheLinkProjection()
        {
            // With the WGS 84 link projection, the coordinates below are longitude and latitude in
            // degrees.
            WithSettings(new[] { "LinkEPSG=4326", "LinkEPSGName=WGS 84", "LinkEPSGParams=+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs",
                "LayoutType=Dual", "DualViewFrame1Mode=ORTHO", "DualViewFrame3Mode=NORTH", "Table=Roads", "ColumnBearing=Bear", "ShowFootprint=False", "CenterViewAtMap=True" }, viewer =>
            {
                Assert.Equal("Dual", Controller.GetLayout());
                // Frame 1 and frame 3 are the Dual layout's views, and frame 3 is the main one.
                // The last two flags follow CenterViewAtMap=True and ShowFootprint=False.
                Assert.Equal(new[] { true, false, true, true, false }, new[] { Controller.IsActive(1), Controller.IsActive(2), Controller.IsMainView(3), Controller.IsCenterViewAtMap(), Controller.ShowVisibleExtents() });
                Assert.Equal(new[] { "MOSAIC", "DISCRETE" }, new[] { Controller.GetViewType(1), Controller.GetViewType(3) });
                // This first pan and read clear any pending extent change, so the next read
                // reports only the pan to 11.5.
                Controller.GoToCoord((int)Host.Handle, 1500, 10.5, 55.5);
                Controller.GetExtentChanged(3);

                Assert.True(Controller.GoToCoord((int)Host.Handle, 1500, 11.5, 55.5));
                // Reading the flag resets it: true once after the pan, then false.
                Assert.Equal(new[] { true, false }, new[] { Controller.GetExtentChanged(3), Controller.GetExtentChanged(3) });
                Assert.Equal(11.5, Controller.GetLastSelectedX(), 6);
                Assert.Matches(@"^N\d+_\d+_\d{6}$", Controller.GetObliqueName(3));
                Assert.InRange(11.5, Controller.GetTotalULx(3), Controller.GetTotalLRx(3));
                Assert.InRange(55.5, Controller.GetTotalLRy(3), Controller.GetTotalULy(3));
                // View 6 lies past the views, and its extent reads as 0.
                Assert.Equal(0.0, Controller.GetTotalULx(6));
                // A pan along one axis moves the main view's centre as well.
                Controller.GoToCoord((int)Host.Handle, 1500, 11.51, 55.5);
                Assert.Equal(11.51, Controller.GetMainViewCenterX(), 6);

                ToolStripItem bearing = ToolbarItem(viewer, "BearingStripButton");
                Control map = MapOf(viewer, 1);
                // Starts the bearing tool and clicks two points 100 pixels apart on one row. The
                // second click on the button ends the tool. A point straight to the right gives a
                // bearing of 90.
                Click(bearing);
                Click(map, 100, 100);
                Click(map, 200, 100);
                Click(bearing);
                Assert.Equal(90, Controller.GetLastMeasure(), 6);
                // The table and field come from the Table and ColumnBearing settings.
                Assert.Equal(new[] { "Roads", "Bear" }, new[] { Controller.GetCurrentTableName(), Controller.GetCurrentFieldName() });
            });
        }

        [Fact]
        public void ANewViewerFormStartsFromTheStoredLayerManagerPermission()
        {
            WithSettings(new[] { "Overlays=True" }, viewer =>
            {
                using (var form = new ViewerForm()) Assert.True(form.Overlays());
            });
        }

        [Fact]
        public void ALocationMeasureIsTheLastMeasureWithItsField()
        {
            WithSettings(new[] { "LayoutType=Mono", "Table=Roads", "ColumnX=East" }, viewer =>
            {
                double measured = 0;
                // measured stays 0 unless LocationMeasured fires. The later NotEqual check
                // therefore shows the event was raised.
                viewer.LocationMeasured += (x, y, table, field) => measured = x;
                Click(ToolbarItem(viewer, "LocationStripButton"));
                Click(MapOf(viewer, 3), 100, 100);
                Assert.NotEqual(0, measured);
                Assert.Equal(measured, Controller.GetLastMeasure());
                // For a location measure, the field reported is the ColumnX setting.
                Assert.Equal("East", Controller.GetCurrentFieldName());
            });
        }
    }
}
