/*
 * Reports local variables initialised with a new construction inside a loop body as Optimization
 * problems. Each Process method builds a LoopStatementEngine for every node of each loop symbol,
 * keeping only those with a body. If no loop remains, it returns before collecting constructions.
 * Otherwise it gathers the construction nodes once from the whole tree and, for each loop, asks
 * Grammar.FindAllChildren for those lying between the loop's BlockIndex and NextIndex. Every hit
 * becomes a LocalInfo-based Problem in m_problems, which keeps accumulating across calls.
 */
using System.Collections.Generic;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    class ObjectConstructionInLoopEngine
    {
        private List<Problem> m_problems;
        public List<Problem> Problems { get { return m_problems; } }

        public ObjectConstructionInLoopEngine()
        {
            m_problems = new List<Problem>();
        }
        
        #region VB

        public void Process_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            List<LoopStatementEngine> loops = new List<LoopStatementEngine>();
            loops.AddRange(this.GetLoopData("ForStatement", usages));
            loops.AddRange(this.GetLoopData("ForEachStatement", usages));
            loops.AddRange(this.GetLoopData("WhileStatement", usages));
            loops.AddRange(this.GetLoopData("DoWhileLoopStatement", usages));
            loops.AddRange(this.GetLoopData("DoUntilLoopStatement", usages));
            loops.AddRange(this.GetLoopData("DoLoopWhileUntilStatement", usages));

            if (loops.Count == 0)
                return;

            // Computed once for the whole tree and shared by all loops, because only the loop
            // bounds differ per iteration.
            List<int> constructions = this.GetConstructions_VB();
            
            foreach (LoopStatementEngine engine in loops)
            {
                foreach (int index in Grammar.FindAllChildren(engine.BlockIndex, engine.NextIndex, constructions))
                {
                    // DeadCodeKind.None marks the entry as a plain local reference located by the
                    // identifier node.
                    LocalInfo li = new LocalInfo(ceX, index, DeadCodeKind.None);
                    Problem problem = new Problem(li, CategoryKind.Optimization, 3);
                    m_problems.Add(problem);
                }
            }
        }

        private List<int> GetConstructions_VB()
        {
            //Dim v As ABC = New ABC()
            //Dim v = New ABC()

            List<int> constructions = new List<int>();
            foreach (int index in Grammar.FindAll("VariableIdentifier"))
            {
                // A VariableIdentifier counts only when its parent is a VariableDeclarator and its
                // next sibling is the NewTag node; the identifier itself is recorded.
                int p = Grammar.GetParent(index);
                if (Grammar.GetNodeSymbolID(p) == VB_SymbolID.VariableDeclarator &&
                    Grammar.GetNodeSymbolID(Grammar.GetNextSibling(index)) == VB_SymbolID.NewTag)
                    constructions.Add(index);
            }

            return constructions;
        }

        #endregion

        #region CSharp

        public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            List<LoopStatementEngine> loops = new List<LoopStatementEngine>();
            loops.AddRange(this.GetLoopData("for_statement", usages));
            loops.AddRange(this.GetLoopData("foreach_statement", usages));
            loops.AddRange(this.GetLoopData("do_statement", usages));
            loops.AddRange(this.GetLoopData("while_statement", usages));

            if (loops.Count == 0)
                return;

            List<int> constructions = this.GetConstructions_CSharp();

            foreach (LoopStatementEngine engine in loops)
            {
                // For C# loops NextIndex is 0, because LoopStatementEngine sets it only for VB.
                foreach (int index in Grammar.FindAllChildren(engine.BlockIndex, engine.NextIndex, constructions))
                {
                    LocalInfo li = new LocalInfo(ceX, index, DeadCodeKind.None);
                    Problem problem = new Problem(li, CategoryKind.Optimization, 3);
                    m_problems.Add(problem);
                }
            }
        }

        private List<int> GetConstructions_CSharp()
        {
            List<int> constructions = new List<int>();

            foreach (int index in Grammar.FindAll("variable_declarator"))
            {
                int p = Grammar.GetGrandParent(index);
                // The grandparent must be a local declaration not directly under a
                // for_initializer, so "for (var e = new X(); ...)" is excluded while declarations
                // in the body qualify.
                if (Grammar.GetNodeSymbolID(p) == CSharp_SymbolID.LocalVariableDeclaration &&
                    Grammar.GetNodeSymbolID(Grammar.GetParent(p)) != CSharp_SymbolID.ForInitializer)
                {
                    int i = Grammar.GetChild(index, 2);
                    if (Grammar.GetNodeSymbolID(i) == CSharp_SymbolID.VariableInitializer)
                    {
                        // Requires the initializer text to begin with "new " including the space,
                        // so an initializer such as "(new X())" or "Create()" is skipped.
                        if (Grammar.GetValue(i).StartsWith("new "))
                            constructions.Add(Grammar.GetChild(index));
                    }
                }
            }

            return constructions;
        }

        #endregion

        private List<LoopStatementEngine> GetLoopData(string sLoopSymbolName, List<UsageInfo> usages)
        {
            List<LoopStatementEngine> loops = new List<LoopStatementEngine>();

            foreach (int index in Grammar.FindAll(sLoopSymbolName))
            {
                // A new LoopStatementEngine is built per loop node, so its variable names are
                // computed from the usages even when the loop is then dropped for having no body.
                LoopStatementEngine lse = new LoopStatementEngine(index, usages);

                // Ignore statement without a block
                if (lse.HasBody)
                    loops.Add(lse);
            }

            return loops;
        }
    }
}
