using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Win32;
using SyvoRix.CodeSMART2008_2K5.WebUpdate;
using StandInIde = VisualStudioStandIn.StandInIde;
using Utils = SyvoRix.CodeSMART2008_2K5.Globals.Utils;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// Part 028 (SyvoRix.CodeSMART2008_2K5.WebUpdate): the update check as the add-in and the Options dialog's
    /// Web Update pane run it. The notice comes from the update-server stand-in on this machine, reached through
    /// the proxy settings of the pane's branch; the version installed is that branch's CurrentVersion.
    /// </summary>
    public class SyvoRixCodeSMART20082K5WebUpdateTests : IDisposable
    {
        private const string Branch = @"Software\SyvoRix\CodeSMART 2009 for VS.NET\";
        private readonly string folder = IdeFiles.Folder();
        private readonly EnvDTE.DTE dte;

        public SyvoRixCodeSMART20082K5WebUpdateTests()
        {
            ComStandIns.ComStandIns.Register();
            dte = (EnvDTE.DTE)StandInIde.Open(folder).Dte;
            // Dispose runs here so that keys left by an earlier or failed run don't change what
            // this test sees.
            Dispose();
            // The check compares each notice with this 6.3: a notice of 6.4 gives "build 4 (you
            // have build 3)".
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(Branch + "WebUpdate"))
                key.SetValue("CurrentVersion", "6.3");
        }

        public void Dispose()
        {
            Registry.CurrentUser.DeleteSubKeyTree(Branch + "WebUpdate", false);
            Registry.CurrentUser.DeleteSubKeyTree(Branch + @"VS2005\Proxy", false);
        }

        /// <summary>
        /// Serves the notice, points the proxy settings at the server and runs the check as the pane's Check Now
        /// (manual) or the add-in's daily check does; gives the text of each window that it opens (closed then).
        /// </summary>
        private List<string> Check(string notice, bool manual)
        {
            File.WriteAllText(Path.Combine(folder, "CS2009Net.upd"), notice);
            var shown = new List<string>();
            // Modal boxes pump messages in their own loop, so Tick still fires while the check
            // waits on a box. Without this timer the test would hang at the first box.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible);
                if (form == null)
                    return;
                // A form with a private msgbox_text field gives that field's text. Any other form
                // gives the text of its first Label.
                FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                shown.Add(text != null ? (string)text.GetValue(form) : form.Controls.OfType<Label>().First().Text);
                form.Close();
            };
            using (var server = new WebUpdateServer.UpdateServer(folder))
            {
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(Branch + @"VS2005\Proxy"))
                {
                    key.SetValue("ConfigurationType", 0);
                    key.SetValue("Address", "http://127.0.0.1");
                    key.SetValue("Port", server.Port.ToString());
                }
                // This flag chooses between Check Now and the daily check. It is reset in the
                // finally block so that later tests start with the daily check.
                Utils.bManualUpdateActivated = manual;
                timer.Start();
                try
                {
                    var connection = new ConnectToServer(dte, null, null, null);
                    Assert.True(connection.IsEnabled());
                    Assert.True(connection.GetInformation());
                    // Analyze works on the information that GetInformation has just fetched, so
                    // the two calls must come in this order.
                    new SyvoRix.CodeSMART2008_2K5.WebUpdate.Process(connection.GetUpdateInformation, dte).Analyze();
                    connection.Shutdown();
                }
                finally
                {
                    timer.Dispose();
                    Utils.bManualUpdateActivated = false;
                }
            }
            return shown;
        }

        [Fact]
        public void TheDailyCheckShowsTheNewerFixPackOnTheUpdateServer()
        {
            List<string> shown = Check("Version=6.4|Date=12/01/2026|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial=", false);

            Assert.Equal(new[] { "A new release of CodeSMART is available: build 4 (you have build 3)." }, shown);
        }

        [Fact]
        public void TheDailyCheckTakesAFixPackOfTwoDigitsAsNewer()
        {
            // The expected "build 10" shows that the fix pack is compared as a number: 10 > 3,
            // though the text "10" sorts before "3".
            List<string> shown = Check("Version=6.10|Date=12/01/2026|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial=", false);

            Assert.Equal(new[] { "A new release of CodeSMART is available: build 10 (you have build 3)." }, shown);
        }

        [Fact]
        public void CheckNowSaysTheLatestVersionIsInstalled()
        {
            List<string> shown = Check("Version=6.3|Date=12/06/2006|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial=", true);

            Assert.Equal(new[] { "You already have the latest version of the software." }, shown);
        }

        [Fact]
        public void AnEmptyNoticeShowsNothing()
        {
            // The empty notice still has to pass the IsEnabled and GetInformation asserts inside
            // Check. Only Analyze then shows nothing.
            Assert.Empty(Check("", true));
        }
    }
}
