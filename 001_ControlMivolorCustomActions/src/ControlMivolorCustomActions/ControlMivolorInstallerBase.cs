/*
 * Custom installer actions for the .NET installation framework: each phase runs the base
 * Installer, then passes the same state dictionary to a plugin installer chosen by the lower-cased
 * "gis" context parameter. After commit, listed files are copied into each GIS application folder,
 * and the paths actually copied are joined with "|", encrypted with SimpleAES and saved in a
 * metadata file in that folder. Uninstall reads that file back to delete exactly those files
 * before the base and plugin uninstall run. Errors while copying or deleting are shown in a
 * message box rather than propagated.
 */
#region

using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration.Install;
using System.IO;
using System.Windows.Forms;
using ControlMivolorCustomActions.PluginInstallers;

#endregion

namespace ControlMivolorCustomActions
{
    /// <summary>
    /// Marks the class as an installer the installation tools should invoke for this assembly.
    /// </summary>
    [System.ComponentModel.RunInstaller(true)]
    public class ControlMivolorInstallerBase : Installer
    {
        /// <summary>
        /// Name of the metadata file in each destination folder; the copy and delete sides must use
        /// the same name to find each other's list.
        /// </summary>
        private const string MivolorInstallMetaDataFile = "MivolorInstallMetaData.dat";

