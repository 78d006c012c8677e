/*
 * Reports each variable declared with a new object inside a loop body, for VB and C#. Each Process
 * method gathers the member's loops through LoopStatementEngine, keeping only those with a body,
 * and collects the construction nodes once. It then adds one Optimization problem with value 3 for
 * each construction that FindAllChildren places inside a loop's range. Nothing removes duplicates
 * across loops, so a construction found in several loops' ranges yields one problem per loop.
 */
using System;
using System.Windows.Forms;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	// ================================================================================
	internal class ObjectConstructionInLoopEngine
	{
		/// <summary>
		/// Both Process methods append to this and nothing here clears it.
		/// </summary>
		private ProblemCollection m_problems;
		// ======================================================
		public  ProblemCollection Problems
		{
			get	{ return m_problems; }
		}
		// ======================================================
		public ObjectConstructionInLoopEngine()
		{
			m_problems = new ProblemCollection();
		}
		// ======================================================
		public void Process_VB (TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
		{
			LoopStatementEngineCollection loops;
			Int32Collection constructions;

			loops = new LoopStatementEngineCollection();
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

			constructions = GetConstructions_VB();

			foreach (LoopStatementEngine loop in loops)
			{
				foreach (int i in Grammar.FindAllChildren (loop.BlockIndex, loop.NextIndex, constructions))
				{
					LocalInfo info = new LocalInfo (ceX, i, DeadCodeKind.None);
					Problem problem = new Problem (info, CategoryKind.Optimization, 3);
					m_problems.Add (problem);
				}
			}
		}
		// ======================================================
		private Int32Collection GetConstructions_VB()
		{
			Int32Collection result = new Int32Collection();
			int iVarDeclarator;

			foreach (int iVarIdentifier in Grammar.FindAll("VariableIdentifier"))
			{
				iVarDeclarator = Grammar.GetParent (iVarIdentifier);
				if (Grammar.GetNodeSymbolID (iVarDeclarator) == VB_SymbolID.VariableDeclarator
					&& Grammar.GetNodeSymbolID (Grammar.GetNextSibling (iVarIdentifier)) == VB_SymbolID.NewTag)
				{
					result.Add (iVarIdentifier);
				}
			}
			return result;
		}
		// ======================================================
		public void Process_CSharp (TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
		{
			LoopStatementEngineCollection loops;
			Int32Collection constructions;

			loops = new LoopStatementEngineCollection();
			loops.AddRange (GetLoopData ("for_statement", usages));
			loops.AddRange (GetLoopData ("foreach_statement", usages));
			loops.AddRange (GetLoopData ("do_statement", usages));
			loops.AddRange (GetLoopData ("while_statement", usages));

			if (loops.Count == 0)
			{
				return;
			}

			constructions = GetConstructions_CSharp();

			foreach (LoopStatementEngine loop in loops)
			{
				foreach (int i in Grammar.FindAllChildren (loop.BlockIndex, loop.NextIndex, constructions))
				{
					LocalInfo info = new LocalInfo (ceX, i, DeadCodeKind.None);
					Problem problem = new Problem (info, CategoryKind.Optimization, 3);
					m_problems.Add (problem);
				}
			}
		}
		// ======================================================
		private Int32Collection GetConstructions_CSharp()
		{
			Int32Collection result = new Int32Collection();
			int iVarInitializer;
			int iGrandParent;

			foreach (int iVarDeclarator in Grammar.FindAll("variable_declarator"))
			{
				iGrandParent = Grammar.GetGrandParent (iVarDeclarator);
				if (Grammar.GetNodeSymbolID(iGrandParent) == CSharp_SymbolID.LocalVariableDeclaration
					&& Grammar.GetNodeSymbolID(Grammar.GetParent(iGrandParent)) != CSharp_SymbolID.ForInitializer)
				{
					iVarInitializer = Grammar.GetChild (iVarDeclarator, 2);
					if (Grammar.GetNodeSymbolID (iVarInitializer) == CSharp_SymbolID.VariableInitializer
						&& Grammar.GetValue(iVarInitializer).StartsWith ("new "))
					{
						result.Add (Grammar.GetChild(iVarDeclarator));
					}
				}
			}
			return result;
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
	}//===
}
