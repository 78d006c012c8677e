/*
 * Reads one loop node from the Grammar tree and exposes its body node, its following node (VB
 * only), whether it has a body, and the names of its loop or condition variables. The constructor
 * picks the VB or C# reader from Utils.Language. For any other language only the node index is
 * set, so HasBody is false and VarNames is null. The loop engines use BlockIndex and NextIndex as
 * the range passed to FindAllChildren, and VarNames as names the loop changes.
 */
using System.Windows.Forms;
using System.Collections.Specialized;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	// ================================================================================
	internal class LoopStatementEngine
	{
		private int m_nodeIndex;
		private StringCollection m_varNames;
		private int m_nodeSymbolID;
		private int m_blockIndex;
		/// <summary>
		/// Only the VB reader sets this; it stays 0 for C# loops.
		/// </summary>
		private int m_nextIndex;
		/// <summary>
		/// The loop engines keep a loop only when this is true.
		/// </summary>
		private bool m_hasBody;
		// ======================================================
		public LoopStatementEngine (int iNode, UsageInfoCollection usages)
		{
			// データリセット
			m_nodeIndex = iNode;

			// 文法依存チェック
			if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
			{
				GetData_VB (usages);
			}
			else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
			{
				GetData_CSharp (usages);
			}
		}
		// ======================================================
		private void GetData_CSharp (UsageInfoCollection usages)
		{
			int iChild;

			m_nodeSymbolID = Grammar.GetNodeSymbolID (m_nodeIndex);

			m_varNames = new StringCollection();

			if (m_nodeSymbolID == CSharp_SymbolID.ForStatement)
			{
				m_blockIndex = Grammar.GetChild (m_nodeIndex, Grammar.GetNumChildren (m_nodeIndex));
				m_hasBody = (Grammar.GetNodeSymbolID (m_blockIndex) == CSharp_SymbolID.EmbeddedStatement);
				// The for initializer is read two levels down. A local declaration yields the text
				// of the child reached through its child at index 2, giving i for for (int i = 0;
				// ...). Otherwise the text of a direct PrimaryExpression child is used if one
				// exists, which is a nonzero index.
				iChild = Grammar.GetChild (m_nodeIndex);

				iChild = Grammar.GetChild (iChild);

				if (Grammar.GetNodeSymbolID(iChild) == CSharp_SymbolID.LocalVariableDeclaration)
				{
					iChild = Grammar.GetChild (iChild, 2);

					iChild = Grammar.GetChild (iChild);

					if (Grammar.GetNodeSymbolID(iChild) == CSharp_SymbolID.VariableDeclarator)
					{
						iChild = Grammar.GetChild (iChild);
						m_varNames.Add (Grammar.GetValue (iChild));
					}
				}
				else
				{
					int iDirectChild = Grammar.GetDirectChild (iChild, CSharp_SymbolID.PrimaryExpression);
					if (iDirectChild != 0)
					{
						m_varNames.Add (Grammar.GetValue (iDirectChild));
					}
				}
			}
			else if (m_nodeSymbolID == CSharp_SymbolID.ForEachStatement)
			{
				m_blockIndex = Grammar.GetChild (m_nodeIndex, Grammar.GetNumChildren (m_nodeIndex));
				m_hasBody = (Grammar.GetNodeSymbolID (m_blockIndex) == CSharp_SymbolID.EmbeddedStatement);
				// The foreach child at index 2 is taken as the iteration variable's text.
				iChild = Grammar.GetChild (m_nodeIndex, 2);

				m_varNames.Add (Grammar.GetValue (iChild));
			}
			else if (m_nodeSymbolID == CSharp_SymbolID.WhileStatement)
			{
				m_blockIndex = Grammar.GetChild (m_nodeIndex, Grammar.GetNumChildren (m_nodeIndex));
				m_hasBody = (Grammar.GetNodeSymbolID (m_blockIndex) == CSharp_SymbolID.EmbeddedStatement);
				// While and do loops have no loop variable, so the unqualified names read in the
				// condition stand in as VarNames. The condition is the first child for while and
				// the child at the child-count position for do.
				iChild = Grammar.GetChild (m_nodeIndex);

				m_varNames = GetVariableNames (iChild, usages);
			}
			else if (m_nodeSymbolID == CSharp_SymbolID.DoStatement)
			{
				m_blockIndex = Grammar.GetChild (m_nodeIndex);
				m_hasBody = (Grammar.GetNodeSymbolID (m_blockIndex) == CSharp_SymbolID.EmbeddedStatement);
				iChild = Grammar.GetChild (m_nodeIndex, Grammar.GetNumChildren (m_nodeIndex));

				m_varNames = GetVariableNames (iChild, usages);
			}
		}
		// ======================================================
		private void GetData_VB (UsageInfoCollection usages)
		{
			int iChild;
			int iCount;

			m_nodeSymbolID = Grammar.GetNodeSymbolID (m_nodeIndex);

			m_varNames = new StringCollection();

			if (m_nodeSymbolID == VB_SymbolID.ForStatement
				|| m_nodeSymbolID == VB_SymbolID.ForEachStatement)
			{
				iCount = Grammar.GetNumChildren (m_nodeIndex);
				m_blockIndex = Grammar.GetChild (m_nodeIndex, iCount-1);
				m_nextIndex = Grammar.GetChild (m_nodeIndex, iCount);
				m_varNames.Add (Grammar.GetValue(Grammar.GetChild (m_nodeIndex)));
			}
			else if (m_nodeSymbolID == VB_SymbolID.WhileStatement
				|| m_nodeSymbolID == VB_SymbolID.DoWhileLoopStatement
				|| m_nodeSymbolID == VB_SymbolID.DoUntilLoopStatement)
			{
				iCount = Grammar.GetNumChildren (m_nodeIndex);
				m_blockIndex = Grammar.GetChild (m_nodeIndex, iCount-1);
				m_nextIndex = Grammar.GetChild (m_nodeIndex, iCount);
				m_varNames = GetVariableNames (Grammar.GetChild(m_nodeIndex), usages);
			}
			else if (m_nodeSymbolID == VB_SymbolID.DoLoopWhileUntilStatement)
			{
				// Do ... Loop While/Until uses fixed indexes 2 and 3. It takes its condition from
				// the last child's child, and only when that is a BooleanExpression; otherwise
				// VarNames stays empty.
				m_blockIndex = Grammar.GetChild (m_nodeIndex, 2);
				m_nextIndex = Grammar.GetChild (m_nodeIndex, 3);
				iChild = Grammar.GetChild (m_nodeIndex, Grammar.GetNumChildren (m_nodeIndex));
				iChild = Grammar.GetChild (iChild);

				if (Grammar.GetNodeSymbolID (iChild) == VB_SymbolID.BooleanExpression)
				{
					m_varNames = GetVariableNames (iChild, usages);
				}
			}
			// HasBody is decided here for every VB kind: the chosen block node must be a Block.
			m_hasBody = (Grammar.GetNodeSymbolID (m_blockIndex) == VB_SymbolID.Block);
		}
		// ======================================================
		private StringCollection GetVariableNames (int iConditionNode, UsageInfoCollection usages)
		{
			StringCollection result = new StringCollection();

			foreach (UsageInfo i in usages)
			{
				if (i.QualifiedString.Length <= 0 && Utils.IsChildOf (i.NodeIndex, iConditionNode))
				{
					result.Add(i.Name);
				}
			}
			return result;

		}
		// ======================================================
		public int NextIndex
		{
			get	{ return m_nextIndex; }
		}

		// ======================================================
		public int NodeIndex
		{
			get	{ return m_nodeIndex; }
		}

		// ======================================================
		public int BlockIndex
		{
			get	{ return m_blockIndex; }
		}

		// ======================================================
		public int NodeSymbolID
		{
			get	{ return m_nodeSymbolID; }
		}

		// ======================================================
		public bool HasBody
		{
			get	{ return m_hasBody; }
		}
		// ======================================================
		public StringCollection VarNames
		{
			get { return	m_varNames; }
		}
	}
}
