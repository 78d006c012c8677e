// Stand-in for the VS 2003 edition's AutoText manager COM component (AlveNex.CAutoTextManagerClass, declared in 056),
// which can't be had; ComStandIns (stubs/ole32) creates it for 016's CodeManagers.ShowAutotextManager and 090's
// AutoText. It hands on to the 2K5 edition's stand-in (CAutoTextManager2K5.cs): Show opens the AutoText manager window
// over the personal database that Init gives, ParseUDParameters hands the entry's text back.
using System.Runtime.InteropServices;
using AlveNex;

namespace TextSuggest2K5StandIn
{
    [Guid("A4F25F80-D1BF-4AD6-932B-036373A3DCAD"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAutoTextManager2K3 : _CAutoTextManager
    {
        private readonly CAutoTextManager2K5 manager = new CAutoTextManager2K5();

        public void Init(ref EnvDTE.DTE DTEObject, ref EnvDTE.AddIn AddInObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Database oPersonalDb, ref DAO.Database oTeamDb, ref DAO.Workspace csWorkspace)
        {
            CyvaTor.CAppSettings none = null;
            manager.Init(ref DTEObject, ref AddInObject, ref none, ref none, ref oPersonalDb, ref oTeamDb, ref csWorkspace);
        }

        public void Show() => manager.Show();

        public string ParseUDParameters(ref int MacroID, ref string sText) => manager.ParseUDParameters(ref MacroID, ref sText);
    }
}
