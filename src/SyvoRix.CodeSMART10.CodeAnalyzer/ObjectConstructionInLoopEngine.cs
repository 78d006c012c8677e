/*
 * Reports locals that are declared with a newly constructed object inside a loop body. Each
 * Process method first builds a LoopStatementEngine for every loop of the supported kinds and
 * keeps only those with a body. It then collects the identifier nodes of object-creating
 * declarations across the whole tree. Finally it asks Grammar.FindAllChildren which of those nodes
 * fall within each loop's BlockIndex and NextIndex. Each match becomes an Optimization problem,
 * and results pile up in Problems across calls.
 */
using System;
using System.Collections.Generic;
using EnvDTE;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    internal class ObjectConstructionInLoopEngine
    {
        /// <summary>
        /// Nothing clears this list, so one instance gathers problems from every Process call made
        /// on it.
        /// </summary>
        private List<Problem> m_problems;

        public List<Problem> Problems
        {
            get { return m_problems; }
        }

        public ObjectConstructionInLoopEngine()
        {
            m_problems = new List<Problem>();
        }

        public void Process_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            List<LoopStatementEngine> loopinfos = new List<LoopStatementEngine>();
            loopinfos.AddRange(GetLoopData("ForStatement", usages));
            loopinfos.AddRange(GetLoopData("ForEachStatement", usages));
            loopinfos.AddRange(GetLoopData("WhileStatement", usages));
            loopinfos.AddRange(GetLoopData("DoWhileLoopStatement", usages));
            loopinfos.AddRange(GetLoopData("DoUntilLoopStatement", usages));
            loopinfos.AddRange(GetLoopData("DoLoopWhileUntilStatement", usages));

            // Returning here skips the construction scan when no loop with a body exists.
            if (loopinfos.Count == 0)
                return;//no loop statements found

            List<int> constructions = GetConstructions_VB();
            foreach (LoopStatementEngine loopinfo in loopinfos)
            {
                // Results are not deduplicated across loops, so a node returned for more than one
                // loop yields one problem per loop.
                List<int> foundNodes = Grammar.FindAllChildren(loopinfo.BlockIndex, loopinfo.NextIndex, constructions);

                foreach (int foundnode in foundNodes)
                {
                    // Each problem points at the found identifier node through LocalInfo, with
                    // DeadCodeKind.None.
                    Problem problem = new Problem(new LocalInfo(ceX, foundnode, DeadCodeKind.None), CategoryKind.Optimization,
                        OptimizationKind.ObjectConstructionInLoop);
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Keeps VariableIdentifier nodes whose parent is a VariableDeclarator and whose next
        /// sibling is a NewTag, that is, declarations that create their object with New.
        /// </summary>
        private List<int> GetConstructions_VB()
        {
            List<int> ret = new List<int>();
            List<int> constructionDeclarations = Grammar.FindAll("VariableIdentifier");
            foreach (int constructionDeclaration in constructionDeclarations)
            {
                if (Grammar.GetNodeSymbolID(Grammar.GetParent(constructionDeclaration)) == VB_SymbolID.VariableDeclarator &&
                    Grammar.GetNodeSymbolID(Grammar.GetNextSibling(constructionDeclaration)) == VB_SymbolID.NewTag)
                {
                    ret.Add(constructionDeclaration);
                }
            }

            return ret;
        }

        public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            List<LoopStatementEngine> loopinfos = new List<LoopStatementEngine>();
            loopinfos.AddRange(GetLoopData("for_statement", usages));
            loopinfos.AddRange(GetLoopData("foreach_statement", usages));
            loopinfos.AddRange(GetLoopData("do_statement", usages));
            loopinfos.AddRange(GetLoopData("while_statement", usages));

            if (loopinfos.Count == 0)
                return; //no loop statements found

            List<int> constructions = GetConstructions_CSharp();
            foreach (LoopStatementEngine loopinfo in loopinfos)
            {
                // For C# loops NextIndex is 0, because LoopStatementEngine sets it only in its VB
                // reader.
                List<int> foundNodes = Grammar.FindAllChildren(loopinfo.BlockIndex, loopinfo.NextIndex,
                    constructions);

                foreach (int foundnode in foundNodes)
                {
                    Problem problem = new Problem(new LocalInfo(ceX, foundnode, DeadCodeKind.None), CategoryKind.Optimization,
                        OptimizationKind.ObjectConstructionInLoop);
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Keeps declarators of local declarations outside a for initializer whose second child is
        /// a VariableInitializer with text starting "new ", and returns the declarator's first
        /// child. "new List&lt;int&gt;()" matches, while "new[] { 1 }" does not, since no space
        /// follows new.
        /// </summary>
        private List<int> GetConstructions_CSharp()
        {
            List<int> ret = new List<int>();
            List<int> constructionDeclarations = Grammar.FindAll("variable_declarator");
            foreach (int constructionDeclaration in constructionDeclarations)
            {
                int grandparent = Grammar.GetGrandParent(constructionDeclaration);
                if (Grammar.GetNodeSymbolID(grandparent) == CSharp_SymbolID.LocalVariableDeclaration &&
                    Grammar.GetNodeSymbolID(Grammar.GetParent(grandparent)) != CSharp_SymbolID.ForInitializer) //skip the For Initializer, is a loop statement
                {
                    int initializer = Grammar.GetChild(constructionDeclaration, 2);
                    if (Grammar.GetNodeSymbolID(initializer) == CSharp_SymbolID.VariableInitializer &&
                        Grammar.GetValue(initializer).StartsWith("new "))
                    {
                        ret.Add(Grammar.GetChild(constructionDeclaration));
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Builds an engine for every node with the given symbol and keeps only those with HasBody;
        /// the order of calls in the Process methods sets the order of reported problems.
        /// </summary>
        private List<LoopStatementEngine> GetLoopData(string sLoopSymbolName, List<UsageInfo> usages)
        {
            List<LoopStatementEngine> loopinfos = new List<LoopStatementEngine>();
            List<int> loops = Grammar.FindAll(sLoopSymbolName);
            foreach (int loop in loops)
            {
                LoopStatementEngine loopinfo= new LoopStatementEngine(loop, usages);
                if (loopinfo.HasBody)
                    loopinfos.Add(loopinfo);
            }

            return loopinfos;
        }
    }
}
