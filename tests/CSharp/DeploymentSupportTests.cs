/*
 * Runs the installer helper as its own mono process against fake profiles and registry entries,
 * which each test instance builds under its own temporary root and removes again in Dispose. The
 * constructor writes the profile list, the interactive user's Startup shell folder, the Visual
 * Studio 10 install folder and the add-in's install path. Run then starts the helper with a switch
 * and the interactive user's ApplicationData, and each test reads the Startup folders afterwards.
 * Paths in the registry and in the expected batch text use backslashes, while the folders on disk
 * are made with slashes.
 */
using System;
using System.Diagnostics;
using System.IO;
using Microsoft.Win32;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// DeploymentSupport (042), the installer's helper, run as a child process (it reads its command line) on
    /// profiles this test makes: the interactive user's and two others (A, B), listed in Mono's registry with
    /// Visual Studio 10 and the add-in's install folder. The interactive user's Startup folder is in his
    /// User Shell Folders key, his ApplicationData is XDG_CONFIG_HOME.
    /// </summary>
    public class DeploymentSupportTests : IDisposable
    {
        private const string PROFILE_LIST = @"SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList\";
        private const string SHELL_FOLDERS = @"Software\Microsoft\Windows\CurrentVersion\Explorer\User Shell Folders";
        private const string VS10 = @"SOFTWARE\Microsoft\VisualStudio\10.0";
        private const string ADDIN = @"SOFTWARE\SyvoRix\CodeSMART 10";
        /// <summary>
        /// The install test expects this batch in each other profile's Startup folder and no batch
        /// with _11_ in place of _10_ beside it.
        /// </summary>
        private const string INSTALL_BATCH = "Finalize_CodeSMART_Install_10_DO_NOT_DELETE.bat";
        private const string UNINSTALL_BATCH = "Finalize_CodeSMART_Uninstall_10_DO_NOT_DELETE.bat";
        /// <summary>
        /// Me is the interactive user, whose Startup folder every test expects to stay free of
        /// batches; A and B are the other profiles.
        /// </summary>
        private static readonly string[] USERS = { "Me", "A", "B" };

        // The program lays the folders out as Vista does from major version 6 on, else as XP does.
        private readonly bool bVista = Environment.OSVersion.Version.Major >= 6;
        /// <summary>
        /// A fresh root for each test class instance, so runs share no files; its folder name also
        /// goes into every SID made by Sid.
        /// </summary>
        private readonly string sRoot = Path.Combine(Path.GetTempPath(), "DeploymentSupport_" + Guid.NewGuid().ToString("N"));

        public DeploymentSupportTests()
        {
            foreach (string sUser in USERS)
            {
                // The folder is made on disk with slashes, so the helper reaches it through the
                // backslashed registry paths only with MONO_IOMAP set as in Run.
                Directory.CreateDirectory(StartupFolder(sUser));
                using (RegistryKey oKey = Registry.LocalMachine.CreateSubKey(PROFILE_LIST + Sid(sUser)))
                {
                    // Each profile points into sRoot, so whatever the helper writes for A and B
                    // stays inside the test's root.
                    oKey.SetValue("ProfileImagePath", Path.Combine(sRoot, sUser));
                }
            }
            using (RegistryKey oKey = Registry.CurrentUser.CreateSubKey(SHELL_FOLDERS))
            {
                // Joined with a backslash as Windows stores it, e.g. on the Vista layout
                // <sRoot>/Me\AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Startup.
                oKey.SetValue("Startup", Path.Combine(sRoot, "Me") + "\\" + StartupRelative);
            }
            using (RegistryKey oKey = Registry.LocalMachine.CreateSubKey(VS10))
            {
                // The expected batch lines are built from this value and the InstallPath below,
                // e.g. C:\VS10\Common7\IDE\VSIXInstaller.exe.
                oKey.SetValue("InstallDir", @"C:\VS10\Common7\IDE\");
            }
            using (RegistryKey oKey = Registry.LocalMachine.CreateSubKey(ADDIN))
            {
                oKey.SetValue("InstallPath", @"C:\SyvoRix\CodeSMART 10");
            }
        }

        public void Dispose()
        {
            foreach (string sUser in USERS)
            {
                // Passing false means a key that is already gone raises no exception.
                Registry.LocalMachine.DeleteSubKey(PROFILE_LIST + Sid(sUser), false);
            }
            using (RegistryKey oKey = Registry.CurrentUser.OpenSubKey(SHELL_FOLDERS, true))
            {
                // Only the values the constructor set are removed; the Shell Folders and VS10 keys
                // themselves stay.
                oKey.DeleteValue("Startup", false);
            }
            using (RegistryKey oKey = Registry.LocalMachine.OpenSubKey(VS10, true))
            {
                oKey.DeleteValue("InstallDir", false);
            }
            Registry.LocalMachine.DeleteSubKey(ADDIN, false);
            // Recursive, so the profile folders and any batches the helper wrote go with the root.
            Directory.Delete(sRoot, true);
        }

        private string Sid(string sUser)
        {
            // E.g. "S-1-5-21-DeploymentSupport_<32 hex digits>-A", unique for each test instance
            // and user.
            return "S-1-5-21-" + Path.GetFileName(sRoot) + "-" + sUser;
        }

        private string AppDataRelative
        {
            get { return bVista ? @"AppData\Roaming" : "Application Data"; }
        }

        private string StartupRelative
        {
            // On the Vista layout this gives AppData\Roaming\Microsoft\Windows\Start
            // Menu\Programs\Startup, on XP's Start Menu\Programs\Startup.
            get { return bVista ? AppDataRelative + @"\Microsoft\Windows\Start Menu\Programs\Startup" : @"Start Menu\Programs\Startup"; }
        }

        private string StartupFolder(string sUser)
        {
            // Backslashes become slashes for the real file system, e.g. <sRoot>/A/Start
            // Menu/Programs/Startup on XP's layout.
            return Path.Combine(sRoot, sUser, StartupRelative.Replace('\\', '/'));
        }

        // As Windows gives it: XP's layout takes the part after its last backslash.
        private string AppDataFolder(string sUser)
        {
            return Path.Combine(sRoot, sUser) + "\\" + AppDataRelative;
        }

        private void Run(string sSwitch, string sApplicationData)
        {
            // UseShellExecute must be false for the EnvironmentVariables set below to reach the
            // child.
            var oStart = new ProcessStartInfo("mono", "\"" + typeof(DeploymentSupport.ProcessWinVista).Assembly.Location + "\" " + sSwitch)
            {
                UseShellExecute = false,
            };
            // Lets Mono in the child map the backslashed paths from the registry and
            // XDG_CONFIG_HOME onto the slash-made folders.
            oStart.EnvironmentVariables["MONO_IOMAP"] = "all";
            // Mono takes XDG_CONFIG_HOME as the interactive user's ApplicationData, which the
            // helper compares with his profile.
            oStart.EnvironmentVariables["XDG_CONFIG_HOME"] = sApplicationData;
            using (Process oProcess = Process.Start(oStart))
            {
                // Fails instead of hanging after a minute; exit code 0 is required even for the
                // runs that are expected to write nothing.
                Assert.True(oProcess.WaitForExit(60000));
                Assert.Equal(0, oProcess.ExitCode);
            }
        }

        private bool Exists(string sUser, string sBatch)
        {
            return File.Exists(Path.Combine(StartupFolder(sUser), sBatch));
        }

        [Fact]
        public void InstallWritesTheBatchInEachOtherProfileAndDropsAPendingUninstall()
        {
            // An uninstall still pending in A, which the install is expected to remove.
            File.WriteAllText(Path.Combine(StartupFolder("A"), UNINSTALL_BATCH), "");

            Run("/install", AppDataFolder("Me"));

            foreach (string sUser in new[] { "A", "B" })
            {
                string sBatch = File.ReadAllText(Path.Combine(StartupFolder(sUser), INSTALL_BATCH));
                Assert.Contains("@\"C:\\SyvoRix\\CodeSMART 10\\FixAddin.exe\"", sBatch);
                Assert.Contains("@\"C:\\VS10\\Common7\\IDE\\VSIXInstaller.exe\" /quiet \"C:\\SyvoRix\\CodeSMART 10\\SyvoRix.VS10X.CodeMap.vsix\"", sBatch);
                // The batch deletes itself at the end: the del line names its own full path as the
                // helper builds it, with backslashes.
                Assert.Contains("@del \"" + Path.Combine(sRoot, sUser) + "\\" + StartupRelative + "\\" + INSTALL_BATCH + "\"", sBatch);
                // Visual Studio 11 and 12 are not installed.
                Assert.False(Exists(sUser, INSTALL_BATCH.Replace("_10_", "_11_")));
            }
            Assert.False(Exists("A", UNINSTALL_BATCH));
            // The interactive user gets no install batch.
            Assert.False(Exists("Me", INSTALL_BATCH));
        }

        [Fact]
        public void UninstallDropsAnInstallNotYetRunAndWritesTheBatchWhereTheAddinWasSetUp()
        {
            File.WriteAllText(Path.Combine(StartupFolder("A"), INSTALL_BATCH), "");
            // The marker in B's ApplicationData is what separates B from A here: only B is
            // expected to get an uninstall batch.
            string sMarkerFolder = Path.Combine(sRoot, "B", AppDataRelative.Replace('\\', '/'), "SyvoRix", "CodeSMART 10");
            Directory.CreateDirectory(sMarkerFolder);
            File.WriteAllText(Path.Combine(sMarkerFolder, "PLEASE_DO_NOT_DELETE_10.0.txt"), "");

            Run("/uninstall", AppDataFolder("Me"));

            Assert.False(Exists("A", INSTALL_BATCH));
            Assert.False(Exists("A", UNINSTALL_BATCH));
            string sBatch = File.ReadAllText(Path.Combine(StartupFolder("B"), UNINSTALL_BATCH));
            Assert.Contains("CommandAssist10_DO_NOT_DELETE.exe\" /devenv10 /remove", sBatch);
            Assert.Contains("@\"C:\\VS10\\Common7\\IDE\\VSIXInstaller.exe\" /quiet /uninstall \"C:\\SyvoRix\\CodeSMART 10\\SyvoRix.VS10X.CodeMap.vsix\"", sBatch);
            Assert.False(Exists("Me", UNINSTALL_BATCH));
        }

        [Theory]
        [InlineData("/repair", true)]
        // The interactive user's ApplicationData outside his profile: the layout can't be known.
        [InlineData("/install", false)]
        public void NothingIsWrittenOnAnUnknownSwitchOrACustomizedProfile(string sSwitch, bool bAppDataInProfile)
        {
            // An install would write over it and in B, an uninstall would delete it.
            string sPending = Path.Combine(StartupFolder("A"), INSTALL_BATCH);
            File.WriteAllText(sPending, "");

            // The Elsewhere folder lies outside Me's profile folder.
            Run(sSwitch, bAppDataInProfile ? AppDataFolder("Me") : Path.Combine(sRoot, "Elsewhere"));

            // A's Startup folder must hold the pending batch and nothing else, and its content
            // must still be empty.
            Assert.Equal(new[] { sPending }, Directory.GetFiles(StartupFolder("A")));
            Assert.Equal("", File.ReadAllText(sPending));
            // The check on B's folder shows an install would also have written there.
            Assert.Empty(Directory.GetFiles(StartupFolder("B")));
            Assert.Empty(Directory.GetFiles(StartupFolder("Me")));
        }
    }
}
