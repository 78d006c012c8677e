/*
 * Flags an if statement whose enclosing block holds nothing but that if and belongs to another if,
 * i.e. an if nested as the sole statement of an outer if. Both process methods search whatever
 * tree the static Grammar currently holds, walking up a fixed number of parent levels from each if
 * node. A walk that lands on a one-child block directly under another if adds a PotentialProblems
 * Problem to m_problems. Results accumulate across calls until Dispose drops the list.
 */
using System;
using System.Collections.Generic;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    class ConsecutiveIfsEngine : IDisposable
    {
        /// <summary>
        /// Grows with every match from either Process method and is never cleared, so calling twice
        /// on the same tree reports each match twice.
        /// </summary>
        private List<Problem> m_problems;       
        public List<Problem> Problems { get { return m_problems; } }

        public ConsecutiveIfsEngine()
        {
            m_problems = new List<Problem>();
        }

        /// <summary>
        /// After Dispose, Problems returns null, so callers must read the results first.
        /// </summary>
        public void Dispose()
        {
            m_problems = null;
        }

        #region VB

        public void Process_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            foreach (int ifthen in Grammar.FindAll("IfThenStatement"))
            {
                int vb = Grammar.GetParent(ifthen);               // VariableBlock
                        vb = Grammar.GetParent(vb);               // VariableBlockList
                        vb = Grammar.GetParent(vb);
                // Only a block with exactly one child counts: an outer If whose block holds the
                // inner If plus any other statement is not reported.
                if (Grammar.GetNodeSymbolID(vb) == VB_SymbolID.Block && Grammar.GetNumChildren(vb) == 1)
                {
                    vb = Grammar.GetParent(vb);
                    if (Grammar.GetNodeSymbolID(vb) == VB_SymbolID.IfThenStatement)
                    {
                        // Every match in one call is built from the same type element and ceX, so
                        // the problem records no position of the offending if.
                        MemberInfo mi = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                        Problem problem = new Problem(mi, CategoryKind.PotentialProblems, 5, "xxxx");
                        m_problems.Add(problem);
                    }
                }
            }
        }
        #endregion

        #region CSharp

        public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            foreach(int it in Grammar.FindAll("if_statement"))
            {
                int i = Grammar.GetParent(it);               // statement
                    i = Grammar.GetParent(i);               // statement_list
                    i = Grammar.GetParent(i);               // embedded_statement
                    i = Grammar.GetParent(i);               // embedded_statement
                    i = Grammar.GetParent(i);               // block
                // The C# grammar puts five levels between the if node and its enclosing block,
                // against three for VB.
                if (Grammar.GetNodeSymbolID(i) == CSharp_SymbolID.Block && Grammar.GetNumChildren(i) == 1)
                {
                    i = Grammar.GetParent(i);               // embedded_statement
                    i = Grammar.GetParent(i);               // statement
                    i = Grammar.GetParent(i);               // definition
                    // Three more levels up must reach an if_statement, so a one-statement block
                    // under a loop or method body is not reported.
                    if (Grammar.GetNodeSymbolID(i) == CSharp_SymbolID.IfStatement)
                    {
                        MemberInfo mi = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                        Problem problem = new Problem(mi, CategoryKind.PotentialProblems, 5, "xxxx");
                        m_problems.Add(problem);
                    }
                }
            }
        }

        #endregion
    }
}
