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
            string offline = Folder("Databases\\Offline", "OfflineDbPath", "Offline");
            Directory.CreateDirectory(offline);
            Copy(Folder("Databases", "PersonalDbPath", ""), offline, "Personal.mdb");
            Copy(Folder("Databases", "TeamDbPath", ""), offline, "Team.mdb");
        }

        private string Folder(string section, string key, string defaultBelow)
        {
            object empty = "";
            string path = Convert.ToString(settings.GetSetting(ref section, ref key, ref empty)).Trim().TrimEnd('\\', '/');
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
