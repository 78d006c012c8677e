// Stand-in for CodeSMART 10's AutoText manager COM component (WelmeVia.CAutoTextManagerClass, declared in 056), which
// can't be had; ComStandIns (stubs/ole32) creates it for 046's AutoText.ShowManager and ParseUDParameters. It hands on
// to the 2K5 edition's stand-in (CAutoTextManager2K5.cs) over the personal database that Init gives: Show opens the
// AutoText manager window at the entry SeekWord, or with NewText as a new entry's text in Language; ParseUDParameters
// hands the entry's text back.
using System.Runtime.InteropServices;
using WelmeVia;

namespace TextSuggest2K5StandIn
{
    [Guid("7E5C50C2-BE3C-4D74-B424-3A3AD8F74D77"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAutoTextManager10 : _CAutoTextManager
    {
        private readonly CAutoTextManager2K5 manager = new CAutoTextManager2K5();

        public void Init(ref EnvDTE80.DTE2 DTEObject, ref EnvDTE.AddIn AddInObject, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref DraraRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Database oPersonalDb, ref DAO.Database oTeamDb, ref DAO.Workspace csWorkspace)
        {
            EnvDTE.DTE dte = (EnvDTE.DTE)DTEObject;
            CyvaTor.CAppSettings none = null;
            manager.Init(ref dte, ref AddInObject, ref none, ref none, ref oPersonalDb, ref oTeamDb, ref csWorkspace);
        }

        public void Show(ref string SeekWord, ref string NewText, ref string Language) => manager.Show(SeekWord ?? "", NewText ?? "", Language ?? "");

        public string ParseUDParameters(ref int MacroID, ref string sText) => manager.ParseUDParameters(ref MacroID, ref sText);
    }
}
