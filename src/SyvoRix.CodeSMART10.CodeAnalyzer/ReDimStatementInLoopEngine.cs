/*
 * Finds every ReDim statement through Grammar and, for each one nested at any depth inside a For,
 * For Each, Do or While loop, adds an Optimization problem of kind ReDimInLoop to a list that
 * Problems exposes until Dispose drops it.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using CSDataProvider;
using CSCodeAnalyzer;
using EnvDTE;
using EnvDTE80;
using SyvoRix.CodeSMART10.WindowsManager;
namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	/// <summary>
	/// Reports VB ReDim statements that sit inside any kind of loop.
	/// </summary>
	class ReDimStatementInLoopEngine : IDisposable
	{
		List<Problem> m_problems;
		public List<Problem> Problems
		{
			get{ return m_problems; }
		}

		public ReDimStatementInLoopEngine()
		{
			m_problems = new List<Problem>();
		}

		/// <summary>
		/// Results accumulate across calls, since nothing here clears the list between code
		/// elements.
		/// </summary>
		public void Process(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
		{
			List<int> items = Grammar.FindAll("RedimStatement");
			foreach(int i in items)
			{
				bool isUsedInLoop = false;

				// Any enclosing loop counts, however deep, and each ReDim is reported at most
				// once.
				isUsedInLoop = Grammar.IsChildOf(i, VB_SymbolID.ForStatement) || 
					Grammar.IsChildOf(i, VB_SymbolID.ForEachStatement) ||
					Grammar.IsChildOf(i, VB_SymbolID.DoWhileLoopStatement) ||
					Grammar.IsChildOf(i, VB_SymbolID.DoLoopWhileUntilStatement) ||
					Grammar.IsChildOf(i, VB_SymbolID.DoUntilLoopStatement) ||
					Grammar.IsChildOf(i, VB_SymbolID.WhileStatement);
				if(isUsedInLoop)
				{
					// The location pairs the code element with the statement's node index, and the
					// text is that node's value.
					Problem p = new Problem(new LocalInfo(ceX, i), CategoryKind.Optimization,
						(int)OptimizationKind.ReDimInLoop, Grammar.GetValue(i));
					m_problems.Add(p);
				}
			}
		}

		#region Implementation of IDisposable
		public void Dispose()
		{
			// Problems returns null afterwards, so Process must not run again.
			m_problems = null;
		}
		#endregion
	}
}
