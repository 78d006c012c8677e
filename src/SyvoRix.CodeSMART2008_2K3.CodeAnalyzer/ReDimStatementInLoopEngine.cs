/*
 * Reports each VB ReDim statement nested under any of the six VB loop kinds as an Optimization
 * problem with value 9 and the statement's text. It does not use LoopStatementEngine, so no body
 * check applies. Nesting is decided by Grammar.IsChildOf against each loop symbol in turn, and the
 * first match reports the statement once.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;
using SyvoRix.CodeSMART2008_2K3.Globals;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	// ================================================================================
	internal class ReDimStatementInLoopEngine : IDisposable
	{
		private ProblemCollection m_problems;
		// ======================================================
		public  ProblemCollection Problems
		{
			get { return m_problems; }
		}
		// ======================================================
		public ReDimStatementInLoopEngine ()
		{
			m_problems = new ProblemCollection();
		}

		// ======================================================
		public void Process (TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
		{
			foreach (int iThis in Grammar.FindAll ("RedimStatement"))
			{
				if (Grammar.IsChildOf (iThis, VB_SymbolID.ForStatement) ||
					Grammar.IsChildOf (iThis, VB_SymbolID.ForEachStatement) ||
					Grammar.IsChildOf (iThis, VB_SymbolID.DoWhileLoopStatement) ||
					Grammar.IsChildOf (iThis, VB_SymbolID.DoLoopWhileUntilStatement) ||
					Grammar.IsChildOf (iThis, VB_SymbolID.DoUntilLoopStatement) ||
					Grammar.IsChildOf (iThis, VB_SymbolID.WhileStatement))
				{
					LocalInfo info = new LocalInfo (ceX, iThis);
					Problem problem = new Problem (info, CategoryKind.Optimization, 9, Grammar.GetValue(iThis));
					m_problems.Add (problem);
				}
			}
		}
		// ======================================================
		public void Dispose ()
		{
			m_problems = null;
		}
	}
}
