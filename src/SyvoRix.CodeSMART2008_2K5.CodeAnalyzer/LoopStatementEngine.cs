/*
 * Describes one loop node of the static Grammar tree: where its body sits, whether a body exists,
 * and which variable names drive the loop. The constructor compares Utils.Language to two fixed
 * GUID strings and fills the fields through the VB or C# reader. For any other value every field
 * keeps its default, so HasBody is false and VarNames is null. Loop callers keep only instances
 * with HasBody and use BlockIndex and NextIndex to bound searches inside the body.
 */
using System;
using System.Collections.Generic;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    internal class LoopStatementEngine
    {
        private int m_nodeIndex;                    // For statement node index
        private List<string> m_varNames;            // Variable name removed from  incremen (e.g. for(int i=0;i< 10; i++)): i
        private int m_nodeSymbolID;                 // Symbol for m_nodeIndex
        private int m_blockIndex;                   // Index of inner loop block
        /// <summary>
        /// Only GetData_VB assigns this, so it stays 0 for C# loops.
        /// </summary>
        private int m_nextIndex;                    // Index of next statement after loop body
        /// <summary>
        /// True when the node taken as the body has the language's body symbol: EmbeddedStatement
        /// for C#, Block for VB.
        /// </summary>
        private bool m_hasBody;                     // Indicates if this for has or not a block

        public LoopStatementEngine(int iNode, List<UsageInfo> usages)
        {
            m_nodeIndex = iNode;

            // The first GUID routes to the VB reader and the second to the C# reader.
            if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
                this.GetData_VB(usages);
            else if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
                this.GetData_CSharp(usages);
        }


        private void GetData_CSharp(List<UsageInfo> usages)
        {
            m_nodeSymbolID = Grammar.GetNodeSymbolID(m_nodeIndex);
            m_varNames = new List<string>();

            if (m_nodeSymbolID == CSharp_SymbolID.ForStatement)
            {
                // The body is the last child, at position GetNumChildren, since child positions
                // are 1-based.
                m_blockIndex = Grammar.GetChild(m_nodeIndex, Grammar.GetNumChildren(m_nodeIndex));
                m_hasBody = Grammar.GetNodeSymbolID(m_blockIndex) == CSharp_SymbolID.EmbeddedStatement;

                int iTemp = Grammar.GetChild(m_nodeIndex);               // for_initializer

                // The initializer's child is either a local declaration, as in "int i = 0", or an
                // expression such as "i = 0".
                iTemp = Grammar.GetChild(iTemp);
                if (Grammar.GetNodeSymbolID(iTemp) == CSharp_SymbolID.LocalVariableDeclaration)
                {
                    // Only one declarator is read, so an initializer declaring several variables
                    // records just one name.
                    iTemp = Grammar.GetChild(iTemp, 2);
                    iTemp = Grammar.GetChild(iTemp);
                    if (Grammar.GetNodeSymbolID(iTemp) == CSharp_SymbolID.VariableDeclarator)
                    {
                        iTemp = Grammar.GetChild(iTemp);
                        m_varNames.Add(Grammar.GetValue(iTemp));
                    }
                }
                else
                {
                    // A 0 result means no primary expression was found, and no name is added.
                    int iVar = Grammar.GetDirectChild(iTemp, CSharp_SymbolID.PrimaryExpression);
                    if (iVar != 0)
                        m_varNames.Add(Grammar.GetValue(iVar));
                }
            }
            else if (m_nodeSymbolID == CSharp_SymbolID.ForEachStatement)
            {
                m_blockIndex = Grammar.GetChild(m_nodeIndex, Grammar.GetNumChildren(m_nodeIndex));
                m_hasBody = Grammar.GetNodeSymbolID(m_blockIndex) == CSharp_SymbolID.EmbeddedStatement;

                // The value of the second child is recorded as the iteration variable's name.
                int iTemp = Grammar.GetChild(m_nodeIndex, 2);
                m_varNames.Add(Grammar.GetValue(iTemp));
            }
            else if (m_nodeSymbolID == CSharp_SymbolID.WhileStatement)
            {
                m_blockIndex = Grammar.GetChild(m_nodeIndex, Grammar.GetNumChildren(m_nodeIndex));
                m_hasBody = Grammar.GetNodeSymbolID(m_blockIndex) == CSharp_SymbolID.EmbeddedStatement;

                int iCondition = Grammar.GetChild(m_nodeIndex);
                // Replaces the empty list created above with the names of usages inside the
                // condition.
                m_varNames = this.GetVariableNames(iCondition, usages);
            }
            else if (m_nodeSymbolID == CSharp_SymbolID.DoStatement)
            {
                // A do loop's body comes first and its condition last, the reverse of the while
                // layout.
                m_blockIndex = Grammar.GetChild(m_nodeIndex);
                m_hasBody = Grammar.GetNodeSymbolID(m_blockIndex) == CSharp_SymbolID.EmbeddedStatement;

                int iCondition = Grammar.GetChild(m_nodeIndex, Grammar.GetNumChildren(m_nodeIndex));
                m_varNames = this.GetVariableNames(iCondition, usages);
            }
        }

        private void GetData_VB(List<UsageInfo> usages)
        {
            m_nodeSymbolID = Grammar.GetNodeSymbolID(m_nodeIndex);
            m_varNames = new List<string>();
            if (m_nodeSymbolID == VB_SymbolID.ForStatement ||
                m_nodeSymbolID == VB_SymbolID.ForEachStatement)
            {
                // For/ForEach in VB end with the body and then the node after it, so these are the
                // last two child positions; the first child's value is taken as the loop variable.
                int iChildren = Grammar.GetNumChildren(m_nodeIndex);
                m_blockIndex = Grammar.GetChild(m_nodeIndex, iChildren - 1);
                m_nextIndex = Grammar.GetChild(m_nodeIndex, iChildren);

                m_varNames.Add(Grammar.GetValue(Grammar.GetChild(m_nodeIndex)));
            }
            else if (m_nodeSymbolID == VB_SymbolID.WhileStatement ||
                     m_nodeSymbolID == VB_SymbolID.DoWhileLoopStatement ||
                     m_nodeSymbolID == VB_SymbolID.DoUntilLoopStatement)
            {
                int iChildren = Grammar.GetNumChildren(m_nodeIndex);
                m_blockIndex = Grammar.GetChild(m_nodeIndex, iChildren - 1);
                m_nextIndex = Grammar.GetChild(m_nodeIndex, iChildren);

                m_varNames = this.GetVariableNames(Grammar.GetChild(m_nodeIndex), usages);
            }
            else if (m_nodeSymbolID == VB_SymbolID.DoLoopWhileUntilStatement)
            {
                // Do...Loop While/Until has fixed positions: the body is child 2 and the node
                // after it is child 3, while the condition hangs under the last child.
                m_blockIndex = Grammar.GetChild(m_nodeIndex, 2);
                m_nextIndex = Grammar.GetChild(m_nodeIndex, 3);

                int iChildren = Grammar.GetNumChildren(m_nodeIndex);
                int iCondition = Grammar.GetChild(m_nodeIndex, iChildren);
                iCondition = Grammar.GetChild(iCondition);
                // When the node under the last child is not a BooleanExpression, VarNames stays
                // the empty list.
                if (Grammar.GetNodeSymbolID(iCondition) == VB_SymbolID.BooleanExpression)
                {
                    m_varNames = this.GetVariableNames(iCondition, usages);
                }
            }

            // Evaluated after all branches; for an unmatched loop symbol m_blockIndex is still 0,
            // whose symbol decides HasBody.
            m_hasBody = Grammar.GetNodeSymbolID(m_blockIndex) == VB_SymbolID.Block;
        }

        /// <summary>
        /// Keeps the names of usages whose QualifiedString is empty and whose node lies under the
        /// condition node; a name used twice there is added twice.
        /// </summary>
        private List<string> GetVariableNames(int iConditionNode, List<UsageInfo> usages)
        {
            List<string> vars = new List<string>();

            foreach (UsageInfo info in usages)
            {
                if (info.QualifiedString.Length <= 0 && Utils.IsChildOf(info.NodeIndex, iConditionNode))
                    vars.Add(info.Name);
            }

            return vars;
        }

        // Properties
        public int NextIndex { get { return m_nextIndex; } }
        public int NodeIndex { get { return m_nodeIndex; } }
        public int BlockIndex { get { return m_blockIndex; } }
        public int NodeSymbolID { get { return m_nodeSymbolID; } }
        public bool HasBody { get { return m_hasBody; } }

        public List<string> VarNames { get { return m_varNames; } }
    }
}
