/*
 * Tests the update check. The first test writes an update notice into a temporary folder and
 * serves that folder with WebUpdateServer.UpdateServer. It points the per-user proxy settings
 * under Branch at the server's port, checks that ConnectToServer fetches the notice unchanged, and
 * checks that Process.Analyze shows the build comparison in a modal window. The second test hands
 * Process a notice directly to show that builds compare as numbers. Both tests register the COM
 * classes and construct a ConnectToServer over the opened IDE before Process runs, and clean up in
 * finally blocks.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using SyvoRix.CodeSMART2008_2K3.WebUpdate;
using VisualStudioStandIn;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The update check of WebUpdate (018, CodeSMART 2008 for VS 2003): the notice that the code's URL names comes
    /// through the proxy that its own settings branch gives, here the update-server stand-in on this machine.
    /// </summary>
    public class SyvoRixCodeSMART20082K3WebUpdateTests
    {
        /// <summary>
        /// Registry branch under the current user; its VS2003\Proxy subkey holds the proxy values,
        /// and only the VS2003 subtree is deleted afterwards.
        /// </summary>
        private const string Branch = @"Software\SyvoRix\CodeSMART 2009 for VS.NET";

        [Fact]
        public void UpdateCheckFindsANewerBuildOnTheServer()
        {
            ComStandIns.ComStandIns.Register();
            string folder = IdeFiles.Folder(("Code.cs", "class C { }"));
            string notice = "Version=6.4|Date=2026-01-01|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial=";
            // The notice is saved in the folder that the server serves, so the fetched text can be
            // compared with it as a whole string.
            File.WriteAllText(Path.Combine(folder, "CS2009Net.upd"), notice);
            try
            {
                using (var server = new WebUpdateServer.UpdateServer(folder))
                {
                    using (RegistryKey proxy = Registry.CurrentUser.CreateSubKey(Branch + @"\VS2003\Proxy"))
                    {
                        // The three values point the proxy at the server's own port; Port is
                        // stored as a string, not a number.
                        proxy.SetValue("ConfigurationType", 0);
                        proxy.SetValue("Address", "http://127.0.0.1");
                        proxy.SetValue("Port", server.Port.ToString());
                    }
                    var ide = StandInIde.Open(Path.Combine(folder, "Code.cs"));

                    var connection = new ConnectToServer((EnvDTE.DTE)ide.Dte, null, null, null);
                    // GetInformation reports success, and the received text is kept in
                    // GetUpdateInformation, which must equal the file written above.
                    Assert.True(connection.GetInformation());
                    Assert.Equal(notice, connection.GetUpdateInformation);

                    // Installed 6.3 (the default), the server has 6.4: the window tells of build 4 over build 3.
                    string shown = null;
                    // Answering runs Analyze, passes the modal window it opens to the lambda and
                    // gives back that window's title; the message is in the first Label that is
                    // not a LinkLabel.
                    string title = ModalWindows.Answering(() => new Process(connection.GetUpdateInformation).Analyze(),
                        form => shown = form.Controls.OfType<Label>().First(c => !(c is LinkLabel)).Text);
                    Assert.Equal("CodeSMART WebUpdate", title);
                    Assert.Equal("A new release of CodeSMART is available: build 4 (you have build 3).", shown);
                }
            }
            finally
            {
                // With false, DeleteSubKeyTree does not throw when the key is absent, so cleanup
                // also runs if the test failed before the key was made.
                Registry.CurrentUser.DeleteSubKeyTree(Branch + @"\VS2003", false);
                Directory.Delete(folder, true);
            }
        }

        /// <summary>
        /// Builds are numbers: 6.10 is newer than the installed 6.3 (the default), though it sorts lower as text.
        /// </summary>
        [Fact]
        public void ABuildOfTwoDigitsIsNewerThanABuildOfOne()
        {
            ComStandIns.ComStandIns.Register();
            string folder = IdeFiles.Folder(("Code.cs", "class C { }"));
            try
            {
                var ide = StandInIde.Open(Path.Combine(folder, "Code.cs"));
                // The connection is constructed over the opened IDE as in the first test, although
                // the instance is not used afterwards.
                new ConnectToServer((EnvDTE.DTE)ide.Dte, null, null, null);

                string shown = null;
                ModalWindows.Answering(() => new Process("Version=6.10|Date=2026-01-01|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial=").Analyze(),
                    form => shown = form.Controls.OfType<Label>().First(c => !(c is LinkLabel)).Text);
                Assert.Equal("A new release of CodeSMART is available: build 10 (you have build 3).", shown);
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }
    }
}
