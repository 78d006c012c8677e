/*
 * Gathers, for one loop node, its symbol ID, the node of its body, in VB the node after the body,
 * whether a body exists, and the variable names the loop depends on. The constructor picks the VB
 * or C# reader by comparing Utils.Language with two fixed identifiers. Each reader reads child
 * positions that follow that language's grammar. Names come straight from the tree for for and
 * foreach loops, and from the passed usages for condition-controlled loops. All values are set in
 * the constructor and then only read.
 */
using System.Collections.Generic;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    internal class LoopStatementEngine
    {
        private int m_nodeIndex;
        private List<string> m_varNames;
        private int m_nodeSymbolID;
        private int m_blockIndex;
        /// <summary>
        /// Only the VB reader sets this; C# loops leave it at 0.
        /// </summary>
        private int m_nextIndex;
        private bool m_hasBody;

        /// <summary>
        /// Any other Utils.Language value runs neither reader, leaving the indexes and symbol ID at
        /// 0, VarNames null and HasBody false.
        /// </summary>
        public LoopStatementEngine(int iNode, List<UsageInfo> usages)
        {
            m_nodeIndex = iNode;

            if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
                GetData_VB(usages);
            else if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
                GetData_CSharp(usages);
        }

        #region CSharp

        private void GetData_CSharp(List<UsageInfo> usages)
        {
            m_nodeSymbolID = Grammar.GetNodeSymbolID(m_nodeIndex);
            m_varNames = new List<string>();

            if (m_nodeSymbolID == CSharp_SymbolID.ForStatement)
            {
                // The body is the last child, and HasBody holds only when that child is an
                // EmbeddedStatement.
                m_blockIndex = Grammar.GetChild(m_nodeIndex, Grammar.GetNumChildren(m_nodeIndex));
                m_hasBody = Grammar.GetNodeSymbolID(m_blockIndex) == CSharp_SymbolID.EmbeddedStatement;

                // Looks two levels below the first child, for either a declaration or a plain
                // expression.
                int iLocalVariableDeclaration = Grammar.GetChild(m_nodeIndex);
                iLocalVariableDeclaration = Grammar.GetChild(iLocalVariableDeclaration);

                if (Grammar.GetNodeSymbolID(iLocalVariableDeclaration) == CSharp_SymbolID.LocalVariableDeclaration)
                {
                    // Takes the declaration's second child and then its first child, and records a
                    // name only when that node is a VariableDeclarator; otherwise VarNames stays
                    // empty.
                    iLocalVariableDeclaration = Grammar.GetChild(iLocalVariableDeclaration, 2);
                    iLocalVariableDeclaration = Grammar.GetChild(iLocalVariableDeclaration);

                    if (Grammar.GetNodeSymbolID(iLocalVariableDeclaration) == CSharp_SymbolID.VariableDeclarator)
                    {
                        iLocalVariableDeclaration = Grammar.GetChild(iLocalVariableDeclaration);
                        m_varNames.Add(Grammar.GetValue(iLocalVariableDeclaration));
                    }
                }
                else
                {
                    // When no declaration is found, the value of a direct PrimaryExpression child
                    // is used; a result of 0 is treated as no match, and nothing is added.
                    int iPrimaryExpression = Grammar.GetDirectChild(iLocalVariableDeclaration, CSharp_SymbolID.PrimaryExpression);
                    if  (iPrimaryExpression != 0)
                        m_varNames.Add(Grammar.GetValue(iPrimaryExpression));
                }
            }
            else if (m_nodeSymbolID == CSharp_SymbolID.ForEachStatement)
            {
                m_blockIndex = Grammar.GetChild(m_nodeIndex, Grammar.GetNumChildren(m_nodeIndex));
                m_hasBody = Grammar.GetNodeSymbolID(m_blockIndex) == CSharp_SymbolID.EmbeddedStatement;
                // The value of the second child is recorded as the loop's name.
                int iForEachType = Grammar.GetChild(m_nodeIndex, 2);
                m_varNames.Add(Grammar.GetValue(iForEachType));
            }
            else if (m_nodeSymbolID == CSharp_SymbolID.WhileStatement)
            {
                m_blockIndex = Grammar.GetChild(m_nodeIndex, Grammar.GetNumChildren(m_nodeIndex));
                m_hasBody = Grammar.GetNodeSymbolID(m_blockIndex) == CSharp_SymbolID.EmbeddedStatement;
                int iExpression = Grammar.GetChild(m_nodeIndex);
                m_varNames = GetVariableNames(iExpression, usages);
            }
            else if (m_nodeSymbolID == CSharp_SymbolID.DoStatement)
            {
                // In a do loop the body is the first child and the condition the last, the reverse
                // of while.
                m_blockIndex = Grammar.GetChild(m_nodeIndex);
                m_hasBody = Grammar.GetNodeSymbolID(m_blockIndex) == CSharp_SymbolID.EmbeddedStatement;
                int iExpression = Grammar.GetChild(m_nodeIndex, Grammar.GetNumChildren(m_nodeIndex));
                m_varNames = GetVariableNames(iExpression, usages);
            }
        }

        #endregion

        #region VB

        private void GetData_VB(List<UsageInfo> usages)
        {
            m_nodeSymbolID = Grammar.GetNodeSymbolID(m_nodeIndex);
            m_varNames = new List<string>();

            if (m_nodeSymbolID == VB_SymbolID.ForStatement || m_nodeSymbolID == VB_SymbolID.ForEachStatement)
            {
                int numChildNodes = Grammar.GetNumChildren(m_nodeIndex);
                // For, ForEach, While, Do While and Do Until share one layout: the body is the
                // second-last child and the last child is stored as NextIndex.
                m_blockIndex = Grammar.GetChild(m_nodeIndex, numChildNodes - 1);
                m_nextIndex = Grammar.GetChild(m_nodeIndex, numChildNodes);

                // The first child's text is recorded as the loop variable.
                m_varNames.Add(Grammar.GetValue(Grammar.GetChild(m_nodeIndex)));
            }
            else if (m_nodeSymbolID == VB_SymbolID.WhileStatement || m_nodeSymbolID == VB_SymbolID.DoWhileLoopStatement ||
                m_nodeSymbolID == VB_SymbolID.DoUntilLoopStatement)
            {
                int numChildNodes = Grammar.GetNumChildren(m_nodeIndex);
                m_blockIndex = Grammar.GetChild(m_nodeIndex, numChildNodes - 1);
                m_nextIndex = Grammar.GetChild(m_nodeIndex, numChildNodes);

                m_varNames = GetVariableNames(Grammar.GetChild(m_nodeIndex), usages);
            }
            else if (m_nodeSymbolID == VB_SymbolID.DoLoopWhileUntilStatement)
            {
                // The post-tested form uses fixed positions: body at child 2, NextIndex at child
                // 3, and the condition as the first child of the last child.
                m_blockIndex = Grammar.GetChild(m_nodeIndex, 2);
                m_nextIndex = Grammar.GetChild(m_nodeIndex, 3);
                int iConditionNode = Grammar.GetChild(m_nodeIndex, Grammar.GetNumChildren(m_nodeIndex));
                iConditionNode = Grammar.GetChild(iConditionNode);

                // Names are gathered only for a BooleanExpression condition; otherwise VarNames
                // stays empty.
                if (Grammar.GetNodeSymbolID(iConditionNode) == VB_SymbolID.BooleanExpression)
                {
                    m_varNames = GetVariableNames(iConditionNode, usages);
                }
            }

            // Runs after every branch, so for an unmatched symbol it tests node 0.
            m_hasBody = Grammar.GetNodeSymbolID(m_blockIndex) == VB_SymbolID.Block;
        }

        #endregion

        /// <summary>
        /// Returns the names of usages that have an empty qualifier and that Utils.IsChildOf places
        /// under the condition node; a name used twice there appears twice.
        /// </summary>
        private List<string> GetVariableNames(int iConditionNode, List<UsageInfo> usages)
        {
            List<string> ret = new List<string>();
            foreach (UsageInfo usage in usages)
            {
                if (usage.QualifiedString.Length <=0 && Utils.IsChildOf(usage.NodeIndex, iConditionNode))
                {
                    ret.Add(usage.Name);
                }
            }

            return ret;
        }

        #region Accessors

        public int NextIndex
        {
            get { return m_nextIndex; }
        }

        public int NodeIndex
        {
            get { return m_nodeIndex; }
        }

        public int BlockIndex
        {
            get { return m_blockIndex; }
        }

        public int NodeSymbolID
        {
            get { return m_nodeSymbolID; }
        }

        public bool HasBody
        {
            get { return m_hasBody; }
        }

        public List<string> VarNames
        {
            get { return m_varNames; }
        }

        #endregion
    }
}
