/*
 * Finds calls to the legacy Visual Basic string functions listed in m_listMethods, with or without
 * a trailing "$", and records each accepted call as a Problem. A usage is kept only if its name
 * matches and its qualifier is one of the accepted forms. Unless it is fully qualified, it must
 * also pass the argument-count and import checks, and it must lie inside a statement. Constructed
 * with AnalyzeReplaceOnly true, the engine considers only Replace and files findings as
 * Optimization with sequence 1; otherwise every listed name is considered and filed as
 * PotentialProblems with sequence 11. The import checks read Utils.MsVBImportsString and compare
 * it with the values GetMsVBImportsString can return.
 */
using System;
using System.Collections.Generic;
using EnvDTE;
using VSLangProj;
using EnvDTE80;


namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	internal class OldVBMethodsEngine : IDisposable
	{
		List<Problem> m_problems;
		public List<Problem> Problems { get { return m_problems; } }


		bool m_onlyAnalyzeReplace;
		Dictionary<string, int> m_listMethods;


		/// <summary>
		/// Leaves m_problems and m_listMethods null, so Problems returns null.
		/// </summary>
		public OldVBMethodsEngine()
		{
		}

		public OldVBMethodsEngine(bool AnalyzeReplaceOnly)
		{
			m_problems = new List<Problem>();
			m_onlyAnalyzeReplace = AnalyzeReplaceOnly;
			m_listMethods = new Dictionary<string, int>();
			GetOldVBMethodList();
		}

		void GetOldVBMethodList()
		{
			// add method name and number of required arguments into the dictionary
			m_listMethods.Add("Asc", 1);
			// Each value is the minimum argument count that IsValidReplaceCall_VB and
			// IsValidReplaceCall_CSharp require: Mid needs 2, so "Mid(s)" is not reported unless
			// it is fully qualified. Dictionary.Add throws on a repeated name.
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

		bool IsOldVBMethodCall(string text)
		{
			// In Replace-only mode the dictionary is not consulted; only "Replace" and "Replace$"
			// match.
			if (m_onlyAnalyzeReplace)
			{
				if (text == "Replace")
				{
					return true;
				}
				if (text == "Replace$")
				{
					return true;
				}
				return false;
			}

			string name = text;
			// Strips one trailing type character, so "Left$" looks up "Left"; the lookup is
			// case-sensitive.
			if (name.EndsWith("$"))
			{
				name = name.Substring(0, name.Length - 1);
			}
			return m_listMethods.ContainsKey(name);
		}

		public string GetMsVBImportsString(ProjectItem piX)
		{
			string sMsVBImports = string.Empty;
			VSProject prjX = piX.ContainingProject.Object as VSProject;
			if (prjX == null)
			{
				return sMsVBImports;
			}
			// check if the configuration uses global imports
			if (prjX.Imports != null)
			{
				// A project-level import of exactly "Microsoft.VisualBasic" wins, and the file's
				// own imports are then not examined.
				foreach (string imp in prjX.Imports)
				{
					if (imp == "Microsoft.VisualBasic")
					{
						sMsVBImports = imp;
						break;
					}
				}
			}
			// check use file-based imports
			if (sMsVBImports.Length == 0)
			{
				foreach (CodeElement ceX in piX.FileCodeModel.CodeElements)
				{
					if (ceX.Kind == vsCMElement.vsCMElementImportStmt)
					{
						CodeImport ciX = ceX as CodeImport;
						string sAlias = string.Empty;
						if (ciX.Alias != null && ciX.Alias.Length > 0)
						{
							sAlias = ciX.Alias;
						}
						// An import of "Microsoft" records the namespace or its alias, but
						// scanning continues, so a later Microsoft.VisualBasic import replaces it;
						// that import stops the scan. For "Imports VB = Microsoft.VisualBasic" the
						// result is "VB".
						if (ciX.Namespace == "Microsoft")
						{
							if (sAlias.Length == 0)
							{
								sMsVBImports = ciX.Namespace;
							}
							else
							{
								sMsVBImports = sAlias;
							}
						}
						else if (ciX.Namespace == "Microsoft.VisualBasic")
						{
							if (sAlias.Length == 0)
							{
								sMsVBImports = ciX.Namespace;
								break;
							}
							sMsVBImports = sAlias;
							break;
						}
					}
				}
			}
			return sMsVBImports;
		}

		public void Search_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
		{
			foreach (UsageInfo usage in usages)
			{
				if (! IsOldVBMethodCall(usage.Name))
				{
					continue;
				}
				string qualifier = string.Empty;
				// HasIncorrectQualifier_VB returns true to reject a usage; otherwise it sets
				// qualifier to the normalized namespace prefix.
				if (HasIncorrectQualifier_VB(usage, out qualifier))
				{
					continue;
				}
				// A qualifier of "Microsoft.VisualBasic" identifies the function unambiguously, so
				// argument count and imports are checked only for shorter or missing qualifiers.
				if (qualifier != "Microsoft.VisualBasic")
				{
					if (! (IsValidReplaceCall_VB(usage) && TestImports_VB(ceX, qualifier)))
					{
						continue;
					}
				}

				// Usages with no enclosing Statement node are not reported.
				if (Grammar.GetDirectParent(usage.NodeIndex, VB_SymbolID.Statement) == 0)
				{
					continue;
				}

				CategoryKind kind = m_onlyAnalyzeReplace ? CategoryKind.Optimization : CategoryKind.PotentialProblems;
				int sequence = m_onlyAnalyzeReplace ? 1 : 11;
				string info = usage.Name;

				Problem problem = new Problem(new LocalInfo(ceX, usage.NodeIndex, DeadCodeKind.None), kind, sequence, info);
				m_problems.Add(problem);
			}
		}

		bool TestImports_VB(CodeElement ceX, string qualifier)
		{
			// A Microsoft import needs the VisualBasic part written out, while a
			// Microsoft.VisualBasic import also accepts the bare name; an alias or an empty import
			// string returns false.
			string sMsVBImports = Utils.MsVBImportsString;
			if (sMsVBImports.Length > 0)
			{
				if (sMsVBImports == "Microsoft")
				{
					if (qualifier == "VisualBasic" || qualifier == "Microsoft.VisualBasic")
					{
						return true;
					}
				}
				else if (sMsVBImports == "Microsoft.VisualBasic")
				{
					if (qualifier.Length == 0 || qualifier == "VisualBasic" || qualifier == "Microsoft.VisualBasic")
					{
						return true;
					}
				}
			}
			return false;
		}

		bool HasIncorrectQualifier_VB(UsageInfo usage, out string qualifier)
		{
			// The grandparent shows whether the name is the first term of a qualified reference or
			// a later one. A first term is an unqualified call, accepted with an empty qualifier;
			// for a later term, the preceding terms form the qualifier.
			int iQualRefTerm = Grammar.GetGrandParent(usage.NodeIndex); //term -> qualref
			int sym = Grammar.GetNodeSymbolID(iQualRefTerm);
			if (sym == VB_SymbolID.QualRefFirstTerm)
			{
				qualifier = string.Empty;
				return false;
			}
			if (sym == VB_SymbolID.QualRefTerm)
			{
				// Joins every preceding term with dots, nearest last: for
				// Microsoft.VisualBasic.Strings.Left the prefix is
				// "Microsoft.VisualBasic.Strings", which is normalized below to
				// "Microsoft.VisualBasic".
				int ii = Grammar.GetPrevSibling(iQualRefTerm);
				string tname = Grammar.GetValue(ii);
				while (ii != 0)
				{
					ii = Grammar.GetPrevSibling(ii);
					if (ii != 0)
					{
						tname = Grammar.GetValue(ii) + "." + tname;
					}
				}
				switch (tname)
				{
					case "Microsoft.VisualBasic":
					case "VisualBasic":
						qualifier = tname;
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
					// Any other prefix, such as a variable in s.Replace(...), is rejected.
					default:
						qualifier = string.Empty;
						return true;
				}
			}
			qualifier = string.Empty;
			return true;
		}

		bool IsValidReplaceCall_VB(UsageInfo usage)
		{
			// A usage must have an explicit argument list
			int iArgList = Grammar.GetParent(usage.NodeIndex); // term
			// Steps from the usage's term to its following sibling and then two children down,
			// where an explicit call has its PositionalArgumentList; any other node there returns
			// false.
			iArgList = Grammar.GetNextSibling(iArgList);
			iArgList = Grammar.GetChild(iArgList);
			iArgList = Grammar.GetChild(iArgList);
			if (Grammar.GetNodeSymbolID(iArgList) == VB_SymbolID.PositionalArgumentList)
			{
				string name = usage.Name;
				if (name.EndsWith("$"))
				{
					name = name.Substring(0, name.Length - 1);
				}
				// The key exists because IsOldVBMethodCall already matched this stripped name.
				int iNoOfArgs = m_listMethods[name];
				return (Grammar.GetNumChildren(iArgList) >= iNoOfArgs);
			}
			return false;
		}

		public void Search_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
		{
			foreach (UsageInfo usage in usages)
			{
				if (!IsOldVBMethodCall(usage.Name))
				{
					continue;
				}
				string qualifier = string.Empty;
				if (HasIncorrectQualifier_CSharp(usage, out qualifier))
				{
					continue;
				}
				// In C# the functions are reached through the Strings class, so only the full
				// "Microsoft.VisualBasic.Strings" prefix skips the argument and import checks.
				if (qualifier != "Microsoft.VisualBasic.Strings")
				{
					if (!(IsValidReplaceCall_CSharp(usage) && TestImports_CSharp(ceX, qualifier)))
					{
						continue;
					}
				}
				LocalInfo locInfo = new LocalInfo(ceX, usage.NodeIndex, DeadCodeKind.None);
				if (Grammar.GetDirectParent(usage.NodeIndex, CSharp_SymbolID.Statement) == 0)
				{
					continue;
				}

				CategoryKind kind = m_onlyAnalyzeReplace ? CategoryKind.Optimization : CategoryKind.PotentialProblems;
				int sequence = m_onlyAnalyzeReplace ? 1 : 11;

				Problem problem = new Problem(locInfo, kind, sequence, usage.Name);
				m_problems.Add(problem);
			}
		}

		bool TestImports_CSharp(CodeElement ceX, string qualifier)
		{
			// Mirrors TestImports_VB with the Strings class part included: "Strings" alone passes
			// only under a Microsoft.VisualBasic import.
			string sMsVBImports = Utils.MsVBImportsString;
			if (sMsVBImports.Length > 0)
			{
				if (sMsVBImports == "Microsoft")
				{
					if (qualifier == "VisualBasic.Strings" || qualifier == "Microsoft.VisualBasic.Strings")
					{
						return true;
					}
				}
				else if (sMsVBImports == "Microsoft.VisualBasic")
				{
					if (qualifier == "Strings" || qualifier == "VisualBasic.Strings" || qualifier == "Microsoft.VisualBasic.Strings")
					{
						return true;
					}
				}
			}
			return false;
		}

		bool HasIncorrectQualifier_CSharp(UsageInfo usage, out string qualifier)
		{
			int iQualRefTerm = Grammar.GetGrandParent(usage.NodeIndex); //term -> qualref
			// Unlike the VB path, an unqualified name is rejected; only the three Strings
			// prefixes, assembled as in HasIncorrectQualifier_VB, are accepted unchanged.
			if (Grammar.GetNodeSymbolID(iQualRefTerm) == CSharp_SymbolID.QualRefTerm) 
			{
				int ii = Grammar.GetPrevSibling(iQualRefTerm);
				string tname = Grammar.GetValue(ii);
				while (ii != 0)
				{
					ii = Grammar.GetPrevSibling(ii);
					if (ii != 0)
					{
						tname = Grammar.GetValue(ii) + "." + tname;
					}
				}
				if (tname == "Microsoft.VisualBasic.Strings" || tname == "VisualBasic.Strings" || tname == "Strings")
				{
					qualifier = tname;
					return false;
				} 
				else
				{
					qualifier = string.Empty;
					return true;
				}
			}
			qualifier = string.Empty;
			return true;
		}

		bool IsValidReplaceCall_CSharp(UsageInfo usage)
		{
			// A usage must have an explicit argument list
			int iArgList = Grammar.GetParent(usage.NodeIndex); // term
			iArgList = Grammar.GetNextSibling(iArgList);
			// Here ArgumentList sits one child below the following sibling, one level shallower
			// than in the VB grammar.
			iArgList = Grammar.GetChild(iArgList);
			if (Grammar.GetNodeSymbolID(iArgList) == CSharp_SymbolID.ArgumentList)
			{
				string name = usage.Name;
				if (name.EndsWith("$"))
				{
					name = name.Substring(0, name.Length - 1);
				}
				int iNoOfArgs = m_listMethods[name];
				return (Grammar.GetNumChildren(iArgList) >= iNoOfArgs);
			}
			return false;
		}

		public void Dispose()
		{
			m_listMethods = null;
			m_problems = null;
		}
	}
}
