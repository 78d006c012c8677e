/*
 * Represents one name occurrence that the grammar parser found inside a code element's body,
 * located through a node index into Grammar. The name is read at construction. Line, column and
 * end positions are computed lazily on first read, with -1 meaning not yet computed. Lines become
 * file lines by adding the parent element's start line. Kind starts as None; callers set Kind,
 * IsUsed, IsEventRaised and QualifiedString. Signature belongs to the parent element, so all
 * usages inside one element share it.
 */
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
  /// <summary>
  /// 
  /// </summary>
  internal class UsageInfo : IElement
  {
    private int m_iNodeIndex;
    private CodeElement m_ceParent;
    private DeadCodeKind m_kind;
    private string m_sName;
    private string m_sSignature;
    private int m_iLine;
    private int m_iCol;
    private int m_iEndLine;
    private int m_iEndCol;
    private bool m_isUsed;
    private string m_sQualifiedString;
    private bool m_isEventRaised;
    private bool m_isDelegate;
    private bool m_isDelegateChecked;

    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceParent"></param>
    /// <param name="iNodeIndex"></param>
    public UsageInfo( CodeElement ceParent, int iNodeIndex )
    {
      m_iNodeIndex = iNodeIndex;
      m_ceParent = ceParent;
      m_isUsed = false;
      m_sSignature = null;
      m_sQualifiedString = "";
      m_isEventRaised = false;
      // Sets the name and resets the positions to -1, so the getters compute them later.
      GetGrammarNodeData();
    }

    /// <summary>
    /// 
    /// </summary>
    private void GetGrammarNodeData()
    {
      m_sName = Grammar.GetValue( m_iNodeIndex );
      m_iLine = -1;
      m_iCol = -1;
      m_iEndLine = -1;
      m_iEndCol = -1;
      m_kind = DeadCodeKind.None;
    }

    public int NodeIndex
    {
      get { return m_iNodeIndex; }
    }

    public string QualifiedString
    {
      get { return m_sQualifiedString; }
      set { m_sQualifiedString = value; }
    }

    public bool IsDelegate
    {
      get
      {
        // Computed once. C# uses the grandparent-name test, and VB checks for a DelegateExpression
        // ancestor. For any other language the value stays false but is still marked as checked.
        if ( !m_isDelegateChecked )
        {
          if ( Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp )
          {
            m_isDelegate = CouldBeCSharpEventImplementor();
          }
          else if ( Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB )
          {
            m_isDelegate = Grammar.IsChildOf( m_iNodeIndex, VB_SymbolID.DelegateExpression );
          }
          m_isDelegateChecked = true;
        }
        return m_isDelegate;
      }
    }

    /// <summary>
    /// 
    /// </summary>
    /// <returns></returns>
    private bool CouldBeCSharpEventImplementor()
    {
      // Returns true when the node two levels up holds the same text as this usage's name.
      int iNodeGrandParent = Grammar.GetGrandParent( m_iNodeIndex );
      string sName = Grammar.GetValue( iNodeGrandParent );
      if ( sName == m_sName )
        return true;

      return false;
    }

    public bool IsEventRaised
    {
      get { return m_isEventRaised; }
      set { m_isEventRaised = value; }
    }

    #region IElement Members

    public DeadCodeKind Kind
    {
      get { return m_kind; }
      set { m_kind = value; }
    }

    public CodeElement CodElement
    {
      get { return m_ceParent; }
    }

    public string Signature
    {
      get
      {
        if ( m_sSignature == null )
        {
          m_sSignature = Utils.GetSignature( m_ceParent );
        }
        return m_sSignature;
      }
    }

    public string Name
    {
      get { return m_sName; }
    }

    public int Line
    {
      get
      {
        if ( m_iLine == -1 )
        {
          m_iLine = m_ceParent.StartPoint.Line + Grammar.GetLine( m_iNodeIndex ) - 1;
        }
        return m_iLine;
      }
    }

    public int Col
    {
      get
      {
        if ( m_iCol == -1 )
        {
          // The grammar column is used as is, with no offset from the parent.
          m_iCol = Grammar.GetCol( m_iNodeIndex );
        }
        return m_iCol;
      }
    }

    public int EndLine
    {
      get
      {
        if ( m_iEndLine == -1 )
        {
          m_iEndLine = m_ceParent.StartPoint.Line + Grammar.GetEndLine( m_iNodeIndex ) - 1;
        }
        return m_iEndLine;
      }
      // Setting -1 makes the next read compute the value again.
      set { m_iEndLine = value; }
    }

    public int EndCol
    {
      get
      {
        if ( m_iEndCol == -1 )
        {
          // For example, Col 8 and the name "Total" give an EndCol of 13.
          m_iEndCol = Col + m_sName.Length;
        }
        return m_iEndCol;
      }
      set { m_iEndCol = value; }
    }

    public bool IsUsed
    {
      get { return m_isUsed; }
      set { m_isUsed = value; }
    }

    #endregion
  }
}
