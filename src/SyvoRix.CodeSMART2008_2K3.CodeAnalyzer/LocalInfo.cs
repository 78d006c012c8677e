/*
 * Describes one finding inside a method: its name, source position, kind and whether it is used,
 * built either from a node of the parsed method tree or straight from a code-model element.
 * Node-based positions come back from the grammar relative to the method, so each one is shifted
 * by the method's start line. The constructor taking only a node and a method also finds the
 * enclosing VB block's line range and tells a local constant from a variable. The initializer text
 * and the string-declaration flag are computed together on first request and cached.
 */
using System;
using EnvDTE;
using AxCsSupportNet;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    internal class LocalInfo : IElement
    {
        #region Construction and init definitions

        /// <summary>
        /// Needs the method's tree already parsed, since GetGrammarNodeData reads the node straight
        /// away.
        /// </summary>
        public LocalInfo(CodeElement ceMethod, int NodeIndex)
        {
            m_iNodeIndex = NodeIndex;
            m_ceMethod = ceMethod;
            m_sSignature = null;
            m_isUsed = false;
            m_sInitExpr = null;
            GetGrammarNodeData();
        }

        /// <summary>
        /// Keeps the supplied kind and skips the block-line search, so BlockStartLine and
        /// BlockEndLine stay 0.
        /// </summary>
        public LocalInfo(CodeElement ceMethod, int iNodeIndex, DeadCodeKind kindNoVarNorConst)
        {
            m_ceMethod = ceMethod;
            m_iNodeIndex = iNodeIndex;
            m_sName = Grammar.GetValue(m_iNodeIndex);
            m_kind = kindNoVarNorConst;
            m_iLine = m_ceMethod.StartPoint.Line + Grammar.GetLine(m_iNodeIndex) - 1;
            m_iCol = Grammar.GetCol(m_iNodeIndex);
        }

        /// <summary>
        /// Positions at the element's name when the code model can give it, otherwise at the
        /// element start; NodeIndex stays 0.
        /// </summary>
        public LocalInfo(CodeElement ceX)
        {
            m_ceMethod = ceX;
            m_sName = ceX.Name;
            try
            {
                m_iLine = m_ceMethod.GetStartPoint(vsCMPart.vsCMPartName).Line;
                m_iCol = m_ceMethod.GetStartPoint(vsCMPart.vsCMPartName).LineCharOffset;
            }
            catch
            {
                m_iLine = m_ceMethod.StartPoint.Line;
                m_iCol = m_ceMethod.StartPoint.LineCharOffset;
            }
        }

        /// <summary>
        /// Takes the name and line as given and fixes the column at 1.
        /// </summary>
        public LocalInfo(CodeElement ceMethod, string name, int line)
        {
            m_ceMethod = ceMethod;
            m_sName = name;
            m_kind = DeadCodeKind.None;
            m_iLine = line;
            m_iCol = 1;
        }

        #endregion

        public int NodeIndex
        {
            get { return m_iNodeIndex; }
        }
 
        public int BlockStartLine
        {
            get { return m_blockStartLine; }
        }

        public int BlockEndLine
        {
            get { return m_blockEndLine; }
        }

        /// <summary>
        /// InitExpr and IsStringDecl share m_bInitRequested, so whichever is read first runs
        /// GetInitExprData once for both.
        /// </summary>
        public string InitExpr
        {
            get
            {
                if (!m_bInitRequested)
                {
                    GetInitExprData();
                    m_bInitRequested = true;
                }
                return m_sInitExpr;
            }
        }
 
        public bool IsStringDecl
        {
            get
            {
                if (!m_bInitRequested)
                {
                    GetInitExprData();
                    m_bInitRequested = true;
                }
                return m_isStringDecl;
            }
        }

        public DeadCodeKind Kind
        {
            get { return m_kind; }
            set { m_kind = value; }
        }

        public CodeElement CodElement
        {
            get { return m_ceMethod; }
        }

        /// <summary>
        /// Computed on first read; a failed lookup yields "", which is cached like any other
        /// result.
        /// </summary>
        public string Signature
        {
            get
            {
                if (m_sSignature==null)
                    m_sSignature = Utils.GetSignature(m_ceMethod);
                return m_sSignature;
            }
        }

        public string Name
        {
            get { return m_sName; }
        }

        public int Line
        {
            get { return m_iLine; }
        }

        public int Col
        {
            get { return m_iCol; }
        }
       
        public bool IsUsed
        {
            get { return m_isUsed; }
            set { m_isUsed = value; }
        }

        #region Construction methods

        private void GetGrammarNodeData()
        {
            m_sName = Grammar.GetValue(m_iNodeIndex);
            // Same method-relative shift as in the second constructor.
            m_iLine = m_ceMethod.StartPoint.Line + Grammar.GetLine(m_iNodeIndex)-1;
            m_iCol = Grammar.GetCol(m_iNodeIndex);
            GetBlockLines();
            m_kind=GetElementKind();
        }

        /// <summary>
        /// Finds the nearest enclosing VB If/ElseIf/Else, Do, For, Case, Try/Catch/Finally, With,
        /// SyncLock, While or Using node and keeps its line span as the local's block range.
        /// </summary>
        private void GetBlockLines()
        {
            // Find block row limits
            int iParent = Grammar.GetParent(m_iNodeIndex);
            int iCondOrBlockNode = 0;
            while (iParent != 0)
            {
                int iNodeSymbolID = Grammar.GetNodeSymbolID(iParent);
                if (iNodeSymbolID == VB_SymbolID.IfThenStatement
                    || iNodeSymbolID == VB_SymbolID.ElseIfStatement
                    || iNodeSymbolID == VB_SymbolID.ElseStatement)
                {
                    iCondOrBlockNode = iParent;
                    break;
                }
                if (iNodeSymbolID == VB_SymbolID.DoWhileLoopStatement
                    || iNodeSymbolID == VB_SymbolID.DoUntilLoopStatement
                    || iNodeSymbolID == VB_SymbolID.DoLoopWhileUntilStatement)
                {
                    iCondOrBlockNode = iParent;
                    break;
                }
                if (iNodeSymbolID == VB_SymbolID.ForStatement
                    || iNodeSymbolID == VB_SymbolID.ForEachStatement)
                {
                    iCondOrBlockNode = iParent;
                    break;
                }
                if (iNodeSymbolID == VB_SymbolID.CaseStatement
                    || iNodeSymbolID == VB_SymbolID.CaseElseStatement)
                {
                    iCondOrBlockNode = iParent;
                    break;
                }
                if (iNodeSymbolID == VB_SymbolID.TryStatement
                    || iNodeSymbolID == VB_SymbolID.CatchStatement
                    || iNodeSymbolID == VB_SymbolID.FinallyStatement)
                {
                    iCondOrBlockNode = iParent;
                    break;
                }
                if (iNodeSymbolID == VB_SymbolID.WithStatement
                    || iNodeSymbolID == VB_SymbolID.SyncLockStatement
                    || iNodeSymbolID == VB_SymbolID.WhileStatement
                    || iNodeSymbolID == VB_SymbolID.UsingStatement)
                {
                    iCondOrBlockNode = iParent;
                    break;
                }
                if (iCondOrBlockNode != 0)
                    break;
                iParent = Grammar.GetParent(iParent);
            }
         
            if (iParent == 0 || iCondOrBlockNode == 0)
            {
                m_blockStartLine = 1;
                m_blockEndLine = 100000;
            }
            else
            {
                m_blockStartLine = Grammar.GetLine(iCondOrBlockNode);
                m_blockEndLine = Grammar.GetEndLine(iCondOrBlockNode);
            }
            m_blockStartLine = m_ceMethod.StartPoint.Line+m_blockStartLine-1;
            m_blockEndLine = m_ceMethod.StartPoint.Line+m_blockEndLine-1;
        }

        /// <summary>
        /// Reads the keyword just before the nearest VB LocalDeclarator ancestor: "const" in any
        /// letter case gives LocalConst, any other text LocalVar, and no declarator gives None.
        /// </summary>
        private DeadCodeKind GetElementKind()
        {
            int iDeclaratorNode = Grammar.GetDirectParent(m_iNodeIndex, VB_SymbolID.LocalDeclarator); // LocalDeclarator
            if (iDeclaratorNode == 0)
                return DeadCodeKind.None;
            string sDclKind = Grammar.GetValue(Grammar.GetPrevSibling(iDeclaratorNode));
            if (string.Compare(sDclKind, "const", true) == 0)
                return DeadCodeKind.LocalConst;
            else
                return DeadCodeKind.LocalVar;
        }

        /// <summary>
        /// Chooses by Utils.Language rather than the grammar's stored language; other languages
        /// leave InitExpr null.
        /// </summary>
        private void GetInitExprData()
        {
            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                m_sInitExpr = GetInitExpr_VB();
            else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                m_sInitExpr = GetInitExpr_CSharp();
            else
                m_sInitExpr = null;
            return;
        }

        /// <summary>
        /// Picks the declaration symbol from m_kind, so Kind must already be set. The declaration's
        /// first child holds the type text, compared case-insensitively.
        /// </summary>
        private string GetInitExpr_CSharp()
        {
            int iDeclaratorNode;
            if (m_kind == DeadCodeKind.LocalVar)
                iDeclaratorNode= Grammar.GetDirectParent(m_iNodeIndex, CSharp_SymbolID.LocalVariableDeclaration); // local_variable_declaration
            else
                iDeclaratorNode= Grammar.GetDirectParent(m_iNodeIndex, CSharp_SymbolID.LocalConstantDeclaration); // local_constant_declaration
            if (iDeclaratorNode==0)
                return null;
            int iTypeNode = Grammar.GetChild(iDeclaratorNode);
            string sType = Grammar.GetValue(iTypeNode).ToLower();
            if (sType != "string" && sType != "system.string")
                return null;
            // Get initializer
            m_isStringDecl = true;
            // IsStringDecl is already true here, so a string local without an initializer reports
            // true with a null InitExpr. The initializer, when present, is the declarator's last
            // child.
            int iVarNode = Grammar.GetDirectParent(m_iNodeIndex, CSharp_SymbolID.VariableDeclarator);
            iVarNode = Grammar.GetChild(iVarNode, Grammar.GetNumChildren(iVarNode));
            if (Grammar.GetNodeSymbolID(iVarNode) != CSharp_SymbolID.VariableInitializer)
                return null;
            return Grammar.GetValue(iVarNode);
        }

        /// <summary>
        /// The declarator's second child holds the type and its last child the initializer; a
        /// non-string type returns null with IsStringDecl left false.
        /// </summary>
        private string GetInitExpr_VB()
        {
            int iParseNode = Grammar.GetDirectParent(m_iNodeIndex, VB_SymbolID.VariableDeclarator); // variable_declarator
            if (iParseNode == 0)
                return null;
            // Check for string account
            int iTypeNode = Grammar.GetChild(iParseNode, 2);  // VariableTypeSpec node
            string sType = Grammar.GetValue(iTypeNode).ToLower();
            if (sType != "string" && sType != "system.string")
                return null;
            // Discard 'Dim Name0 (0 to i) As String' statement
            int iChildNode = Grammar.GetChild(iParseNode);
            // Only a '(' after the first character counts.
            if (Grammar.GetValue(iChildNode).IndexOf("(") > 0)
                return null;
            // Get initializer
            m_isStringDecl = true;
            int iVarNode = Grammar.GetChild(iParseNode, Grammar.GetNumChildren(iParseNode));
            if (Grammar.GetNodeSymbolID(iVarNode)!= VB_SymbolID.VariableInitializer)
                return null;
            return Grammar.GetValue(iVarNode);
        }

        #endregion

        #region Privates

        int m_iNodeIndex;
        CodeElement m_ceMethod;
        bool m_isUsed;
        DeadCodeKind m_kind;
        string m_sName;
        string m_sSignature;
        int m_iLine;
        int m_iCol;
        bool m_bInitRequested = false;
        bool m_isStringDecl;
        string m_sInitExpr;
        int m_blockStartLine;
        int m_blockEndLine;

        #endregion
    }
}
