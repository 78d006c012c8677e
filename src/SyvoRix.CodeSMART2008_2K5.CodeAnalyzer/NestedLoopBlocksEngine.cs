/*
 * Finds control blocks nested deeper than a configured limit in VB or C# code and records one
 * code-complexity problem per offending block. Each Process method gathers block nodes from
 * Grammar by statement symbol, sorts them by node index, and gives each one a depth one greater
 * than that of the closest earlier block that contains it. A block is reported only when its depth
 * exceeds Options.CodeComplexity.NestedBlocksValue and it carries a keyword to select. Problems
 * from every call build up in one list, which Dispose releases.
 */
using System;
using System.Collections.Generic;
using System.Collections;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
/// <summary>
/// A negine that processes types, members and local scopes trying to detect
/// a situation when there are too many loops/blocks nested.
/// </summary>

internal class NestedLoopBlocksEngine : IDisposable
{
    /// <summary>
    /// One found block: its Grammar node, its computed nesting depth and the keyword that the
    /// reported problem selects in the editor.
    /// </summary>
    class BlockData
    {
        public int NodeIndex;
        /// <summary>
        /// Nesting depth. It starts at 1 for a block that no earlier block contains and is raised
        /// during the backward scan in the Process methods.
        /// </summary>
        public int HierarchyIndex;
        /// <summary>
        /// An empty string marks a continuation block (Else, ElseIf, Catch, Finally). It still
        /// counts as a nesting level for blocks inside it but is never reported itself.
        /// </summary>
        public string TextToSelect;
        
        public BlockData(int iNode, string sTextToSelect)
        {
            NodeIndex = iNode;
            HierarchyIndex = 1;
            TextToSelect = sTextToSelect;
        }
    }

    class BlockComparer : IComparer<BlockData>
    {
        /// <summary>
        /// Orders blocks by ascending node index. Equal indexes are never compared as equal; the
        /// comparer returns 1 for them.
        /// </summary>
        public int Compare(BlockData x, BlockData y)
        {
            if (x.NodeIndex < y.NodeIndex)
            {
                return -1;
            }
            
            return 1;
        }
    }

    /// <summary>
    /// After Dispose this returns null.
    /// </summary>
    public List<Problem> Problems
    {
        get { return m_problems; }
    }

    /// <summary>
    /// Never cleared between Process calls, so problems from several scopes accumulate here until
    /// the caller reads them.
    /// </summary>
    private List<Problem> m_problems = null;

    public NestedLoopBlocksEngine()
    {
        m_problems = new List<Problem>();
    }

