/*
 * Finds if and else-if conditions inside loop bodies whose variables no enclosing loop changes,
 * and records each one as an optimization problem. There is one path for VB and one for C#. Each
 * Process method gathers the member's loops through LoopStatementEngine, the condition node of
 * every if, and the nodes that assign, declare or call on a variable, all as Grammar node indexes.
 * For each loop it takes the conditions inside it and compares their unqualified variable usages
 * with the names that loop changes. A condition that reads any changed name joins dependents for
 * good; the rest end up in independents, which become problems in m_problems.
 */
using System;
using System.Windows.Forms;
using System.Collections.Specialized;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	// ================================================================================
	internal class IndependentTestInLoopEngine
	{
		/// <summary>
		/// Both Process methods append to this and nothing here clears it, so one instance gathers
		/// problems across calls.
		/// </summary>
		private ProblemCollection m_problems;
		// ======================================================
		public ProblemCollection Problems
		{
			get	{ return m_problems; }
		}
		// ======================================================
		public IndependentTestInLoopEngine()
		{
			m_problems = new ProblemCollection();
		}
		// ======================================================
		private LoopStatementEngineCollection GetLoopData (string sLoopSymbolName, UsageInfoCollection usages)
		{
			LoopStatementEngineCollection result = new LoopStatementEngineCollection();
			LoopStatementEngine lse;

			foreach (int iLoop in Grammar.FindAll (sLoopSymbolName))
			{
					lse = new LoopStatementEngine (iLoop, usages);
					if (lse.HasBody)
					{
						result.Add (lse);
					}
			}
			return result;
		}

		// ======================================================
		private Int32Collection GetIfData_VB (string sIfSymbolName)
		{
			Int32Collection result = new Int32Collection();

			foreach (int iNode in Grammar.FindAll (sIfSymbolName))
			{
				result.Add (Grammar.GetChild (iNode));
			}
			return result;
		}
		// ======================================================
		private Int32Collection GetAssignmentData_VB()
		{
			Int32Collection result = new Int32Collection();
			int iFirstChild;
			int iNodeID;
			int iSecondChild;

			foreach (int iThis in Grammar.FindAll ("AssignmentExpression"))
			{
				iFirstChild = Grammar.GetChild (iThis);
				iNodeID = Grammar.GetNodeSymbolID (iFirstChild);
				if (iNodeID == VB_SymbolID.SimpleAssignment || iNodeID == VB_SymbolID.ConcatenationAssignment || iNodeID == VB_SymbolID.ComplexAssignment)
				{
					iSecondChild = Grammar.GetChild (iFirstChild);
					result.Add (iSecondChild);
				}
			}
			return result;
		}
		// ======================================================
		private Int32Collection GetDeclarationData_VB()
		{
			Int32Collection result = new Int32Collection();
			int iParent;

			foreach (int iThis in Grammar.FindAll ("VariableIdentifier"))
			{
				iParent = Grammar.GetParent (iThis);
				if (Grammar.GetNodeSymbolID(iParent) == VB_SymbolID.VariableDeclarator)
				{
					if (Grammar.GetNodeSymbolID (Grammar.GetChild (iParent, Grammar.GetNumChildren (iParent))) == VB_SymbolID.VariableInitializer)
					{
						result.Add (iThis);
					}
					else if (Grammar.GetNodeSymbolID (Grammar.GetNextSibling (iThis)) == VB_SymbolID.NewTag)
					{
						result.Add (iThis);
					}
				}
				else if (Grammar.GetNodeSymbolID (iParent) == VB_SymbolID.CatchStatement)
				{
					result.Add (iThis);
				}
			}
			return result;
		}
		// ======================================================
		public void Process_VB (TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
		{
			Int32Collection dependents = new Int32Collection();
			Int32Collection independents = new Int32Collection();
			Int32Collection ifs;

			LoopStatementEngineCollection loops;
			Int32Collection assignments, declarations, calls;

			// Loop node取得
			loops = new LoopStatementEngineCollection();
			// All six VB loop kinds are gathered. With no loops, or next with no if conditions,
			// there is nothing to check and no problem is added.
			loops.AddRange (GetLoopData ("ForStatement", usages));
			loops.AddRange (GetLoopData ("ForEachStatement", usages));
			loops.AddRange (GetLoopData ("WhileStatement", usages));
			loops.AddRange (GetLoopData ("DoWhileLoopStatement", usages));
			loops.AddRange (GetLoopData ("DoUntilLoopStatement", usages));
			loops.AddRange (GetLoopData ("DoLoopWhileUntilStatement", usages));

			if (loops.Count == 0)
			{
				return;
			}

			// If node取得
			ifs = new Int32Collection();
			ifs.AddRange (GetIfData_VB ("LineIfThenStatement"));
			ifs.AddRange (GetIfData_VB ("IfThenStatement"));
			ifs.AddRange (GetIfData_VB ("ElseIfStatement"));
			if (ifs.Count == 0)
			{
				return;
			}

			// These three sets are built once for the whole member and narrowed to each loop in
			// GetChangedVars.
			assignments = GetAssignmentData_VB();
			declarations = GetDeclarationData_VB();
			calls = GetCallData_VB();


			Int32Collection iChilds;
			StringCollection changedVars;
			bool isDependent;
			UsageInfoCollection exprVars;

			foreach (LoopStatementEngine loop in loops)
			{
				// This loop's conditions are the members of ifs that FindAllChildren reports
				// between the loop's block and next nodes.
				iChilds = Grammar.FindAllChildren (loop.BlockIndex, loop.NextIndex, ifs);

				if (iChilds.Count == 0)
				{
					continue;
				}

				// A condition already found dependent in an earlier loop stays dependent, so it is
				// dropped here instead of being tested again.
				foreach (int iDependent in dependents)
				{
					if (iChilds.ContainsKey (iDependent)) 
					{
						iChilds.Remove(iDependent);
					}
				}

				if (iChilds.Count == 0)
				{
					continue;
				}

				// The names this loop may change: its loop variables, plus the assignment targets,
				// value-giving declarations and called-on names inside its range.
				changedVars = GetChangedVars (loop, assignments, declarations, calls);
				foreach (int iIfStatement in iChilds)
				{
					isDependent = false;
					exprVars = new UsageInfoCollection();
					// Scans every usage of the member for those inside this condition. Usages
					// qualified by nothing or by Me are kept for name matching. A usage whose
					// qualifier is "*" makes the condition dependent at once and ends the scan,
					// and any other qualifier is ignored.
					foreach (UsageInfo i in usages)
					{
						if (Utils.IsChildOf (i.NodeIndex, iIfStatement))
						{
							if (i.QualifiedString.Length == 0 || i.QualifiedString == "Me")
							{
								exprVars.Add (i);
							}
							else if (i.QualifiedString == "*")
							{
								isDependent = true;
								break;
							}
						}
					}

					// The condition is dependent when any kept usage name equals a changed name as
					// an exact string. For example, with changedVars {i, total}, a condition
					// reading i is dependent, while one reading only limit is independent for this
					// loop.
					if (!isDependent)
					{
						foreach (UsageInfo exprVar in exprVars)
						{
							foreach (string changedVar in changedVars)
							{
								if (exprVar.Name == changedVar)
								{
									isDependent = true;
									break;
								}
							}
							if (isDependent)
							{
								break;
							}
						}

						// Being dependent in any loop overrides an earlier independent verdict
						// from another loop. Take an if nested in two loops that reads only the
						// outer counter: it ends in dependents whichever loop is processed first.
						if (isDependent)
						{
							if (!dependents.Contains (iIfStatement))
							{
								dependents.Add (iIfStatement);
							}
							if (independents.Contains (iIfStatement))
							{
								independents.Remove (iIfStatement);
							}
						}
						else if (! independents.Contains (iIfStatement))
						{
							independents.Add (iIfStatement);
						}
					}
				}

				// Once every condition is dependent nothing is left to report, so the remaining
				// loops are skipped.
				if (dependents.Count == ifs.Count)
				{
					break;
				}
			}
			string prefix;
			// Each condition left in independents becomes a problem at its parent if statement,
			// labelled with that if kind's keyword; a parent of any other kind leaves the prefix
			// empty.
			foreach (int i in independents)
			{
				int iParent = Grammar.GetParent (i);
				int iSymbolID = Grammar.GetNodeSymbolID(iParent);
				prefix = string.Empty;
				if (iSymbolID == VB_SymbolID.IfThenStatement)
				{
					prefix = "If";
				}
				else if (iSymbolID == VB_SymbolID.LineIfThenStatement)
				{
					prefix = "If";
				}
				else if (iSymbolID == VB_SymbolID.ElseIfStatement)
				{
					prefix = "ElseIf";
				}
				// VB line continuations are folded into spaces. For example, a condition "a > 0 _"
				// followed by a newline and "And b" yields "If a > 0 And b".
				string condition = prefix + " " + Grammar.GetValue(i).Replace (" _" + Environment.NewLine, " ");
				LocalInfo info = new LocalInfo (ceX, iParent, DeadCodeKind.None);
				// Reported under the Optimization category with the value 8 and the condition
				// text.
				Problem problem = new Problem (info, CategoryKind.Optimization, 8, condition);
				m_problems.Add (problem);
			}
		}

		// ======================================================
		private static StringCollection GetChangedVars (LoopStatementEngine loop, Int32Collection assignments, Int32Collection declarations, Int32Collection calls)
		{
			StringCollection result = new StringCollection();

			foreach (string varName in loop.VarNames)
			{
				result.Add(varName);
			}

			foreach (int iThis in Grammar.FindAllChildren (loop.BlockIndex, loop.NextIndex, assignments))
			{
				result.Add (Grammar.GetValue(iThis));
			}
			foreach (int iThis in Grammar.FindAllChildren (loop.BlockIndex, loop.NextIndex, declarations))
			{
				result.Add (Grammar.GetValue(iThis));
			}
			foreach (int iThis in Grammar.FindAllChildren (loop.BlockIndex, loop.NextIndex, calls))
			{
				result.Add (Grammar.GetValue(iThis));
			}
			return result;
		}
		// ======================================================
		public void Process_CSharp (TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
		{
			Int32Collection dependents = new Int32Collection();
			Int32Collection independents = new Int32Collection();
			Int32Collection ifs;

			LoopStatementEngineCollection loops;
			Int32Collection assignments, declarations, calls;

			// Loop node取得
			loops = new LoopStatementEngineCollection();
			loops.AddRange (GetLoopData ("for_statement", usages));
			loops.AddRange (GetLoopData ("foreach_statement", usages));
			loops.AddRange (GetLoopData ("do_statement", usages));
			loops.AddRange (GetLoopData ("while_statement", usages));

			if (loops.Count == 0)
			{
				return;
			}

			// If node取得
			ifs = new Int32Collection();
			ifs.AddRange (GetIfData_CSharp ("if_statement"));
			ifs.AddRange (GetIfData_CSharp ("else_if_statement"));
			if (ifs.Count == 0)
			{
				return;
			}

			assignments = GetAssignmentData_CSharp();
			declarations = GetDeclarationData_CSharp();
			calls = GetCallData_CSharp();

			Int32Collection iChilds;
			StringCollection changedVars;
			bool isDependent;
			UsageInfoCollection exprVars;

			foreach (LoopStatementEngine loop in loops)
			{
				iChilds = Grammar.FindAllChildren (loop.BlockIndex, loop.NextIndex, ifs);

				if (iChilds.Count == 0)
				{
					continue;
				}

				foreach (int iDependent in dependents)
				{
					if (iChilds.ContainsKey (iDependent)) 
					{
						iChilds.Remove(iDependent);
					}
				}

				if (iChilds.Count == 0)
				{
					continue;
				}

				changedVars = GetChangedVars (loop, assignments, declarations, calls);

				foreach (int iIfStatement in iChilds)
				{
					isDependent = false;
					exprVars = new UsageInfoCollection();

					// Usages with any other qualifier are not compared.
					foreach (UsageInfo i in usages)
					{
						if (Utils.IsChildOf (i.NodeIndex, iIfStatement))
						{
							if (i.QualifiedString.Length == 0 || i.QualifiedString == "this")
							{
								exprVars.Add (i);
							}
						}
					}

					if (!isDependent)
					{
						foreach (UsageInfo exprVar in exprVars)
						{
							foreach (string changedVar in changedVars)
							{
								if (exprVar.Name == changedVar)
								{
									isDependent = true;
									break;
								}
							}
							if (isDependent)
							{
								break;
							}
						}

						if (isDependent)
						{
							if (!dependents.Contains (iIfStatement))
							{
								dependents.Add (iIfStatement);
							}
							if (independents.Contains (iIfStatement))
							{
								independents.Remove (iIfStatement);
							}
						}
						else if (! independents.Contains (iIfStatement))
						{
							independents.Add (iIfStatement);
						}
					}
				}

				if (dependents.Count == ifs.Count)
				{
					break;
				}
			}

			string prefix;
			foreach (int i in independents)
			{
				int iParent = Grammar.GetParent (i);
				int iSymbolID = Grammar.GetNodeSymbolID(iParent);
				prefix = string.Empty;
				if (iSymbolID == CSharp_SymbolID.IfStatement)
				{
					prefix = "if";
				}
				else if (iSymbolID == CSharp_SymbolID.ElseIfStatement)
				{
					prefix = "else if";
				}

				// C# conditions are wrapped in parentheses with newlines turned into spaces. For
				// example, "a &&" followed by a newline and "b" under an if parent yields "if (a
				// && b)".
				string condition = prefix + " (" + Grammar.GetValue(i).Replace (Environment.NewLine, " ") + ")";
				LocalInfo info = new LocalInfo (ceX, iParent, DeadCodeKind.None);
				Problem problem = new Problem (info, CategoryKind.Optimization, 8, condition);
				m_problems.Add (problem);
			}
		}
		// ======================================================
		private Int32Collection GetIfData_CSharp (string sIfSymbolName)
		{
			Int32Collection result = new Int32Collection();
			foreach (int iNode in Grammar.FindAll (sIfSymbolName))
			{
				result.Add (Grammar.GetChild (iNode));
			}
			return result;
		}
		// ======================================================
		private Int32Collection GetDeclarationData_CSharp()
		{
			Int32Collection result = new Int32Collection();
			int iGrandParent;
			int iThirdChild;

			foreach (int iThis in Grammar.FindAll ("variable_declarator"))
			{
				iGrandParent = Grammar.GetGrandParent (iThis);
				if (Grammar.GetNodeSymbolID(iGrandParent) == CSharp_SymbolID.LocalVariableDeclaration
					&& Grammar.GetNodeSymbolID(Grammar.GetParent(iGrandParent)) != CSharp_SymbolID.ForInitializer)
				{
					iThirdChild = Grammar.GetChild (iThis, 2);
					if (Grammar.GetNodeSymbolID (iThirdChild) == CSharp_SymbolID.VariableInitializer)
					{
						result.Add (Grammar.GetChild (iThis));
					}
				}
			}
			return result;
		}
		//========================================================================
		private Int32Collection GetCallData_VB()
		{
			Int32Collection result = new Int32Collection();
			int iQualRefFirstTerm;

			foreach (int iInvocation in Grammar.FindAll ("InvocationStatement"))
			{
				iQualRefFirstTerm = Grammar.GetChild (iInvocation);
				iQualRefFirstTerm = Grammar.GetChild (iQualRefFirstTerm);
				iQualRefFirstTerm = Grammar.GetChild (iQualRefFirstTerm);
				iQualRefFirstTerm = Grammar.GetChild (iQualRefFirstTerm);
				iQualRefFirstTerm = Grammar.GetChild (iQualRefFirstTerm);
				if (Grammar.GetNodeSymbolID(iQualRefFirstTerm) == VB_SymbolID.QualRefFirstTerm)
				{
					result.Add (iQualRefFirstTerm);
				}
			}
			return result;
		}
		// ======================================================
		private Int32Collection GetCallData_CSharp()
		{
			Int32Collection result = new Int32Collection();
			int iParent;

			foreach (int iQualRefFirstTerm in Grammar.FindAll("QualRefFirstTerm"))
			{
				iParent = Grammar.GetParent (iQualRefFirstTerm);
				iParent = Grammar.GetParent (iParent);
				if (Grammar.GetNodeSymbolID(iParent) != CSharp_SymbolID.PrimaryExpression)
				{
					continue;
				}
				iParent = Grammar.GetParent (iParent);
				if (Grammar.GetNodeSymbolID(iParent) != CSharp_SymbolID.Expression)
				{
					continue;
				}
				iParent = Grammar.GetParent (iParent);
				if (Grammar.GetNodeSymbolID(iParent) != CSharp_SymbolID.StatementExpression)
				{
					continue;
				}
				iParent = Grammar.GetParent (iParent);
				if (Grammar.GetNodeSymbolID(iParent) != CSharp_SymbolID.ExpressionStatement)
				{
					continue;
				}
				iParent = Grammar.GetParent (iParent);
				if (Grammar.GetNodeSymbolID(iParent) != CSharp_SymbolID.Statement)
				{
					continue;
				}
				iParent = Grammar.GetParent (iParent);
				if (Grammar.GetNodeSymbolID(iParent) != CSharp_SymbolID.EmbeddedStatement)
				{
					continue;
				}

				result.Add (iQualRefFirstTerm);
			}
			return result;
		}
		// ======================================================
		private Int32Collection GetAssignmentData_CSharp()
		{
			Int32Collection result = new Int32Collection();
			int iPrimaryExpression;

			foreach (int iConcat in Grammar.FindAll ("concatenation_assignment"))
			{
				iPrimaryExpression = Grammar.GetChild (iConcat);
				if (Grammar.GetNodeSymbolID(iPrimaryExpression) == CSharp_SymbolID.PrimaryExpression)
				{
					result.Add (iPrimaryExpression);
				}
			}
			foreach (int iPreInc in Grammar.FindAll ("pre_increment_expression"))
			{
				result.Add (Grammar.GetChild(iPreInc));
			}
			foreach (int iPreDec in Grammar.FindAll ("pre_decrement_expression"))
			{
				result.Add (Grammar.GetChild(iPreDec));
			}
			foreach (int iPostInc in Grammar.FindAll ("post_increment_operator"))
			{
				result.Add (Grammar.GetPrevSibling(iPostInc));
			}
			foreach (int iPostDec in Grammar.FindAll ("post_decrement_operator"))
			{
				result.Add (Grammar.GetPrevSibling(iPostDec));
			}

			return result;
		}
	}//====
}
