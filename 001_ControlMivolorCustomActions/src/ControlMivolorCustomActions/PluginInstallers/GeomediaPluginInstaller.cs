/*
 * Registers a plug-in with a desktop GIS host through the registry. Install records the
 * "targetdir" parameter in the saved state. Commit writes that directory as the Path value of a
 * product key under HKLM, then adds a toolbar command entry under each known host-version
 * UserCommands key in HKCU. Uninstall deletes the product key, removes every command entry whose
 * Description matches the one Commit wrote, and lowers each key's counter to match. Each method
 * rethrows an InstallException as it is and wraps the message of any other exception in a new
 * InstallException.
 */
using System;
using System.Collections;
using System.Configuration.Install;
using System.IO;
using System.Security.Principal;
using System.Security.AccessControl;
using Microsoft.Win32;

namespace ControlMivolorCustomActions.PluginInstallers
{
    internal class GeomediaPluginInstaller : PluginInstaller
    {
        /// <summary>
        /// This is the caption of the message box that RegisterButton shows when none of its
        /// host-version keys exist.
        /// </summary>
        private string title = "FentafenMIVOLOR Plug-in for GeoMedia";

        public GeomediaPluginInstaller(InstallContext context) : base(context) { }

        /// <summary>
        /// IDictionary.Add throws ArgumentException when "targetdir" is already present, and the
        /// second catch turns that into an InstallException.
        /// </summary>
        public override void Install(IDictionary stateSaver)
        {
            base.Install(stateSaver);
            try
            {
                // Without a context or a "targetdir" parameter, nothing is saved and Install still
                // succeeds.
                if (Context != null && Context.Parameters["targetdir"] != null)
                {
                    string targetDir = Context.Parameters["targetdir"];
                    stateSaver.Add("targetdir", targetDir);
                }
            }
            catch (InstallException ex)
            {
                throw ex;
            }
            catch(Exception ex)
            {
                throw new InstallException(ex.Message);
            }
        }

        /// <summary>
        /// Nothing is written unless "targetdir" is present, so a missing parameter also skips the
        /// toolbar registration.
        /// </summary>
        public override void Commit(IDictionary savedState)
        {
            base.Commit(savedState);
            try
            {
                if (Context != null && Context.Parameters["targetdir"] != null)
                {
                    string targetDir = Context.Parameters["targetdir"];
                    RegistryKey localMachine = Registry.LocalMachine;
                    string path = @"Software\Fentafen\Mivolor 2.0 Plugin For Geomedia";
                    // CreateSubKey opens the key if it exists, or creates it along with any
                    // missing parents. Writing under HKLM needs administrative rights, and a
                    // denied write surfaces as an InstallException.
                    RegistryKey fentafenKey = localMachine.CreateSubKey(path);
                    fentafenKey.SetValue("Path", targetDir);
                    fentafenKey.Close();
                    // The toolbar entries are added only after the Path value has been stored and
                    // the key closed.
                    RegisterButton();
                }
            }
            catch (InstallException ex)
            {
                throw ex;
            }
            catch (Exception ex)
            {
                throw new InstallException(ex.Message);
            }
        }

        public override void Uninstall(IDictionary savedState)
        {
            try
            {
                // Unlike in Install and Commit, the base call sits inside the try, so its failures
                // are wrapped as well.
                base.Uninstall(savedState);

                RegistryKey localMachine = Registry.LocalMachine;
                // Only the product subtree and its values are deleted, when it exists; the parent
                // Fentafen key is kept.
                RegistryKey fentafenKey = localMachine.OpenSubKey(@"Software\Fentafen", true);
                if (fentafenKey != null)
                {
                    // Passing false means a missing product subtree does not raise an error.
                    fentafenKey.DeleteSubKeyTree("Mivolor 2.0 Plugin For Geomedia", false);
                    fentafenKey.Close();
                }

                // Runs even when the Fentafen key is absent, because the toolbar entries live
                // under the current user and do not depend on it.
                UnregisterButton();
            }
            catch (InstallException ex)
            {
                throw ex;
            }
            catch (Exception ex)
            {
                throw new InstallException(ex.Message);
            }
        }

