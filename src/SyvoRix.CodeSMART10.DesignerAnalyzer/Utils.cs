/*
 * Records which project, item or scope was last processed, so it can be found again later by name
 * and folder path instead of by live object references. SaveRefreshData writes these static fields
 * according to Options.Scope. GetRefreshData_Project and GetRefreshData_ProjectItem then search
 * the current solution with those names. Other helpers close designer windows, decide whether a
 * project item is an openable form or user-control designer, and map the IDE version string to a
 * short number.
 */
using System;
using System.ComponentModel.Design;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    static class Utils
    {
        /// <summary>
        /// True after SaveRefreshData and false after ClearRefreshData. ShutdownStaticObjects
        /// leaves it unchanged.
        /// </summary>
        public static bool CanRefresh;
        public static string LastProjectName;
        public static string LastProjectItemName;
        /// <summary>
        /// Backslash-separated folder names from the project root down to the item's parent, as
        /// built by GetProjectItemPath. It is empty for an item at the project root.
        /// </summary>
        public static string LastProjectItemPath;
        public static long HowManyProjectItemsOpen;
        
        #region  Refresh Utils

        public static void SaveRefreshData()
        {
            CanRefresh = true;

            switch (Options.Scope)
            {
                case EScope.CurrentComponent:
                    // Uses the active document. The folder path is saved separately from the name
                    // so that items with the same name in different folders can be told apart.
                    EnvDTE.ProjectItem piX = Globals.DteMain.ActiveDocument.ProjectItem;
                    LastProjectItemName = piX.Name;
                    LastProjectItemPath = GetProjectItemPath(piX);
                    LastProjectName = piX.ContainingProject.Name;
                    break;
                case EScope.AllOpenDesigners:
                    EnvDTE.Window firstWin = null;
                    // Every window is tested, and each match overwrites firstWin, so it ends up as
                    // the last qualifying window in enumeration order. If none qualifies, the
                    // previous values stay as they were.
                    foreach (EnvDTE.Window oW in Globals.DteMain.Windows)
                    {
                        IDesignerHost oHost = DesignerHelper.GetDesignerHost(oW);
                        if ((oW != null) && (oHost != null))
                        {
                            // CanProcessProjectItem opens the item's designer view, so this loop
                            // can open designers as a side effect.
                            if (CanProcessProjectItem(oW.ProjectItem))
                            {
                                firstWin = oW;
                            }
                        }
                    }
                    if (firstWin != null)
                    {
                        EnvDTE.ProjectItem piY = firstWin.ProjectItem;
                        LastProjectItemName = piY.Name;
                        LastProjectItemPath = GetProjectItemPath(piY);
                        LastProjectName = piY.ContainingProject.Name;
                    }
                    break;
                case EScope.CurrentProject:
                    // Takes the first of the selected solution projects. Only the project name is
                    // saved.
                    EnvDTE.Project oProject = (EnvDTE.Project)((object[])Globals.DteMain.ActiveSolutionProjects).GetValue(0);
                    LastProjectItemName = "";
                    LastProjectItemPath = "";
                    LastProjectName = oProject.Name;
                    break;
                case EScope.SolutionFolder:
                    EnvDTE.Project oSFolder = (EnvDTE.Project)((object[])Globals.DteMain.ActiveSolutionProjects).GetValue(0);
                    LastProjectItemName = "";
                    LastProjectItemPath = "";
                    LastProjectName = oSFolder.Name;
                    break;
                case EScope.EntireSolution:
                    // An entire-solution scope needs no names, so all three are set to empty
                    // strings.
                    LastProjectItemName = "";
                    LastProjectItemPath = "";
                    LastProjectName = "";
                    break;
            }
        }

        public static void CloseAllDesigners()
        {
            try
            {
                foreach (EnvDTE.Window oW in Globals.DteMain.Windows)
                {
                    try
                    {
                        if (oW.Type == EnvDTE.vsWindowType.vsWindowTypeDocument)
                        {
                            string S = Microsoft.VisualBasic.Information.TypeName(oW.Object);
                            // The object's runtime type name decides which windows are closed. A
                            // document whose Object is null gives the name "Nothing" and is closed
                            // too.
                            if ((S.IndexOf("Designer") >= 0) || (S.IndexOf("HTMLWindow") >= 0) || (S.IndexOf("Nothing") >= 0))
                            {
                                // The user is prompted to save changes for each window.
                                oW.Close(EnvDTE.vsSaveChanges.vsSaveChangesPrompt);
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
        /// Tests are run in order and the first failure returns false. The item must have a code
        /// model in C#, VB or VC, must not be a generated ".designer." file, and must have a
        /// SubType of Form or UserControl (case-insensitive). Its designer view must then open with
        /// a document and a designer host.
        /// </summary>
        static bool CanProcessProjectItem(EnvDTE.ProjectItem projectItem)
        {
            if (projectItem == null)
            {
                return false;
            }
            if (projectItem.FileCodeModel == null)
            {
                return false;
            }
            if (projectItem.FileCodeModel.Language != EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp &&
                projectItem.FileCodeModel.Language != EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB &&
                projectItem.FileCodeModel.Language != EnvDTE.CodeModelLanguageConstants.vsCMLanguageVC)
            {
                return false;
            }
            // The index must be greater than 0, so "Form1.Designer.cs" is rejected. A name that
            // begins with ".designer." would not be.
            if (projectItem.Name.ToLower().IndexOf(".designer.") > 0)
            {
                return false;
            }
            EnvDTE.Property oProperty = null;
            foreach (EnvDTE.Property prop in projectItem.Properties)
            {
                if (prop.Name.ToLower().Equals("subtype"))
                {
                    oProperty = prop;
                    break;
                }
            }
            if (oProperty == null)
            {
                return false;
            }
            if ((oProperty.Value.ToString().ToLower() != "form") && (oProperty.Value.ToString().ToLower() != "usercontrol"))
            {
                return false;
            }
            // Opens the designer view, since a designer host exists only for an opened designer
            // window.
            EnvDTE.Window window = projectItem.Open(EnvDTE.Constants.vsViewKindDesigner);
            if (window == null)
            {
                return false;
            }
            if (window.Document == null)
            {
                return false;
            }
            if (DesignerHelper.GetDesignerHost(window) == null)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Walks up through parent project items until the parent is no longer a ProjectItem, that
        /// is, until it reaches the project. Each parent name is put in front, so an item in folder
        /// B inside folder A gives "A\B". The item's own name is left out.
        /// </summary>
        static string GetProjectItemPath(EnvDTE.ProjectItem piX)
        {
            string sPath = "";
            for (; ; )
            {
                EnvDTE.ProjectItem piParent = piX.Collection.Parent as EnvDTE.ProjectItem;
                if (piParent == null)
                {
                    break;
                }
                if (sPath.Length > 0)
                {
                    sPath = piParent.Name + "\\" + sPath;
                }
                else
                {
                    sPath = piParent.Name;
                }
                piX = piParent;
            }
            return sPath;
        }

        /// <summary>
        /// Returns null when the project is null or inaccessible, when a folder segment is missing,
        /// or when the name is not found in the last folder. An empty path searches the project
        /// root.
        /// </summary>
        static EnvDTE.ProjectItem GetProjectItemByNameAndPath(EnvDTE.Project oProject, string SearchedName, string sPath)
        {
            EnvDTE.ProjectItem piWanted = null;
            EnvDTE.ProjectItems piCur = null;
            EnvDTE.ProjectItem piTemp;

            try
            {
                piCur = oProject.ProjectItems;
            }
            catch
            {
                return null;
            }


            if (sPath.Length == 0)
            {
                try
                {
                    piWanted = piCur.Item(SearchedName);
                }
                catch
                {
                }
            }
            else
            {
                // Empty segments are dropped, so doubled or trailing backslashes do not produce
                // empty lookups.
                string[] aList = sPath.Split(new string[] { "\\" }, StringSplitOptions.RemoveEmptyEntries);
                for (int i = 0; i < aList.GetLength(0); i++)
                {
                    try
                    {
                        piTemp = piCur.Item(aList[i]);
                    }
                    catch
                    {
                        piTemp = null;
                    }
                    if (piTemp == null)
                    {
                        // Setting piCur to null skips the final lookup, so the result is null.
                        piCur = null;
                        break;
                    }
                    try
                    {
                        piCur = piTemp.ProjectItems;
                    }
                    catch
                    {
                        return null;
                    }
                }
                if (piCur != null)
                {
                    try
                    {
                        piWanted = piCur.Item(SearchedName);
                    }
                    catch
                    {
                    }
                }
            }
            return piWanted;

        }

        /// <summary>
        /// Searches top-level projects and the projects nested in solution folders, stopping at the
        /// first exact, case-sensitive name match.
        /// </summary>
        static EnvDTE.Project GetProjectByName(string SearchedProjectName)
        {
            EnvDTE.Project FoundProject = null;
            foreach (EnvDTE.Project currentProject in Globals.DteMain.Solution.Projects)
            {
                SearchProject_InProjects(currentProject, SearchedProjectName, ref FoundProject);
                if (FoundProject != null)
                {
                    break;
                }
            }
            return FoundProject;
        }

        static void SearchProject_InProjects(EnvDTE.Project prjX, string SearchedName, ref EnvDTE.Project FoundProject)
        {

            if (FoundProject == null)
            {
                // A solution folder never matches by name itself, but its contents are still
                // searched for nested projects.
                if (prjX.Kind != EnvDTE80.ProjectKinds.vsProjectKindSolutionFolder)
                {
                    if (prjX.Name.Equals(SearchedName))
                    {
                        FoundProject = prjX;
                        return;
                    }
                }
                try
                {
                    // Errors from reading or walking an item collection are ignored, so that
                    // branch counts as not found.
                    SearchProject_InProjectItems(prjX.ProjectItems, SearchedName, ref FoundProject);
                }
                catch { }
            }
        }

        static void SearchProject_InProjectItems(EnvDTE.ProjectItems piXs, string SearchedName, ref EnvDTE.Project FoundProject)
        {
            if (FoundProject != null)
            {
                return;
            }
            if (piXs == null)
            {
                return;
            }

            foreach (EnvDTE.ProjectItem item in piXs)
            {

                // Solution-folder entries expose nested projects through SubProject, and those are
                // searched by name in turn.
                if (item.SubProject != null)
                {
                    SearchProject_InProjects(item.SubProject, SearchedName, ref FoundProject);
                    if (FoundProject != null)
                    {
                        break;
                    }
                }
                else
                {
                    // The search goes down into an item's children only when the item belongs to
                    // the collection being walked.
                    if (item.Collection == piXs)
                    {
                        if (item.ProjectItems != null)
                        {
                            SearchProject_InProjectItems(item.ProjectItems, SearchedName, ref FoundProject);
                            if (FoundProject != null)
                            {
                                break;
                            }
                        }
                    }
                }
            }
        }

        public static void ShutdownStaticObjects()
        {
            // Clears the saved names but leaves CanRefresh as it is, unlike ClearRefreshData.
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
            // Looks the project up again by its saved name in the solution as it is now, so a
            // renamed or removed project gives null.
            return GetProjectByName(LastProjectName);
        }

        public static EnvDTE.ProjectItem GetRefreshData_ProjectItem()
        {
            // If the project is not found, the null project makes the ProjectItems access throw
            // inside GetProjectItemByNameAndPath, and that method catches it and returns null.
            return GetProjectItemByNameAndPath(GetRefreshData_Project(), LastProjectItemName, LastProjectItemPath);
        }

        #endregion

        internal static string GetVSVersion()
        {
            try
            {
                // The checks run from oldest to newest and the first substring match wins. A
                // Version of "9.0" fails the 7.0, 7.1 and 8.0 checks and returns "9.0". Any other
                // version string, or an exception, gives an empty string.
                if (Globals.DteMain.Version.Contains("7.0"))
                {
                    return "7.0";
                }
                if (Globals.DteMain.Version.Contains("7.1"))
                {
                    return "7.1";
                }
                if (Globals.DteMain.Version.Contains("8.0"))
                {
                    return "8.0";
                }
                if (Globals.DteMain.Version.Contains("9.0"))
                {
                    return "9.0";
                }
                if (Globals.DteMain.Version.Contains("10.0"))
                {
                    return "10.0";
                }
                if (Globals.DteMain.Version.Contains("11.0"))
                {
                    return "11.0";
                }
                if (Globals.DteMain.Version.Contains("12.0"))
                {
                    return "12.0";
                }
                if (Globals.DteMain.Version.Contains("13.0"))
                {
                    return "13.0";
                }
                if (Globals.DteMain.Version.Contains("14.0"))
                {
                    return "14.0";
                }
                return "";
            }
            catch
            {
                return "";
            }
        }


    }
}
