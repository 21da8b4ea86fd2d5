/*
 * Works out where a plug-in's files should be copied and which files to copy, from the installer
 * context parameters. GetGISApplicationInstallData chooses a branch from the lower-cased "gis"
 * parameter. The only handled value reads the first subkey under a vendor Installed_Products
 * registry key, takes its program path and appends "mdlapps". The files to copy are every
 * top-level file in the folder named by "assemblypath". Any other "gis" value, or no such
 * parameter, gives null rather than an empty list.
 */
using System;
using System.Collections.Generic;
using System.Configuration.Install;
using System.IO;
using System.Linq;
using Microsoft.Win32;

namespace ControlMivolorCustomActions
{
    internal static class GISApplicationHelper
    {
        /// <summary>
        /// Returns the folder that holds the running custom-action assembly; for example,
        /// "C:\Plugin\Actions.dll" gives "C:\Plugin". Returns null when the context has no
        /// "assemblypath".
        /// </summary>
        private static string GetPluginInstallPath(InstallContext context)
        {
            if (context.Parameters.ContainsKey("assemblypath"))
            {
                string plugInAssemblyPath = context.Parameters["assemblypath"];
                return Path.GetDirectoryName(plugInAssemblyPath);
            }

            return null;
        }

        internal static List<GISInstallData> GetGISApplicationInstallData(InstallContext context)
        {
            List<GISInstallData> installData = null;
            if (context.Parameters.ContainsKey("gis"))
            {
                // Because of ToLower, "MicroStation8.11" takes the same branch; callers must check
                // the result for null.
                switch (context.Parameters["gis"].ToLower())
                {
                    case "microstation8.11":
                        installData = GetMicrostation8_11InstallData(context);
                        break;                    
                }
            }
            return installData;
        }

        /// <summary>
        /// files is a search pattern such as "*.*", and the result holds full paths. A null install
        /// path from GetPluginInstallPath makes Directory.GetFiles throw.
        /// </summary>
        internal static List<string> GetFilesToBeCopied(InstallContext context, string files)
        {
            string pluginInstallPath = GetPluginInstallPath(context);
            string[] filesCollection = Directory.GetFiles(pluginInstallPath, files);
            return filesCollection.ToList();
        }

        private static List<GISInstallData> GetMicrostation8_11InstallData(InstallContext context)
        {
            string installFolderPath = null;
            string msInstallDir = null;
            RegistryKey localMachine = Registry.LocalMachine;
            RegistryKey msKey = localMachine.OpenSubKey(@"Software\Bentley\Installed_Products");
            if (msKey != null)
            {
                // The loop breaks after its first pass, so only one subkey is read; with no
                // subkeys, msInstallDir stays null.
                foreach (var subKeyName in msKey.GetSubKeyNames())
                {
                    RegistryKey subKey = msKey.OpenSubKey(subKeyName);
                    // ProgramPath must exist on that subkey, because GetValue returns null
                    // otherwise and ToString then throws.
                    installFolderPath = subKey.GetValue("ProgramPath").ToString();
                    msInstallDir = Path.Combine(installFolderPath, "mdlapps");
                    break;
                }
            }
            
            // The result is a one-element list in every case; Path may be null when the registry
            // key is absent.
            return new List<GISInstallData>()
            {                    
                 new GISInstallData()
                 {
                     Path = msInstallDir,
                     FilesToBeCopied = GISApplicationHelper.GetFilesToBeCopied(context, "*.*")
                 }
            };            
        }        
    }

    internal class GISInstallData
    {
        public string Path { get; set; }
        public List<string> FilesToBeCopied { get; set; }        
    }
}
