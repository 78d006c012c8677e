/*
 * Shared helpers for code analysis over the IDE's code model: they detect a file's language, build
 * text signatures and keys that identify reported problems, recognise special methods such as
 * InitializeComponent, the XAML Connect method, DllImport declarations and Main, and collect
 * handler names from an ASP.NET markup file for its code-behind file. Static state is shared
 * across calls: Language must be set before IsXamlConnectMethod can match, and
 * GetAspxEventImplementations stores its result in AspxEventImplementations. Problem records the
 * name, kind, position and reportability of one finding, taken from an IElement when it is built.
 */
#pragma warning disable 0168

using System;
using System.Collections.Generic;
using System.Text;
using DAO;
using EnvDTE;
using EnvDTE80;
using Microsoft.VisualBasic;


namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	static class Utils
	{
		static public DTE2 DteMain;
		static public DAO.Database DBTeam;
		static public List<string> ProcessedPartialClasses;
		/// <summary>
		/// Names collected by GetMethodCalls from the markup file; replaced only when that file's
		/// text can be read, so an earlier list otherwise stays.
		/// </summary>
		static public List<string> AspxEventImplementations;
		static private bool m_bIsAspxCodeBehindFile = false;
		/// <summary>
		/// Language GUID string compared by IsXamlConnectMethod; empty until the Language setter
		/// runs.
		/// </summary>
		static private string m_sLang = "";
		static private string m_MsVBImportsString = "";

		/// <summary>
		/// Prefers the language reported by the file's code model. When that throws or is empty and
		/// the item belongs to a web site project, a .vb or .cs extension picks one of two GUIDs;
		/// any other name gives an empty string.
		/// </summary>
		static public string GetProjectItemLanguage(ProjectItem piX)
		{
			string sLang = string.Empty;
			try
			{
				sLang = piX.FileCodeModel.Language;
			}
			catch
			{
			}
			if (sLang.Length > 0)
			{
				return sLang;
			}
			else if (piX.Object is VsWebSite.VSWebProjectItem)
			{
				string sName = piX.Name.ToLower();
				if (sName.EndsWith(".vb"))
				{
					sLang = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}";
				}
				else if (sName.EndsWith(".cs"))
				{
					sLang = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}";
				}
				else
				{
					sLang = string.Empty;
				}
			}
			return sLang;
		}
		static public string GetKey(IProblem problem)
		{
			return GetSignature(problem.CodeElement) + "::" + problem.Kind.ToString() + "::" + problem.Line.ToString() + "::" + problem.Col.ToString();
		}
		/// <summary>
		/// Return type, name, then each parameter type followed by a space, all as full names; any
		/// failure while reading them gives an empty string.
		/// </summary>
		static public string GetSignature(CodeFunction cfX)
		{
			try
			{
				StringBuilder sbSig = new StringBuilder();
				foreach (CodeParameter2 p in cfX.Parameters)
				{
					sbSig.Append(p.Type.AsFullName + " ");
				}
				return cfX.Type.AsFullName + " " + cfX.Name + " " + sbSig.ToString();
			}
			catch
			{
				return "";
			}
		}
		/// <summary>
		/// Functions get a full signature so overloads differ; other elements use their plain name.
		/// </summary>
		static public string GetSignature(CodeElement ceX)
		{
			if (ceX.Kind == vsCMElement.vsCMElementFunction)
			{
				return GetSignature(ceX as CodeFunction);
			}
			else
			{
				return ceX.Name;
			}
		}
		static public bool IsInitializeComponentMethod(CodeElement ceX)
		{
			try
			{
				if (ceX.Name.Equals("InitializeComponent") == true) return true;
			}
			catch
			{
			}
			return false;
		}
		/// <summary>
		/// Matches the Connect method under the C# or VB GUID that GetProjectItemLanguage assigns
		/// to .cs or .vb names; the expected name differs per language, and any other Language
		/// value never matches.
		/// </summary>
		static public bool IsXamlConnectMethod(CodeElement ceX)
		{
			try
			{
				if (m_sLang == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" && ceX.Name.Equals("System.Windows.Markup.IComponentConnector.Connect") == true) return true;
				if (m_sLang == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" && ceX.Name.Equals("System_Windows_Markup_IComponentConnector_Connect") == true) return true;
			}
			catch
			{
			}
			return false;
		}
		/// <summary>
		/// A function carrying DllImportAttribute counts as an API declaration; an element that is
		/// not a function fails the cast and gives false.
		/// </summary>
		static public bool IsAPIFunction(CodeElement ceX)
		{
			try
			{
				return HasAttribute((CodeFunction)ceX, "System.Runtime.InteropServices.DllImportAttribute");
			}
			catch
			{
			}
			return false;
		}
		static public bool HasAttribute(CodeFunction cfX, string name)
		{
			return HasAttribute(cfX.Attributes, name);
		}
		static public bool HasAttribute(CodeType typeX, string name)
		{
			return HasAttribute(typeX.Attributes, name);
		}
		/// <summary>
		/// Compares each attribute's full name case-insensitively and stops at the first match; an
		/// empty collection gives false.
		/// </summary>
		static bool HasAttribute(CodeElements attributes, string name)
		{
			bool bFound = false;
			foreach (CodeElement ca in attributes)
			{
				if (string.Compare(ca.FullName, name, true) == 0)
				{
					bFound = true;
					break;
				}
			}
			return bFound;
		}
		static public string Language
		{
			get { return m_sLang; }
			set { m_sLang = value; }
		}
		/// <summary>
		/// Climbs from iNode through Grammar.GetParent until it meets iAParent (true) or reaches
		/// node 0 (false). A node counts as a child of itself, and iAParent 0 is matched by every
		/// chain that ends at 0.
		/// </summary>
		static public bool IsChildOf(int iNode, int iAParent)
		{
			int iCurNode = iNode;
			for (; ; )
			{
				if (iCurNode == iAParent)
				{
					return true;
				}
				else if (iCurNode == 0)
				{
					return false;
				}
				iCurNode = Grammar.GetParent(iCurNode);
			}
		}
		/// <summary>
		/// Requires both the name Main and an STAThread attribute, so a Main without that attribute
		/// is not matched.
		/// </summary>
		static internal bool IsCSharpMain(CodeElement ceX)
		{
			return ceX.Name == "Main" && HasAttribute(((CodeFunction)ceX).Attributes, "System.STAThreadAttribute");
		}
		static internal string MsVBImportsString
		{
			get { return m_MsVBImportsString; }
			set { m_MsVBImportsString = value; }
		}
		/// <summary>
		/// Valid means a non-empty name and a start line above 0; any property read that throws
		/// gives false.
		/// </summary>
		static internal bool IsCodeElementValid(CodeElement ceX)
		{
			try
			{
				if (ceX.Name.Length > 0)
				{
					return ceX.StartPoint.Line > 0;
				}
				else
				{
					return false;
				}
			}
			catch
			{
				return false;
			}
		}
		/// <summary>
		/// Looks only at the first top-level namespace or class; for a namespace, its member at
		/// index 1 is taken as the class. The file counts as generated when that class carries
		/// GeneratedCodeAttribute in one of the three spellings compared; no class found, or any
		/// exception, gives false.
		/// </summary>
		static internal bool IsGeneratedByATool(ProjectItem piX)
		{
			try
			{
				CodeClass clsX = null;
				foreach (CodeElement ce in piX.FileCodeModel.CodeElements)
				{
					if (ce.Kind == vsCMElement.vsCMElementNamespace)
					{
						CodeNamespace ns = ce as CodeNamespace;
						if (ns == null)
						{
							break;
						}
						else
						{
							clsX = ns.Members.Item(1) as CodeClass;
							break;
						}
					}
					else if (ce.Kind == vsCMElement.vsCMElementClass)
					{
						clsX = ce as CodeClass;
						break;
					}
				}
				if (clsX != null)
				{
					bool bIsGenerated = false;
					foreach (CodeElement cele in clsX.Attributes)
					{
						if (cele.Name == "Global.System.CodeDom.Compiler.GeneratedCodeAttribute" ||
							cele.Name == "global::System.CodeDom.Compiler.GeneratedCodeAttribute" ||
							cele.Name == "System.CodeDom.Compiler.GeneratedCodeAttribute")
						{
							bIsGenerated = true;
							break;
						}
					}
					return bIsGenerated;
				}
			}
			catch
			{
			}
			return false;
		}
		static public bool IsAspxCodeBehindFile
		{
			get { return m_bIsAspxCodeBehindFile; }
			set { m_bIsAspxCodeBehindFile = value; }
		}
		/// <summary>
		/// Runs only for code-behind names of .aspx, .master and .ascx files, compared in lower
		/// case; the markup file is located by GetPiParent and read as text.
		/// </summary>
		static internal void GetAspxEventImplementations(ProjectItem piX)
		{
			string sFileName = piX.Name.ToLower();
			if (sFileName.EndsWith(".aspx.vb") ||
					 sFileName.EndsWith(".aspx.cs") ||
					 sFileName.EndsWith(".master.vb") ||
					 sFileName.EndsWith(".master.cs") ||
					 sFileName.EndsWith(".ascx.vb") ||
					 sFileName.EndsWith(".ascx.cs")
				   )
			{
				ProjectItem pi = GetPiParent(piX);
				if (pi != null)
				{
					TextDocument td = GetTextDocument(pi);
					if (td != null)
					{
						AspxEventImplementations = GetMethodCalls(td);
					}
				}
			}
		}
		/// <summary>
		/// Repeats FindPattern from epIni and adds one name per match. Each match text loses its
		/// last character and everything up to its first double quote, so a text a="b" becomes b.
		/// The loop moves on only while the match end lies after its start, which stops it on an
		/// empty match; a failed search or any exception ends it with the names found so far.
		/// </summary>
		static private List<string> GetMethodCalls(TextDocument tdX)
		{
			List<string> slList = new List<string>();
			bool bCont = true;
			bool bFound = false;
			EditPoint epIni = null;
			EditPoint epEnd = null;
			TextRanges tr = null;
			int iFlags = 520;
			string sSearch = @"<on:w>=:q";
			string sMethod = "";

			try
			{
				epIni = tdX.StartPoint.CreateEditPoint();
				do
				{
					try
					{
						bFound = epIni.FindPattern(sSearch, iFlags, ref epEnd, ref tr);
					}
					catch
					{
					}
					if (bFound == false)
					{
						break;
					}
					try
					{
						sMethod = epIni.GetText(epEnd);
						sMethod = sMethod.Substring(0, sMethod.Length - 1);
						sMethod = sMethod.Substring(sMethod.IndexOf(Strings.Chr(34)) + 1);
						slList.Add(sMethod);
					}
					catch
					{
					}
					bCont = false;
					try
					{
						if (epEnd.Line > epIni.Line)
						{
							bCont = true;
						}
						else if (epEnd.Line == epIni.Line && epEnd.LineCharOffset > epIni.LineCharOffset)
						{
							bCont = true;
						}
						if (bCont == true)
						{
							epIni.MoveToPoint(epEnd);
						}
					}
					catch
					{
						bCont = false;
					}
				} while (bCont && bFound);
			}
			catch
			{
			}
			return slList;
		}
		/// <summary>
		/// When the item is already open in the view given by the GUID, its document's TextDocument
		/// is used, or else that of the first document window whose item name matches. Otherwise
		/// the item is opened in that view, with the new window's document as fallback. Any
		/// exception gives null.
		/// </summary>
		static private TextDocument GetTextDocument(ProjectItem piParent)
		{
			TextDocument td = null;
			try
			{
				if (piParent.get_IsOpen("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}") == true)
				{
					td = piParent.Document.Object("TextDocument") as TextDocument;
					if (td == null)
					{
						foreach (Window w in DteMain.Windows)
						{
							if (w.Type == vsWindowType.vsWindowTypeDocument && w.ProjectItem.Name == piParent.Name)
							{
								td = w.Document.Object("TextDocument") as TextDocument;
								break;
							}
						}
					}
				}
				else
				{
					Window w = piParent.Open("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}");
					try
					{
						td = piParent.Document.Object("TextDocument") as TextDocument;
					}
					catch
					{
					}
					if (td == null && w != null)
					{
						td = w.Document.Object("TextDocument") as TextDocument;
					}
				}
			}
			catch
			{
			}
			return td;
		}
		/// <summary>
		/// First tries the item that owns this one, accepted only when its Kind equals the GUID
		/// checked here. Otherwise drops the last three characters of the lower-cased name and
		/// looks for a sibling with that name, so "Default.aspx.cs" finds "Default.aspx" regardless
		/// of case. Null when neither matches.
		/// </summary>
		static private ProjectItem GetPiParent(ProjectItem piX)
		{
			ProjectItem piParent = null;
			ProjectItem piGrandParent = null;
			try
			{
				piGrandParent = piX.Collection.Parent as ProjectItem;
				if (piGrandParent != null && piGrandParent.Kind.Equals("{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}"))
				{
					piParent = piGrandParent;
				}
			}
			catch
			{
			}
			if (piParent == null)
			{
				string sName = piX.Name.ToLower();
				sName = sName.Substring(0, sName.Length - 3);
				try
				{
					foreach (ProjectItem pi in piX.Collection)
					{
						if (pi.Name.ToLower().Equals(sName))
						{
							piParent = pi;
							break;
						}
					}
				}
				catch
				{
				}
			}
			return piParent;
		}
	}
	/// <summary>
	/// One finding whose name, kind and position are read from an IElement once, at construction.
	/// </summary>
	class Problem : IProblem
	{
		CategoryKind m_category;
		CodeElement m_codElement;
		string m_name;
		int m_kind;
		int m_line;
		int m_col;
		int m_endline;
		int m_endcol;
		bool m_canReport;
		string m_additionalInfo;

		public Problem(IElement element, CategoryKind category)
		{
			m_category = category;
			m_kind = Convert.ToInt32(element.Kind);
			m_codElement = element.CodElement;
			m_name = element.Name;
			m_line = element.Line;
			m_col = element.Col;
			m_endline = element.EndLine;
			m_endcol = element.EndCol;
			// A dead-code finding can be reported only when the element is not used; every other
			// category is always reportable.
			m_canReport = category == CategoryKind.DeadCode ? !element.IsUsed : true;
			m_additionalInfo = string.Empty;
		}
		/// <summary>
		/// Takes the kind explicitly instead of from element.Kind; AdditionalInfo stays empty.
		/// </summary>
		public Problem(IElement element, CategoryKind category, int kind)
		{
			m_category = category;
			m_kind = kind;
			m_codElement = element.CodElement;
			m_name = element.Name;
			m_line = element.Line;
			m_col = element.Col;
			m_endline = element.EndLine;
			m_endcol = element.EndCol;
			m_canReport = category == CategoryKind.DeadCode ? !element.IsUsed : true;
			m_additionalInfo = string.Empty;
		}
		/// <summary>
		/// Enum kinds are stored as their integer value.
		/// </summary>
		public Problem(IElement element, CategoryKind category, Enum kind) : this(element, category, Convert.ToInt32(kind))
		{
		}
		public Problem(IElement element, CategoryKind category, Enum kind, string info) : this(element, category, Convert.ToInt32(kind), info)
		{
		}
		public Problem(IElement element, CategoryKind category, int kind, string info)
		{
			m_category = category;
			m_kind = kind;
			m_codElement = element.CodElement;
			m_name = element.Name;
			m_line = element.Line;
			m_col = element.Col;
			m_endline = element.EndLine;
			m_endcol = element.EndCol;
			m_canReport = category == CategoryKind.DeadCode ? !element.IsUsed : true;
			m_additionalInfo = info;
		}
		public CategoryKind Category
		{
			get { return m_category; }
			set { m_category = value; }
		}
		public int Kind
		{
			get { return m_kind; }
			set { m_kind = value; }
		}
		public CodeElement CodeElement
		{
			get { return m_codElement; }
			set { m_codElement = value; }
		}
		public string Name
		{
			get { return m_name; }
			set { m_name = value; }
		}
		public int Line
		{
			get { return m_line; }
			set { m_line = value; }
		}
		public int Col
		{
			get { return m_col; }
			set { m_col = value; }
		}
		public int EndLine
		{
			get { return m_endline; }
			set { m_endline = value; }
		}
		public int EndCol
		{
			get { return m_endcol; }
			set { m_endcol = value; }
		}
		public bool CanBeReported
		{
			get { return m_canReport; }
			set { m_canReport = value; }
		}
		public string AdditionalInfo
		{
			get { return m_additionalInfo; }
			set { m_additionalInfo = value; }
		}
	}
}
