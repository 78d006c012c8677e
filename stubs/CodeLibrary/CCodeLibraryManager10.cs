// Stand-in for the Code Library Explorer of CodeSMART 10's code library COM component
// (WelmeVia.CCodeLibraryManagerClass, declared in 056), which can't be had; ComStandIns (stubs/ole32) creates it for
// 046's `New CCodeLibraryManager`. It hands each call on to the 2K5 edition's stand-in (CCodeLibraryManager.cs): the
// tool window with the tree of the library kept in the personal database, and its InsertIterativeCodeAsked event.
using System.Runtime.InteropServices;
using EnvDTE;

namespace CodeLibraryStandIn
{
    [Guid("4F07B484-A452-424F-89EE-4F0A9049817B"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeLibraryManager10 : WelmeVia.CCodeLibraryManager
    {
        private readonly CCodeLibraryManager library = new CCodeLibraryManager();

        public event WelmeVia.__CCodeLibraryManager_InsertIterativeCodeAskedEventHandler InsertIterativeCodeAsked
        {
            add { library.InsertIterativeCodeAsked += value.Invoke; }
            remove { library.InsertIterativeCodeAsked -= value.Invoke; }
        }
        public event WelmeVia.__CCodeLibraryManager_MenuPopupAskedEventHandler MenuPopupAsked { add { } remove { } }

        public void Init(ref EnvDTE80.DTE2 DTEObject, ref AddIn AddInObject, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref DraraRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Database oPersonalDb, ref DAO.Database oTeamDb, ref DAO.Workspace csWorkspace)
        {
            DTE dte = (DTE)DTEObject;
            CyvaTor.CAppSettings none = null;
            library.Init(ref dte, ref AddInObject, ref none, ref none, ref oPersonalDb, ref oTeamDb, ref csWorkspace);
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
