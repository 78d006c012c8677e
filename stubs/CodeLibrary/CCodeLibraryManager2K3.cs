// Stand-in for the Code Library Explorer of the VS 2003 edition's code library COM component
// (AlveNex.CCodeLibraryManagerClass, declared in 056), which can't be had; ComStandIns (stubs/ole32) creates it for
// 090's `New CCodeLibraryManager`. It hands each call on to the 2K5 edition's stand-in (CCodeLibraryManager.cs): the
// tool window with the tree of the library kept in the personal database, and its InsertIterativeCodeAsked event.
using System.Runtime.InteropServices;
using EnvDTE;

namespace CodeLibraryStandIn
{
    [Guid("E6BEEE78-C7FC-4F3C-9C07-485DEF959707"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeLibraryManager2K3 : AlveNex.CCodeLibraryManager
    {
        private readonly CCodeLibraryManager library = new CCodeLibraryManager();

        public event AlveNex.__CCodeLibraryManager_InsertIterativeCodeAskedEventHandler InsertIterativeCodeAsked
        {
            add { library.InsertIterativeCodeAsked += value.Invoke; }
            remove { library.InsertIterativeCodeAsked -= value.Invoke; }
        }
        public event AlveNex.__CCodeLibraryManager_MenuPopupAskedEventHandler MenuPopupAsked { add { } remove { } }

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Database oPersonalDb, ref DAO.Database oTeamDb, ref DAO.Workspace csWorkspace)
        {
            CyvaTor.CAppSettings none = null;
            library.Init(ref DTEObject, ref AddInObject, ref none, ref none, ref oPersonalDb, ref oTeamDb, ref csWorkspace);
        }

        public void Create() => library.Create();

        public Window WindowObject() => library.WindowObject();

        public void ShowToolWindow() => library.ShowToolWindow();

        public void Shutdown() => library.Shutdown();

        public void RefreshContents(ref DAO.Database oPersonalDb, ref DAO.Database oTeamDb, ref DAO.Workspace csWorkspace) => library.RefreshContents(ref oPersonalDb, ref oTeamDb, ref csWorkspace);

        public void InsertInCode(ref string Name, ref string Text) => library.InsertInCode(ref Name, ref Text);

        public bool HandleCommand(ref string CommandName) => library.HandleCommand(ref CommandName);
    }
}
