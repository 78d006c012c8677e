/*
 * Reports each C# switch without a default section and each VB Select Case whose next-to-last
 * child is not a Case Else statement. Both are filed as PotentialProblems with sequence 5, tagged
 * "c#" or "vb".
 */
using System.Collections.Generic;
using EnvDTE;


namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	internal class SelectCaseEngine
	{
		List<Problem> m_problems;
		public List<Problem> Problems { get { return m_problems; } }


		public SelectCaseEngine()
		{
			m_problems = new List<Problem>();
		}

		public void Search_CSharp(CodeElement ceX)
		{
			foreach (int iStatement in Grammar.FindAll("switch_statement"))
			{
				bool foundDefault = false;
				// Reaches the switch block through child 2, then checks the last child of each
				// section's first child for the text "default:", so the default label may sit in
				// any section.
				int iSwitchBlock = Grammar.GetChild(iStatement, 2);
				iSwitchBlock = Grammar.GetChild(iSwitchBlock);
				for (int i = 1; i <= Grammar.GetNumChildren(iSwitchBlock); i++)
				{
					int iSwitchSection = Grammar.GetChild(iSwitchBlock, i);
					iSwitchSection = Grammar.GetChild(iSwitchSection);
					iSwitchSection = Grammar.GetChild(iSwitchSection, Grammar.GetNumChildren(iSwitchSection));
					if (string.Compare(Grammar.GetValue(iSwitchSection), "default:") == 0)
					{
						foundDefault = true;
						break;
					}
				}
				if (!foundDefault)
				{
					AddProblem(ceX, iStatement, "switch".Length, "c#");
				}
			}
		}

		public void Search_VB(CodeElement ceX)
		{
			foreach (int iSelect in Grammar.FindAll("SelectStatement"))
			{
				if (Grammar.GetNodeSymbolID(Grammar.GetChild(iSelect, Grammar.GetNumChildren(iSelect) - 1)) != VB_SymbolID.CaseElseStatement)
				{
					AddProblem(ceX, iSelect, "Select".Length, "vb");
				}
			}
		}

		void AddProblem(CodeElement ceX, int iNode, int selectionLength, string languageInfo)
		{
			LocalInfo li = new LocalInfo(ceX, iNode, DeadCodeKind.None);
			// Narrows the highlight to the keyword on the statement's first line: a switch at
			// column 9 gets EndCol 15.
			li.EndLine = li.Line;
			li.EndCol = li.Col + selectionLength;
			Problem problem = new Problem(li, CategoryKind.PotentialProblems, 5, languageInfo);
			m_problems.Add(problem);
		}
	}
}