        /// <summary>
        /// Copies each entry's files into its folder and records what it copied, so uninstall can
        /// remove only those files.
        /// </summary>
        private void CopyFilesInGISApplication()
        {
            try
            {
                // Get data
                List<GISInstallData> gisInstallData = GISApplicationHelper.GetGISApplicationInstallData(Context);

                // Copy files
                if (gisInstallData != null)
                {
                    foreach (GISInstallData data in gisInstallData)
                    {
                        string destionationPath = data.Path;
                        List<string> fileNames = data.FilesToBeCopied;

                        // Files copied list
                        List<string> filesCopied = new List<string>();

                        // Copy files, if path is not null/empty
                        if (!string.IsNullOrEmpty(destionationPath))
                        {
                            foreach (string fileName in fileNames)
                            {
                                // Only the file name is kept, so sources from different
                                // directories land side by side; a second source with the same
                                // name is skipped by the existence check below.
                                string destFilename = Path.Combine(destionationPath, Path.GetFileName(fileName));

                                // Files already present are neither overwritten nor recorded, so
                                // uninstall will not delete files that were there before.
                                if (!File.Exists(destFilename))
                                {
                                    // Copy file
                                    File.Copy(fileName, destFilename , true);
                                    filesCopied.Add(destFilename);
                                }
                            }
                        }

                        // Save a list of the files location with encryption
                        if (filesCopied.Count > 0)
                        {
                            // Meta data file
                            string metaDataFile = Path.Combine(destionationPath, MivolorInstallMetaDataFile);

                            // For example, copying a.dll and b.dll into C:\G gives
                            // "C:\G\a.dll|C:\G\b.dll"; "|" cannot occur in Windows paths, so the
                            // split on uninstall is unambiguous.
                            string fileList = string.Join("|", filesCopied.ToArray());
                            string encryptedData = SimpleAES.EncryptString(fileList);

                            // Delete if exists
                            if (File.Exists(metaDataFile))
                            {
                                // Deleting first means the file holds only this run's list,
                                // replacing any list from an earlier run.
                                File.Delete(metaDataFile);
                            }

                            // write file list to metadata file
                            using (var sw = new StreamWriter(metaDataFile, true))
                            {
                                sw.WriteLine(encryptedData);
                            }
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                // An exception stops processing of any remaining entries; it is reported here and
                // not rethrown.
                MessageBox.Show(exp.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Reverses the copy step, using each folder's metadata file as the record of what to
        /// remove.
        /// </summary>
        private void DeleteFilesInGISApplication()
        {
            try
            {
                // Get data
                List<GISInstallData> gisInstallData = GISApplicationHelper.GetGISApplicationInstallData(Context);

                if (gisInstallData != null)
                {
                    foreach (GISInstallData data in gisInstallData)
                    {
                        string destionationPath = data.Path;
                        // Nothing was copied where there is no path, as on the copy side
                        if (string.IsNullOrEmpty(destionationPath))
                        {
                            continue;
                        }
                        string metaDataFile = Path.Combine(destionationPath, MivolorInstallMetaDataFile);

                        // Nothing was copied here
                        if (!File.Exists(metaDataFile))
                        {
                            continue;
                        }

                        using (var sr = new StreamReader(metaDataFile))
                        {
                            string encryptedData = sr.ReadToEnd();
                            // The reader is closed before the metadata file is deleted below,
                            // since an open handle would block that delete.
                            sr.Close();

                            string decryptedData = SimpleAES.DecryptString(encryptedData);
                            string[] fileNames = decryptedData.Split('|');

                            foreach (string fileName in fileNames)
                            {
                                // File.Delete does not throw for a file that is already gone, but
                                // a failure on any other file skips the metadata delete, leaving
                                // the list in place.
                                File.Delete(fileName);
                            }

                            // Delete metadata file
                            File.Delete(metaDataFile);
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                MessageBox.Show(exp.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Called from base.Commit once commit finishes, so files are copied before the plugin's
        /// Commit runs; the base call in finally still raises the Committed event.
        /// </summary>
        protected override void OnCommitted(IDictionary savedState)
        {
            try
            {
                CopyFilesInGISApplication();
            }
            catch
            {

            }
            finally
            {
                base.OnCommitted(savedState);
            }
        }

        /// <summary>
        /// Requires the "gis" parameter in the install context; an unrecognised value yields no
        /// plugin installer and only the base install runs.
        /// </summary>
        public override void Install(IDictionary stateSaver)
        {
            base.Install(stateSaver);

            PluginInstaller pluginInstaller = PluginInstallerFactory.GetPluginInstaller(Context.Parameters["gis"].ToLower(),
                                                                    this);

            // Check for empty
            if (pluginInstaller != null)
            {
                pluginInstaller.Install(stateSaver);
            }
        }

        /// <summary>
        /// base.Commit triggers OnCommitted, so the file copy has already happened when the plugin
        /// commit runs.
        /// </summary>
        public override void Commit(IDictionary savedState)
        {
            base.Commit(savedState);

            // Plugin installer
            PluginInstaller pluginInstaller = PluginInstallerFactory.GetPluginInstaller(Context.Parameters["gis"].ToLower(),
                                                        this);

            // Check for empty
            if (pluginInstaller != null)
            {
                pluginInstaller.Commit(savedState);
            }
        }

        /// <summary>
        /// Only base and plugin rollback run here; no copied files are cleaned up in this path.
        /// </summary>
        public override void Rollback(IDictionary savedState)
        {
            base.Rollback(savedState);

            // Plugin installer
            PluginInstaller pluginInstaller = PluginInstallerFactory.GetPluginInstaller(Context.Parameters["gis"].ToLower(),
                                                        this);

            // Check for empty
            if (pluginInstaller != null)
            {
                pluginInstaller.Rollback(savedState);
            }
        }

        /// <summary>
        /// File deletion comes first; the finally block makes the base and plugin uninstall run
        /// even if deletion fails.
        /// </summary>
        public override void Uninstall(IDictionary savedState)
        {
            try
            {
                DeleteFilesInGISApplication();
            }
            catch
            {

            }
            finally
            {
                base.Uninstall(savedState);

                // Plugin installer
                PluginInstaller pluginInstaller = PluginInstallerFactory.GetPluginInstaller(Context.Parameters["gis"].ToLower(),
                                                                                            this);

                // Check for empty
                if (pluginInstaller != null)
                {
                    pluginInstaller.Uninstall(savedState);
                }
            }
        }
    }
}
