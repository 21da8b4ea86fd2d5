/*
 * Installs a CAD-host plug-in by copying customization files into the workspace of each chosen
 * host install folder. Install saves "targetdir". Commit stores it as Path under an HKLM product
 * key, finds candidate host folders in the registry, and lets the user confirm them in
 * MicroStationFoldersForm. It then records the final list as the semicolon-joined InstallDirs
 * value and copies the interface and user configuration files. Uninstall reads Path and
 * InstallDirs back from that key, deletes the copied files and drops the key, so it depends on a
 * completed Commit and silently ignores every error after its base call.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration.Install;
using System.IO;
using System.Text;
using Microsoft.Win32;



namespace ControlMivolorCustomActions.PluginInstallers
{
    [RunInstaller(true)]
    internal class MicroStationInstaller : PluginInstaller
    {
        public MicroStationInstaller(InstallContext context) : base (context){}

        /// <summary>
        /// Unlike the other installer, this one adds "targetdir" even when the value is null, so
        /// the saved state has the key whenever a context exists.
        /// </summary>
        public override void Install(IDictionary stateSaver)
        {
            base.Install(stateSaver);
            try
            {
                if (Context != null)
                {
                    string targetDir = Context.Parameters["targetdir"];
                    stateSaver.Add("targetdir", targetDir);
                }
            }
            catch (InstallException ex)
            {
                throw ex;
            }
            catch (Exception ex)
            {
                throw new System.Configuration.Install.InstallException(ex.Message);
            }
        }
        
        /// <summary>
        /// Each stage has its own try, so the InstallException message names the stage that failed.
        /// A null context returns before anything is changed.
        /// </summary>
        public override void Commit(IDictionary savedState)
        {
            base.Commit(savedState);
            string srcDir;
            List<string> installDirs;

            try
            {
                if (Context == null)
                    return;
                srcDir = Context.Parameters["targetdir"];
            }
            catch (Exception ex)
            {
                throw new InstallException("Error when retrieving targetdir information; " + ex.Message);
            }

            try
            {
                RegistryKey localMachine = Registry.LocalMachine;
                // This key must exist before the InstallDirs step, which opens it rather than
                // creating it.
                RegistryKey fentafenKey = localMachine.CreateSubKey(@"Software\Fentafen\Mivolor 3.1 Plugin For MicroStation");
                fentafenKey.SetValue("Path", srcDir);
                fentafenKey.Close();
            }
            catch (Exception ex)
            {
                throw new InstallException("Error when setting install path key; " + ex.Message);
            }

            try
            {
                RegistryKey localMachine = Registry.LocalMachine;
                RegistryKey msKey = localMachine.OpenSubKey(@"Software\Bentley\MicroStation", false);
                installDirs = new List<string>();
                // The if guards the using, so a missing key simply leaves installDirs empty before
                // the form is shown.
                if (msKey != null)
                using (msKey)
                {
                    foreach (string subKeyName in msKey.GetSubKeyNames())
                    {
                        using (RegistryKey subKey = msKey.OpenSubKey(subKeyName))
                        if (subKeyName == "08.01" || subKeyName == "08.05")
                        {
                            if (subKey.GetValue("PathName") != null)
                            {
                                string fileName = subKey.GetValue("PathName").ToString();
                                // The name is lower-cased before EndsWith, so "USTATION.EXE"
                                // passes.
                                if (File.Exists(fileName) && fileName.ToLower().EndsWith("exe"))
                                {
                                    FileInfo fi = new FileInfo(fileName);
                                    DirectoryInfo di = fi.Directory.Parent;
                                    if (di.GetDirectories("Workspace").Length == 0)
                                    {
                                        di = di.Parent;
                                        if (di.GetDirectories("Workspace").Length == 0)
                                        {
                                            continue;
                                        }
                                    }
                                    // Duplicates are caught only by exact string match, so paths
                                    // that differ in case or in a trailing separator are both
                                    // kept.
                                    if (!installDirs.Contains(di.FullName))
                                        installDirs.Add(di.FullName);
                                }
                            }
                        }
                        else
                        {
                            if (subKey.GetValue("DisplayVersion") != null && subKey.GetValue("DisplayVersion").ToString().StartsWith("08.09") && subKey.GetValue("WorkspacePathPrefix") != null)
                            {
                                // Here the registry already gives the workspace directory, which
                                // is used as it stands if it exists.
                                string path = subKey.GetValue("WorkspacePathPrefix").ToString();
                                if (Directory.Exists(path) && !installDirs.Contains(path))
                                    installDirs.Add(path);
                            }
                        }
                    }
                }

                MicroStationFoldersForm form = new MicroStationFoldersForm();
                form.InstallFolders = installDirs;
                // Only an OK result replaces the detected list with the form's; any other result
                // keeps the detected folders.
                if (form.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    installDirs = form.InstallFolders;
                }
                form.Dispose();
                // An empty list aborts Commit with an InstallException, but the Path value written
                // earlier stays in place.
                if (installDirs.Count == 0)
                    throw new ApplicationException("No MicroStation installation folders selected.");
            }
            catch (Exception ex)
            {
                throw new InstallException("Error when getting install dirs; " + ex.Message);
            }

            try
            {
                StringBuilder sb = new StringBuilder();
                for (int i = 0; i < installDirs.Count; i++)
                {
                    sb.Append(installDirs[i] + ";");
                }
                // For example, "C:\A" and "D:\B" give "C:\A;D:\B"; Uninstall splits this value on
                // ';' to get the list back.
                string idirs = sb.ToString().TrimEnd(';');
                RegistryKey localMachine = Registry.LocalMachine;
                RegistryKey customActionsKey = localMachine.OpenSubKey(@"Software\Fentafen\Mivolor 3.1 Plugin For MicroStation", true);
                customActionsKey.SetValue("InstallDirs", idirs);
                customActionsKey.Close();
            }
            catch (Exception ex)
            {
                throw new InstallException("Error when saving install dirs; " + ex.Message);
            }

            try
            {
                for (int i = 0; i < installDirs.Count; i++)
                {
                    // Each target is optional: the interface files go only where
                    // Workspace\Interfaces\MicroStation exists, and the .ucf only where
                    // Workspace\Users exists. Overwrite is true, so an earlier copy is replaced.
                    if (Directory.Exists(installDirs[i] + @"\Workspace\Interfaces\MicroStation"))
                    {
                        if (!Directory.Exists(installDirs[i] + @"\Workspace\Interfaces\MicroStation\FentafenMivoLor31"))
                            Directory.CreateDirectory(installDirs[i] + @"\Workspace\Interfaces\MicroStation\FentafenMivoLor31");
                        File.Copy(srcDir + @"ustn.m01", installDirs[i] + @"\Workspace\Interfaces\MicroStation\FentafenMivoLor31\ustn.m01", true);
                        File.Copy(srcDir + @"ustn.r01", installDirs[i] + @"\Workspace\Interfaces\MicroStation\FentafenMivoLor31\ustn.r01", true);
                    }
                    if (Directory.Exists(installDirs[i] + @"\Workspace\Users"))
                    {
                        File.Copy(srcDir + @"FentafenMivoLor31.ucf", installDirs[i] + @"\Workspace\Users\FentafenMivoLor31.ucf", true);
                        // The .ucf is freshly copied first, so the autoload line is appended only
                        // once per install. Backslashes become forward slashes: C:\Plugin\ gives
                        // C:/Plugin/FentafenMivoLor31.mvba.
                        using (StreamWriter sw = File.AppendText(installDirs[i] + @"\Workspace\Users\FentafenMivoLor31.ucf"))
                        {
                            sw.WriteLine("MS_VBAAUTOLOADPROJECTS = " + srcDir.Replace("\\", "/") + "FentafenMivoLor31.mvba");                                                        
                            sw.Flush();
                            sw.Close();
                        }                        
                    }
                }
            }
            catch (Exception ex)
            {
                throw new InstallException("Error when copying customization files; " + ex.Message);
            }
        }

        public override void Uninstall(IDictionary savedState)
        {
            // A null state stops before anything is removed, and it raises an ApplicationException
            // rather than an InstallException.
            if (savedState == null)
                throw new ApplicationException("Error in the installstate file, sufficient details unavialable for uninstall.");
            try
            {
                base.Uninstall(savedState);
            }
            catch (InstallException ex)
            {
                throw ex;
            }
            catch (Exception ex)
            {
                throw new InstallException(ex.Message);
            }

            try
            {
                string productKeyPath = @"Software\Fentafen\Mivolor 3.1 Plugin For MicroStation";
                RegistryKey localMachine = Registry.LocalMachine;
                RegistryKey customActionsKey = localMachine.OpenSubKey(productKeyPath, true);
                // Both values must exist, because ToString on a missing value throws. Any such
                // failure lands in the empty catch below and leaves the files and the key in
                // place.
                string targetDir = customActionsKey.GetValue("Path").ToString();
                string idirs = customActionsKey.GetValue("InstallDirs").ToString();
                customActionsKey.Close();
                // Splitting on ';' reverses the join done in Commit.
                string[] fullDirNames = idirs.Split(';');
                for (int i = 0; i < fullDirNames.Length; i++)
                {
                    // Mirrors the copy in Commit. The FentafenMivoLor31 folder must be empty before
                    // Directory.Delete, which is not recursive.
                    if (Directory.Exists(fullDirNames[i] + @"\Workspace\Interfaces\MicroStation"))
                    {
                        // File.Delete does not throw for a missing file while its folder exists.
                        // Directory.Delete throws if the folder is already gone.
                        File.Delete(fullDirNames[i] + @"\Workspace\Interfaces\MicroStation\FentafenMivoLor31\ustn.m01");
                        File.Delete(fullDirNames[i] + @"\Workspace\Interfaces\MicroStation\FentafenMivoLor31\ustn.r01");
                        Directory.Delete(fullDirNames[i] + @"\Workspace\Interfaces\MicroStation\FentafenMivoLor31");
                    }
                    if (Directory.Exists(fullDirNames[i] + @"\Workspace\Users"))
                        File.Delete(fullDirNames[i] + @"\Workspace\Users\FentafenMivoLor31.ucf");
                }



                // The product subtree goes last, after the files, and the parent key is kept. The
                // one-argument DeleteSubKeyTree throws if the subtree is missing, which the empty
                // catch absorbs.
                RegistryKey fentafenKey = localMachine.OpenSubKey(@"Software\Fentafen", true);
                fentafenKey.DeleteSubKeyTree("Mivolor 3.1 Plugin For MicroStation");
                fentafenKey.Close();
            }
            catch
            {
            }
            
        }

    }
}
