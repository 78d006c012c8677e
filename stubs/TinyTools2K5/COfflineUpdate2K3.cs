// Stand-in for the offline update of the VS 2003 tiny-tools COM component (AxCsTinyToolsNet2K3.COfflineUpdateClass,
// declared in 017), created by 017's CodeAutomation.UpdateOfflineDatabases: it copies the personal and team databases
// from the folders that the add-in's HKCU settings name (Databases: PersonalDbPath, TeamDbPath) into the offline folder
// (Databases\Offline: OfflineDbPath), making that folder where it is missing; each path defaults to the CodeSMART
// documents folder's Databases\ (Databases\Offline\), as CodeAutomation's own defaults. A database that isn't there
// online keeps its offline copy.
using System;
using System.IO;
using System.Runtime.InteropServices;
using AxCsTinyToolsNet2K3;

namespace TinyTools2K5StandIn
{
    [Guid("E2F4B9D0-6C71-4E38-A5B2-97D0F1C84E26"), ClassInterface(ClassInterfaceType.None)]
    public sealed class COfflineUpdate2K3 : AxCsTinyToolsNet2K3.COfflineUpdate
    {
        private SolvaRen.CAppSettings settings;

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddinObject, SolvaRen.CAppSettings AppSettings_HKCU, SolvaRen.CAppSettings AppSettings_HKLM)
        {
            settings = AppSettings_HKCU;
        }

        public void UpdateOfflineDatabases()
        {
            Update((section, key) => { object empty = ""; return settings.GetSetting(ref section, ref key, ref empty); });
        }

        // The product repeats the copy on a timer; here it is made only when UpdateOfflineDatabases is called, so
        // there is no timer to start or stop.
        public void StartIfNecessary() { }
        public void FullStop() { }

        /// <summary>The copy, with the settings read through Setting(section, key); the 2K5 stand-in shares it.</summary>
        internal static void Update(Func<string, string, object> Setting)
        {
            string offline = Folder(Setting, "Databases\\Offline", "OfflineDbPath", "Offline");
            Directory.CreateDirectory(offline);
            Copy(Folder(Setting, "Databases", "PersonalDbPath", ""), offline, "Personal.mdb");
            Copy(Folder(Setting, "Databases", "TeamDbPath", ""), offline, "Team.mdb");
        }

        private static string Folder(Func<string, string, object> Setting, string section, string key, string defaultBelow)
        {
            string path = Convert.ToString(Setting(section, key)).Trim().TrimEnd('\\', '/');
            if (path.Length == 0)
                path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "CodeSMART", "Databases", defaultBelow);
            return path;
        }

        private static void Copy(string fromFolder, string toFolder, string name)
        {
            string source = Path.Combine(fromFolder, name);
            if (File.Exists(source))
                File.Copy(source, Path.Combine(toFolder, name), true);
        }
    }
}
