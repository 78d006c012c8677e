// Stand-in for the code explorer COM component of CodeSMART 2008 for VS 2005/2008 (ObneMex.CSolutionExplorerClass),
// which can't be had; ComStandIns (stubs/ole32) creates it for 080's `New ObneMex.CSolutionExplorerClass`. It is the
// VS 2003 component's stand-in (CSolutionExplorer2K3.cs) under the 2K5 interface: the same window, tree, navigation
// pane, commands and menus, its events handed on.
using System.Runtime.InteropServices;
using EnvDTE;
using ObneMex;

namespace SolExplorerStandIn
{
    [Guid("7CA166D6-AB94-428E-A2EF-441247BCCF31"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSolutionExplorer2K5 : _CSolutionExplorer, __CSolutionExplorer_Event
    {
        private readonly CSolutionExplorer2K3 explorer = new CSolutionExplorer2K3();
        private RalbeVel._CSolutionExplorer Explorer => explorer;

        public CSolutionExplorer2K5()
        {
            explorer.EmptyAreaMenuAsked += () => EmptyAreaMenuAsked?.Invoke();
            explorer.NaviAreaMenuAsked += (isNode, pane, nodeType, isMarked, nodes) => NaviAreaMenuAsked?.Invoke(isNode, pane, nodeType, isMarked, nodes);
            explorer.SolExpNodeClick += (ref CodeElement ceX) => SolExpNodeClick?.Invoke(ref ceX);
            explorer.InsertCustomAttrClass += () => InsertCustomAttrClass?.Invoke();
            explorer.InsertCustomExcClass += () => InsertCustomExcClass?.Invoke();
            explorer.ImplementInterface += () => ImplementInterface?.Invoke();
            explorer.ImplementObjConstrDestr += () => ImplementObjConstrDestr?.Invoke();
            explorer.ImplementCommonObjOps += () => ImplementCommonObjOps?.Invoke();
            explorer.ImplementMemberOverride += () => ImplementMemberOverride?.Invoke();
        }

        public event __CSolutionExplorer_EmptyAreaMenuAskedEventHandler EmptyAreaMenuAsked;
        public event __CSolutionExplorer_NaviAreaMenuAskedEventHandler NaviAreaMenuAsked;
        public event __CSolutionExplorer_InsertCustomAttrClassEventHandler InsertCustomAttrClass;
        public event __CSolutionExplorer_InsertCustomExcClassEventHandler InsertCustomExcClass;
        public event __CSolutionExplorer_ImplementInterfaceEventHandler ImplementInterface;
        public event __CSolutionExplorer_ImplementObjConstrDestrEventHandler ImplementObjConstrDestr;
        public event __CSolutionExplorer_ImplementCommonObjOpsEventHandler ImplementCommonObjOps;
        public event __CSolutionExplorer_ImplementMemberOverrideEventHandler ImplementMemberOverride;
        public event __CSolutionExplorer_NodeClickEventHandler SolExpNodeClick;

        // Raised when the component's options window is closed with OK; the stand-in has no options.
        public event __CSolutionExplorer_OptionsChangedEventHandler OptionsChanged { add { } remove { } }

        public void Init(ref DTE oDte, ref AddIn oAddIn, ref CyvaTor.CAppSettings AppSettingsObject_HKCU, ref CyvaTor.CAppSettings AppSettingsObject_HKLM, ref DAO.Database oPersonalDb, ref DAO.Database oTeamDb, ref DAO.Workspace csWorkspace, CyvaTor.CCodeEngine oCodeEngine)
        {
            SolvaRen.CAppSettings noSettings = null;
            object noCmdSpy = null;
            explorer.Init(ref oDte, ref oAddIn, ref noSettings, ref noSettings, ref oPersonalDb, ref oTeamDb, ref csWorkspace, ref noCmdSpy);
        }

        public bool SyncSelection => Explorer.SyncSelection;

        public void set_SyncSelection(ref bool p0) { Explorer.set_SyncSelection(ref p0); }

        public void ForceSyncSelection() { explorer.ForceSyncSelection(); }

        public void Rebuild(ref bool RefreshOperation) { explorer.Rebuild(); }

        public object ImageList() { return explorer.ImageList(); }

        public Window WindowObject() { return explorer.WindowObject(); }

        public void ShowWindow() { explorer.ShowWindow(); }

        public void Shutdown() { explorer.Shutdown(); }

        public bool IsVisible() { return explorer.IsVisible(); }

        /// <summary>The VS 2003 component's command numbers (1 synchronizes, 3 rebuilds); the data goes with none of them.</summary>
        public void ExecuteCommand(ref short CommandID, object Data) { explorer.ExecuteCommand(ref CommandID); }

        public void SyncronizeWithCodeWindow(ref Window wndX) { explorer.SyncronizeWithCodeWindow(ref wndX); }

        public bool HandleCommand(ref string CommandName) { return explorer.HandleCommand(ref CommandName); }
    }
}
