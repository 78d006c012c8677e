/*
 * Remembers where the user is working in the IDE and finds that place again later. SaveRefreshData
 * reads the IDE through the static DteMain and, depending on Options.Scope, stores text in the
 * shared Last* fields: a project name, a file name with its backslash folder path, and a member
 * name with its dotted container path. The GetRefreshData_* methods turn those strings back into
 * objects in a chain: the project by name, then the item inside that project, then the code
 * element inside that item's code model. DteMain must be assigned before saving. ClearRefreshData
 * and ShutdownStaticObjects reset the stored strings to null.
 */
using System;
using EnvDTE;
using EnvDTE80;
using System.Runtime.InteropServices;


namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    static class DataUtils
    {
        /// <summary>
        /// Automation root for the running IDE. SaveRefreshData and GetCurrentMethod both read it,
        /// so it must be set before either is called.
        /// </summary>
        static public DTE DteMain;

        /// <summary>
        /// Sends text to the Win32 debug output, where an attached debugger shows it. C# marshals
        /// strings as ANSI by default, which matches this A entry point.
        /// </summary>
        [DllImport("kernel32.dll")]
        static extern void OutputDebugStringA(string s);

        static public void ODS(string text)
        {
            OutputDebugStringA(text);
        }

        /// <summary>
        /// These fields hold the saved location as names and paths that the GetRefreshData_*
        /// methods resolve again. A scope that does not record a level stores an empty string
        /// there, and ClearRefreshData stores null.
        /// </summary>
        static public string LastProjectName;
        static public string LastProjectItemName;
        static public string LastProjectItemPath;
        static public string LastMemberName;
        static public string LastMemberPath;

        /// <summary>
        /// Records what the current scope points at. Class scope and unknown scopes leave the saved
        /// values unchanged. The method-scope branch clears them when the caret is not inside a
        /// function, because GetCurrentMethod then returns null.
        /// </summary>
        static public void SaveRefreshData()
        {
            Project prj;

            switch (Options.Scope)
            {
                case OperationScope.scopeMethod:
                    // GetCurrentMethod turns every failure into null, so a missing document or an
                    // unreadable caret position also takes the clearing branch.
                    CodeElement cel = GetCurrentMethod();
                    if (cel == null)
                    {
                        ClearRefreshData();
                        break;
                    }
                    LastMemberName = cel.Name;
                    // Holds the containing namespaces and types, e.g. User.WinFrm.fMain, which
                    // GetMemberByNameAndPath later walks back down.
                    LastMemberPath = GetMemberPath(cel);
                    LastProjectItemName = cel.ProjectItem.Name;
                    LastProjectItemPath = GetProjectItemPath(cel.ProjectItem);
                    LastProjectName = cel.ProjectItem.ContainingProject.Name;
                    break;
                case OperationScope.scopeDocument:
                    // Document scope keeps the file and project but sets the member fields to
                    // empty strings. A later member lookup then returns null from the empty-path
                    // check.
                    ProjectItem pi = DteMain.ActiveDocument.ProjectItem;
                    LastMemberName = "";
                    LastMemberPath = "";
                    LastProjectItemName = pi.Name;
                    LastProjectItemPath = GetProjectItemPath(pi);
                    LastProjectName = pi.ContainingProject.Name;
                    break;
                case OperationScope.scopeProject:
                    prj = null;
                    // There may be no active document, or it may not belong to a project. Any
                    // exception leaves prj null, and the code falls back to the projects selected
                    // in Solution Explorer.
                    try
                    {
                        prj = DteMain.ActiveDocument.ProjectItem.ContainingProject;
                    }
                    catch (Exception)
                    {
                    }

                    if (prj == null)
                    {
                        object[] prjs = (object[])DteMain.ActiveSolutionProjects;
                        // With no project selected there is nothing to refresh.
                        if (prjs.Length == 0)
                        {
                            ClearRefreshData();
                            break;
                        }
                        // When several projects are selected, only the first one is recorded.
                        prj = (Project)prjs.GetValue(0);
                    }

                    LastMemberName = "";
                    LastMemberPath = "";
                    LastProjectItemName = "";
                    LastProjectItemPath = "";
                    LastProjectName = prj.Name;

                    break;
                case OperationScope.scopeSolutionFolder:
                    // Solution-folder scope records only the name of the first selected project,
                    // with no file or member.
                    object[] prjs2 = (object[])DteMain.ActiveSolutionProjects;
                    prj = (Project)prjs2.GetValue(0);

                    LastMemberName = "";
                    LastMemberPath = "";
                    LastProjectItemName = "";
                    LastProjectItemPath = "";
                    LastProjectName = prj.Name;

                    break;
                case OperationScope.scopeSolution:
                    LastMemberName = "";
                    LastMemberPath = "";
                    LastProjectItemName = "";
                    LastProjectItemPath = "";
                    LastProjectName = "";
                    break;
                case OperationScope.scopeClass:
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Climbs from the item through each parent collection while that parent is itself a
        /// ProjectItem, adding each name to the front. For a file in folder B inside folder A, the
        /// first pass gives B and the second gives A\B. The next parent is the Project, which ends
        /// the loop, so a file at the project root gives an empty string.
        /// </summary>
        private static string GetProjectItemPath(ProjectItem piX)
        {
            string cPath = "";
            for (; ; )
            {
                ProjectItem piParent = piX.Collection.Parent as ProjectItem;
                if (piParent == null)
                    break;
                if (cPath.Length > 0)
                    cPath = piParent.Name + "\\" + cPath;
                else
                    cPath = piParent.Name;
                piX = piParent;
            }
            return cPath;
        }

        /// <summary>
        /// Asks the text-document model for the function element around the caret's active point.
        /// The catch turns every failure, such as no document or a document that isn't text, into
        /// null.
        /// </summary>
        static public CodeElement GetCurrentMethod()
        {
            try
            {
                TextDocument objTextDoc = (TextDocument)DteMain.ActiveDocument.Object("TextDocument");
                EditPoint oEditPt = objTextDoc.Selection.ActivePoint.CreateEditPoint();
                return oEditPt.get_CodeElement(vsCMElement.vsCMElementFunction);
            }
            catch
            {
                return null;
            }
        }
               
        /// <summary>
        /// Follows the dotted container path saved by GetMemberPath, then looks up MemberName in
        /// the last container it reached. A namespace or type moves the search into its Members. A
        /// segment of any other kind leaves the collection as it is, so the next segment is looked
        /// up at the same level. An empty path returns null at once, and so does a missing segment
        /// or member.
        /// </summary>
        static CodeElement GetMemberByNameAndPath(ProjectItem piX, string MemberName, string Path)
        {
            if (Path.Length == 0)
                return null;

            CodeElements cels = piX.FileCodeModel.CodeElements;
            CodeElement cel = null;
            string[] ps = Path.Split(new string[] { "." }, StringSplitOptions.RemoveEmptyEntries);
            for (int i = 0; i < ps.GetLength(0); i++)
            {
                try
                {
                    cel = cels.Item(ps[i]);
                }
                catch
                {
                    cel = null;
                }

                if (cel == null)
                {
                    // A null collection marks the path as broken, so the final lookup below is
                    // skipped.
                    cels = null;
                    break;
                }

                if (cel.Kind == vsCMElement.vsCMElementNamespace)
                {
                    CodeNamespace cns = (CodeNamespace)cel;
                    cels = cns.Members;
                }
                else if (cel.IsCodeType == true)
                {
                    CodeType ctp = (CodeType)cel;
                    cels = ctp.Members;
                }
            }

            if (cels != null)
            {
                try
                {
                    cel = cels.Item(MemberName);
                }
                catch
                {
                    cel = null;
                }
            }
            else
                cel = null;

            return cel;
        }

        /// <summary>
        /// Does the same kind of walk for files. It follows the backslash path from
        /// GetProjectItemPath one folder at a time, starting at the project's top-level items, then
        /// looks up SearchedName in the last folder. An empty path searches only the top level. A
        /// null project throws when ProjectItems is read, and the first catch turns that into null.
        /// </summary>
        static ProjectItem GetProjectItemByNameAndPath(Project oProject, string SearchedName, string sPath)
        {
            ProjectItem pi = null;
            ProjectItems piXs = null;
            ProjectItem piY = null;

            try
            {
                piXs = oProject.ProjectItems;
            }
            catch 
            {
                return null;
            }

            if (sPath.Length == 0)
            {
                try
                {
                    pi = piXs.Item(SearchedName);
                }
                catch
                {
                }
            }
            else
            {
                string[] ps = sPath.Split(new string[] { "\\" }, StringSplitOptions.RemoveEmptyEntries);
                for (int i = 0; i < ps.GetLength(0); i++)
                {
                    try
                    {
                        piY = piXs.Item(ps[i]);
                    }
                    catch 
                    {
                        piY = null;
                    }

                    if (piY == null)
                    {
                        piXs = null;
                        break;
                    }
                    try
                    {
                        piXs = piY.ProjectItems;
                    }
                    catch
                    {
                        return null;
                    }
                }

                if (piXs != null)
                {
                    try
                    {
                        pi = piXs.Item(SearchedName);
                    }
                    catch 
                    {
                    }
                }
            }
            return pi;
        }

        // Path User.WinFrm.fMain
        static string GetMemberPath(CodeElement ceX)
        {
            // Removes the project name and the dot after it from the front of FullName, then cuts
            // off the last dotted segment. With project Proj and FullName
            // Proj.User.WinFrm.fMain.Load, Substring(5) leaves User.WinFrm.fMain.Load. Cutting at
            // the last dot then leaves User.WinFrm.fMain. This needs FullName to start with a
            // prefix as long as the project name plus one character, and needs a dot left after
            // that prefix, or Substring throws.
            string cPath = ceX.FullName;
            string s = ceX.ProjectItem.ContainingProject.Name;
            cPath = cPath.Substring(s.Length + 1);
            cPath = cPath.Substring(0, cPath.LastIndexOf("."));
            return cPath;   // User.WinFrm.fMain
        }
              
        /// <summary>
        /// Searches the solution reached through Utils.DteMain depth first and stops at the first
        /// project whose name matches by case-sensitive string Equals. A null name matches nothing,
        /// so the result is null.
        /// </summary>
        static Project GetProjectByName(string SearchedProjectName)
        {
            Project FoundProject = null;

            foreach (Project prjXs in Utils.DteMain.Solution.Projects)
            {
                SearchProject_InProjects(prjXs, SearchedProjectName, ref FoundProject);
                if (FoundProject != null)
                    break;
            }

            return FoundProject;
        }

        /// <summary>
        /// Checks the project's own name first. If it doesn't match, the project's items are
        /// searched for nested projects. Any exception from that walk is ignored, so the outer loop
        /// moves on to the next project.
        /// </summary>
        static void SearchProject_InProjects(Project prjX, string SearchedName, ref Project FoundProject)
        {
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

        /// <summary>
        /// An item that has a SubProject, which is how solution folders hold their projects, is
        /// searched as a project. Any other item is entered only when its Collection equals the
        /// collection being walked. The shared ref result is checked on entry and after each
        /// recursive call, so the walk stops as soon as a match is found.
        /// </summary>
        static void SearchProject_InProjectItems(ProjectItems piXs, string SearchedName, ref Project FoundProject)
        {
            if (FoundProject != null)
                return;

            if (piXs == null)
                return;

            foreach (ProjectItem piX in piXs)
            {
                if (piX.SubProject != null)
                {
                    SearchProject_InProjects(piX.SubProject, SearchedName, ref FoundProject);
                    if (FoundProject != null)
                        break;
                }
                else if (piX.Collection.Equals(piXs))
                {
                    if (piX.ProjectItems != null)
                    {
                        SearchProject_InProjectItems(piX.ProjectItems, SearchedName, ref FoundProject);
                        if (FoundProject != null)
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Drops the DTE reference along with every saved name. Any call that reads DteMain needs
        /// it assigned again after this.
        /// </summary>
        static public void ShutdownStaticObjects()
        {
            DteMain = null;

            LastProjectName = null;
            LastProjectItemName = null;
            LastProjectItemPath = null;
            LastMemberName = null;
            LastMemberPath = null;
        }
       
        /// <summary>
        /// Stores null, not empty strings. The project-name step then finds nothing, so every
        /// GetRefreshData_* call returns null.
        /// </summary>
        static public void ClearRefreshData()
        {
            LastProjectName = null;
            LastProjectItemName = null;
            LastProjectItemPath = null;
            LastMemberName = null;
            LastMemberPath = null;
        }
        
        static public Project GetRefreshData_Project()
        {
            return DataUtils.GetProjectByName(DataUtils.LastProjectName);
        }

        /// <summary>
        /// If no project is found, the null project is passed on, and GetProjectItemByNameAndPath
        /// returns null for it.
        /// </summary>
        static public ProjectItem GetRefreshData_ProjectItem()
        {
            Project prj = GetRefreshData_Project();
            return GetProjectItemByNameAndPath(prj, LastProjectItemName, LastProjectItemPath);
        }

        /// <summary>
        /// Each step depends on the one before it. A missing project, file or member gives null.
        /// </summary>
        static public CodeElement GetRefreshData_Member()
        {
            ProjectItem pi = GetRefreshData_ProjectItem();
            if (pi == null)
                return null;
            return GetMemberByNameAndPath (pi, LastMemberName, LastMemberPath);
        }
    }
}
