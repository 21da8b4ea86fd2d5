/*
 * Maps an application key to its installer and passes on the running Installer's context. Matching
 * is exact and case-sensitive: "geomedia" and "microstation8.9" are recognised. Any other value,
 * including "GeoMedia", gives null, which the caller must handle.
 */
using System.Configuration.Install;
using ControlMivolorCustomActions.PluginInstallers;

namespace ControlMivolorCustomActions.PluginInstallers
{
    internal class PluginInstallerFactory
    {
        internal static PluginInstaller GetPluginInstaller(string gisAppName, Installer executingInstaller)
        {
            PluginInstaller pluginInstaller = null;
            switch (gisAppName)
            {
                case "geomedia":
                    pluginInstaller = new GeomediaPluginInstaller(executingInstaller.Context);
                    break;
                case "microstation8.9":
                    pluginInstaller = new MicroStationInstaller(executingInstaller.Context);
                    break;
            }

            return pluginInstaller;
           
        }
    }
}
