/*
 * Runs the custom-action installer from the command line. It parses name=value arguments into the
 * install context, then does one of two things. With /u it reloads the saved state file,
 * uninstalls and deletes the file. Otherwise it installs, rolls back if Install throws, and
 * commits, saving the state to disk before and after Commit. Any other exception is printed and
 * gives exit code 1.
 */
using System;
using System.Collections;
using System.Configuration.Install;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using ControlMivolorCustomActions;

namespace InstallerHost
{
    /// <summary>
    /// InstallerHost.exe [/u] /gis=&lt;app&gt; /targetdir=&lt;dir&gt; /assemblypath=&lt;custom-action dll&gt;
    /// Runs Install then Commit (Rollback when Install fails), or with /u Uninstall. The saved
    /// state is kept beside the assembly in &lt;assembly&gt;.InstallState between the runs.
    /// </summary>
    public static class Program
    {
        /// <summary>
        /// Mono's Installer.Commit raises no events; the .NET one raises Committing and Committed
        /// around the commit, which is where the custom actions copy their files.
        /// </summary>
        private class HostedInstaller : ControlMivolorInstallerBase
        {
            public override void Commit(IDictionary savedState)
            {
                // The Mono.Runtime type resolves only on Mono. On .NET, base.Commit already raises
                // both events, so raising them here too would copy files twice.
                bool mono = Type.GetType("Mono.Runtime") != null;
                if (mono) OnCommitting(savedState);
                base.Commit(savedState);
                if (mono) OnCommitted(savedState);
            }
        }

        [STAThread]
        public static int Main(string[] args)
        {
            var installer = new HostedInstaller { Context = new InstallContext() };
            bool uninstall = false;
            foreach (string arg in args)
            {
                // The forms "/gis=x", "-gis=x" and "gis=x" all set the same parameter. A later
                // repeat overwrites an earlier one, and bare words other than u or uninstall are
                // ignored.
                string a = arg.TrimStart('/', '-');
                int eq = a.IndexOf('=');
                if (eq > 0)
                    installer.Context.Parameters[a.Substring(0, eq)] = a.Substring(eq + 1);
                else if (a.ToLower() == "u" || a.ToLower() == "uninstall")
                    uninstall = true;
            }
            // For example, /assemblypath=C:\x\Custom.dll gives C:\x\Custom.InstallState. Without
            // it the file is ControlMivolorCustomActions.InstallState in the current directory.
            string stateFile = Path.ChangeExtension(installer.Context.Parameters["assemblypath"] ?? "ControlMivolorCustomActions.dll", ".InstallState");
            var formatter = new BinaryFormatter();
            Action<IDictionary> save = state => { using (var fs = File.Create(stateFile)) formatter.Serialize(fs, state); };
            try
            {
                if (uninstall)
                {
                    // With no state file, Uninstall receives null.
                    IDictionary savedState = null;
                    if (File.Exists(stateFile))
                        using (var fs = File.OpenRead(stateFile))
                            savedState = (IDictionary)formatter.Deserialize(fs);
                    installer.Uninstall(savedState);
                    File.Delete(stateFile);
                    Console.WriteLine("Uninstall completed.");
                    return 0;
                }
                IDictionary installState = new Hashtable();
                try
                {
                    installer.Install(installState);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine("Install failed, rolling back: " + ex.Message);
                    // If Rollback itself throws, the outer catch reports it instead.
                    installer.Rollback(installState);
                    return 1;
                }
                // Saved before Commit so the install state is on disk even if Commit throws. A
                // failing Commit reaches the outer catch with no rollback.
                save(installState);
                installer.Commit(installState);
                // Saved again to keep what Commit added to the state.
                save(installState);
                Console.WriteLine("Install completed.");
                return 0;
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex.GetType().Name + ": " + ex.Message);
                return 1;
            }
        }
    }
}
