/*
 * Wraps one method parameter from the Visual Studio code model so the dead-code analysis can
 * handle it as an IElement of kind Param. Its name and position come from the parameter itself,
 * while CodElement and Signature come from the method that owns it, so all parameters of one
 * method report the same signature. Signature and Col are worked out on first read and then
 * cached. IsUsed starts false and only changes when a caller sets it.
 */
using System;
using EnvDTE;
using EnvDTE80;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
  /// <summary>
  /// 
  /// </summary>
  internal class ParamInfo : IElement
  {
    private bool           m_isUsed;
    private CodeElement    m_method;
    private string         m_sSignature;
    private CodeElement    m_param;
    /// <summary>
    /// Holds -1 until the Col getter first computes the column.
    /// </summary>
    private int            m_iCol;
    
    /// <summary>
    /// 
    /// </summary>
    /// <param name="methodX"></param>
    /// <param name="paramX"></param>
    public ParamInfo( CodeElement methodX, CodeElement paramX )
    {
      m_method = methodX;
      m_param = paramX;
      m_isUsed = false;
      m_sSignature = null;
      m_iCol = -1;
    }

    public bool IsOptional
    {
      get
      {
        CodeParameter2 cp2 = m_param as CodeParameter2;
        // ParameterKind is a flag set, so only the optional bit is tested. A parameter that
        // carries other flags as well as optional still counts as optional.
        if ( ( Convert.ToInt32( cp2.ParameterKind ) & Convert.ToInt32( vsCMParameterKind.vsCMParameterKindOptional ) ) == Convert.ToInt32( vsCMParameterKind.vsCMParameterKindOptional ) )
          return true;
          
        return false;
      }
    }

    #region IElement Members
    public DeadCodeKind Kind
    {
      get{ return DeadCodeKind.Param; }
      // The setter ignores its value, so Kind is always Param.
      set{}
    }

    public CodeElement CodElement
    {
      get{ return m_method; }
    }

    public string Signature
    {
      get{ 
        if ( m_sSignature == null )
        {
          m_sSignature = Utils.GetSignature( m_method );
        }
        return m_sSignature; }
    }

    public string Name
    {
      get{ return m_param.Name; }
    }

    public int Line
    {
      get{ return m_param.StartPoint.Line; }
    }

    public int EndLine
    {
      // A parameter is treated as a single line: EndLine returns the start line and the setter
      // discards its value.
      get{ return m_param.StartPoint.Line; }
      set{}
    }

    public int Col
    {
      get
      {
        // C# asks for the navigate point and VB asks for the name point. If that call throws, or
        // the language is neither, the column falls back to StartPoint's offset.
        if ( m_iCol == -1 )
        {
          try
          {
            if ( Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp )
              m_iCol = m_param.GetStartPoint( vsCMPart.vsCMPartNavigate ).LineCharOffset;
            else if ( Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB )
              m_iCol = m_param.GetStartPoint( vsCMPart.vsCMPartName ).LineCharOffset;
          }
          catch
          {
          }

          if ( m_iCol == -1 )
            m_iCol = m_param.StartPoint.LineCharOffset;
        }
        return m_iCol; 
      }
    }

    public int EndCol
    {
      // For example, Col 10 and the name "count" give an EndCol of 15.
      get{ return Col + m_param.Name.Length; }
      set{}
    }

    public bool IsUsed
    {
      get{ return m_isUsed; }
      set{ m_isUsed = value; }
    }
    #endregion 

  }
}
