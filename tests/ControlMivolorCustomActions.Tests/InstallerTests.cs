/*
 * Runs InstallerHost.Program.Main with /gis, /targetdir and /assemblypath, and with /u in front to
 * uninstall. It covers the geomedia, microstation8.9 and microstation8.11 targets and checks the
 * return codes, registry entries and copied files. Each test instance gets its own temporary
 * folder holding a plugin folder of four small files. Dispose removes the HKCU Intergraph tree,
 * the LocalMachine Bentley and Fentafen trees and that folder. The MicroStation 8.9 folder dialog
 * is answered by a WinForms timer that polls for the form.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ControlMivolorCustomActions;
using Microsoft.Win32;
using Xunit;

namespace ControlMivolorCustomActions.Tests
{
    /// <summary>
    /// Runs the installer host's install and uninstall against scratch folders, a scratch
    /// machine registry (MONO_REGISTRY_PATH) and scratch GeoMedia keys under HKCU.
    /// </summary>
    public class InstallerTests : IDisposable
    {
        private const string GeoMediaKey = @"Software\Intergraph\GeoMedia Professional\06.00\UserCommands";
        private const string GeoMedia2Key = @"Software\Intergraph\GeoMedia\06.01\UserCommands";
        /// <summary>
        /// xUnit creates a new instance for each test, so every test gets its own fresh folder
        /// name.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "mivolor-setup-" + Guid.NewGuid().ToString("N"));
        private readonly string plugin;

        private static readonly string store = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry");

        static InstallerTests()
        {
            // Set in the static constructor so that it is in place before any test here touches
            // the registry.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", store);
        }

        public InstallerTests()
        {
            plugin = Folder("plugin");
            // Each file holds its own name and a newline. The 8.9 test therefore expects the
            // copied .ucf file to start with the line "FentafenMivoLor31.ucf".
            foreach (string name in new[] { "ControlMivolorCustomActions.dll", "ustn.m01", "ustn.r01", "FentafenMivoLor31.ucf" })
                File.WriteAllText(Path.Combine(plugin, name), name + Environment.NewLine);
        }

        public void Dispose()
        {
            Registry.CurrentUser.DeleteSubKeyTree(@"Software\Intergraph", false);
            // The LocalMachine trees are deleted only when the scratch store has a LocalMachine
            // folder. Deleting a missing tree with false does not throw.
            if (Directory.Exists(Path.Combine(store, "LocalMachine")))
            {
                Registry.LocalMachine.DeleteSubKeyTree(@"Software\Bentley", false);
                Registry.LocalMachine.DeleteSubKeyTree(@"Software\Fentafen", false);
            }
            Directory.Delete(dir, true);
        }

        private string Folder(string path)
        {
            return Directory.CreateDirectory(Path.Combine(dir, path)).FullName;
        }

        private int Run(string gis, bool uninstall = false)
        {
            // targetdir ends in "/", and the GeoMedia Path value is expected to keep that trailing
            // slash.
            var args = new List<string> { "/gis=" + gis, "/targetdir=" + plugin + "/", "/assemblypath=" + Path.Combine(plugin, "ControlMivolorCustomActions.dll") };
            if (uninstall)
                args.Insert(0, "/u");
            return InstallerHost.Program.Main(args.ToArray());
        }

        /// <summary>Makes a UserCommands key; Mono drops every handle to a key that the installer closes.</summary>
        private static void UserCommands(string key, int count, params string[] taken)
        {
            using (RegistryKey commands = Registry.CurrentUser.CreateSubKey(key))
            {
                commands.SetValue("NumUserCommands", count);
                foreach (string number in taken)
                    commands.CreateSubKey(number).SetValue("Description", number == "mine" ? "FentafenMIVOLOR Viewer" : "Other");
            }
        }

        [Fact]
        public void GeoMediaCommitRegistersTheCommandAndUninstallRemovesIt()
        {
            // One command is taken at 41001 with a count of 1. The install adds 41002 and raises
            // the count to 2.
            UserCommands(GeoMediaKey, 1, "41001");

            Assert.Equal(0, Run("geomedia"));
            Assert.Equal(plugin + "/", Registry.LocalMachine.OpenSubKey(@"Software\Fentafen\Mivolor 2.0 Plugin For Geomedia").GetValue("Path"));
            RegistryKey commands = Registry.CurrentUser.OpenSubKey(GeoMediaKey);
            Assert.Equal("FentafenMIVOLOR Viewer", commands.OpenSubKey("41002").GetValue("Description"));
            Assert.Equal(2, commands.GetValue("NumUserCommands"));

            Assert.Equal(0, Run("geomedia", true));
            Assert.Null(Registry.LocalMachine.OpenSubKey(@"Software\Fentafen\Mivolor 2.0 Plugin For Geomedia"));
            // Reopened because, under Mono, the handle taken before the uninstall no longer works
            // once the installer closes the key.
            commands = Registry.CurrentUser.OpenSubKey(GeoMediaKey);
            // Only the subkey with the plugin's description is removed, and the foreign 41001
            // stays.
            Assert.Equal(new[] { "41001" }, commands.GetSubKeyNames());
            Assert.Equal(1, commands.GetValue("NumUserCommands"));
        }

        [Fact]
        public void GeoMediaCommandTakesTheFirstFreeNumber()
        {
            // With 41001 and 41003 taken, the gap 41002 is used and nothing is written at 41004.
            UserCommands(GeoMediaKey, 2, "41001", "41003");

            Run("geomedia");

            RegistryKey commands = Registry.CurrentUser.OpenSubKey(GeoMediaKey);
            Assert.Equal("FentafenMIVOLOR Viewer", commands.OpenSubKey("41002").GetValue("Description"));
            Assert.Null(commands.OpenSubKey("41004"));
        }

        [Fact]
        public void GeoMediaUninstallCountsDownTheRemovedCommandsOnlyAndNeverBelowZero()
        {
            Registry.LocalMachine.CreateSubKey(@"Software\Fentafen").Close();
            // The count is already 0 while one plugin command exists. Removing that command must
            // leave 0, not -1.
            UserCommands(GeoMediaKey, 0, "mine");
            UserCommands(GeoMedia2Key, 3, "41001");

            Assert.Equal(0, Run("geomedia", true));

            RegistryKey emptied = Registry.CurrentUser.OpenSubKey(GeoMediaKey);
            Assert.Empty(emptied.GetSubKeyNames());
            Assert.Equal(0, emptied.GetValue("NumUserCommands"));
            // The other GeoMedia version's key holds only a foreign command, so its count of 3 is
            // left unchanged.
            Assert.Equal(3, Registry.CurrentUser.OpenSubKey(GeoMedia2Key).GetValue("NumUserCommands"));
        }

        /// <summary>Answers the MicroStation folder dialog with the given list once it shows.</summary>
        private static List<string> AnswerFolderDialog(Func<List<string>, List<string>> choose)
        {
            var shown = new List<string>();
            // A WinForms timer ticks only while a message loop runs, here the dialog's modal loop
            // during Run. It records the offered folders, replaces them with choose's result and
            // presses the accept button. The returned list is filled only later, when the dialog
            // shows.
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                MicroStationFoldersForm form = Application.OpenForms.OfType<MicroStationFoldersForm>().FirstOrDefault();
                if (form == null)
                    return;
                timer.Stop();
                shown.AddRange(form.InstallFolders);
                form.InstallFolders = choose(form.InstallFolders);
                form.AcceptButton.PerformClick();
            };
            timer.Start();
            return shown;
        }

        [Fact]
        public void MicroStation89CommitCopiesIntoTheChosenWorkspacesAndUninstallRemovesThem()
        {
            string v85 = Folder("ms85"), v89 = Folder("ms89");
            Folder(@"ms85/Program/MicroStation");
            File.WriteAllText(Path.Combine(v85, "Program/MicroStation/ustation.exe"), "");
            foreach (string root in new[] { v85, v89 })
            {
                Folder(root + "/Workspace/Interfaces/MicroStation");
                Folder(root + "/Workspace/Users");
            }
            // Version 8.5 is found from the path of ustation.exe. Version 8.9 is found from its
            // WorkspacePath and WorkspacePathPrefix values.
            Registry.LocalMachine.CreateSubKey(@"Software\Bentley\MicroStation\08.05").SetValue("PathName", Path.Combine(v85, "Program/MicroStation/ustation.exe"));
            RegistryKey xm = Registry.LocalMachine.CreateSubKey(@"Software\Bentley\MicroStation\{8-9}");
            xm.SetValue("DisplayVersion", "08.09.04.51");
            xm.SetValue("WorkspacePath", v89 + "/Workspace/");
            xm.SetValue("WorkspacePathPrefix", v89);

            // Keeps only the first folder offered.
            List<string> shown = AnswerFolderDialog(found => found.Take(1).ToList());
            Assert.Equal(0, Run("microstation8.9"));

            // The dialog's order of folders is not fixed, so both lists are compared sorted.
            Assert.Equal(new[] { v85, v89 }, shown.OrderBy(d => d));
            Assert.Equal(shown[0], Registry.LocalMachine.OpenSubKey(@"Software\Fentafen\Mivolor 3.1 Plugin For MicroStation").GetValue("InstallDirs"));
            string chosen = shown[0], other = shown[1];
            Assert.True(File.Exists(chosen + "/Workspace/Interfaces/MicroStation/FentafenMivoLor31/ustn.m01"));
            Assert.True(File.Exists(chosen + "/Workspace/Interfaces/MicroStation/FentafenMivoLor31/ustn.r01"));
            // The copied .ucf keeps its content and gains a line that autoloads the .mvba project
            // from the target folder.
            Assert.Equal(new[] { "FentafenMivoLor31.ucf", "MS_VBAAUTOLOADPROJECTS = " + plugin + "/FentafenMivoLor31.mvba" },
                File.ReadAllLines(chosen + "/Workspace/Users/FentafenMivoLor31.ucf"));
            Assert.False(File.Exists(other + "/Workspace/Users/FentafenMivoLor31.ucf"));

            Assert.Equal(0, Run("microstation8.9", true));
            Assert.False(Directory.Exists(chosen + "/Workspace/Interfaces/MicroStation/FentafenMivoLor31"));
            Assert.False(File.Exists(chosen + "/Workspace/Users/FentafenMivoLor31.ucf"));
            Assert.Null(Registry.LocalMachine.OpenSubKey(@"Software\Fentafen\Mivolor 3.1 Plugin For MicroStation"));
        }

        [Fact]
        public void MicroStation89InstallStopsWhenNoFolderIsChosen()
        {
            AnswerFolderDialog(found => new List<string>());

            Assert.Equal(1, Run("microstation8.9"));
            // The plugin key must still exist but without InstallDirs. If the key were missing,
            // GetValue would throw on null.
            Assert.Null(Registry.LocalMachine.OpenSubKey(@"Software\Fentafen\Mivolor 3.1 Plugin For MicroStation").GetValue("InstallDirs"));
        }

        /// <summary>
        /// Registers a product folder under the {8-11} key and returns its mdlapps subfolder, where
        /// the 8.11 install copies files.
        /// </summary>
        private string MicroStation811()
        {
            string program = Folder("ms811");
            Registry.LocalMachine.CreateSubKey(@"Software\Bentley\Installed_Products\{8-11}").SetValue("ProgramPath", program);
            return Folder("ms811/mdlapps");
        }

        [Fact]
        public void MicroStation811CommitCopiesThePluginFolderAndUninstallDeletesTheListedFiles()
        {
            string mdlapps = MicroStation811();

            Assert.Equal(0, Run("microstation8.11"));

            string[] copied = Directory.GetFiles(plugin).Select(f => Path.Combine(mdlapps, Path.GetFileName(f))).ToArray();
            Assert.All(copied, f => Assert.True(File.Exists(f), f));
            // The metadata file is not plain text, so no "ustn" appears in it. It is decrypted
            // with the assembly's non-public SimpleAES.DecryptString into '|'-separated full
            // paths, which are compared sorted.
            string list = File.ReadAllText(Path.Combine(mdlapps, "MivolorInstallMetaData.dat"));
            Assert.DoesNotContain("ustn", list);
            MethodInfo decrypt = typeof(ControlMivolorInstallerBase).Assembly.GetType("SimpleAES").GetMethod("DecryptString", BindingFlags.NonPublic | BindingFlags.Static);
            Assert.Equal(copied.OrderBy(f => f), ((string)decrypt.Invoke(null, new object[] { list })).Split('|').OrderBy(f => f));

            Assert.Equal(0, Run("microstation8.11", true));
            // The uninstall deletes every listed file and the metadata file, leaving mdlapps
            // empty.
            Assert.Empty(Directory.GetFiles(mdlapps));
        }

        [Fact]
        public void MicroStation811UninstallWithoutTheProductKeyShowsNoError()
        {
            var shown = new List<string>();
            var timer = new Timer { Interval = 100 };
            // Any form that opens during the uninstall, such as an error message box, is recorded
            // and closed. An empty list means nothing was shown.
            timer.Tick += (s, e) => Application.OpenForms.Cast<Form>().ToList().ForEach(form => { shown.Add(form.Text); form.Close(); });
            timer.Start();
            Assert.Equal(0, Run("microstation8.11", true));
            timer.Stop();
            Assert.Empty(shown);
        }

        [Fact]
        public void MicroStation811LeavesAFileAlreadyPresentAlone()
        {
            string mdlapps = MicroStation811();
            // A file that is already present keeps its content, while the other plugin files are
            // still copied.
            File.WriteAllText(Path.Combine(mdlapps, "ustn.m01"), "theirs");

            Run("microstation8.11");
            Assert.Equal("theirs", File.ReadAllText(Path.Combine(mdlapps, "ustn.m01")));
            Assert.True(File.Exists(Path.Combine(mdlapps, "ustn.r01")));

            Run("microstation8.11", true);
            // The uninstall deletes only files the install wrote, so only the pre-existing file
            // remains.
            Assert.Equal(new[] { Path.Combine(mdlapps, "ustn.m01") }, Directory.GetFiles(mdlapps));
        }
    }
}
