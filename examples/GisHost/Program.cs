using System;
using System.Windows.Forms;
using AlvaVo;

namespace GisHost
{
    /// <summary>
    /// A GIS host's part and no more: its main window, the viewer opened through the Controller with
    /// that window's handle and a host version, and the message loop.
    /// </summary>
    internal static class Program
    {
        private const int HostVersion = 1500;

        [STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            var mainWindow = new Form { Text = "GIS host", Width = 640, Height = 480 };
            mainWindow.Shown += (sender, e) => Controller.ShowViewerForm((int)mainWindow.Handle, HostVersion);
            Application.Run(mainWindow);
        }
    }
}
