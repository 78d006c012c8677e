/*
 * Reports C# switch statements and VB Select Case blocks that have no default branch. Each one
 * becomes a PotentialProblems entry with report ID 5, tagged "c#" or "vb". Both searches go
 * through every matching node Grammar.FindAll returns from the tree Grammar currently holds.
 */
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
	internal class SelectCaseEngine {

		#region Member Variables

		ProblemCollection m_problems = null;

		#endregion

		#region Constructor

		public SelectCaseEngine() {

			m_problems = new ProblemCollection();
		}

		#endregion

		#region Properties

		public ProblemCollection Problems {
			get { return m_problems; }
		}

		#endregion

		#region Search Methods

		public void Search_CSharp(CodeElement ceX) {

			foreach (int iSelect in Grammar.FindAll("switch_statement")) {
				bool isfound = false;

				// Takes the switch's second child and then its first child as the list of
				// sections. In each section, the last child of the section's first child is
				// compared with the text "default:".
				int iNode2 = Grammar.GetChild(iSelect, 2);
				iNode2 = Grammar.GetChild(iNode2);
				for (int i = 1; i <= Grammar.GetNumChildren(iNode2); ++i) {

					int iNode3 = Grammar.GetChild(iNode2, i);
					iNode3 = Grammar.GetChild(iNode3);
					iNode3 = Grammar.GetChild(iNode3, Grammar.GetNumChildren(iNode3));
					if (string.Compare(Grammar.GetValue(iNode3), "default:") == 0) {
						isfound = true;
						break;
					}
				}
				if (!isfound) {
					// this is a problem
					AddProblem(ceX, iSelect, "c#");
				}
			}
		}

		public void Search_VB(CodeElement ceX) {

			foreach (int iSelect in Grammar.FindAll("SelectStatement")) {
				
				// Only the child just before the last one is checked for a CaseElseStatement, so a
				// Case Else placed anywhere else counts as missing.
				int iNode1 = Grammar.GetChild(iSelect, Grammar.GetNumChildren(iSelect) - 1);
				if (Grammar.GetNodeSymbolID(iNode1) != VB_SymbolID.CaseElseStatement) {
					// this is a problem
					AddProblem(ceX, iSelect, "vb");
				}
			}

		}

		private void AddProblem(CodeElement ceX, int iNode, string languageInfo) {

			LocalInfo localinfo = new LocalInfo(ceX, iNode, DeadCodeKind.None);
			Problem problem = new Problem(localinfo, CategoryKind.PotentialProblems, 5, languageInfo);
			m_problems.Add(problem);
		}

		#endregion

	}
}
