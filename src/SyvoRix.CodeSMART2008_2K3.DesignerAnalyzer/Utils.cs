using System;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Holds the target of the last analysis in static fields so that a refresh can find it again
	/// by name. The fields keep their values until ClearRefreshData or ShutdownStaticObjects runs.
	/// </summary>
	class Utils
	{
		public static bool CanRefresh = false;
        public static string LastProjectName = null;
        public static string LastProjectItemName = null;
        public static string LastProjectItemPath = null;
        public static long HowManyProjectItemsOpen = 0;

        /// <summary>
        /// Records what the current Options.Scope points at. An empty item name and path mean the
        /// whole project, and an empty project name as well means the whole solution. CanRefresh is
        /// set to true even when no case matches.
        /// </summary>
        public static void SaveRefreshData()
		{
			CanRefresh = true;
			switch (Options.Scope)
			{
				case EScope.CurrentComponent:
					// This needs an active document that has a project item, otherwise it throws.
					LastProjectItemName = Globals.DteMain.ActiveDocument.ProjectItem.Name;
					LastProjectItemPath = GetProjectItemPath(Globals.DteMain.ActiveDocument.ProjectItem);
					LastProjectName = Globals.DteMain.ActiveDocument.ProjectItem.ContainingProject.Name;
					break;

				case EScope.AllOpenDesigners:
					Window wnd = null;
					// Every qualifying window overwrites wnd, so the last one in enumeration order
					// is kept. CanProcessProjectItem opens each candidate item in a view as a side
					// effect.
					foreach (Window w in Globals.DteMain.Windows)
					{
						// Get the designer ...
						System.ComponentModel.Design.IDesignerHost oDH = DesignerHelper.GetDesignerHost(w);
						// Test if open window is a designer
						if (w != null
						&& oDH != null
						&& CanProcessProjectItem(w.ProjectItem)
						)
						{
							wnd = w;
						}
					}
					// RETURN THIS LAST WINDOW THAT WAS OPEN - FROM WHERE IT'S SAVED
					if (wnd != null)
					{
						LastProjectItemName = wnd.ProjectItem.Name;
						LastProjectItemPath = GetProjectItemPath(wnd.ProjectItem);
						LastProjectName = wnd.ProjectItem.ContainingProject.Name;
					}
					// When no open window qualified, the Last* fields keep their earlier values.
					break;

				case EScope.CurrentProject:

                    Array arr = (Array)Globals.DteMain.ActiveSolutionProjects;
                    // Only the first selected project is recorded. With nothing selected,
                    // GetValue(0) throws.
                    Project project = (Project) arr.GetValue(0);

					LastProjectItemName = "";
					LastProjectItemPath = "";
					LastProjectName = project.Name;
					break;

				case EScope.EntireSolution:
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
                // The inner catch stops one failing window from ending the loop. The outer catch
                // covers a failure of the enumeration itself.
                foreach (Window w in Globals.DteMain.Windows)
                {
                    try
                    {
                        if (w.Type == vsWindowType.vsWindowTypeDocument)
                        {
                            // Information.TypeName gives "Nothing" for a null Object, so document
                            // windows without an object are closed too. The matching is a
                            // case-sensitive substring test.
                            string typeName = Microsoft.VisualBasic.Information.TypeName(w.Object);

                            // CLOSE ONLY IF IT IS A FORM/WEBFORM/CONTROL
                            if (
                                typeName.IndexOf("Designer") >= 0
                                || typeName.IndexOf("HTMLWindow") >= 0
                                || typeName.IndexOf("Nothing") >= 0
                            ) w.Close(vsSaveChanges.vsSaveChangesPrompt);
                        }
                    }
                    catch { }
                }
            }
            catch { }
        }

		/// <summary>
		/// Accepts only items in one of the three listed languages that are not a .designer. file,
		/// whose SubType is form or usercontrol in any case, and that open with a designer host.
		/// The item stays opened even when this returns false.
		/// </summary>
		static bool CanProcessProjectItem(ProjectItem projectItem)
		{
			if (projectItem == null) return false;

			if (projectItem.FileCodeModel == null) return false;

            switch (projectItem.FileCodeModel.Language)
            {
                case "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}":
                case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}":
                case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}":
                    break;
                default:
                    return false;
            }

            if (projectItem.Name.ToLower().IndexOf(".designer.") > 0) return false;

            Property oProp = null;
            foreach (Property p in projectItem.Properties)
			{
				if (p.Name.ToLower().Equals("subtype"))
				{
					oProp = p;
					break;
				}
			}
			//return false if this is not a winform or usercontrol
			if (oProp == null) return false;

            if (oProp.Value.ToString().ToLower() != "form" && oProp.Value.ToString().ToLower() != "usercontrol")
                return false;

			// Opens or activates the item's window in the view kind given by the GUID.
			Window window = projectItem.Open("{7651A702-06E5-11D1-8EBD-00A0C90F26EA}");

			if (window == null) return false;

			if (window.Document == null) return false;

			System.ComponentModel.Design.IDesignerHost desHost = DesignerHelper.GetDesignerHost(window);

			if (desHost == null) return false;

			return true;

		}

        // Returns the full path of the selected item
        // passed in as an argument.
        private static string GetProjectItemPath(ProjectItem piX)
        {
            // Builds the folder chain above the item, without the item's own name. For an item in
            // folder A then B the result is "A\B"; an item at the project root gives "".
            string fullPath = "";
            while (true)
            {
                ProjectItem piTemp = piX.Collection.Parent as ProjectItem;
                if (piTemp == null) break;
                
                if (fullPath.Length > 0)
                    fullPath = piTemp.Name + "\\" + fullPath;
                else
                    fullPath = piTemp.Name;

                piX = piTemp;
            }
            return fullPath;
        }


        //filename excluding extension, path
        //path is returned by GetProjectItemPath.
        private static ProjectItem GetProjectItemByNameAndPath(Project oProject, string SearchedName, string sPath)
        {
            //the item we try to find
            ProjectItem foundProjectItem = null;
            //collection reference to the items in the item
            ProjectItems temp = null;
            //the parentproject item
            ProjectItem parentProjectItem = null;

            // A null project ends up here and yields null.
            try
            {
                //the projectitems in the project
                temp = oProject.ProjectItems;
            }
            catch
            {
                return null;
            }
            // sPath must not be null. An empty path searches the project root. Otherwise each
            // backslash-separated segment is looked up as a child of the previous one, in the same
            // form that GetProjectItemPath produces.
            string[] sArray;
            int sCount;

            //if there is no path given by the callee, use the parentproject as root
            if (sPath.Length == 0)
            {
                //try to get the item in the ProjectItems projectitem collection
                try
                {
                    foundProjectItem = temp.Item(SearchedName);
                }
                catch { } //throws a COM exception if the file is not found.
            }

            else
            {
                //split the path by its separators
                //put the resulting array in an array of strings, the individual items are the foldernames
                //that we have to walk through one after another until we have found all the folders
                sArray = sPath.Split('\\');
                //loop through the items in the folder names array
                for (sCount = 0; sCount < sArray.GetLength(0); sCount++)
                {
                    //try to get the item in the current parent's collection, the parentproject for the first search
                    // in the next iteration the found item becomes the parent projectitem
                    try
                    {
                        parentProjectItem = temp.Item(sArray[sCount]);
                    }
                    catch
                    {
                        parentProjectItem = null;
                    }
                    //if the parent isn't found, stop searching
                    if (parentProjectItem == null)
                    {
                        // Setting temp to null marks the path as unresolved, so no final lookup is
                        // made.
                        temp = null;
                        break;

                    }

                    try
                    {
                        //the collection to search in the step after the next, the collection of the 
                        // parent becomes the collection to search in in the next iteration.
                        temp = parentProjectItem.ProjectItems;
                    }
                    catch
                    {
                        //For some reason, the item could not be retrieved.
                        return null;
                    }


                }

                if (temp != null)
                {
                    try
                    {
                        foundProjectItem = temp.Item(SearchedName);
                    }
                    catch { } //throws a COM exception if the file is not found.
                }

            }
            return foundProjectItem;
        }


        /// <summary>
        /// Searches depth-first over the solution. The name match is exact and case-sensitive, the
        /// first match wins, and null comes back when nothing matches.
        /// </summary>
        private static Project GetProjectByName(string SearchedProjectName)
        {
            Project foundProject = null;


            foreach (Project p in Globals.DteMain.Solution.Projects)
            {
                SearchProject_InProjects(p, SearchedProjectName, ref foundProject);
                if (foundProject != null) break;
            }
            //Returns null if not found, else a project
            return foundProject;
        }


        private static void SearchProject_InProjects(Project prjX, string SearchedName, ref Project FoundProject)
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
                catch { }
            }
        }

        private static void SearchProject_InProjectItems(ProjectItems piXs, string SearchedName, ref Project FoundProject)
        {
            if (FoundProject != null || piXs == null) return;

            foreach (ProjectItem piX in piXs)
            {
                // Items that carry a SubProject are searched as projects. Other items are entered
                // only if their Collection is this same collection.
                if (piX.SubProject != null)
                {
                    SearchProject_InProjects(piX.SubProject, SearchedName, ref FoundProject);
                    if (FoundProject != null) break;
                }
                else if (piX.Collection.Equals(piXs))
                {
                    //if there's atleast one subitem in the collection of the projectitem
                    if( piX.ProjectItems != null )
                    {
                        SearchProject_InProjectItems(piX.ProjectItems, SearchedName, ref FoundProject);
                        if (FoundProject != null) break;
                    }
                }
            }
        }

        /// <summary>
        /// Leaves CanRefresh as it is, unlike ClearRefreshData.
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

        public static Project GetRefreshData_Project()
        {
            return Utils.GetProjectByName(LastProjectName);
        }


        public static ProjectItem GetRefreshData_ProjectItem()
        {
            Project oProject = GetRefreshData_Project();
            // When no project matches, oProject is null and the lookup returns null.
            // LastProjectItemPath must be non-null at this point.
            return Utils.GetProjectItemByNameAndPath(oProject, Utils.LastProjectItemName, Utils.LastProjectItemPath);
        }

        /// <summary>
        /// Returns the short Visual Studio version ("7.0", "7.1", "8.0", "9.0") or an empty string
        /// </summary>
        internal static string GetVSVersion()
        {
            // The first match in this order wins. Any failure while reading Version gives "".
            try
            {
                if (Globals.DteMain.Version.IndexOf("7.0") >= 0)
                    return "7.0";
                else if (Globals.DteMain.Version.IndexOf("7.1") >= 0)
                    return "7.1";
                else if (Globals.DteMain.Version.IndexOf("8.0") >= 0)
                    return "8.0";
                else if (Globals.DteMain.Version.IndexOf("9.0") >= 0)
                    return "9.0";
                else
                    return "";
            }
            catch
            {
                return "";
            }
        }

	}
}
