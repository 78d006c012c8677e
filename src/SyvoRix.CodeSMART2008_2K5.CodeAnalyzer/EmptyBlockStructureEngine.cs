/*
 * Finds empty bodies of control structures in one method's parse tree and records each one as a
 * CodeComplexity Problem in a list that keeps growing across calls. The VB checks each look up one
 * statement kind and treat a missing Block child as an empty body. The C# check starts from every
 * childless block and walks up to the nearest enclosing statement of a listed kind. Select and
 * switch cases are judged per statement: empty cases are reported only when that statement has a
 * non-empty default, and an empty default is reported only when the option for it is on. Every
 * check reads the tree Grammar currently holds; ceX only locates the reported problem.
 */
using System;
using System.Collections.Generic;

using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
	class EmptyBlockStructureEngine
	{
		/// <summary>
		/// Created once in the constructor and never cleared, so the problems from every method
		/// processed by one instance accumulate here.
		/// </summary>
		private List<Problem>
			m_problems;

		public List<Problem> Problems
		{
			get
			{
				return m_problems;
			}
		}

		public EmptyBlockStructureEngine() { m_problems = new List<Problem>(); }

		//
		// VB code
		//

		#region VB implementation

		public void MethodProcess_VB(CodeElement ceX)
		{
			//
			//   MD_API_711: Check for Empty if,else blocks
			//   MD_API_712: Check for Empty case blocks
			//   MD_API_713: Check for Empty while block
			//   MD_API_714: Check for Empty do block
			//   MD_API_715: Check for Empty for block
			//   MD_API_716: Check for Empty try block
			//   MD_API_717: Check for empty with block
			//   MD_API_718: Check for empty synclock block
			//   MD_API_719: Check for empty using block
			//

			CheckEmptyBlockIf_VB(ceX);
			CheckEmptyCase_VB(ceX);
			CheckEmptyWhile_VB(ceX);
			CheckEmptyDo_VB(ceX);
			CheckEmptyFor_VB(ceX);
			CheckEmptyTry_VB(ceX);
			CheckEmptyWith_VB(ceX);
			CheckEmptySyncLock_VB(ceX);
			CheckEmptyUsing_VB(ceX);
		}

		private void CheckEmptyUsing_VB(CodeElement ceX)
		{
			this.CheckIfChildIsBlock_VB(ceX, "UsingStatement", "using");
		}

		private void CheckEmptySyncLock_VB(CodeElement ceX)
		{
			this.CheckIfChildIsBlock_VB(ceX, "SyncLockStatement", "synclock");
		}

		private void CheckEmptyWith_VB(CodeElement ceX)
		{
			this.CheckIfChildIsBlock_VB(ceX, "WithStatement", "with");
		}

		/// <summary>
		/// The try body is taken from child 1, or failing that child 2, and is empty when neither
		/// is a Block. The last child is then checked as a Finally clause whose first child must be
		/// a Block. Catch clauses are not examined.
		/// </summary>
		private void CheckEmptyTry_VB(CodeElement ceX)
		{
			int stmnt, child;

			foreach (int iIdx in Grammar.FindAll("TryStatement"))
			{
				//
				// block
				//
				stmnt = Grammar.GetChild(iIdx);
				if (Grammar.GetNodeSymbolID(stmnt) != VB_SymbolID.Block)
				{
					stmnt = Grammar.GetChild(iIdx, 2);
					if (Grammar.GetNodeSymbolID(stmnt) != VB_SymbolID.Block)
					{
						AddProblem(ceX, iIdx, "try");
					}
				}

				//
				//finaly block
				//
				stmnt = Grammar.GetChild(iIdx, Grammar.GetNumChildren(iIdx) - 1);
				if (Grammar.GetNodeSymbolID(stmnt) == VB_SymbolID.FinallyStatement)
				{
					child = Grammar.GetChild(stmnt);
					if (Grammar.GetNodeSymbolID(child) != VB_SymbolID.Block)
					{
						AddProblem(ceX, stmnt, "finally");
					}
				}
			}
		}

		/// <summary>
		/// Anchors on each EndFor node: the sibling just before it is the loop body. When that
		/// sibling is not a Block, the parent statement is reported, labelled "for each" or "for"
		/// according to its symbol.
		/// </summary>
		private void CheckEmptyFor_VB(CodeElement ceX)
		{
			int stmnt, iStat;

			foreach (int iIdx in Grammar.FindAll("EndFor"))
			{
				stmnt = Grammar.GetPrevSibling(iIdx);
				if (Grammar.GetNodeSymbolID(stmnt) != VB_SymbolID.Block)
				{
					iStat = Grammar.GetParent(iIdx);
					if (Grammar.GetNodeSymbolID(iStat) == VB_SymbolID.ForEachStatement)
					{
						AddProblem(ceX, iStat, "for each");
					}
					else
					{
						AddProblem(ceX, iStat, "for");
					}
				}
			}
		}

		/// <summary>
		/// Uses the same anchoring as the For check, with EndLoop; the parent of EndLoop is the
		/// node reported.
		/// </summary>
		private void CheckEmptyDo_VB(CodeElement ceX)
		{
			int stmnt;

			foreach (int iIdx in Grammar.FindAll("EndLoop"))
			{
				stmnt = Grammar.GetPrevSibling(iIdx);
				if (Grammar.GetNodeSymbolID(stmnt) != VB_SymbolID.Block)
				{
					AddProblem(ceX, Grammar.GetParent(iIdx), "do loop");
				}
			}
		}

		private void CheckEmptyWhile_VB(CodeElement ceX)
		{
			this.CheckIfChildIsBlock_VB(ceX, "WhileStatement", "while");
		}

		private void CheckEmptyCase_VB(CodeElement ceX)
		{
			List<int>
				listCases = new List<int>();
				// iDefault and the case list are reset for each Select in the method, so each
				// Select is judged only by its own Case Else.
				int iDefault = 0;
				bool bIsEmptyDefault = false;

				int iSelect, child, symbId;

				foreach (int iIdx in Grammar.FindAll("SelectStatement"))
				{
					listCases.Clear();
					iDefault = 0;
					bIsEmptyDefault = false;
					// Children from index 2 on are read as Case and Case Else clauses until the
					// first node of any other kind. Take Case 1 empty, Case 2 with a body and Case
					// Else with a body: only Case 1 is reported. Without any Case Else, no Case is
					// reported.
					for (iSelect = 2; iSelect <= Grammar.GetNumChildren(iIdx) - 1; iSelect++)
					{
						child = Grammar.GetChild(iIdx, iSelect);
						symbId = Grammar.GetNodeSymbolID(child);
						if (symbId == VB_SymbolID.CaseStatement)
						{
							// A Case with fewer than two children has no body after its selector.
							if (Grammar.GetNumChildren(child) < 2)
							{
								listCases.Add(child);
							}
						}
						else if (symbId == VB_SymbolID.CaseElseStatement)
						{
							iDefault = child;
							// A Case Else with no children at all is the empty default.
							bIsEmptyDefault = (Grammar.GetNumChildren(child) == 0);
						}
						else
						{
							break;
						}
					}
					if (iDefault != 0 && !bIsEmptyDefault)
					{
						foreach (int iCase in listCases)
						{
							AddProblem(ceX, iCase, "case");
						}
					}
					if (Options.CodeComplexity.EmptyStructureBlocksReportDefaultCase && iDefault != 0)
					{
						if (bIsEmptyDefault)
						{
							AddProblem(ceX, iDefault, "case else");
						}
					}
				}
		}

		/// <summary>
		/// The first child is the If clause, which is empty when it has fewer than two children.
		/// ElseIf clauses use the same test, while an Else clause counts as empty only when it has
		/// no children. The scan stops at the first child of any other kind.
		/// </summary>
		private void CheckEmptyBlockIf_VB(CodeElement ceX)
		{
			int child, iStat, symId;

			foreach (int iIdx in Grammar.FindAll("BlockIfStatement"))
			{
				child = Grammar.GetChild(iIdx);
				if (Grammar.GetNumChildren(child) < 2)
				{
					AddProblem(ceX, child, "if");
				}

				for (iStat = 2; iStat <= Grammar.GetNumChildren(iIdx); iStat++)
				{
					child = Grammar.GetChild(iIdx, iStat);
					symId = Grammar.GetNodeSymbolID(child);
					if (symId == VB_SymbolID.ElseIfStatement)
					{
						if (Grammar.GetNumChildren(child) < 2)
						{
							AddProblem(ceX, child, "elseif");
						}
					}
					else if (symId == VB_SymbolID.ElseStatement)
					{
						if (Grammar.GetNumChildren(child) == 0)
						{
							AddProblem(ceX, child, "else");
						}
					}
					else
					{
						break;
					}
				}
			}
		}

		/// <summary>
		/// Builds a span on a single line from the node's start, as wide as the label: a "try" at
		/// column 5 ends at column 8.
		/// </summary>
		private void AddProblem(CodeElement ceX, int iNode, string sInfo)
		{
			LocalInfo localInfo = new LocalInfo(ceX, iNode, DeadCodeKind.None);
			localInfo.EndLine = localInfo.Line;
			localInfo.EndCol = localInfo.Col + sInfo.Length;
			Problem problem = new Problem(localInfo, CategoryKind.CodeComplexity, 1, sInfo);
			m_problems.Add(problem);
		}

		/// <summary>
		/// bIsEmpty is set when a Block child is found, and only statements left without one are
		/// reported.
		/// </summary>
		private void CheckIfChildIsBlock_VB(CodeElement ceX, string SearchString, string Info)
		{
			bool bIsEmpty;
			int i, ch;

			foreach (int iIdx in Grammar.FindAll(SearchString))
			{
				bIsEmpty = false;
				for (i = 1; i <= Grammar.GetNumChildren(iIdx); i++)
				{
					ch = Grammar.GetChild(iIdx, i);
					if (Grammar.GetNodeSymbolID(ch) == VB_SymbolID.Block)
					{
						bIsEmpty = true;
						break;
					}
				}

				if (!bIsEmpty)
				{
					AddProblem(ceX, iIdx, Info);
				}
			}
		}

		#endregion

		//
		// CS code
		//

		#region CSharp implementation

		public void MethodProcess_CSharp(CodeElement ceX)
		{
			// Blocks are checked before switch sections, so problems enter the list in that order.
			CheckEmptyBlocks_CSharp(ceX);
			CheckEmptyCase_CSharp(ceX);
		}

		private void CheckEmptyCase_CSharp(CodeElement ceX)
		{
			List<int>
				listCases = new List<int>(),
				listSwitches = new List<int>();
				int iDefault = 0;
				bool bIsEmptyDefault = false;
				int child1, child2;

				// The sections of one switch share a parent, and each switch is judged by its own
				// default.
				foreach (int iIdx in Grammar.FindAll("switch_section"))
				{
					// Each distinct parent of a switch_section stands for one switch, so sections
					// are later grouped by parent.
					if (!listSwitches.Contains(Grammar.GetParent(iIdx)))
					{
						listSwitches.Add(Grammar.GetParent(iIdx));
					}
				}

				foreach (int iSwitch in listSwitches)
				{
					listCases.Clear();
					iDefault = 0;
					bIsEmptyDefault = false;
					foreach (int iIdx in Grammar.FindAll("switch_section"))
					{
						// Only sections with exactly two children are examined. A case label whose
						// second child's text is exactly "break;" counts as an empty case.
						if (Grammar.GetParent(iIdx) == iSwitch && Grammar.GetNumChildren(iIdx) == 2)
						{
							child1 = Grammar.GetChild(iIdx);
							child2 = Grammar.GetChild(iIdx, 2);
							if (Grammar.GetValue(child1).Equals("default:"))
							{
								iDefault = iIdx;
								// A default whose second child is node 0, or whose text is only
								// "break;", is the empty default.
								if (child2 == 0)
								{
									bIsEmptyDefault = true;
								}
								else
								{
									bIsEmptyDefault = Grammar.GetValue(child2).Equals("break;");
								}
							}
							else
							{
								if (Grammar.GetValue(child2).Equals("break;"))
								{
									listCases.Add(iIdx);
								}
							}
						}
					}

					// As in the VB check, empty cases are reported only when this switch has a
					// default that is not empty.
					if (iDefault != 0 && !bIsEmptyDefault)
					{
						foreach (int iIdx in listCases)
						{
							AddProblem(ceX, iIdx, "case");
						}
					}
					if (Options.CodeComplexity.EmptyStructureBlocksReportDefaultCase && iDefault != 0)
					{
						if (bIsEmptyDefault)
						{
							AddProblem(ceX, iDefault, "default");
						}
					}
				}
		}

		/// <summary>
		/// For each childless block, walks up the parents until node 0 and reports only the first
		/// enclosing statement of a listed kind, then stops.
		/// </summary>
		private void CheckEmptyBlocks_CSharp(CodeElement ceX)
		{
			int iParent1, iParent2;

			foreach (int iIdx in Grammar.FindAll("block"))
			{
				if (Grammar.GetNumChildren(iIdx) == 0)
				{
					for (iParent1 = Grammar.GetParent(iIdx); iParent1 != 0; iParent1 = Grammar.GetParent(iParent1))
					{
						iParent2 = Grammar.GetNodeSymbolID(iParent1);

						//
						// MD_API_710: Selection Statements
						// JD_2_01_03: Checked Statements
						// JD_2_01_04: Iteration Statements
						// JD_2_01_05: Try Statement
						// JD_2_01_07: Using Statement
						// JD_2_01_08: Unsafe Statement
						// JD_2_01_09: Fixed Statement 
						//

						if (iParent2 == CSharp_SymbolID.IfStatement)
						{
							AddProblem(ceX, iParent1, "if");
							break;
						}

						else if (iParent2 == CSharp_SymbolID.ElseIfStatement)
						{
							AddProblem(ceX, iParent1, "else if");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.ElseStatement)
						{
							AddProblem(ceX, iParent1, "else");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.WhileStatement)
						{
							AddProblem(ceX, iParent1, "while");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.DoStatement)
						{
							AddProblem(ceX, iParent1, "do");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.ForStatement)
						{
							AddProblem(ceX, iParent1, "for");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.ForEachStatement)
						{
							AddProblem(ceX, iParent1, "foreach");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.TryStatement)
						{
							AddProblem(ceX, iParent1, "try");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.CatchStatement)
						{
							// An empty catch ends the walk without a report, so it is not counted
							// against the enclosing try.
							break;
						}
						else if (iParent2 == CSharp_SymbolID.FinallyStatement)
						{
							AddProblem(ceX, iParent1, "finally");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.CheckedStatement)
						{
							AddProblem(ceX, iParent1, "checked");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.UncheckedStatement)
						{
							AddProblem(ceX, iParent1, "unchecked");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.LockStatement)
						{
							AddProblem(ceX, iParent1, "lock");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.UsingStatement)
						{
							AddProblem(ceX, iParent1, "using");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.UnsafeStatement)
						{
							AddProblem(ceX, iParent1, "unsafe");
							break;
						}
						else if (iParent2 == CSharp_SymbolID.FixedStatement)
						{
							AddProblem(ceX, iParent1, "fixed");
							break;
						}
					}
				}
			}
		}

		#endregion
	}
}
