using System;
using System.Collections;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	internal class NestedLoopBlocksEngine: IDisposable
	{
		/// <summary>
		/// One control block found in the parse tree: its node index, its nesting depth and the
		/// keyword shown in the report.
		/// </summary>
		private class BlockData
		{
			public int NodeIndex;
			public int HierarchyIndex;
			public string TextToSelect;

			public BlockData(int iNode, string sTextToSelect)
			{
				NodeIndex = iNode;
				// Every block starts at depth 1; it stays 1 when no enclosing block is found, such
				// as the first block after sorting.
				HierarchyIndex = 1;
				TextToSelect = sTextToSelect;
			}
		}

		private class BlockComparer: IComparer
		{
			public int Compare(object x, object y)
			{
				BlockData a = x as BlockData;
				BlockData b = y as BlockData;
				try
				{
					// Never returns 0 for a real pair, so two blocks with the same node index are
					// ordered arbitrarily. Only the catch, entered when either item is not a
					// BlockData, yields 0.
					if (a.NodeIndex < b.NodeIndex)
					{
						return -1;
					}

					return 1;
				}
				catch
				{
					return 0;
				}
			}
		}

		// Access properties
		private ProblemCollection m_problems = null;
		public ProblemCollection Problems { get { return m_problems; } }

		// Constructor
		public NestedLoopBlocksEngine()
		{
			m_problems = new ProblemCollection();
		}

		// Algorithm for VB
		public void Process_VB(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
		{
			ArrayList arrBlocks = new ArrayList();

			// Retrieve all for loop blocks
			foreach (int i in Grammar.FindAll("ForStatement"))
			{
				arrBlocks.Add(new BlockData(i, "For"));
			}

			// Retrieve all foreach loop blocks
			foreach (int i in Grammar.FindAll("ForEachStatement"))
			{
				arrBlocks.Add(new BlockData(i, "For Each"));
			}

			// Retrieve all while loop blocks
			foreach (int i in Grammar.FindAll("WhileStatement"))
			{
				arrBlocks.Add(new BlockData(i, "While"));
			}

			// Retrieve all do-while loop blocks
			foreach (int i in Grammar.FindAll("DoWhileLoopStatement"))
			{
				arrBlocks.Add(new BlockData(i, "Do"));
			}

			// Retrieve all do-until loop blocks
			foreach (int i in Grammar.FindAll("DoUntilLoopStatement"))
			{
				arrBlocks.Add(new BlockData(i, "Do"));
			}

			// Retrieve all do-while (or not) loop blocks
			foreach (int i in Grammar.FindAll("DoLoopWhileUntilStatement"))
			{
				arrBlocks.Add(new BlockData(i, "Do"));
			}

            foreach (int i in Grammar.FindAll("IfThenStatement"))
            {
                arrBlocks.Add(new BlockData(i, "If"));
            }


            foreach (int i in Grammar.FindAll("ElseIfStatement"))
            {
                // Else-if and else branches get empty text so they count as nesting levels without
                // being reported on their own.
                arrBlocks.Add(new BlockData(i, ""));
            }


            foreach (int i in Grammar.FindAll("ElseStatement"))
            {
                arrBlocks.Add(new BlockData(i, ""));
            }


            foreach (int i in Grammar.FindAll("SelectStatement"))
            {
                arrBlocks.Add(new BlockData(i, "Select Case"));
            }

			// Retrieve all synclock blocks
			foreach (int i in Grammar.FindAll("SyncLockStatement"))
			{
				arrBlocks.Add(new BlockData(i, "SyncLock"));
			}

			// Retrieve all using blocks
			foreach (int i in Grammar.FindAll("UsingStatement"))
			{
				arrBlocks.Add(new BlockData(i, "Using"));
			}

			// Try, catch and finally blocks only count toward nesting when the option is on; when
			// it is off, a loop inside a try is measured as if the try were absent.
			if ( Options.CodeComplexity.NestedBlocksTryCatchFinally == true)
			{
				// Retrieve all try blocks
				foreach (int i in Grammar.FindAll("TryStatement"))
				{
					arrBlocks.Add(new BlockData(i, "Try"));
				}

				// Retrieve all catch blocks
				foreach (int i in Grammar.FindAll("CatchStatement"))
				{
					arrBlocks.Add(new BlockData(i, ""));
				}

				// Retrieve all finally blocks
				foreach (int i in Grammar.FindAll("FinallyStatement"))
				{
					arrBlocks.Add(new BlockData(i, ""));
				}
			}

			// Sort the whole block list
			arrBlocks.Sort(new BlockComparer());

			// Assign complexity index to each block
			for (int i = 1; i < arrBlocks.Count; i++) 
			{
				// Scans backwards so the nearest enclosing block found first is the innermost
				// ancestor, because the list is sorted by node index and a parent precedes its
				// children; the child's depth is that parent's depth plus one.
				for (int j = i - 1; j >= 0; j--) 
				{
					if(Utils.IsChildOf(((BlockData)arrBlocks[i]).NodeIndex, ((BlockData)arrBlocks[j]).NodeIndex))
					{
						((BlockData)arrBlocks[i]).HierarchyIndex = ((BlockData)arrBlocks[j]).HierarchyIndex + 1;
						// Stopping at the first ancestor matters: continuing would let an outer
						// block overwrite the depth with a smaller value.
						break;
					}
				}
			}

			foreach(BlockData bd in arrBlocks)
			{
				// Blocks with empty selection text (else, else-if, catch, finally) still take part
				// in depth counting, so they deepen their children, but are never reported
				// themselves. Example: with a limit of 2, a for inside an else inside an if has
				// depth 3 and is reported as "for:3".
				if(bd.TextToSelect.Length > 0 && bd.HierarchyIndex > Options.CodeComplexity.NestedBlocksValue)
				{
					IElement element = new LocalInfo(ceX, bd.NodeIndex);
					// The message has the form "keyword:depth", such as "While:4".
					Problem problem = new Problem(element, CategoryKind.CodeComplexity, 9, bd.TextToSelect + ":" + bd.HierarchyIndex.ToString());
					m_problems.Add(problem);
				}
			}
		}

		// Algorithm for C#
		public void Process_CSharp(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
		{
			// Same algorithm as Process_VB using the C# grammar rule names; checked and unchecked
			// blocks also count here.
			ArrayList arrBlocks = new ArrayList();

			// Retrieve all for loop blocks
			foreach (int i in Grammar.FindAll("for_statement"))
			{
				arrBlocks.Add(new BlockData(i, "for"));
			}

			// Retrieve all foreach loop blocks
			foreach (int i in Grammar.FindAll("foreach_statement"))
			{
				arrBlocks.Add(new BlockData(i, "foreach"));
			}

			// Retrieve all do-while loop blocks
			foreach (int i in Grammar.FindAll("do_statement"))
			{
				arrBlocks.Add(new BlockData(i, "do"));
			}

			// Retrieve all while loop blocks
			foreach (int i in Grammar.FindAll("while_statement"))
			{
				arrBlocks.Add(new BlockData(i, "while"));
			}

            // Retrieve all if blocks
            foreach (int i in Grammar.FindAll("if_statement"))
            {
                arrBlocks.Add(new BlockData(i, "if"));
            }


            // Same as the VB branch: these branches add depth but are not reported.
            foreach (int i in Grammar.FindAll("elseif_statement"))
            {
                arrBlocks.Add(new BlockData(i, ""));
            }


            foreach (int i in Grammar.FindAll("else_statement"))
            {
                arrBlocks.Add(new BlockData(i, ""));
            }

			// Retrieve all switch blocks
			foreach (int i in Grammar.FindAll("switch_statement"))
			{
				arrBlocks.Add(new BlockData(i, "switch"));
			}

			// Retrieve all lock blocks
			foreach (int i in Grammar.FindAll("lock_statement"))
			{
				arrBlocks.Add(new BlockData(i, "lock"));
			}

			// Retrieve all checked blocks
			foreach (int i in Grammar.FindAll("checked_statement"))
			{
				arrBlocks.Add(new BlockData(i, "checked"));
			}

			// Retrieve all unchecked blocks
			foreach (int i in Grammar.FindAll("unchecked_statement"))
			{
				arrBlocks.Add(new BlockData(i, "unchecked"));
			}

			// Retrieve all using blocks
			foreach (int i in Grammar.FindAll("using_statement"))
			{
				arrBlocks.Add(new BlockData(i, "using"));
			}


			if (Options.CodeComplexity.NestedBlocksTryCatchFinally == true)
			{
				// Retrieve all try blocks
				foreach (int i in Grammar.FindAll("try_statement"))
				{
					arrBlocks.Add(new BlockData(i, "try"));
				}

				// Retrieve all catch blocks
				foreach (int i in Grammar.FindAll("catch_statement"))
				{
					arrBlocks.Add(new BlockData(i, ""));
				}

				// Retrieve all finally blocks
				foreach (int i in Grammar.FindAll("finally_statement"))
				{
					arrBlocks.Add(new BlockData(i, ""));
				}
			}

			// Sort the whole block list
			arrBlocks.Sort(new BlockComparer());

			// Assign complexity index to each block
			for (int i = 1; i < arrBlocks.Count; i++) 
			{
				for (int j = i - 1; j >= 0; j--) 
				{
					if(Utils.IsChildOf(((BlockData)arrBlocks[i]).NodeIndex, ((BlockData)arrBlocks[j]).NodeIndex))
					{
						((BlockData)arrBlocks[i]).HierarchyIndex = ((BlockData)arrBlocks[j]).HierarchyIndex + 1;
						break;
					}
				}
			}

			foreach(BlockData bd in arrBlocks)
			{
				if(bd.TextToSelect.Length > 0 && bd.HierarchyIndex > Options.CodeComplexity.NestedBlocksValue)
				{
					IElement element = new LocalInfo(ceX, bd.NodeIndex);
					Problem problem = new Problem(element, CategoryKind.CodeComplexity, 9, bd.TextToSelect + ":" + bd.HierarchyIndex.ToString());
					m_problems.Add(problem);
				}
			}
		}

		// Dispose back
		public void Dispose()
		{
			// Releases the collection; Problems returns null after disposal.
			m_problems = null;
		}
	}
}
