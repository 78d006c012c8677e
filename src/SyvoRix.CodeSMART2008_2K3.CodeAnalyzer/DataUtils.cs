/*
 * Holds static state that lets a refresh re-run analysis on the scope used before. SaveRefreshData
 * records the names and paths of the current method, document, project or solution, according to
 * Options.Scope, and sets CanRefresh. GetRefreshData_Project, GetRefreshData_ProjectItem and
 * GetRefreshData_Member then find these again through the DTE model, each building on the level
 * above. ClearRefreshData and ShutdownStaticObjects reset the saved names. DteMain must be set
 * before any lookup; CodeAnalyzer's constructor sets it and its Shutdown clears it.
 */
namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    using System;
    using EnvDTE;

    internal class DataUtils
    {
        //IPC* for debugging purposes
        [System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint = "OutputDebugStringA")]
        private static extern void OutputDebugStringA(string s);
        /// <summary>
        /// Writes s to the debugger output through the Windows OutputDebugStringA call; nothing is
        /// seen unless a debugger or output viewer is listening.
        /// </summary>
        public static void ODS(string s)
        {
            OutputDebugStringA(s);
        }
        public static void SaveRefreshData()
        {
            // CanRefresh is set first and goes back to false only on the ClearRefreshData paths
            // below. No case handles scopeRefresh, so in that case the names saved earlier stay as
            // they were. Levels a scope does not use are set to empty strings, not null.
            CanRefresh = true;
            switch (Options.Scope)
            {
                case OperationScope.scopeMethod:
                    // GetCurrentMethod returns null when the caret is not in a function, and then
                    // there is nothing to refresh.
                    CodeElement oCX = GetCurrentMethod();
                    if (oCX == null)
                    {
                        ClearRefreshData();
                        break;
                    }
                    LastMemberName = oCX.Name;
                    LastMemberPath = GetMemberPath(oCX);
                    LastProjectItemName = oCX.ProjectItem.Name;
                    LastProjectItemPath = GetProjectItemPath(oCX.ProjectItem);
                    LastProjectName = oCX.ProjectItem.ContainingProject.Name;
                    break;
                case OperationScope.scopeDocument:
                    ProjectItem oPIX = DteMain.ActiveDocument.ProjectItem;
                    LastMemberName = "";
                    LastMemberPath = "";
                    LastProjectItemName = oPIX.Name;
                    LastProjectItemPath = GetProjectItemPath(oPIX);
                    LastProjectName = oPIX.ContainingProject.Name;
                    break;
                case OperationScope.scopeProject:
                    // The active document's project is tried first. Any exception there, for
                    // example with no active document, leaves oPX null and falls back to the first
                    // entry of ActiveSolutionProjects.
                    Project oPX = null;
                    try
                    {
                        oPX = DteMain.ActiveDocument.ProjectItem.ContainingProject;
                    }
                    catch
                    {
                    }
                    if (oPX == null)
                    {
                        //oProjectItem is null when there is a document opened outside solution we are asked to inspect  
                        System.Array aoProyects = (System.Array)DteMain.ActiveSolutionProjects;
                        // With no project selected there is nothing to refresh.
                        if (aoProyects.Length == 0)
                        {
                            ClearRefreshData();
                            break;
                        }
                        oPX = (Project)aoProyects.GetValue(0);
                    }
                    LastMemberName = "";
                    LastMemberPath = "";
                    LastProjectItemName = "";
                    LastProjectItemPath = "";
                    LastProjectName = oPX.Name;
                    break;
                case OperationScope.scopeSolution:
                    LastMemberName = "";
                    LastMemberPath = "";
                    LastProjectItemName = "";
                    LastProjectItemPath = "";
                    LastProjectName = "";
                    break;
            }
        }

        /// <summary>
        /// Climbs through parent collections while the parent is itself a ProjectItem, that is a
        /// folder, and puts each name in front with a backslash; the item's own name is left out.
        /// An item in folder B inside folder A gives "A\B", and an item directly under the project
        /// gives "".
        /// </summary>
        private static string GetProjectItemPath(ProjectItem piX)
        {
            string sResult = "";
            while (true)
            {
                ProjectItem oPIX = piX.Collection.Parent as ProjectItem;
                if (oPIX == null)
                {
                    break; //normal exit - reached project level  
                }
                if (sResult.Length > 0)
                {
                    sResult = oPIX.Name + @"\" + sResult;
                }
                else
                {
                    sResult = oPIX.Name;
                }
                piX = oPIX;
            }
            return sResult;
        }

        /// <summary>
        /// Returns the function-level code element around the caret in the active document. Returns
        /// null when anything fails, including no active document or a caret outside a function.
        /// </summary>
        public static CodeElement GetCurrentMethod()
        {
            try
            {
                TextDocument txtDocX = (TextDocument)DteMain.ActiveDocument.Object("TextDocument");
                EditPoint editX = txtDocX.Selection.ActivePoint.CreateEditPoint();
                return editX.CodeElement[vsCMElement.vsCMElementFunction];
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Splits Path on dots and walks it from the file's top-level code elements. Each part
        /// found as a namespace or type moves the search into its members; a part that is neither
        /// leaves the search in the same collection. MemberName is looked up in the last
        /// collection, and any part not found gives null. For example, Path "N.C" with MemberName
        /// "M" looks up N, then C among N's members, then M among C's members.
        /// </summary>
        private static CodeElement GetMemberByNameAndPath(ProjectItem piX, string MemberName, string Path)
        {
            if (Path.Length == 0)
            {
                //Member can't be in solution level
                return null;
            }
            CodeElements celsX = piX.FileCodeModel.CodeElements;
            CodeElement ceX = null;
            //As Enumerators are not supported by FCM code elements, we try to search recursively on elements, using passed member name path
            string[] asX = Path.Split('.');
            for (int i = 0; i < asX.GetLength(0); i++)
            {
                try
                {
                    ceX = celsX.Item(asX[i]);
                }
                catch
                { //*iop  if VB doesn't recognize a built-in object (such as Console), it simply throws an exepcion  
                    ceX = null;
                }
                if (ceX == null)
                {
                    celsX = null;
                    break;
                }
                if (ceX.Kind == vsCMElement.vsCMElementNamespace)
                {
                    celsX = ((CodeNamespace)(ceX)).Members;
                }
                else
                {
                    if (ceX.IsCodeType)
                    {
                        celsX = ((CodeType)(ceX)).Members;
                    }
                }
            }
            if (celsX != null)
            {
                try
                {
                    ceX = celsX.Item(MemberName);
                }
                catch
                {
                    ceX = null;
                }
            }
            else
            {
                ceX = null;
            }

            return ceX;
        }

        /// <summary>
        /// An empty sPath looks SearchedName up among the project's top-level items. Otherwise each
        /// backslash-separated folder is followed down before the lookup. The result is null when
        /// the items cannot be read, a folder is missing or the name is not found; a null oProject
        /// ends in the first catch.
        /// </summary>
        private static ProjectItem GetProjectItemByNameAndPath(Project oProject, string SearchedName, string sPath)
        {
            ProjectItem oPIX = null;

            ProjectItems oPIsX = null;

            try
            {
                oPIsX = oProject.ProjectItems;
            }
            catch
            {
                //project not supported there can be exceptions thrown in this call
                return null;
            }

            ProjectItem oPIsInProjectX = null;
            if (sPath.Length == 0)
            {
                //ProjectItem  can be in solution level
                try
                {
                    oPIX = oPIsX.Item(SearchedName);
                }
                catch
                {
                    //not important why, the name was not found as an item within a project
                }
                return oPIX;
            }

            string[] asX = sPath.Split('\\');
            for (int i = 0; i < asX.GetLength(0); i++)
            {
                try
                {
                    oPIsInProjectX = oPIsX.Item(asX[i]);
                }
                catch
                {
                    oPIsInProjectX = null;
                }
                if ((oPIsInProjectX == null))
                {
                    oPIsX = null;
                    break;
                }
                try
                {
                    oPIsX = oPIsInProjectX.ProjectItems;
                }
                catch
                {
                    //*iop  e.g. vb user file support
                    // VSWebSite [6]
                    // VBWebSite [7]
                    return null;
                }
            }

            if (oPIsX != null)
            {
                try
                {
                    oPIX = oPIsX.Item(SearchedName);
                }
                catch
                {
                }
            }
            return oPIX;
        }

        /// <summary>
        /// Strips the project name and its dot from the front, then the last dotted part and its
        /// dot.
        /// </summary>
        private static string GetMemberPath(CodeElement ceX)
        {
            string sResult = ceX.FullName;
            string sS = ceX.ProjectItem.ContainingProject.Name;
            //we must remove [SolutionName - ProjectName.FileName.]
            sResult = sResult.Substring(sS.Length + 1);
            // For example, FullName "P.N.C.M" with project "P" becomes "N.C.M" after the first cut
            // and "N.C" here. FullName must start with the project name plus one character and
            // contain a further dot, or Substring throws.
            sResult = sResult.Substring(0, sResult.LastIndexOf("."));
            return sResult;
        }

        /// <summary>
        /// Searches each top-level project and its nested projects, and returns the first project
        /// whose Name equals the argument exactly; a null or unmatched name gives null.
        /// </summary>
        private static Project GetProjectByName(string SearchedProjectName)
        {
            Project oProject = null;

            foreach (Project oPX in Utils.DteMain.Solution.Projects)
            {
                foreach_count++;
                SearchProject_InProjects(oPX, SearchedProjectName, ref oProject);
                if (oProject != null)
                {
                    break;
                }
            }
            return oProject;
        }

        private static void SearchProject_InProjects(Project prjX, string SearchedName, ref Project FoundProject)
        {
            // Exceptions while reading a project's items are ignored, so a project type that does
            // not expose them is just skipped.
            if (FoundProject == null)
            {
                if (prjX.Name.Equals(SearchedName))
                {
                    FoundProject = prjX;
                    return;
                }
                try
                {
                    SearchProject_InProjectItems(prjX.ProjectItems, SearchedName, ref FoundProject);
                }
                catch
                {
                }
            }
        }

        private static void SearchProject_InProjectItems(ProjectItems piXs, string SearchedName, ref Project FoundProject)
        {
            // Recurses into sub-projects and into each item's own items, and stops at the first
            // match. Only items whose Collection is this collection are descended into.
            if ((FoundProject != null) || (piXs == null))
                return;

            foreach (ProjectItem prjXItem in piXs)
            {
                foreach_count++;
                if (prjXItem.SubProject != null)
                {
                    //is a Sub-project  
                    SearchProject_InProjects(prjXItem.SubProject, SearchedName, ref FoundProject);
                    if (FoundProject != null)
                    {
                        break;
                    }
                }
                else
                {
                    if (prjXItem.Collection.Equals(piXs))
                    {
                        //it must be checked to avoid iteration over the parent  
                        if (prjXItem.ProjectItems != null)
                        {
                            //(to include project items in project items)  
                            //error when subprj:'ecoprop' user file not exist exception thrown; continue one level up not pursuing error which enumerates to project level  
                            SearchProject_InProjectItems(prjXItem.ProjectItems, SearchedName, ref FoundProject);
                            if (FoundProject != null)
                            {
                                break;
                            }
                        }
                    }
                }
            }
        }
        //IPC* also called in shutdown of the addin
        public static void ShutdownStaticObjects()
        {
            // Unlike ClearRefreshData, this also drops the DTE reference and leaves CanRefresh
            // unchanged.
            DteMain = null;
            LastProjectName = null;
            LastProjectItemName = null;
            LastProjectItemPath = null;
            LastMemberName = null;
            LastMemberPath = null;
        }

        public static void ClearRefreshData()
        {
            CanRefresh = false;
            LastProjectName = null;
            LastProjectItemName = null;
            LastProjectItemPath = null;
            LastMemberName = null;
            LastMemberPath = null;
        }

        public static Project GetRefreshData_Project()
        {
            return GetProjectByName(LastProjectName);
        }

        public static ProjectItem GetRefreshData_ProjectItem()
        {
            Project oPX = GetRefreshData_Project();
            return GetProjectItemByNameAndPath(oPX, LastProjectItemName, LastProjectItemPath);
        }

        /// <summary>
        /// Each level resolves the level above it first, so a missing project or item ends in null.
        /// </summary>
        public static CodeElement GetRefreshData_Member()
        {
            ProjectItem oPIX = GetRefreshData_ProjectItem();
            if (oPIX == null)
            {
                return null;
            }
            return GetMemberByNameAndPath(oPIX, LastMemberName, LastMemberPath);
        }

        public static DTE DteMain;
        /// <summary>
        /// Counts the projects and items visited by the project search; it only grows, and neither
        /// reset method here clears it.
        /// </summary>
        public static long foreach_count = 0;
        //IPC* Refresh, not executed when on solution level  
        public static bool CanRefresh = false;
        /// <summary>
        /// An empty string means the saved scope did not use that level; null means nothing is
        /// saved.
        /// </summary>
        public static string LastProjectName = null;
        public static string LastProjectItemName = null;
        public static string LastProjectItemPath = null;
        public static string LastMemberName = null;
        public static string LastMemberPath = null;
    }
}
