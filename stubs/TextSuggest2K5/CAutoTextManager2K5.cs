// Stand-in for the 2K5 edition's AutoText manager COM component (BelveTor.CAutoTextManagerClass, declared in 056),
// which can't be had; ComStandIns (stubs/ole32) creates it for `New CAutoTextManagerClass` in 048's AutoText. Only
// what its callers use: Show opens the AutoText manager window (ManagerWindows.cs) over the personal database that
// Init gives; ParseUDParameters hands the entry's text back as it is, since no entry here defines user parameters
// (MacroDefs holds none).
using System;
using System.Runtime.InteropServices;
using BelveTor;

namespace TextSuggest2K5StandIn
{
    [Guid("7A4E1348-4A2F-4490-870B-2098D613AB20"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAutoTextManager2K5 : _CAutoTextManager
    {
        private DAO.Database database;

        public void Init(ref EnvDTE.DTE DTEObject, ref EnvDTE.AddIn AddInObject, ref CyvaTor.CAppSettings AppSettingsObject_HKCU, ref CyvaTor.CAppSettings AppSettingsObject_HKLM, ref DAO.Database oPersonalDb, ref DAO.Database oTeamDb, ref DAO.Workspace csWorkspace)
        {
            database = oPersonalDb;
        }

        public void Show() => ManagerWindows.ShowAutoTextManager(database);

        /// <summary>CodeSMART 10's Show: at the entry seekWord, or with newText as a new entry's text in the language named.</summary>
        internal void Show(string seekWord, string newText, string language) => ManagerWindows.ShowAutoTextManager(database, seekWord, newText, language);

        public string ParseUDParameters(ref int MacroID, ref string sText) => sText;
    }
}
