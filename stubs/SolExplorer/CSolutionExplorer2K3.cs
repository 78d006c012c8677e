// Stand-in for the code explorer COM component of CodeSMART 2008 for VS 2003 (RalbeVel.CSolutionExplorerClass), which
// can't be had; ComStandIns (stubs/ole32) creates it for 063's `New RalbeVel.CSolutionExplorer`. Init makes the
// component's context menus (the "... - by CodeSMART" popups that 063 fills) where the IDE lacks them, and its tool
// window: a tree of the solution, its projects, their items and the items' code elements (ExplorerPane), over a
// navigation pane that lists the nodes last clicked in the tree. HandleCommand runs the "CodeExp_" commands of those
// menus on the selected node; a right-click shows the tree's menu, or raises EmptyAreaMenuAsked or NaviAreaMenuAsked.
// Options, code flow nodes, the workbench, cut, copy, delete and the multiple file selection are not here (their
// commands answer false).
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using EnvDTE;
using Microsoft.VisualStudio.CommandBars;
using RalbeVel;

namespace SolExplorerStandIn
{
    [Guid("0BBBCFBC-31CC-4393-990C-7A886C566996"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSolutionExplorer2K3 : _CSolutionExplorer, __CSolutionExplorer_Event
    {
        internal const string Caption = "Code Explorer - by CodeSMART";
        private static readonly string[] Menus = { Caption, "Code Explorer Area - by CodeSMART", "Code Explorer Lower Panes - by CodeSMART", "Code Explorer File MultiSelection - by CodeSMART" };

        private DTE dte;
        private Window window;
        private ExplorerPane pane;
        private bool syncSelection = true;

        public event __CSolutionExplorer_InsertCustomAttrClassEventHandler InsertCustomAttrClass;
        public event __CSolutionExplorer_InsertCustomExcClassEventHandler InsertCustomExcClass;
        public event __CSolutionExplorer_ImplementInterfaceEventHandler ImplementInterface;
        public event __CSolutionExplorer_ImplementObjConstrDestrEventHandler ImplementObjConstrDestr;
        public event __CSolutionExplorer_ImplementCommonObjOpsEventHandler ImplementCommonObjOps;
        public event __CSolutionExplorer_ImplementMemberOverrideEventHandler ImplementMemberOverride;
        public event __CSolutionExplorer_NodeClickEventHandler SolExpNodeClick;
        public event __CSolutionExplorer_EmptyAreaMenuAskedEventHandler EmptyAreaMenuAsked;
        public event __CSolutionExplorer_NaviAreaMenuAskedEventHandler NaviAreaMenuAsked;
        public event __CSolutionExplorer_OptionsChangedEventHandler OptionsChanged;

        public void Init(ref DTE oDTE, ref AddIn oAddIn, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Database oPersonalDb, ref DAO.Database oTeamDb, ref DAO.Workspace csWorkspace, ref object oCmdSpy)
        {
            dte = oDTE;
            var bars = (CommandBars)dte.CommandBars;
            foreach (string menu in Menus.Where(m => !bars.Cast<CommandBar>().Any(b => b.Name == m)))
                bars.Add(menu, MsoBarPosition.msoBarPopup, Type.Missing, false);
            object control = null;
            window = ((EnvDTE80.Windows2)dte.Windows).CreateToolWindow2(oAddIn, typeof(ExplorerPane).Assembly.Location, typeof(ExplorerPane).FullName, Caption, "{3F8E2B61-5C0A-4D7B-9E14-A2C6D8F0B153}", ref control);
            pane = (ExplorerPane)control;
            pane.Owner = this;
            Rebuild();
        }

        bool _CSolutionExplorer.SyncSelection
        {
            get { return syncSelection; }
        }

        void _CSolutionExplorer.set_SyncSelection(ref bool p0)
        {
            syncSelection = p0;
        }

        public Window WindowObject()
        {
            return window;
        }

        public object ImageList()
        {
            return pane.Tree.ImageList;
        }

        public void ShowWindow()
        {
            window.Visible = true;
        }

        public bool IsVisible()
        {
            return window.Visible;
        }

        public void Shutdown()
        {
            window.Visible = false;
        }

        public void Rebuild()
        {
            pane.Fill(dte.Solution);
        }

        public void ForceSyncSelection()
        {
            if (dte.ActiveDocument != null)
                pane.SelectItem(dte.ActiveDocument.ProjectItem);
        }

        public void SyncronizeWithCodeWindow(ref Window wndX)
        {
            if (syncSelection && wndX?.Document != null)
                pane.SelectItem(wndX.Document.ProjectItem);
        }

        /// <summary>1 synchronizes the tree with the active document, 3 rebuilds it; 2 sets the options, which are none here.</summary>
        public void ExecuteCommand(ref short CommandID)
        {
            if (CommandID == 1)
                ForceSyncSelection();
            else if (CommandID == 3)
                Rebuild();
        }

        public bool HandleCommand(ref string CommandName)
        {
            object tag = pane.Tree.SelectedNode?.Tag;
            switch (CommandName)
            {
                case "CodeExp_GotoStart":
                    return GoTo(tag as CodeElement, false, false);
                case "CodeExp_GotoEnd":
                    return GoTo(tag as CodeElement, true, false);
                case "CodeExp_SelectInCode":
                    return GoTo(tag as CodeElement, false, true);
                case "CodeExp_OpenFiles":
                    (tag as ProjectItem)?.Open(Constants.vsViewKindCode).Activate();
                    return true;
                case "CodeExp_Refresh":
                    Rebuild();
                    return true;
                case "CodeExp_RebuildAll":
                    dte.ExecuteCommand("Build.RebuildSolution", "");
                    return true;
                case "CodeExp_CloseSolution":
                    dte.ExecuteCommand("File.CloseSolution", "");
                    return true;
                case "CodeExp_InsertAttributeClass":
                    InsertCustomAttrClass?.Invoke();
                    return true;
                case "CodeExp_InsertExceptionClass":
                    InsertCustomExcClass?.Invoke();
                    return true;
                case "CodeExp_ImplementInterface":
                    ImplementInterface?.Invoke();
                    return true;
                case "CodeExp_ImplementObjectConstruction":
                    ImplementObjConstrDestr?.Invoke();
                    return true;
                case "CodeExp_ImplementCommonOps":
                    ImplementCommonObjOps?.Invoke();
                    return true;
                case "CodeExp_ImplementMemberOverride":
                    ImplementMemberOverride?.Invoke();
                    return true;
            }
            return pane.HandleNaviCommand(CommandName);
        }

        /// <summary>Puts the caret at the element's start or end, or selects the element; false for a node that is no code element.</summary>
        internal bool GoTo(CodeElement element, bool end, bool select)
        {
            if (element == null)
                return false;
            element.ProjectItem.Open(Constants.vsViewKindCode).Activate();
            var selection = (TextSelection)dte.ActiveDocument.Selection;
            selection.MoveToPoint(end ? element.EndPoint : element.StartPoint, false);
            if (select)
                selection.MoveToPoint(element.EndPoint, true);
            return true;
        }

        internal void RaiseNodeClick(CodeElement element)
        {
            SolExpNodeClick?.Invoke(ref element);
        }

        internal void ShowTreeMenu()
        {
            ((CommandBars)dte.CommandBars)[Caption].ShowPopup(Type.Missing, Type.Missing);
        }

        internal void RaiseEmptyAreaMenuAsked()
        {
            EmptyAreaMenuAsked?.Invoke();
        }

        internal void RaiseNaviAreaMenuAsked(bool isNode, short nodeType, bool isMarked, short nodes)
        {
            NaviAreaMenuAsked?.Invoke(isNode, 0, nodeType, isMarked, nodes);
        }
    }
}
