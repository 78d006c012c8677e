/*
 * Finds calls to the Visual Basic runtime string functions (Left, Mid, Replace and similar) in VB
 * and C# code and records each one as a problem. The flag-taking constructor fills m_listMethods;
 * in replace-only mode only Replace and Replace$ are considered. For each usage, Search_VB and
 * Search_CSharp check the name, then the dotted qualifier in front of it. Unless that qualifier is
 * fully qualified, they also check the argument count and compare the qualifier with the shared
 * Utils.MsVBImportsString value. GetMsVBImportsString builds such an import string ("Microsoft",
 * "Microsoft.VisualBasic" or an alias) for a project item; this class never calls it itself.
 */
using System;
using System.Reflection;
using EnvDTE;
using AxCSCODEANALYZERLib;
using AxCSCODEANALYZERLib.ParameterType;
using AxCSCODEANALYZERLib.ConstructType;
using DAO360;

using Microsoft.VisualStudio.VCProjectEngine;
using EnvDTE90;
using VSLangProj;
using VSLangProj2;
using CSDEVENVLib;
using AxCSSUPPORTLib;
using AxSCANNERLib;
using AxCSSUPPORTLib.ParameterType;
using AxCSSUPPORTLib.ConstructType;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer {
	internal class OldVBMethodsEngine : IDisposable {

		#region Member Variables

		private ProblemCollection m_problems = null;

		/// <summary>
		/// When true, IsOldVBMethodCall accepts only Replace/Replace$, and results are filed as
		/// Optimization with report ID 1 instead of PotentialProblems with report ID 11.
		/// </summary>
		private bool m_onlyAnalyzeReplace;
		/// <summary>
		/// Maps each function name, without a "$" suffix, to the minimum number of arguments a call
		/// needs before it is reported.
		/// </summary>
		private Int32Dictionary m_listMethods;

		#endregion

		#region Properties

		public ProblemCollection Problems {

			get { return m_problems; }
		}

		#endregion

		#region Constructor

		public OldVBMethodsEngine() {

		}

		/// <summary>
		/// Populates m_listMethods immediately, because IsOldVBMethodCall and the
		/// IsValidReplaceCall methods both look names up in it.
		/// </summary>
		public OldVBMethodsEngine(bool AnalyzeReplaceOnly) {

			m_problems = new ProblemCollection();

			m_onlyAnalyzeReplace = AnalyzeReplaceOnly;
			m_listMethods = new Int32Dictionary();
			GetOldVBMethodList();
		}

		#endregion

		#region Old VB Method List

		/// <summary>
		/// The counts are minimum argument counts. For example, Replace needs 3, so a call with
		/// only 2 children in its argument list is skipped by IsValidReplaceCall_VB/_CSharp.
		/// </summary>
		private void GetOldVBMethodList() {

			m_listMethods.Add("Asc", 1);
			m_listMethods.Add("AscW", 1);
			m_listMethods.Add("Chr", 1);
			m_listMethods.Add("ChrW", 1);
			m_listMethods.Add("Filter", 2);
			m_listMethods.Add("Format", 1);
			m_listMethods.Add("FormatCurrency", 1);
			m_listMethods.Add("FormatDateTime", 1);
			m_listMethods.Add("FormatNumber", 1);
			m_listMethods.Add("FormatPercent", 1);
			m_listMethods.Add("GetChar", 2);
			m_listMethods.Add("InStr", 2);
			m_listMethods.Add("InStrRev", 2);
			m_listMethods.Add("Join", 1);
			m_listMethods.Add("LCase", 1);
			m_listMethods.Add("Left", 2);
			m_listMethods.Add("Len", 1);
			m_listMethods.Add("LSet", 2);
			m_listMethods.Add("LTrim", 1);
			m_listMethods.Add("Mid", 2);
			m_listMethods.Add("Replace", 3);
			m_listMethods.Add("Right", 2);
			m_listMethods.Add("RSet", 2);
			m_listMethods.Add("RTrim", 1);
			m_listMethods.Add("Space", 1);
			m_listMethods.Add("Split", 1);
			m_listMethods.Add("StrComp", 2);
			m_listMethods.Add("StrConv", 2);
			m_listMethods.Add("StrDup", 2);
			m_listMethods.Add("StrReverse", 1);
			m_listMethods.Add("Trim", 1);
			m_listMethods.Add("UCase", 1);
		}

		/// <summary>
		/// Outside replace-only mode, a single trailing "$" is dropped before the lookup, so
		/// "Left$" matches "Left" while "Left$$" becomes "Left$" and does not match.
		/// </summary>
		private bool IsOldVBMethodCall(string text) {

			if (m_onlyAnalyzeReplace) {
				if (text == "Replace")
					return true;

				if (text == "Replace$")
					return true;
				return false;
			}

			string sVal = text;
			if (sVal.EndsWith("$"))
				sVal = sVal.Substring(0, sVal.Length - 1);

			return m_listMethods.ContainsKey(sVal);
		}

		#endregion

		#region Imports

		/// <summary>
		/// Returns "Microsoft.VisualBasic" when the VB project imports it at project level.
		/// Otherwise it scans the file's own import lines and returns the namespace or alias found
		/// there. It returns an empty string for non-VB projects, for files without a code model,
		/// or when nothing relevant is imported.
		/// </summary>
		public string GetMsVBImportsString(ProjectItem piX) {

			string sImports = string.Empty;

			// get all the imports
			Project proj = piX.ContainingProject;
			VSProject vsprj = proj.Object as VSProject;
			if (vsprj == null) {
				return sImports;
			}

			if (vsprj.Imports != null) { 
				foreach (string sImport in vsprj.Imports)
				{
					if (sImport == "Microsoft.VisualBasic") {
						sImports = sImport;
						break;
					}
				}
			}

			if (sImports.Length == 0) {

				// get the program
				CodeElement codProgram;
				TextDocument txtProgram;
				int iStartLine;
				EditPoint editpoint;
				try {
					codProgram = piX.FileCodeModel.CodeElements.Item(1);
					txtProgram = codProgram.StartPoint.Parent;
					iStartLine = codProgram.StartPoint.Line;
					editpoint = txtProgram.StartPoint.CreateEditPoint();
				} catch {
					return "";
				}

				for (int i = 1; i < iStartLine; ++i) {
					// GetLines(i, i + 1) returns line i alone, which is then parsed as a possible
					// import.
					string sLine = editpoint.GetLines(i, i + 1).Trim();
					CodeImport codImport = new CodeImport(sLine);
					string sAlias = string.Empty;
					if (codImport.Alias != null && codImport.Alias.Length > 0) {
						sAlias = codImport.Alias;
					}

					// An import of plain "Microsoft" is remembered but the scan continues, because
					// a later Microsoft.VisualBasic import overrides it and ends the scan.
					if (codImport.Namespace == "Microsoft") {
						if (sAlias.Length == 0) {
							sImports = codImport.Namespace;
						} else {
							sImports = sAlias;
						}
						continue;
					}

					if (codImport.Namespace == "Microsoft.VisualBasic") {
						if (sAlias.Length == 0) {
							sImports = codImport.Namespace;
						} else {
							sImports = sAlias;
						}
						break;
					}
				}
			}

			return sImports;
		}

		/// <summary>
		/// With "Microsoft" imported, the qualifier must be "VisualBasic" or
		/// "Microsoft.VisualBasic". With "Microsoft.VisualBasic" imported, an empty qualifier is
		/// also accepted. Any other imports value, including empty, gives false.
		/// </summary>
		private bool TestImports_VB(CodeElement ceX, string qualifier) {

			string sImports = Utils.MsVBImportsString;
			if (sImports.Length > 0) {

				if (sImports == "Microsoft") {
					if (qualifier == "VisualBasic" || qualifier == "Microsoft.VisualBasic") {
						return true;
					}
				} else if (sImports == "Microsoft.VisualBasic") {
					if (qualifier.Length == 0 || qualifier == "VisualBasic" || qualifier == "Microsoft.VisualBasic") {
						return true;
					}
				}
			}

			return false;
		}

		#endregion

		#region Search Methods

		/// <summary>
		/// Each usage that survives the name, qualifier, argument and import checks is reported
		/// once at its own node. This happens only when the node has an enclosing Statement.
		/// </summary>
		public void Search_VB(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages) {

			foreach (UsageInfo usage in usages) {
				if (IsOldVBMethodCall(usage.Name)) {

					string sQual = string.Empty;
					if (HasIncorrectQualifier_VB(usage, ref sQual))
						continue;

					// A call qualified all the way to Microsoft.VisualBasic (including via
					// .Strings) needs no import, so it skips both the argument-count and import
					// tests.
					if (sQual != "Microsoft.VisualBasic") {
						if (!IsValidReplaceCall_VB(usage) || !(TestImports_VB(ceX, sQual)))
							continue;
					}

					int iNode2 = Grammar.GetDirectParent(usage.NodeIndex, VB_SymbolID.Statement);
					if (iNode2 != 0) {
						// Replace-only mode files results as speed optimizations with report ID 1 (VBSpecificReplaceUsage);
						// the full list as potential problems with ID 11 (VBSpecificFunctions).
						CategoryKind cat = (CategoryKind)(m_onlyAnalyzeReplace ? (int)CategoryKind.Optimization : (int)CategoryKind.PotentialProblems);
						int reportID = m_onlyAnalyzeReplace ? 1 : 11;
						string sData = usage.Name;
						LocalInfo localinfo = new LocalInfo(ceX, usage.NodeIndex, DeadCodeKind.None);
						Problem problem = new Problem(localinfo, cat, reportID, sData);
						m_problems.Add(problem);
					}
				}
			}
		}

		/// <summary>
		/// Returns false for an acceptable call. That is the case for an unqualified name
		/// (QualRefFirstTerm, qualifier left empty) or for one of the listed qualifier chains,
		/// which are stored normalized into qualifier. Every other shape returns true.
		/// </summary>
		private bool HasIncorrectQualifier_VB(UsageInfo usage, ref string qualifier) {

			int grandparent = Grammar.GetGrandParent(usage.NodeIndex);
			int symbolid = Grammar.GetNodeSymbolID(grandparent);
			if (symbolid == VB_SymbolID.QualRefFirstTerm) {
				return false;
			} else if (symbolid == VB_SymbolID.QualRefTerm) {

				// Rebuilds the qualifier by prepending each earlier sibling with a dot. For
				// example, siblings "Microsoft", "VisualBasic", "Strings" give
				// "Microsoft.VisualBasic.Strings", which is normalized to "Microsoft.VisualBasic".
				int iNode2 = Grammar.GetPrevSibling(grandparent);
				string sData = Grammar.GetValue(iNode2);
				while (iNode2 != 0) {
					iNode2 = Grammar.GetPrevSibling(iNode2);
					if (iNode2 != 0) {
						sData = Grammar.GetValue(iNode2) + "." + sData;
					}
				}

				switch (sData) {
					case "Microsoft.VisualBasic":
					case "VisualBasic":
						qualifier = sData;
						return false;

					case "Microsoft.VisualBasic.Strings":
						qualifier = "Microsoft.VisualBasic";
						return false;

					case "VisualBasic.Strings":
						qualifier = "VisualBasic";
						return false;

					case "Strings":
						qualifier = "";
						return false;
				}
			}

			return true;
		}

		/// <summary>
		/// Moves from the name's parent to its next sibling and down two first-children, expecting
		/// a PositionalArgumentList. If it is not one, for example because there are no
		/// parentheses, the call is rejected.
		/// </summary>
		private bool IsValidReplaceCall_VB(UsageInfo usage) {

			int iNode1 = Grammar.GetParent(usage.NodeIndex);
			int iNode2 = Grammar.GetNextSibling(iNode1);
			int iNode3 = Grammar.GetChild(iNode2);
			iNode3 = Grammar.GetChild(iNode3);
			if (Grammar.GetNodeSymbolID(iNode3) == VB_SymbolID.PositionalArgumentList) {

				string sName = usage.Name;
				if (sName.EndsWith("$"))
					sName = sName.Substring(0, sName.Length - 1);

				// The indexer is safe here because IsOldVBMethodCall has already confirmed that
				// the stripped name is a key in the list.
				int iValue = m_listMethods[sName];
				return (Grammar.GetNumChildren(iNode3) >= iValue);
			}

			return false;
		}

		/// <summary>
		/// Works like Search_VB, but C# always needs a "Strings" class qualifier, and the report
		/// mapping to ID 1 or 11 is the same.
		/// </summary>
		public void Search_CSharp(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages) {

			foreach (UsageInfo usage in usages) {
				if (IsOldVBMethodCall(usage.Name)) {

					string sQual = string.Empty;
					if (HasIncorrectQualifier_CSharp(usage, ref sQual))
						continue;

					// Only the full "Microsoft.VisualBasic.Strings" qualifier bypasses the
					// argument-count and import checks.
					if (sQual != "Microsoft.VisualBasic.Strings") {
						if (!IsValidReplaceCall_CSharp(usage) || !(TestImports_CSharp(ceX, sQual)))
							continue;
					}

					LocalInfo localinfo = new LocalInfo(ceX, usage.NodeIndex, DeadCodeKind.None);

					int iNode2 = Grammar.GetDirectParent(usage.NodeIndex, CSharp_SymbolID.Statement);
					if (iNode2 != 0) {
						CategoryKind cat = (CategoryKind)(m_onlyAnalyzeReplace ? (int)CategoryKind.Optimization : (int)CategoryKind.PotentialProblems);
						int reportID = m_onlyAnalyzeReplace ? 1 : 11;
						Problem problem = new Problem(localinfo, cat, reportID, usage.Name);
						m_problems.Add(problem);
					}
				}
			}
		}

		/// <summary>
		/// A C# qualifier always ends in "Strings". "Strings" alone needs Microsoft.VisualBasic
		/// imported, while "VisualBasic.Strings" needs at least Microsoft imported.
		/// </summary>
		private bool TestImports_CSharp(CodeElement ceX, string qualifier) {

			string sImports = Utils.MsVBImportsString;
			if (sImports.Length > 0) {

				if (sImports == "Microsoft") {
					if (qualifier == "VisualBasic.Strings" || qualifier == "Microsoft.VisualBasic.Strings") {
						return true;
					}
				} else if (sImports == "Microsoft.VisualBasic") {
					if (qualifier == "Strings" || qualifier == "VisualBasic.Strings" || qualifier == "Microsoft.VisualBasic.Strings") {
						return true;
					}
				}
			}

			return false;
		}

		/// <summary>
		/// Unlike the VB variant, a bare unqualified name is treated as incorrect, since it returns
		/// true. Only the three Strings qualifier chains are accepted, and they are stored
		/// unchanged.
		/// </summary>
		private bool HasIncorrectQualifier_CSharp(UsageInfo usage, ref string qualifier) {

			int grandparent = Grammar.GetGrandParent(usage.NodeIndex);
			int symbolid = Grammar.GetNodeSymbolID(grandparent);
			if (symbolid == CSharp_SymbolID.QualRefTerm) {
				int iNode2 = Grammar.GetPrevSibling(grandparent);
				string sData = Grammar.GetValue(iNode2);
				while (iNode2 != 0) {
					iNode2 = Grammar.GetPrevSibling(iNode2);
					if (iNode2 != 0) {
						sData = Grammar.GetValue(iNode2) + "." + sData;
					}
				}

				switch (sData) {
					case "Microsoft.VisualBasic.Strings":
					case "VisualBasic.Strings":
					case "Strings":
						qualifier = sData;
						return false;
				}
			}

			return true;
		}

		/// <summary>
		/// The C# argument list sits one level below the name's parent's next sibling, instead of
		/// two levels as in VB.
		/// </summary>
		private bool IsValidReplaceCall_CSharp(UsageInfo usage) {

			int iNode1 = Grammar.GetParent(usage.NodeIndex);
			int iNode2 = Grammar.GetNextSibling(iNode1);
			int iNode3 = Grammar.GetChild(iNode2);
			if (Grammar.GetNodeSymbolID(iNode3) == CSharp_SymbolID.ArgumentList) {

				string sName = usage.Name;
				if (sName.EndsWith("$"))
					sName = sName.Substring(0, sName.Length - 1);

				int iValue = m_listMethods[sName];
				return (Grammar.GetNumChildren(iNode3) >= iValue);
			}

			return false;
		}

		#endregion

		#region IDisposable Members

		/// <summary>
		/// Drops both references; neither Problems nor any search may be used afterwards.
		/// </summary>
		public void Dispose() {
			m_listMethods = null;
			m_problems = null;
		}

		#endregion
	}
}
