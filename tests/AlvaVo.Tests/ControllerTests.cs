/*
 * Drives the static Controller against the one viewer the process shares, hosted by a Form that is
 * never shown and whose window handle is passed as an int. The tests check what GetViewType
 * returns before any viewer exists, that showing the viewer twice reuses it, and that GoToCoord
 * moves the main view's centre and every active view's visible extent onto the point.
 */
using System.Windows.Forms;
using Xunit;

namespace AlvaVo.Tests
{
    public class ControllerTests
    {
        // The Controller keeps one viewer for the process, so what it returns before that viewer
        // exists is read in the static constructor, which runs before the first test here.
        private static readonly string ViewTypeBeforeViewer = Controller.GetViewType(3);
        private static readonly Form Host = new Form { Text = "GIS host" };

        /// <summary>
        /// An explicit static constructor makes the field initializers run when the class is first
        /// used, not at a time the runtime chooses earlier.
        /// </summary>
        static ControllerTests() { }

        [Fact]
        public void GetViewTypeBeforeAnyViewerReturnsTheOrthoType()
        {
            Assert.Equal("MOSAIC", ViewTypeBeforeViewer);
        }

        [Fact]
        public void ShowViewerFormTwiceOpensOneViewerOwnedByTheHost()
        {
            Assert.True(Controller.ShowViewerForm((int)Host.Handle, 1500));
            Assert.True(Controller.ShowViewerForm((int)Host.Handle, 1500));
            Assert.IsType<ViewerForm>(Assert.Single(Host.OwnedForms));
        }

        [Fact]
        public void GoToCoordPansTheActiveViewsAndReportsThePoint()
        {
            Controller.ShowViewerForm((int)Host.Handle, 1500);
            double x = Controller.GetMainViewCenterX() + 5000, y = Controller.GetMainViewCenterY() - 5000;

            Assert.True(Controller.GoToCoord((int)Host.Handle, 1500, x, y));

            Assert.Equal(x, Controller.GetLastSelectedX(), 0.01);
            Assert.Equal(y, Controller.GetLastSelectedY(), 0.01);
            Assert.Equal(x, Controller.GetMainViewCenterX(), 0.01);
            Assert.Equal(y, Controller.GetMainViewCenterY(), 0.01);
            // Views are numbered 1 to 5 and inactive ones are skipped. Y grows upward, so each
            // view's upper-left Y is the top of the Y range.
            for (int view = 1; view <= 5; view++)
            {
                if (!Controller.IsActive(view)) continue;
                Assert.InRange(x, Controller.GetVisibleULx(view), Controller.GetVisibleURx(view));
                Assert.InRange(y, Controller.GetVisibleLLy(view), Controller.GetVisibleULy(view));
            }
        }
    }
}
