/*
 * Finds control blocks nested deeper than the configured limit and records one code-complexity
 * problem for each. Process_VB and Process_CSharp run the same three steps with different grammar
 * rule names and keyword texts. They collect the nodes of each block kind from Grammar.FindAll,
 * then sort them by node index and give each block the nesting level of the closest earlier
 * container plus one. Blocks above Options.CodeComplexity.NestedBlocksValue are then reported.
 * Results build up in a list read through Problems until Dispose drops it.
 */
using System;
using System.Collections.Generic;
using CSDataProvider;
using CSCodeAnalyzer;
using EnvDTE;
using EnvDTE80;
using SyvoRix.CodeSMART10.WindowsManager;
namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	class NestedLoopBlocksEngine : IDisposable
	{
		/// <summary>
		/// One collected block: its grammar node, its nesting level, and the keyword text that both
		/// sizes the highlight and labels the problem; an empty text marks a block that takes part
		/// in the level calculation but is never reported.
		/// </summary>
		private class BlockData
		{
			public int NodeIndex;
			public int HierarchyIndex;
			public string TextToSelect;

			public BlockData(int iNode, string sTextToSelect)
			{
				NodeIndex = iNode;
				// Level 1 means no collected container was found; the hierarchy pass raises it.
				HierarchyIndex = 1;
				TextToSelect = sTextToSelect;
			}
		}

		/// <summary>
		/// Orders blocks ascending by node index; the hierarchy pass looks for a container only
		/// among earlier entries, so this order decides which blocks can be found as parents.
		/// </summary>
		private class BlockComparer : System.Collections.Generic.IComparer<BlockData>                                                                                                             
		{	
			public int Compare(BlockData x, BlockData y)
			{
				return x.NodeIndex < y.NodeIndex ? -1 : 1;
			}	
		}

		/// <summary>
		/// Holds problems from every Process_VB and Process_CSharp call on this instance; neither
		/// method clears it, so repeated calls append.
		/// </summary>
		List<Problem> m_problems;
		public List<Problem> Problems
		{
			get{ return m_problems; }
		}

		public NestedLoopBlocksEngine()
		{
			m_problems = new List<Problem>();
		}

		/// <summary>
		/// Nodes come from Grammar.FindAll, not from typeinfo or ceX; ceX is used only to build
		/// each problem's LocalInfo location.
		/// </summary>
		public void Process_VB(TypeInfo typeinfo, CodeElement ceX)
		{
			List<BlockData> blocks = new List<BlockData>();
			//collect all blocks in array
			List<int> blk_items;
			blk_items = Grammar.FindAll("ForStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "For"));
			blk_items = Grammar.FindAll("ForEachStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "For Each"));
			blk_items = Grammar.FindAll("WhileStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "While"));
			blk_items = Grammar.FindAll("DoWhileLoopStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "Do"));
			blk_items = Grammar.FindAll("DoUntilLoopStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "Do"));
			blk_items = Grammar.FindAll("DoLoopWhileUntilStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "Do"));
			blk_items = Grammar.FindAll("IfThenStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "If"));
			// ElseIf and Else get empty text, so they still count in the level calculation but the
			// report step skips them.
			blk_items = Grammar.FindAll("ElseIfStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, ""));
			blk_items = Grammar.FindAll("ElseStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, ""));
			blk_items = Grammar.FindAll("SelectStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "Select Case"));
			blk_items = Grammar.FindAll("SyncLockStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "SyncLock"));
			blk_items = Grammar.FindAll("UsingStatement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "Using"));
			// Try, Catch and Finally are collected only when this option is on; otherwise they are
			// neither reported nor counted as levels for blocks within them.
			if(Options.CodeComplexity.NestedBlocksTryCatchFinally)
			{
				blk_items = Grammar.FindAll("TryStatement");
				foreach(int i in blk_items)
					blocks.Add(new BlockData(i, "Try"));
				blk_items = Grammar.FindAll("CatchStatement");
				foreach(int i in blk_items)
					blocks.Add(new BlockData(i, ""));
				blk_items = Grammar.FindAll("FinallyStatement");
				foreach(int i in blk_items)
					blocks.Add(new BlockData(i, ""));
			}
			//sort blocks by nodeIndex ascending
			blocks.Sort(new BlockComparer());

			//create a hierarchy of blocks (block's hierarchy index is a nesting level of block)
			for(int j = 1; j < blocks.Count; j++)
			{
				// Walks back from the nearest earlier block and stops at the first one IsChildOf
				// accepts as container, taking its level plus one; that level is already final
				// because k < j. Example: an If at node 10 gets level 1, a For at 15 inside it
				// gets 2, and a While at 20 inside the For gets 3.
				for(int k = j-1; k >= 0; k--)
				{
					if(Utils.IsChildOf(blocks[j].NodeIndex, blocks[k].NodeIndex))
					{
						blocks[j].HierarchyIndex = blocks[k].HierarchyIndex + 1;
						break;
					}
				}
			}

			//create problems for blocks higher than permitted
			foreach(BlockData block in blocks)
			{
				// With a limit of 2, the While above is reported with the text "While:3".
				if(block.TextToSelect.Length > 0 && block.HierarchyIndex > Options.CodeComplexity.NestedBlocksValue)
				{
					LocalInfo info = new LocalInfo(ceX, block.NodeIndex);
					// The selection stays on the keyword's line and spans its length, so "For
					// Each" starting at column 5 ends at column 13.
					info.EndLine = info.Line;
					info.EndCol = info.Col + block.TextToSelect.Length;
					Problem p = new Problem(info, CategoryKind.CodeComplexity,
						(int)CodeComplexityKind.NestedBlocks, block.TextToSelect + ":" + block.HierarchyIndex.ToString());
					m_problems.Add(p);
				}
			}
		}

		/// <summary>
		/// Same steps as Process_VB with C# rule names and lowercase keywords; it also collects
		/// checked and unchecked blocks.
		/// </summary>
		public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX)
		{
			List<BlockData> blocks = new List<BlockData>();
			//collect all blocks in array
			List<int> blk_items;
			blk_items = Grammar.FindAll("for_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "for"));
			blk_items = Grammar.FindAll("foreach_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "foreach"));
			blk_items = Grammar.FindAll("do_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "do"));
			blk_items = Grammar.FindAll("while_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "while"));
			blk_items = Grammar.FindAll("if_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "if"));
			blk_items = Grammar.FindAll("elseif_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, ""));
			blk_items = Grammar.FindAll("else_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, ""));
			blk_items = Grammar.FindAll("switch_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "switch"));
			blk_items = Grammar.FindAll("lock_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "lock"));
			blk_items = Grammar.FindAll("checked_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "checked"));
			blk_items = Grammar.FindAll("unchecked_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "unchecked"));
			blk_items = Grammar.FindAll("using_statement");
			foreach(int i in blk_items)
				blocks.Add(new BlockData(i, "using"));
			if(Options.CodeComplexity.NestedBlocksTryCatchFinally)
			{
				blk_items = Grammar.FindAll("try_statement");
				foreach(int i in blk_items)
					blocks.Add(new BlockData(i, "try")); 
				blk_items = Grammar.FindAll("catch_statement");
				foreach(int i in blk_items)
					blocks.Add(new BlockData(i, "")); 
				blk_items = Grammar.FindAll("finally_statement");
				foreach(int i in blk_items)
					blocks.Add(new BlockData(i, "")); 
			}
			//sort blocks by nodeIndex ascending
			blocks.Sort(new BlockComparer());

			//create a hierarchy of blocks (block's hierarchy index is a nesting level of block)
			for(int j = 1; j < blocks.Count; j++)
			{
				for(int k = j-1; k >= 0; k--)
				{
					if(Utils.IsChildOf(blocks[j].NodeIndex, blocks[k].NodeIndex))
					{
						blocks[j].HierarchyIndex = blocks[k].HierarchyIndex + 1;
						break;
					}
				}
			}

			//create problems for blocks higher than permitted
			foreach(BlockData block in blocks)
			{
				// A foreach at level 4 with a limit of 3 yields "foreach:4".
				if(block.TextToSelect.Length > 0 && block.HierarchyIndex > Options.CodeComplexity.NestedBlocksValue)
				{
					LocalInfo info = new LocalInfo(ceX, block.NodeIndex);
					info.EndLine = info.Line;
					info.EndCol = info.Col + block.TextToSelect.Length;
					Problem p = new Problem(info, CategoryKind.CodeComplexity,
						(int)CodeComplexityKind.NestedBlocks, block.TextToSelect + ":" + block.HierarchyIndex.ToString());
					m_problems.Add(p);
				}
			}
		}

		#region Implementation of IDisposable
		/// <summary>
		/// After Dispose, Problems returns null.
		/// </summary>
		public void Dispose()
		{
			m_problems = null;
		}
		#endregion
	}
}
