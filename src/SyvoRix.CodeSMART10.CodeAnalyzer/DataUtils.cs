/*
 * Captures where the user is working in the IDE and later finds the same project, file and member
 * again by name. SaveRefreshData reads the active document or the selected project, according to
 * Options.Scope, and stores names and paths in the static Last* fields. GetRefreshData_Member
 * calls GetRefreshData_ProjectItem, which calls GetRefreshData_Project, and each resolves one
 * level from those stored strings. DteMain must be set before SaveRefreshData runs, and
 * GetProjectByName walks the solution through Utils.DteMain, so that field must be set too.
 * ClearRefreshData and ShutdownStaticObjects reset the state.
 */
using System;
using System.Runtime.InteropServices;
using EnvDTE;
using EnvDTE80;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	static class DataUtils
	{
		/// <summary>
		/// Automation root read by SaveRefreshData and GetCurrentMethod; set to null by
		/// ShutdownStaticObjects.
		/// </summary>
		static public DTE2 DteMain;
		/// <summary>
		/// Location saved by SaveRefreshData; fields a scope does not use are set to empty strings,
		/// and all are null after ClearRefreshData. LastProjectItemPath holds backslash-joined
		/// folder names and LastMemberPath holds dot-joined containers, neither including the item
		/// or member itself.
		/// </summary>
		static public string LastProjectName;
		static public string LastProjectItemName;
		static public string LastProjectItemPath;
		static public string LastMemberName;
		static public string LastMemberPath;
		[DllImport("kernel32.dll", CharSet = CharSet.Ansi)]
		static extern void OutputDebugStringA(string s);

		/// <summary>
		/// Sends text to an attached debugger through the ANSI OutputDebugStringA export.
		/// </summary>
		static public void ODS(string text)
		{
			OutputDebugStringA(text);
		}
		/// <summary>
		/// Fills the Last* fields for the current Options.Scope; narrower scopes keep more levels
		/// and set the rest to empty. A scope value not listed here leaves the fields unchanged.
		/// </summary>
		static public void SaveRefreshData()
		{
			Project prj = null;
			switch (Options.Scope)
			{
			case OperationScope.scopeMethod:
				// GetCurrentMethod returns null when the caret is not inside a function, and then
				// there is nothing to refresh.
				CodeElement ce = GetCurrentMethod();
				if (ce == null)
				{
					ClearRefreshData();
					break;
				}
				LastMemberName = ce.Name;
				LastMemberPath = GetMemberPath(ce);
				LastProjectItemName = ce.ProjectItem.Name;
				LastProjectItemPath = GetProjectItemPath(ce.ProjectItem);
				LastProjectName = ce.ProjectItem.ContainingProject.Name;
				break;
			case OperationScope.scopeDocument:
				ProjectItem pi = DteMain.ActiveDocument.ProjectItem;
				LastMemberName = "";
				LastMemberPath = "";
				LastProjectItemName = pi.Name;
				LastProjectItemPath = GetProjectItemPath(pi);
				LastProjectName = pi.ContainingProject.Name;
				break;
			case OperationScope.scopeProject:
				// An active document outside a project, or no document at all, throws or yields
				// null, and the first selected project in Solution Explorer is used instead.
				try
				{
					prj = DteMain.ActiveDocument.ProjectItem.ContainingProject;
				}
				catch
				{
				}
				if (prj == null)
				{
					// With no project selected there is nothing to refresh.
					if (((object[])DteMain.ActiveSolutionProjects).Length == 0)
					{
						ClearRefreshData();
						break;
					}
					prj = (Project)((object[])DteMain.ActiveSolutionProjects).GetValue(0);
				}
				LastMemberName = "";
				LastMemberPath = "";
				LastProjectItemName = "";
				LastProjectItemPath = "";
				LastProjectName = prj.Name;
				break;
			case OperationScope.scopeSolutionFolder:
				// Takes the first node selected in Solution Explorer.
				prj = (Project)((object[])DteMain.ActiveSolutionProjects).GetValue(0);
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
			}
		}

		/// <summary>
		/// Walks up through parent project items until the collection's parent is not a
		/// ProjectItem, and joins their names outermost first with backslashes; the item's own name
		/// is not included. Example: Form1.cs inside folder A\B gives "A\B", and a file at the
		/// project root gives an empty string.
		/// </summary>
		static private string GetProjectItemPath(ProjectItem piX)
		{
			string sCurPath = "";

			for (;;)
			{
				ProjectItem piParent = piX.Collection.Parent as ProjectItem;
				if (piParent == null)
				{
					break;
				}
				else
				{
					if (sCurPath.Length > 0)
					{
						sCurPath = piParent.Name + "\\" + sCurPath;
					}
					else
					{
						sCurPath = piParent.Name;
					}
					piX = piParent;
				}
			}
			return sCurPath;
		}

		/// <summary>
		/// Returns the function that contains the caret in the active text document; any failure,
		/// such as no active document or a caret outside a function, gives null.
		/// </summary>
		static public CodeElement GetCurrentMethod()
		{
			try
			{
				return ((TextDocument)DteMain.ActiveDocument.Object("TextDocument")).Selection.ActivePoint.CreateEditPoint().get_CodeElement(vsCMElement.vsCMElementFunction);
			}
			catch
			{
				return null;
			}
		}
		/// <summary>
		/// Resolves a path from GetMemberPath one segment at a time, stepping into namespace or
		/// type members, then looks up MemberName in the last collection. Example: path "Ns.Cls"
		/// with name "Foo" finds Ns among the file's top elements, Cls among its members, then Foo.
		/// An empty path or a segment not found returns null.
		/// </summary>
		static private CodeElement GetMemberByNameAndPath(ProjectItem piX, string MemberName, string Path)
		{
			if (Path.Length == 0)
			{
				return null;
			}
			CodeElements ces = piX.FileCodeModel.CodeElements;
			CodeElement ce = null;

			string[] sPath = Path.Split(new string[] { "." }, StringSplitOptions.RemoveEmptyEntries);
			for (int index = 0; index < sPath.GetLength(0); index++)
			{
				try
				{
					ce = ces.Item(sPath[index]);
				}
				catch
				{
					ce = null;
				}
				if (ce == null)
				{
					ces = null;
					break;
				}
				else if (ce.Kind == vsCMElement.vsCMElementNamespace)
				{
					ces = ((CodeNamespace)ce).Members;
				}
				else if (ce.IsCodeType)
				{
					ces = ((CodeType)ce).Members;
				}
			}
			if (ces != null)
			{
				try
				{
					ce = ces.Item(MemberName);
				}
				catch
				{
					ce = null;
				}
			}
			else
			{
				ce = null;
			}
			return ce;
		}
		/// <summary>
		/// Starts at the project's top-level items; an empty path searches there directly,
		/// otherwise each backslash-separated folder is entered in turn before SearchedName is
		/// looked up. Any lookup that throws or fails gives null.
		/// </summary>
		static private ProjectItem GetProjectItemByNameAndPath(Project oProject, string SearchedName, string sPath)
		{
			ProjectItem FoundProjectItem = null;
			ProjectItems lstProjectItems = null;
			ProjectItem piCurrent = null;

			try
			{
				lstProjectItems = oProject.ProjectItems;
			}
			catch
			{
				return null;
			}
			if (sPath.Length == 0)
			{
				try
				{
					FoundProjectItem = lstProjectItems.Item(SearchedName);
				}
				catch
				{
				}
			}
			else
			{
				string[] sPaths = sPath.Split(new string[] { "\\" }, StringSplitOptions.RemoveEmptyEntries);
				for (int index = 0; index < sPaths.GetLength(0); index++)
				{
					try
					{
						piCurrent = lstProjectItems.Item(sPaths[index]);
					}
					catch
					{
						piCurrent = null;
					}
					if (piCurrent == null)
					{
						lstProjectItems = null;
						break;
					}
					try
					{
						lstProjectItems = piCurrent.ProjectItems;
					}
					catch
					{
						return null;
					}
				}
				if (lstProjectItems != null)
				{
					try
					{
						FoundProjectItem = lstProjectItems.Item(SearchedName);
					}
					catch
					{
					}
				}
			}
			return FoundProjectItem;
		}
		/// <summary>
		/// Example: full name "App.Ns.Cls.Foo" in project "App" becomes "Ns.Cls.Foo" and then
		/// "Ns.Cls", the containers without the member, which GetMemberByNameAndPath later walks.
		/// </summary>
		static private string GetMemberPath(CodeElement ceX)
		{
			string slMemberPath = ceX.FullName;
			string slProjectName = ceX.ProjectItem.ContainingProject.Name;

			// Strips the project name plus one separator character from the front of the full
			// name, then cuts the tail at the last dot.
			slMemberPath = slMemberPath.Substring(slProjectName.Length + 1);
			slMemberPath = slMemberPath.Substring(0, slMemberPath.LastIndexOf("."));
			return slMemberPath;
		}
		/// <summary>
		/// Searches each solution project depth-first and stops at the first one whose name matches
		/// exactly; null when none does.
		/// </summary>
		static private Project GetProjectByName(string SearchedProjectName)
		{
			Project FoundProject = null;

			foreach (Project prj in Utils.DteMain.Solution.Projects)
			{
				SearchProject_InProjects(prj, SearchedProjectName, ref FoundProject);
				if (FoundProject != null)
				{
					break;
				}
			}
			return FoundProject;
		}
		/// <summary>
		/// Does nothing once FoundProject is set, so later sibling calls return at once. Failures
		/// while reading the project's items are ignored and leave FoundProject as it was.
		/// </summary>
		static private void SearchProject_InProjects(Project prjX, string SearchedName, ref Project FoundProject)
		{
			if (FoundProject == null)
			{
				// Solution folders are matched by name only in solution-folder scope, which saves the
				// folder's name; their items are still searched for nested projects.
				if ((prjX.Kind != "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" || Options.Scope == OperationScope.scopeSolutionFolder) && prjX.Name.Equals(SearchedName) == true)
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
		/// An item that hosts a subproject is searched as a project and its own items are skipped.
		/// Other items are entered only when their Collection equals the one being enumerated, and
		/// the loop returns as soon as a match is set.
		/// </summary>
		static private void SearchProject_InProjectItems(ProjectItems piXs, string SearchedName, ref Project FoundProject)
		{
			if (FoundProject != null || piXs == null)
			{
				return;
			}
			foreach (ProjectItem pi in piXs)
			{
				if (pi.SubProject != null)
				{
					SearchProject_InProjects(pi.SubProject, SearchedName, ref FoundProject);
					if (FoundProject != null)
					{
						return;
					}
					else
					{
						continue;
					}
				}
				if (pi.Collection.Equals(piXs) && pi.ProjectItems != null)
				{
					SearchProject_InProjectItems(pi.ProjectItems, SearchedName, ref FoundProject);
					if (FoundProject != null)
					{
						return;
					}
				}
			}
		}
		/// <summary>
		/// Drops the automation reference as well as every saved location.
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
		/// Sets every saved location to null but keeps DteMain.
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
			return GetProjectByName(LastProjectName);
		}
		static public ProjectItem GetRefreshData_ProjectItem()
		{
			return GetProjectItemByNameAndPath(GetRefreshData_Project(), LastProjectItemName, LastProjectItemPath);
		}
		/// <summary>
		/// Resolves project, then file, then member from the saved fields; when the file is not
		/// found the result is null with no member lookup.
		/// </summary>
		static public CodeElement GetRefreshData_Member()
		{
			ProjectItem pi = GetRefreshData_ProjectItem();
			return pi == null ? null : GetMemberByNameAndPath(pi, LastMemberName, LastMemberPath);
		}
	}
}