        /// <summary>
        /// Tries six fixed host-version keys under the current user's hive. Each key that exists
        /// gets its own new entry, so two installed versions give two entries. The message box
        /// appears only when none of the keys exist.
        /// </summary>
        private void RegisterButton()
        {
            string[] userCommandSubkeys = { @"Software\Intergraph\GeoMedia Professional\05.02\UserCommands", @"Software\Intergraph\GeoMedia\05.02\UserCommands", @"Software\Intergraph\GeoMedia Professional\06.00\UserCommands", @"Software\Intergraph\GeoMedia\06.00\UserCommands", @"Software\Intergraph\GeoMedia Professional\06.01\UserCommands", @"Software\Intergraph\GeoMedia\06.01\UserCommands" };
            bool success = false;
            foreach (string subkey in userCommandSubkeys)
            {
                RegistryKey userCommandsKey = Registry.CurrentUser.OpenSubKey(subkey, true);
                if (userCommandsKey != null)
                {
                    // Numbered subkeys are probed upward from 41001 until a free name turns up;
                    // with 41001 and 41002 taken, the entry becomes 41003. Existing entries, even
                    // ones with the same Description, are skipped rather than reused, and
                    // UnregisterButton later removes every match.
                    int index = 41001;
                    bool found = false;
                    // The loop ends at the first missing subkey, so it stops after a finite run of
                    // existing keys.
                    while (!found)
                    {
                        RegistryKey indexKey = userCommandsKey.OpenSubKey(index.ToString(), true);
                        if (indexKey == null)
                        {
                            indexKey = userCommandsKey.CreateSubKey(index.ToString());
                            // SetValue stores int arguments as REG_DWORD and strings as REG_SZ;
                            // the four bitmap paths are written as empty strings.
                            indexKey.SetValue("CommandType", 4);
                            indexKey.SetValue("Description", "FentafenMIVOLOR Viewer");
                            indexKey.SetValue("EnableMask", 0x00010000);
                            indexKey.SetValue("IsModal", 0);
                            indexKey.SetValue("LargeColorBitmapPath", "");
                            indexKey.SetValue("LargeMonoBitmapPath", "");
                            indexKey.SetValue("SmallColorBitmapPath", "");
                            indexKey.SetValue("SmallMonoBitmapPath", "");
                            indexKey.SetValue("ListenerMask", 18);
                            indexKey.SetValue("ProgID", "FentafenMivoLorPlugin20.FentafenMivoLor");
                            indexKey.SetValue("ToolTip", "Open FentafenMIVOLOR Viewer");
                            indexKey.Close();
                            found = true;
                            success = true;
                        }
                        else
                        {
                            indexKey.Close();
                            index++;
                        }
                    }
                    // NumUserCommands counts entries per key. When absent it starts at 1;
                    // otherwise it rises by one, so 3 becomes 4. Convert.ToInt32 accepts either a
                    // stored DWORD or a numeric string.
                    object numValue = userCommandsKey.GetValue("NumUserCommands");
                    if (numValue == null)
                    {
                        userCommandsKey.SetValue("NumUserCommands", 1);
                    }
                    else
                    {
                        int num = Convert.ToInt32(numValue);
                        num++;
                        userCommandsKey.SetValue("NumUserCommands", num);
                    }
                    userCommandsKey.Close();
                }
            }
            // success is set only where an entry was actually created.
            if (!success)
            {
                // This only informs the user; Commit goes on and does not fail when no host is
                // found.
                System.Windows.Forms.MessageBox.Show("Intergraph products not found.", title);
            }
        }

        /// <summary>
        /// Scans the same six keys as RegisterButton; the two arrays must stay in step, or entries
        /// under a missing key would be left behind.
        /// </summary>
        private void UnregisterButton()
        {
            string[] userCommandSubkeys = { @"Software\Intergraph\GeoMedia Professional\05.02\UserCommands", @"Software\Intergraph\GeoMedia\05.02\UserCommands", @"Software\Intergraph\GeoMedia Professional\06.00\UserCommands", @"Software\Intergraph\GeoMedia\06.00\UserCommands", @"Software\Intergraph\GeoMedia Professional\06.01\UserCommands", @"Software\Intergraph\GeoMedia\06.01\UserCommands" };
            foreach (string subkey in userCommandSubkeys)
            {
                RegistryKey userCommandsKey = Registry.CurrentUser.OpenSubKey(subkey, true);
                if (userCommandsKey != null)
                {
                    int removed = 0;
                    // Entries are matched by exact, case-sensitive Description, whatever the
                    // subkey name. GetSubKeyNames returns an array, so deleting subkeys inside the
                    // loop does not change what is iterated.
                    foreach (string name in userCommandsKey.GetSubKeyNames())
                    {
                        RegistryKey indexKey = userCommandsKey.OpenSubKey(name, true);
                        if (indexKey != null)
                        {
                            object descriptionValue = indexKey.GetValue("Description");
                            indexKey.Close();
                            if (descriptionValue != null)
                            {
                                string desc = Convert.ToString(descriptionValue);
                                if (desc == "FentafenMIVOLOR Viewer")
                                {
                                    userCommandsKey.DeleteSubKeyTree(name);
                                    removed++;
                                }

                            }
                        }
                    }
                    // For example, a stored 5 with two entries removed becomes 3, and a stored 1
                    // with two removed becomes 0. With nothing removed, the value is left as it
                    // was.
                    object numValue = userCommandsKey.GetValue("NumUserCommands");
                    if (numValue != null)
                    {
                        int num = Convert.ToInt32(numValue);
                        // The counter goes down by the entries removed, never below zero.
                        if (num > 0 && removed > 0)
                        {
                            num = Math.Max(0, num - removed);
                            userCommandsKey.SetValue("NumUserCommands", num);
                        }
                    }
                    userCommandsKey.Close();
                }
            }
        }
    }
}
