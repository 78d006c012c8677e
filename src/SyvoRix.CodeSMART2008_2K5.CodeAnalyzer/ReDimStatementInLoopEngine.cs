/*
 * Reports each VB ReDim statement that sits inside a For, For Each, While or Do loop as an
 * optimization problem, using the statement's text as extra information. Problems accumulate in a
 * list that Dispose releases.
 */
using System;
using System.Collections.Generic;


namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    /// <summary>
    /// An engine that processes local scopes trying to detect
    /// ReDim statements placed inside loops.
    /// </summary>
    internal class ReDimStatementInLoopEngine : IDisposable
    {
        public List<Problem> Problems
        {
            get { return m_problems; }
        }

        private List<Problem> m_problems = null;

        public ReDimStatementInLoopEngine()
        {
            m_problems = new List<Problem>();
        }

        /// <summary>
        /// Works on the nodes Grammar currently holds. The typeinfo and usages arguments are not
        /// read here.
        /// </summary>
        public void Process(TypeInfo typeinfo, EnvDTE.CodeElement ceX, List<UsageInfo> usages)
        {
            int[] reDIMstatements = Grammar.FindAll("RedimStatement").ToArray();

            foreach (int reDIMstatement in reDIMstatements)
            {
                // The six loop checks are combined with OR inside a single test, so a ReDim nested
                // in several loops is still reported only once.
                if (Grammar.IsChildOf(reDIMstatement, VB_SymbolID.ForStatement) ||
                    Grammar.IsChildOf(reDIMstatement, VB_SymbolID.ForEachStatement) ||
                    Grammar.IsChildOf(reDIMstatement, VB_SymbolID.DoWhileLoopStatement) ||
                    Grammar.IsChildOf(reDIMstatement, VB_SymbolID.DoLoopWhileUntilStatement) ||
                    Grammar.IsChildOf(reDIMstatement, VB_SymbolID.DoUntilLoopStatement) ||
                    Grammar.IsChildOf(reDIMstatement, VB_SymbolID.WhileStatement))
                {
                    //adding
                    LocalInfo e = new LocalInfo(ceX, reDIMstatement);

                    // The problem's position comes from the LocalInfo built for the ReDim node.
                    Problem prob = new Problem(e, CategoryKind.Optimization, (int)OptimizationKind.ReDimInLoop, Grammar.GetValue(reDIMstatement));

                    m_problems.Add(prob);
                }
            }
        }

        #region IDisposable Members

        /// <summary>
        /// After this, Problems returns null and Process throws when it tries to add to the list.
        /// </summary>
        public void Dispose()
        {
            m_problems = null;
        }

        #endregion
    }
}