    /// <summary>
    /// Grammar is not passed in, so the blocks found are those in whatever tree Grammar holds when
    /// this runs. The typeinfo argument is not read here.
    /// </summary>
    public void Process_VB(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
    {
        List<BlockData> blocks = new List<BlockData>();

        int[] loops = Grammar.FindAll("ForStatement").ToArray();
        
        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "For"));
        }
        
        loops = Grammar.FindAll("ForEachStatement").ToArray();
        
        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "For Each"));
        }

        loops = Grammar.FindAll("WhileStatement").ToArray();
        
        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "While"));
        }

        loops = Grammar.FindAll("DoWhileLoopStatement").ToArray();
        
        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "Do"));
        }

        loops = Grammar.FindAll("DoUntilLoopStatement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "Do"));
        }

        loops = Grammar.FindAll("DoLoopWhileUntilStatement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "Do"));
        }

        loops = Grammar.FindAll("IfThenStatement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "If"));
        }

        loops = Grammar.FindAll("ElseIfStatement").ToArray();

        foreach (int node in loops)
        {
            // ElseIf gets no keyword, so an over-deep ElseIf is not reported, though blocks
            // beneath it are still counted against the limit.
            blocks.Add(new BlockData(node, ""));
        }

        loops = Grammar.FindAll("ElseStatement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, ""));
        }

        loops = Grammar.FindAll("SelectStatement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "Select Case"));
        }

        loops = Grammar.FindAll("SyncLockStatement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "SyncLock"));
        }

        loops = Grammar.FindAll("UsingStatement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "Using"));
        }

        //optional blocks
        if (Options.CodeComplexity.NestedBlocksTryCatchFinally)
        {
            // With this option off, Try/Catch/Finally add no depth, so code inside them counts as
            // one or more levels shallower.
            loops = Grammar.FindAll("TryStatement").ToArray();

            foreach (int node in loops)
            {
                blocks.Add(new BlockData(node, "Try"));
            }

            loops = Grammar.FindAll("CatchStatement").ToArray();

            foreach (int node in loops)
            {
                blocks.Add(new BlockData(node, ""));
            }

            loops = Grammar.FindAll("FinallyStatement").ToArray();

            foreach (int node in loops)
            {
                blocks.Add(new BlockData(node, ""));
            }
            
        }

        //sorting by absolute location within code tree
        blocks.Sort(new BlockComparer());

        //calculating relative location within code tree
        for (int i = 1; i < blocks.Count; i++)
        {
            // Scans backward to the nearest earlier block that contains block i. Example: While >
            // If > For gives depths 1, 2 and 3, because For finds If first and takes 2 + 1.
            for (int j = i - 1; j >= 0; j--)
            {
                if (Utils.IsChildOf(blocks[i].NodeIndex, blocks[j].NodeIndex))
                {
                    blocks[i].HierarchyIndex = blocks[j].HierarchyIndex + 1;
                    break;
                }
            }
        }
        
        foreach (BlockData block in blocks)
        {
            // Skips continuation blocks, which have an empty keyword.
            if (block.TextToSelect.Length > 0)
            {
                // adjusting the threshold
                if (block.HierarchyIndex > Options.CodeComplexity.NestedBlocksValue)
                {
                    //adding
                    LocalInfo x = new LocalInfo(ceX, block.NodeIndex);
                    
                    // The selection covers only the keyword on its start line. For example, "For
                    // Each" at column 9 gives an end column of 17.
                    x.EndLine = x.Line;
                    x.EndCol = x.Col + block.TextToSelect.Length;

                    // The additional info reads keyword:depth. For example, with a limit of 2 the
                    // For above is reported as "For:3".
                    Problem prob = new Problem(x, CategoryKind.CodeComplexity, (int)CodeComplexityKind.NestedBlocks, block.TextToSelect + ":" + block.HierarchyIndex.ToString());

                    m_problems.Add(prob);
                }
            }
        }
    }

    /// <summary>
    /// Same algorithm as Process_VB, using the C# grammar symbol names. It also counts checked and
    /// unchecked blocks, for which VB has no equivalent.
    /// </summary>
    public void Process_CSharp(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
    {
        List<BlockData> blocks = new List<BlockData>();

        int[] loops = Grammar.FindAll("for_statement").ToArray();
        
        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "for"));
        }
        
        loops = Grammar.FindAll("foreach_statement").ToArray();
        
        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "foreach"));
        }

        loops = Grammar.FindAll("do_statement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "do"));
        }
        
        loops = Grammar.FindAll("while_statement").ToArray();
        
        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "while"));
        }

        loops = Grammar.FindAll("if_statement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "if"));
        }

        loops = Grammar.FindAll("elseif_statement").ToArray();

        foreach (int node in loops)
        {
            // As in VB, else-if, else, catch and finally carry empty text, so they add depth but
            // are never reported.
            blocks.Add(new BlockData(node, ""));
        }

        loops = Grammar.FindAll("else_statement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, ""));
        }

        loops = Grammar.FindAll("switch_statement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "switch"));
        }

        loops = Grammar.FindAll("lock_statement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "lock"));
        }

        loops = Grammar.FindAll("checked_statement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "checked"));
        }

        loops = Grammar.FindAll("unchecked_statement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "unchecked"));
        }

        loops = Grammar.FindAll("using_statement").ToArray();

        foreach (int node in loops)
        {
            blocks.Add(new BlockData(node, "using"));
        }

        //optional blocks
        if (Options.CodeComplexity.NestedBlocksTryCatchFinally)
        {
            loops = Grammar.FindAll("try_statement").ToArray();

            foreach (int node in loops)
            {
                blocks.Add(new BlockData(node, "try"));
            }

            loops = Grammar.FindAll("catch_statement").ToArray();

            foreach (int node in loops)
            {
                blocks.Add(new BlockData(node, ""));
            }

            loops = Grammar.FindAll("finally_statement").ToArray();

            foreach (int node in loops)
            {
                blocks.Add(new BlockData(node, ""));
            }
            
        }

        //sorting by absolute location within code tree
        blocks.Sort(new BlockComparer());


        //calculating relative location within code tree
        for (int i = 1; i < blocks.Count; i++)
        {
            for (int j = i - 1; j >= 0; j--)
            {
                // A block with no containing earlier block keeps depth 1, so top-level blocks are
                // reported only when the limit is below 1.
                if (Utils.IsChildOf(blocks[i].NodeIndex, blocks[j].NodeIndex))
                {
                    blocks[i].HierarchyIndex = blocks[j].HierarchyIndex + 1;
                    break;
                }
            }
        }
        
        foreach (BlockData block in blocks)
        {
            if (block.TextToSelect.Length > 0)
            {
                // adjusting the threshold
                if (block.HierarchyIndex > Options.CodeComplexity.NestedBlocksValue)
                {
                    //adding
                    LocalInfo x = new LocalInfo(ceX, block.NodeIndex);
                    
                    x.EndLine = x.Line;
                    // For example, "foreach" at column 13 gives an end column of 20, so only the
                    // keyword is selected.
                    x.EndCol = x.Col + block.TextToSelect.Length;

                    Problem prob = new Problem(x, CategoryKind.CodeComplexity, (int)CodeComplexityKind.NestedBlocks, block.TextToSelect + ":" + block.HierarchyIndex.ToString());

                    m_problems.Add(prob);
                }
            }
        }
    }


    #region IDisposable Members

    /// <summary>
    /// Drops the problem list. Calling Process after this throws, because the list it adds to is
    /// null.
    /// </summary>
    public void Dispose()
    {
        m_problems = null;
    }

    #endregion
}

}
