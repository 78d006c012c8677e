/*
 * Remembers which designer, project or solution a scope-based operation last covered, so that a
 * later refresh can find the same project and project item again through the DTE object model.
 * SaveRefreshData captures names and a folder path according to Options.Scope and raises
 * CanRefresh. GetRefreshData_Project and GetRefreshData_ProjectItem resolve those saved values by
 * searching the solution, including projects nested inside solution folders, and ClearRefreshData
 * resets everything. Separate helpers close designer windows and reduce the DTE version string to
 * a short form.
 */
using System;
using System.Windows.Forms;

using EnvDTE;
using EnvDTE80;

using SyvoRix.CodeSMART2008_2K5.Globals;
using System.ComponentModel.Design;
using Microsoft.VisualBasic;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    static class Utils
    {
        /// <summary>
        /// Raised by SaveRefreshData and lowered by ClearRefreshData.
        /// </summary>
        public static Boolean CanRefresh = false;
        public static string LastProjectName;
        public static string LastProjectItemName;
        public static string LastProjectItemPath;
        public static long HowManyProjectItemsOpen;
        /// <summary>
        /// Scope decides what is saved: component scopes store the item name, folder path and
        /// project; project and solution-folder scopes store only a project name; the
        /// entire-solution scope stores empty strings. CanRefresh is raised before the switch, so
        /// it stays true even when a case stores nothing.
        /// </summary>
        public static void SaveRefreshData()
        {
            CanRefresh = true;
            switch (Options.Scope)
            {
                case EScope.CurrentComponent:
                    {
                        EnvDTE.ProjectItem projectItem = Globals.DteMain.ActiveDocument.ProjectItem;
                        LastProjectItemName = projectItem.Name;
                        { var withBlock = projectItem;
                            // The path is relative to the project root, for example
                            // "Forms\Dialogs" for an item two folders down, and it is empty for a
                            // root-level item.
                            LastProjectItemPath = GetProjectItemPath(projectItem);
                            LastProjectName = withBlock.ContainingProject.Name;
                        }
                        break;
                    }

                // Walks every IDE window and keeps the last one that has a designer host and
                // passes CanProcessProjectItem, so the saved item is the last qualifying designer
                // in window order.
                case EScope.AllOpenDesigners:
                    {
                        EnvDTE.Window winLast = null;
                        foreach (Window winCurrent in Globals.DteMain.Windows)
                        {
                            System.ComponentModel.Design.IDesignerHost IDH = DesignerHelper.GetDesignerHost(winCurrent);
                            if (winCurrent != null && IDH != null)
                            {
                                if (CanProcessProjectItem(winCurrent.ProjectItem))
                                {
                                    winLast = winCurrent;
                                }
                            }
                        }
                        // When no window qualifies, the Last* fields keep their earlier values
                        // while CanRefresh is already true.
                        if (winLast == null)
                            break;
                        ProjectItem projectItem = winLast.ProjectItem;
                        LastProjectItemName = projectItem.Name;
                        { var withBlock1 = projectItem;
                            LastProjectItemPath = GetProjectItemPath(projectItem);
                            LastProjectName = withBlock1.ContainingProject.Name;
                        }
                        break;
                    }

                case EScope.CurrentProject:
                    {
                        // ActiveSolutionProjects holds the projects currently selected in Solution
                        // Explorer, and only the first one is recorded.
                        object[] SelectedProjects = (object[]) Globals.DteMain.ActiveSolutionProjects;
                        EnvDTE.Project ActiveProject = (EnvDTE.Project) SelectedProjects.GetValue(0);
                        LastProjectItemName = "";
                        LastProjectItemPath = "";
                        LastProjectName = ActiveProject.Name;
                        break;
                    }

                // Records the selected project's name exactly as the CurrentProject case does.
                case EScope.SolutionFolder:
                    {
                        object[] SelectedProjects = (object[]) Globals.DteMain.ActiveSolutionProjects;
                        EnvDTE.Project ActiveProject = (EnvDTE.Project) SelectedProjects.GetValue(0);
                        LastProjectItemName = "";
                        LastProjectItemPath = "";
                        LastProjectName = ActiveProject.Name;
                        break;
                    }

                // Empty strings stand for the whole solution.
                case EScope.EntireSolution:
                    {
                        LastProjectItemName = "";
                        LastProjectItemPath = "";
                        LastProjectName = "";
                        break;
                    }
            }
        }
        /// <summary>
        /// Closes document windows whose object type name contains "Designer", "HTMLWindow" or
        /// "Nothing" (Information.TypeName gives "Nothing" for a null object), prompting the user
        /// to save changes. The inner try keeps one failing window from stopping the rest, and the
        /// outer try covers the window enumeration itself.
        /// </summary>
        public static void CloseAllDesigners()
        {
            try
            {
                foreach (Window win in Globals.DteMain.Windows)
                {
                    try
                    {
                        if (win.Type == vsWindowType.vsWindowTypeDocument)
                        {
                            string wObj = Information.TypeName(win.Object);
                            if (wObj.IndexOf("Designer") >= 0 || wObj.IndexOf("HTMLWindow") >= 0 || wObj.IndexOf("Nothing") >= 0)
                            {
                                win.Close(vsSaveChanges.vsSaveChangesPrompt);
                            }
                        }
                    }
                    catch
                    {
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Accepts an item only if it has a code model in one of the three listed languages, is not
        /// a .designer. file, has SubType "form" or "usercontrol", and opens in code view with a
        /// designer host. Opening the window is a side effect of the check.
        /// </summary>
        private static bool CanProcessProjectItem(ProjectItem projectItem)
        {
            if (projectItem == null)
                return false;
            if (projectItem.FileCodeModel == null)
                return false;
            string CodeLanguage = projectItem.FileCodeModel.Language;
            switch (CodeLanguage)
            {
                case "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}":
                case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}":
                case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}":
                    {
                        // For example, "Form1.Designer.cs" lowercases to contain ".designer." at
                        // index 5 and is rejected.
                        if (projectItem.Name.ToLower().IndexOf(".designer.") > 0)
                        {
                            return false;
                        }

                        EnvDTE.Property oSubType = null;
                        // The SubType property is found by a case-insensitive name match, and an
                        // item without one is rejected.
                        foreach (EnvDTE.Property propX in projectItem.Properties)
                        {
                            if (propX.Name.ToLower().Equals("subtype"))
                            {
                                oSubType = propX;
                                break;
                            }
                        }

                        if (oSubType == null)
                        {
                            return false;
                        }
                        // The comparison is case-insensitive, so "Form" and "UserControl" pass
                        // while any other subtype, such as "Component", is rejected.
                        if (oSubType.Value.ToString().ToLower().Equals("form") == false)
                        {
                            if (oSubType.Value.ToString().ToLower().Equals("usercontrol") == false)
                            {
                                return false;
                            }
                        }
                        // The item must be opened in code view before its document and designer
                        // host can be reached.
                        Window win = projectItem.Open(EnvDTE.Constants.vsViewKindCode);
                        if (win == null)
                        {
                            return false;
                        }
                        if (win.Document == null)
                        {
                            return false;
                        }
                        System.ComponentModel.Design.IDesignerHost Host = DesignerHelper.GetDesignerHost(win);
                        if (Host == null)
                        {
                            return false;
                        }

                        break;
                    }

                default:
                    {
                        return false;
                    }
            }
            return true;
        }
        /// <summary>
        /// Climbs through Collection.Parent while the parent is still a ProjectItem, prepending
        /// each folder name. For an item in Forms/Dialogs, the first step gives "Dialogs" and the
        /// second gives "Forms\Dialogs"; the next parent is the Project, which is not a
        /// ProjectItem, so the loop stops.
        /// </summary>
        private static string GetProjectItemPath(ProjectItem piX)
        {
            string sPath = "";
            while (true)
            {
                ProjectItem piNext = piX.Collection.Parent as ProjectItem;
                if (piNext == null)
                    break;
                if (sPath.Length > 0)
                {
                    sPath = piNext.Name + "\\" + sPath;
                }
                else
                {
                    sPath = piNext.Name;
                }
                piX = piNext;
            }
            return sPath;
        }
        /// <summary>
        /// Reverses GetProjectItemPath by splitting the path on backslashes and descending by name
        /// from the project root, then looking up the item in the last folder. For example,
        /// "Forms\Dialogs" with "About.cs" resolves Item("Forms"), then Item("Dialogs"), then
        /// Item("About.cs"). Any failed lookup yields null.
        /// </summary>
        private static EnvDTE.ProjectItem GetProjectItemByNameAndPath(EnvDTE.Project oProject, string SearchedName, string sPath)
        {
            EnvDTE.ProjectItem FoundProjectItem = null;
            EnvDTE.ProjectItems piProjectitems = null;
            EnvDTE.ProjectItem piCurrent = null;
            EnvDTE.ProjectItems piParent = null;

            try
            {
                // A null project makes this access throw, and the catch turns that into a null
                // result.
                piProjectitems = oProject.ProjectItems;
            }
            catch
            {
                return null;
            }

            // An empty path means the item sits directly in the project root.
            if (sPath.Length == 0)
            {
                try
                {
                    FoundProjectItem = piProjectitems.Item(SearchedName);
                }
                catch
                {
                }
            }
            else
            {
                string[] arPath = sPath.Split(new[] {
                Convert.ToChar("\\")
            }, StringSplitOptions.RemoveEmptyEntries);
                piParent = piProjectitems;
                for (int counter = 0; counter <= arPath.GetLength(0) - 1; counter++)
                {
                    try
                    {
                        piCurrent = piParent.Item(arPath[counter]);
                    }
                    catch
                    {
                        piCurrent = null;
                    }
                    // A missing folder clears piParent, so the final item lookup is skipped and
                    // null is returned.
                    if (piCurrent == null)
                    {
                        piParent = null;
                        break;
                    }
                    try
                    {
                        piParent = piCurrent.ProjectItems;
                    }
                    catch
                    {
                        return null;
                    }
                }
                if (piParent != null)
                {
                    try
                    {
                        FoundProjectItem = piParent.Item(SearchedName);
                    }
                    catch
                    {
                    }
                }
            }
            return FoundProjectItem;
        }
        /// <summary>
        /// Checks each top-level project and then recurses through its items into subprojects,
        /// stopping at the first project whose name matches exactly (case-sensitive).
        /// </summary>
        private static EnvDTE.Project GetProjectByName(string SearchedProjectName)
        {
            EnvDTE.Project projectFound = null;
            foreach (EnvDTE.Project prjX in Globals.DteMain.Solution.Projects)
            {
                SearchProject_InProjects(prjX, SearchedProjectName, ref projectFound);
                if (projectFound != null)
                {
                    break;
                }
            }
            return projectFound;
        }
        /// <summary>
        /// Does nothing once a match has been recorded, and compares the project's own name before
        /// searching its items.
        /// </summary>
        private static void SearchProject_InProjects(EnvDTE.Project prjX, string SearchedName, ref EnvDTE.Project FoundProject)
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
        /// Items that wrap a SubProject are searched as projects, which covers projects placed
        /// inside solution folders. Other items recurse into their child items only when they
        /// belong to the collection being walked, and each branch stops as soon as a match is
        /// found.
        /// </summary>
        private static void SearchProject_InProjectItems(EnvDTE.ProjectItems piXs, string SearchedName, ref EnvDTE.Project FoundProject)
        {
            if (FoundProject != null || piXs == null)
            {
                return;
            }
            foreach (EnvDTE.ProjectItem piX in piXs)
            {
                if (piX.SubProject != null)
                {
                    SearchProject_InProjects(piX.SubProject, SearchedName, ref FoundProject);
                    if (FoundProject != null)
                    {
                        break;
                    }
                }
                else if (piX.Collection == piXs)
                {
                    if (piX.ProjectItems != null)
                    {
                        SearchProject_InProjectItems(piX.ProjectItems, SearchedName, ref FoundProject);
                        if (FoundProject != null)
                        {
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Unlike ClearRefreshData, this leaves CanRefresh unchanged.
        /// </summary>
        public static void ShutdownStaticObjects()
        {
            LastProjectName = null;
            LastProjectItemName = null;
            LastProjectItemPath = null;
        }
        public static void ClearRefreshData()
        {
            CanRefresh = false;
            LastProjectName = null;
            LastProjectItemName = null;
            LastProjectItemPath = null;
        }
        public static EnvDTE.Project GetRefreshData_Project()
        {
            return GetProjectByName(LastProjectName);
        }
        /// <summary>
        /// Finds the saved project by name first and then the item within it; when the saved path
        /// is empty, the item is looked up at the project root.
        /// </summary>
        public static EnvDTE.ProjectItem GetRefreshData_ProjectItem()
        {
            EnvDTE.Project oProject = GetRefreshData_Project();
            return GetProjectItemByNameAndPath(oProject, LastProjectItemName, LastProjectItemPath);
        }

        /// <summary>
        /// Returns the first of "7.0", "7.1", "8.0" or "9.0" that the DTE version string contains,
        /// checked in that order. Any other version string, or an exception, yields an empty
        /// string.
        /// </summary>
        internal static string GetVSVersion()
        {
            try
            {
                if (Globals.DteMain.Version.Contains("7.0")) { return "7.0"; }
                else if (Globals.DteMain.Version.Contains("7.1")) { return "7.1"; }
                else if (Globals.DteMain.Version.Contains("8.0")) { return "8.0"; }
                else if (Globals.DteMain.Version.Contains("9.0")) { return "9.0"; }
                else { return ""; }
            }
            catch
            {
                return "";
            }
        }
    }
}
