using System;
using System.Collections.Generic;
using System.IO;
using SyvoRix.CodeSMART10.WebUpdate;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The update check of WebUpdate (013): the notice that the code's URL names comes through the proxy
    /// that the settings give, here the update-server stand-in on this machine, and is read against the
    /// installed version.
    /// </summary>
    public class SyvoRixCodeSMART10WebUpdateTests
    {
        /// <summary>
        /// A settings store as the add-in hands it in (HKCU or HKLM), kept in memory.
        /// </summary>
        private sealed class Settings : DraraRen.CAppSettings
        {
            public readonly Dictionary<string, object> Values = new Dictionary<string, object>();
            public DraraRen.ESettingsRoot RootKey { get; set; }
            public string MainBranch { get; set; }
            public string CompanyName { get; set; }
            public string AppName { get; set; }
            public int LastApiError { get { return 0; } }
            public void Init(ref string CompanyName, ref string AppName) { }
            public object GetSetting(ref string Section, ref string Key, ref object Default)
            {
                object value;
                return Values.TryGetValue(Section + "\\" + Key, out value) ? value : Default;
            }
            public void SaveSetting(ref string Section, ref string Key, ref object Setting) { Values[Section + "\\" + Key] = Setting; }
        }

        [Fact]
        public void UpdateCheckReadsTheNoticeThroughTheProxySetting()
        {
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            string notice = "Version=10.1|Date=2026-01-01|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial=";
            File.WriteAllText(Path.Combine(folder, "CS12.upd"), notice);
            try
            {
                using (var server = new WebUpdateServer.UpdateServer(folder))
                {
                    var hkcu = new Settings();
                    hkcu.Values["WebUpdate\\FailureNo"] = 2;
                    hkcu.Values["VS2013\\Proxy\\ConfigurationType"] = 0;
                    hkcu.Values["VS2013\\Proxy\\Address"] = "http://127.0.0.1";
                    hkcu.Values["VS2013\\Proxy\\Port"] = server.Port.ToString();
                    var hklm = new Settings();
                    hklm.Values["WebUpdate\\CurrentVersion"] = "10.1";

                    var connection = new ConnectToServer(null, null, hkcu, hklm);
                    Assert.True(connection.IsEnabled());
                    Assert.True(connection.GetInformation());
                    Assert.Equal(notice, connection.GetUpdateInformation);
                    // A check that got through clears the count of failed ones, saved at shutdown.
                    connection.Shutdown();
                    Assert.Equal(0, hkcu.Values["WebUpdate\\FailureNo"]);

                    // The notice names the installed version and no new product: nothing to show.
                    new Process(connection.GetUpdateInformation, null).Analyze();
                }
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        /// <summary>
        /// The proxy's address given as an IP address alone, without "http://": the check goes through it all the same.
        /// </summary>
        [Fact]
        public void AProxyAddressWithoutSchemeIsReached()
        {
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            string notice = "Version=10.1|Date=2026-01-01|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial=";
            File.WriteAllText(Path.Combine(folder, "CS12.upd"), notice);
            try
            {
                using (var server = new WebUpdateServer.UpdateServer(folder))
                {
                    var hkcu = new Settings();
                    hkcu.Values["VS2013\\Proxy\\ConfigurationType"] = 0;
                    hkcu.Values["VS2013\\Proxy\\Address"] = "127.0.0.1";
                    hkcu.Values["VS2013\\Proxy\\Port"] = server.Port.ToString();

                    var connection = new ConnectToServer(null, null, hkcu, new Settings());
                    Assert.True(connection.GetInformation());
                    Assert.Equal(notice, connection.GetUpdateInformation);
                    connection.Shutdown();
                }
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        /// <summary>
        /// Checks in a row in one session, as Check Now clicked again and again: each gets the notice (a host takes only
        /// two connections at a time, so each check gives its own back).
        /// </summary>
        [Fact]
        public void EachOfThreeChecksInARowGetsTheNotice()
        {
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            string notice = "Version=10.2|Date=2026-12-01|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial=";
            File.WriteAllText(Path.Combine(folder, "CS12.upd"), notice);
            try
            {
                using (var server = new WebUpdateServer.UpdateServer(folder))
                {
                    var hkcu = new Settings();
                    hkcu.Values["VS2013\\Proxy\\ConfigurationType"] = 0;
                    hkcu.Values["VS2013\\Proxy\\Address"] = "http://127.0.0.1";
                    hkcu.Values["VS2013\\Proxy\\Port"] = server.Port.ToString();
                    for (int i = 0; i < 3; i++)
                    {
                        var connection = new ConnectToServer(null, null, hkcu, new Settings());
                        Assert.True(connection.GetInformation());
                        Assert.Equal(notice, connection.GetUpdateInformation);
                        connection.Shutdown();
                    }
                }
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }
    }
}
