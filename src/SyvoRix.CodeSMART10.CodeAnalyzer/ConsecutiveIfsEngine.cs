/*
 * Flags an if statement nested directly inside another if, in VB or C# parse trees, and adds a
 * Problem for each hit to a list kept on the instance. Both Process methods climb a fixed number
 * of parent links from each if node and compare the ancestors' symbol IDs. Those counts are tied
 * to how each grammar nests its nodes. Grammar is queried by symbol name alone, so the member's
 * tree must already be loaded there.
 */
using System;
using System.Collections.Generic;
using EnvDTE;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    internal class ConsecutiveIfsEngine : IDisposable
    {
        /// <summary>
        /// Both Process methods fill this list and nothing clears it, so repeated calls on one
        /// instance accumulate results.
        /// </summary>
        private List<Problem> m_problems;

        public List<Problem> Problems
        {
            get { return m_problems; }
        }

        public ConsecutiveIfsEngine()
        {
            m_problems = new List<Problem>();
        }

        /// <summary>
        /// After this, Problems returns null and a later Process call would throw on Add, so read
        /// the results first.
        /// </summary>
        public void Dispose()
        {
            m_problems = null;
        }

        public void Process_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            List<int> ifs = Grammar.FindAll("IfThenStatement");
            
            foreach (int ifnode in ifs)
            {//Block
                int parent = Grammar.GetParent(ifnode);
                parent = Grammar.GetParent(parent);
                parent = Grammar.GetParent(parent);
                // A Block with more than one child is skipped, so an inner if that sits beside
                // other statements is not reported.
                if (Grammar.GetNodeSymbolID(parent) == VB_SymbolID.Block && Grammar.GetNumChildren(parent) == 1)
                {
                    parent = Grammar.GetParent(parent);
                    if (Grammar.GetNodeSymbolID(parent) == VB_SymbolID.IfThenStatement)
                    {
                        // Every hit builds its Problem from the same type element and ceX, without
                        // ifnode, so several hits in one member add matching entries.
                        Problem problem = new Problem(new MemberInfo(typeinfo.CodType as EnvDTE.CodeElement, ceX), CategoryKind.PotentialProblems,
                            CodeProblemID.ConsecutiveIfsDetected, "xxxx");
                        m_problems.Add(problem);
                    }
                }
            }
        }

        public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            List<int> ifs = Grammar.FindAll("if_statement");
            foreach (int ifnode in ifs)
            {//Block
                int parent = Grammar.GetParent(ifnode);
                parent = Grammar.GetParent(parent);
                parent = Grammar.GetParent(parent);
                parent = Grammar.GetParent(parent);
                parent = Grammar.GetParent(parent);
                // The C# tree nests deeper: the Block is five levels above if_statement, and the
                // enclosing IfStatement is three levels above that Block.
                if (Grammar.GetNodeSymbolID(parent) == CSharp_SymbolID.Block && Grammar.GetNumChildren(parent) == 1)
                {
                    parent = Grammar.GetParent(parent);
                    parent = Grammar.GetParent(parent);
                    parent = Grammar.GetParent(parent);
                    if (Grammar.GetNodeSymbolID(parent) == CSharp_SymbolID.IfStatement)
                    {
                        Problem problem = new Problem(new MemberInfo(typeinfo.CodType as EnvDTE.CodeElement, ceX), CategoryKind.PotentialProblems,
                            CodeProblemID.ConsecutiveIfsDetected, "xxxx");
                        m_problems.Add(problem);
                    }
                }
            }
        }
    }
}
