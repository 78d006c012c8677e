/*
 * Describes one local element of a method, such as a local variable or constant: its name, kind,
 * source position and whether it is used. Positions from the shared Grammar parse tree are
 * relative to the parsed method and become document lines by adding the method's start line minus
 * one. Three constructors build it from a grammar node with an inferred kind and enclosing block,
 * from a grammar node with a given kind, or from a code element whose position comes from the code
 * model. The string-initializer data and the signature are computed on first read and cached.
 */
using System;
using EnvDTE;
using EnvDTE80;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
  class LocalInfo : IElement
  {
    /// <summary>
    /// Index of the node in the Grammar tree; it has to belong to the tree parsed for m_ceMethod,
    /// since all line arithmetic offsets from that element's start.
    /// </summary>
    int m_iNodeIndex;
    CodeElement m_ceMethod;
    bool m_isUsed;

    DeadCodeKind m_kind;
    string m_sName;
    string m_sSignature;

    int m_iLine;
    int m_iCol;
    int m_iEndLine;
    int m_iEndCol;

    /// <summary>
    /// Set once InitExpr or IsStringDecl has run GetInitExprData; both properties share this flag,
    /// so the lookup happens at most once.
    /// </summary>
    bool m_bInitRequested = false;
    bool m_isStringDecl = false;
    string m_sInitExpr = null;

    // start and end lines of the innermost code block containing this element (for var, const and struct declarations)
    int m_blockStartLine;
    /// <summary>
    /// Both block lines stay 0 for the second and third constructors, which never call
    /// GetBlockLines.
    /// </summary>
    int m_blockEndLine;

    public LocalInfo(CodeElement ceMethod, int NodeIndex)
    {
        this.m_iNodeIndex = NodeIndex;
        this.m_ceMethod = ceMethod;
        this.m_sSignature = null;
        this.m_isUsed = false;
        this.m_sInitExpr = null;
        GetGrammarNodeData();
    }

    /// <summary>
    /// Uses the given kind instead of reading it from the declaration and skips the block lines;
    /// the position is computed as in GetGrammarNodeData.
    /// </summary>
    public LocalInfo(CodeElement ceMethod, int iNodeIndex, DeadCodeKind kindNoVarNorConst)
    {
      this.m_ceMethod = ceMethod;
      m_iNodeIndex = iNodeIndex;

      m_sName = Grammar.GetValue(m_iNodeIndex);
      m_kind = kindNoVarNorConst;

      m_iLine = m_ceMethod.StartPoint.Line + Grammar.GetLine(m_iNodeIndex) - 1;
      m_iCol = Grammar.GetCol(m_iNodeIndex);

      int iEndNode = m_iNodeIndex;
      // The end position comes from the node's last child, because GetChild is passed the child
      // count as its index; a leaf node supplies its own end.
      if (Grammar.GetNumChildren(iEndNode) > 0)
        iEndNode = Grammar.GetChild(m_iNodeIndex, Grammar.GetNumChildren(m_iNodeIndex));

      m_iEndLine = m_ceMethod.StartPoint.Line + Grammar.GetEndLine(iEndNode) - 1;
      m_iEndCol = Grammar.GetEndCol(iEndNode);
    }

    /// <summary>
    /// Sets no end position or block lines, so EndLine and EndCol stay 0 unless they are assigned
    /// later.
    /// </summary>
    public LocalInfo(CodeElement ceX)
    {
      this.m_ceMethod = ceX;

      m_sName = ceX.Name;
      TextPoint startPoint = null;
      try
      {
          // In the branch marked C#, enums and structs use the Navigate point and all other
          // elements the Name point; other languages use the Name point. If that call throws, the
          // element's StartPoint is used instead.
          if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}") // C#
              if (ceX.Kind == vsCMElement.vsCMElementEnum || ceX.Kind == vsCMElement.vsCMElementStruct)
                  startPoint = m_ceMethod.GetStartPoint(vsCMPart.vsCMPartNavigate);
              else
                  startPoint = m_ceMethod.GetStartPoint(vsCMPart.vsCMPartName);
          else
              startPoint = m_ceMethod.GetStartPoint(vsCMPart.vsCMPartName);
      }
      catch
      {
        startPoint = m_ceMethod.StartPoint;
      }
      m_iLine = startPoint.Line;
      m_iCol = startPoint.LineCharOffset;
    }

    private void GetGrammarNodeData()
    {
        m_sName = Grammar.GetValue(m_iNodeIndex);

        m_iLine = m_ceMethod.StartPoint.Line + Grammar.GetLine(m_iNodeIndex) - 1;
        m_iCol = Grammar.GetCol(m_iNodeIndex);

        int iEndNode = m_iNodeIndex;
        if (Grammar.GetNumChildren(iEndNode) > 0)
            iEndNode = Grammar.GetChild(m_iNodeIndex, Grammar.GetNumChildren(m_iNodeIndex));

        m_iEndLine = m_ceMethod.StartPoint.Line + Grammar.GetEndLine(iEndNode) - 1;
        m_iEndCol = Grammar.GetEndCol(iEndNode);

        GetBlockLines();
        m_kind = GetElementKind();
    }

    // assign line number informations about the smallest code block containing this local element
    private void GetBlockLines()
    {
        // Walks up from the node's parent towards the root (index 0) and stops at the first VB
        // block statement: If, ElseIf, Else, the Do loops, For, For Each, Case, Case Else, Try,
        // Catch, Finally, With, SyncLock, While or Using.
        int iParent = Grammar.GetParent(this.m_iNodeIndex);
        int iBlockParent = 0;

        while (iParent != 0)
        {
            int id = Grammar.GetNodeSymbolID(iParent);
            if (id == VB_SymbolID.IfThenStatement || id == VB_SymbolID.ElseIfStatement || id == VB_SymbolID.ElseStatement)
            {
                iBlockParent = iParent;
                break;
            }
            if (id == VB_SymbolID.DoWhileLoopStatement || id == VB_SymbolID.DoUntilLoopStatement || id == VB_SymbolID.DoLoopWhileUntilStatement)
            {
                iBlockParent = iParent;
                break;
            }
            if (id == VB_SymbolID.ForStatement || id == VB_SymbolID.ForEachStatement)
            {
                iBlockParent = iParent;
                break;
            }
            if (id == VB_SymbolID.CaseStatement || id == VB_SymbolID.CaseElseStatement)
            {
                iBlockParent = iParent;
                break;
            }
            if (id == VB_SymbolID.TryStatement || id == VB_SymbolID.CatchStatement || id == VB_SymbolID.FinallyStatement)
            {
                iBlockParent = iParent;
                break;
            }
            if (id == VB_SymbolID.WithStatement || id == VB_SymbolID.SyncLockStatement || id == VB_SymbolID.WhileStatement || id == VB_SymbolID.UsingStatement)
            {
                iBlockParent = iParent;
                break;
            }
            
            if (iBlockParent != 0)
                break;

            iParent = Grammar.GetParent(iParent);
        }
        
        // methode ohne codeblock (get; set; ohne block)
        // consts mit global bereich zurückgeben -> analyse ohne block
        if (iParent == 0 || iBlockParent == 0)
        {
            m_blockStartLine = 1;
            m_blockEndLine = 100000;
        }
        else
        {
            m_blockStartLine = Grammar.GetLine(iBlockParent);
            m_blockEndLine = Grammar.GetEndLine(iBlockParent);
        }

        // Converts the parsed lines to document lines the same way as the element's own position.
        m_blockStartLine = m_ceMethod.StartPoint.Line + m_blockStartLine - 1;
        m_blockEndLine = m_ceMethod.StartPoint.Line + m_blockEndLine - 1;
    }

    private DeadCodeKind GetElementKind()
    {
        DeadCodeKind kind = DeadCodeKind.None;
        // A node counts as a local only when it sits under a LocalDeclarator. The keyword just
        // before that declarator decides the kind, compared case-insensitively, so 'Const' gives
        // LocalConst and anything else gives LocalVar.
        int iLocalDecl = Grammar.GetDirectParent(m_iNodeIndex, VB_SymbolID.LocalDeclarator);
        if (iLocalDecl == 0)
            return kind;

        string sName = Grammar.GetValue(Grammar.GetPrevSibling(iLocalDecl));
        if (string.Compare(sName, "const", true) == 0)
            kind = DeadCodeKind.LocalConst;
        else
            kind = DeadCodeKind.LocalVar;

        return kind;
    }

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


    public string InitExpr
    {
      get
      {
        // The first read of either InitExpr or IsStringDecl fills both values.
        if (m_bInitRequested == false)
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
        if (m_bInitRequested == false)
        {
          GetInitExprData();
          m_bInitRequested = true;
        }
        return m_isStringDecl;
      }
    }


    private void GetInitExprData()
    {
      // Any language other than the two marked branches leaves the initializer null and
      // IsStringDecl false.
      if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") // VB
      {
        m_sInitExpr = GetInitExpr_VB();
      }
      else if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}") // C#
      {
        m_sInitExpr = GetInitExpr_CSharp();
      }
      else
      {
        m_sInitExpr = null;
      }
    }


    private string GetInitExpr_CSharp()
    {
        int iDeclNode;
        // The declaration node is chosen by kind: LocalVar looks for a local variable declaration,
        // and every other kind looks for a local constant declaration.
        if (m_kind == DeadCodeKind.LocalVar)
        {
            iDeclNode = Grammar.GetDirectParent(m_iNodeIndex, CSharp_SymbolID.LocalVariableDeclaration);
        }
        else
        {
            iDeclNode = Grammar.GetDirectParent(m_iNodeIndex, CSharp_SymbolID.LocalConstantDeclaration);
        } 

        if (iDeclNode == 0)
            return null;

        // The declaration's first child is its type. It is compared in lower case, so 'String' and
        // 'System.String' both match; any other type returns null and leaves IsStringDecl false.
        int iType = Grammar.GetChild(iDeclNode);
        string sType = Grammar.GetValue(iType).ToLower();
        if (sType != "string" && sType != "system.string")
            return null;

        m_isStringDecl = true;

        int iDecl = Grammar.GetDirectParent(m_iNodeIndex, CSharp_SymbolID.VariableDeclarator);
        // The initializer, if there is one, is the declarator's last child. A declaration without
        // one returns null even though IsStringDecl is already true.
        iDecl = Grammar.GetChild(iDecl, Grammar.GetNumChildren(iDecl));

        if (Grammar.GetNodeSymbolID(iDecl) != CSharp_SymbolID.VariableInitializer)
            return null;

        return Grammar.GetValue(iDecl);

    }

    private string GetInitExpr_VB()
    {
        int iVarDecl = Grammar.GetDirectParent(m_iNodeIndex, VB_SymbolID.VariableDeclarator);
        if (iVarDecl == 0)
            return null;

        // In the VB declarator the second child is the type and the first child is the declared
        // name.
        int iType = Grammar.GetChild(iVarDecl, 2);
        string sType = Grammar.GetValue(iType).ToLower();
        if (sType != "string" && sType != "system.string")
            return null;

        int iArray = Grammar.GetChild(iVarDecl);
        // A name containing a parenthesis after its first character, as in an array declaration
        // such as names(), is not treated as a string declaration.
        if (Grammar.GetValue(iArray).IndexOf("(") > 0)
            return null;

        m_isStringDecl = true;

        // As in the C# path, the initializer must be the declarator's last child.
        int iInit = Grammar.GetChild(iVarDecl, Grammar.GetNumChildren(iVarDecl));

        if (Grammar.GetNodeSymbolID(iInit) != VB_SymbolID.VariableInitializer)
          return null;

        return Grammar.GetValue(iInit);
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

    public string Signature
    {
      get
      {
        // Computed from the containing method element on first read and cached.
        if (m_sSignature == null)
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

    public int EndLine
    {
      get { return m_iEndLine; }
      set { m_iEndLine = value; }
    }
    public int EndCol
    {
      get { return m_iEndCol; }
      set { m_iEndCol = value; }
    }

    public bool IsUsed
    {
      get { return m_isUsed; }
      set { m_isUsed = value; }
    }
  }
}
