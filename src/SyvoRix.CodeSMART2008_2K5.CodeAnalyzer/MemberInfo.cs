/*
 * Wraps one member code element of an analyzed type and exposes what the dead-code and problem
 * checks need: kind, implementor flags, name, signature, source position, and flags for private,
 * constant, shared and used. Most values are computed from the code model on first read and
 * cached, with NotSet or -1 marking a value not yet computed. Line and Col try different
 * code-model points depending on the language branch and the element kind, and fall back to the
 * element's StartPoint when the preferred point fails. The copy constructor gives a problem its
 * own instance, which starts unused and recomputes its positions.
 */
using System;
using EnvDTE;
using EnvDTE80;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
  class MemberInfo : IElement
  {
    CodeElement m_ceElement;
    CodeElement m_ceAnalyzedType;
    DeadCodeKind m_kind;
    bool m_isUsed;
    string m_sSignature;

    int m_iLine;
    int m_iCol;
    int m_iEndLine;
    int m_iEndCol;

    ImplementorKind m_implKind;

    bool m_isPrivate;
    bool m_isConstant;
    bool m_isShared;

    public MemberInfo(CodeElement typeX, CodeElement ceX)
    {
        this.m_ceAnalyzedType = typeX;
        this.m_ceElement = ceX;
        // NotSet makes the Kind getter compute the kind on first read.
        this.m_kind = DeadCodeKind.NotSet;

        this.m_isPrivate = false;
        this.m_isShared = false;
        this.m_isConstant = false;

        Init();
    }

    /// <summary>
    /// Copies the element, analyzed type, kind and the three flags. Init then resets IsUsed, the
    /// signature, the positions and the implementor kind, so the copy starts unused and recomputes
    /// those on demand.
    /// </summary>
    public MemberInfo(MemberInfo memberX)
    {
        this.m_ceAnalyzedType = memberX.AnalyzedType;
        this.m_ceElement = memberX.CodElement;
        this.m_kind = memberX.Kind;

        this.m_isPrivate = memberX.IsPrivate;
        this.m_isShared = memberX.IsShared;
        this.m_isConstant = memberX.IsConstant;

        Init();
    }


  private void Init()
  {
      m_isUsed = false;
      m_sSignature = null;

      // -1 marks a position not yet read; Line, Col, EndLine and EndCol fill it in on first
      // access.
      m_iLine = -1;
      m_iCol = -1;
      m_iEndLine = -1;
      m_iEndCol = -1;

      m_implKind = ImplementorKind.NotSet;
  }

  public CodeElement AnalyzedType
  {
    get { return m_ceAnalyzedType; }
  }




    public bool IsConstant
    {
        get { return m_isConstant; }
        set { m_isConstant = value; }
    }

  public bool IsPrivate
  {
    get { return m_isPrivate; }
    set { m_isPrivate = value; }
  }

    public bool IsShared
    {
        get { return m_isShared; }
        set { m_isShared = value; }
    }
  


  #region Implementor

  public ImplementorKind ImplementorKind
  {
    get
    {
      // Cached after the first read; assigning any value other than NotSet replaces the computed
      // one.
      if (m_implKind == ImplementorKind.NotSet)
        m_implKind = GetImplKind();

      return m_implKind;
    }
    set
    {
      m_implKind = value;
    }
  }

  public bool IsImplementor
  {
    // True for any combination of flags, including a plain overload with no override modifier.
    get { return (this.ImplementorKind == ImplementorKind.None) ? false : true; }
  }

  private ImplementorKind GetImplKind()
  {
    // Only methods and properties can be implementors; every other element kind gives None.
    if (m_ceElement.Kind != vsCMElement.vsCMElementFunction && m_ceElement.Kind != vsCMElement.vsCMElementProperty)
      return ImplementorKind.None;

    ImplementorKind miKind = ImplementorKind.None;

    if (m_ceElement.Kind == vsCMElement.vsCMElementFunction)
    {
      CodeFunction2 method = (CodeFunction2)m_ceElement;
      // Flags are OR-ed together, so an overloaded virtual method yields Overload plus Virtual.
      if (method.IsOverloaded)
        miKind = miKind | ImplementorKind.Overload;
      if (method.OverrideKind == vsCMOverrideKind.vsCMOverrideKindAbstract)
        miKind = miKind | ImplementorKind.Abstract;
      if (method.OverrideKind == vsCMOverrideKind.vsCMOverrideKindOverride)
        miKind = miKind | ImplementorKind.Override;
      if (method.OverrideKind == vsCMOverrideKind.vsCMOverrideKindVirtual)
        miKind = miKind | ImplementorKind.Virtual;
    }
    else if (m_ceElement.Kind == vsCMElement.vsCMElementProperty)
    {
      // Properties can gain Abstract, Override or Virtual but never Overload; an element that is
      // not a CodeProperty2 yields None.
      CodeProperty2 property = m_ceElement as CodeProperty2;
      if (property != null)
      {
          // for abstract and override, OverrideKind exists for both vb and c# vs interface
          // does not exist for properties in vb and c#

          if (property.OverrideKind == vsCMOverrideKind.vsCMOverrideKindAbstract)
              miKind = miKind | ImplementorKind.Abstract;
          if (property.OverrideKind == vsCMOverrideKind.vsCMOverrideKindOverride)
              miKind = miKind | ImplementorKind.Override;
          if (property.OverrideKind == vsCMOverrideKind.vsCMOverrideKindVirtual)
              miKind = miKind | ImplementorKind.Virtual;
      }
    }

    return miKind;
  }

  #endregion


  private DeadCodeKind GetElementKind()
  {
    switch(m_ceElement.Kind)
    {
      case vsCMElement.vsCMElementFunction:
        // A function counts as API when Utils.IsAPIFunction says so; otherwise it is an ordinary
        // method.
        if (Utils.IsAPIFunction(m_ceElement))
          return DeadCodeKind.API;
        else
          return DeadCodeKind.Method;
      case vsCMElement.vsCMElementProperty:
        return DeadCodeKind.Property;
      case vsCMElement.vsCMElementVariable :
        CodeVariable cv = (CodeVariable)m_ceElement;
        // A constant whose parent is an enum is an enum item, a constant anywhere else is Const,
        // and a non-constant variable is Var.
        if (cv.IsConstant == true)
        {
          CodeEnum type = cv.Parent as CodeEnum;
          if (type == null)
            return DeadCodeKind.Const;
          else
            return DeadCodeKind.EnumItem;
        }
        else
          return DeadCodeKind.Var;
      case vsCMElement.vsCMElementDeclareDecl:
        return DeadCodeKind.API;
      case vsCMElement.vsCMElementEvent:
        return DeadCodeKind.Event;
      case vsCMElement.vsCMElementEnum:
        return DeadCodeKind.Enum;
      case vsCMElement.vsCMElementDelegate:
        return DeadCodeKind.Delegate;
      case vsCMElement.vsCMElementStruct:
        return DeadCodeKind.Struct;
      case vsCMElement.vsCMElementInterface:
        return DeadCodeKind.Interface;
      case vsCMElement.vsCMElementClass:
        return DeadCodeKind.Class;
      default:
        return DeadCodeKind.None;
    }
  }
  
  public DeadCodeKind Kind
  {
    get
    {
      // Computed once; after that only the setter can change it.
      if (m_kind == DeadCodeKind.NotSet)
        m_kind = GetElementKind();

      return m_kind;
    }
    set
    {
      m_kind = value;
    }
  }

  public CodeElement CodElement
  {
    get { return m_ceElement; }
  }
  public string Signature
  {
    get
    {
      if (m_sSignature == null)
        m_sSignature = Utils.GetSignature(m_ceElement);

      return m_sSignature;
    }
  }
  public string Name
  {
    // Read from the element on every access rather than cached.
    get { return m_ceElement.Name; }
  }

  public int Line
  {
    get
    {
      // Computed once. If the element is null or the language matches neither branch, -1 is
      // returned on every read.
      if (m_iLine == -1 && m_ceElement != null)
      {
          if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}") // C#
          {
              // For functions and declarations, the Navigate point is accepted only if the text
              // there equals the member name; otherwise the header line is used.
              if (m_ceElement.Kind == vsCMElement.vsCMElementFunction || m_ceElement.Kind == vsCMElement.vsCMElementDeclareDecl) 
              {
                  try
                  {
                      EditPoint startpoint = m_ceElement.GetStartPoint(vsCMPart.vsCMPartNavigate).CreateEditPoint();
                      if (startpoint.GetText(m_ceElement.Name.Length) == m_ceElement.Name)
                      {
                          m_iLine = startpoint.Line;
                      }
                  }
                  catch
                  {
                  }

                  if (m_iLine == -1)
                  {
                      try
                      {
                          m_iLine = m_ceElement.GetStartPoint(vsCMPart.vsCMPartHeader).Line;
                      }
                      catch
                      {
                      }

                  }
              }

              else if (m_ceElement.Kind == vsCMElement.vsCMElementProperty)
              {
                  try
                  {
                      m_iLine = m_ceElement.StartPoint.Line;
                  }
                  catch
                  {
                  }
              }

              else // andere methoden ausser direktive, property, funktion
              {
                  try
                  {
                      m_iLine = m_ceElement.GetStartPoint(vsCMPart.vsCMPartNavigate).Line;
                  }
                  catch
                  {
                  }
              }

              // Falling back to StartPoint also sets EndLine to the same line.
              if (m_iLine == -1)
              {
                  m_iLine = m_ceElement.StartPoint.Line;
                  m_iEndLine = m_iLine;
              }
          }

          else if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") // VB
          {
              // The VB branch uses the Name part. If that throws, the StartPoint line is used and
              // EndLine is set to it.
              try
              {
                  m_iLine = m_ceElement.GetStartPoint(vsCMPart.vsCMPartName).Line;
              }
              catch
              {
              }
              if (m_iLine == -1)
              {
                  m_iLine = m_ceElement.StartPoint.Line;
                  m_iEndLine = m_iLine;
              }
          }
      }
      return m_iLine;
    }
  }

  public int Col
  {
    get
    {
      if (m_iCol == -1 && m_ceElement != null)
      {
          if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}") // C#
          {
              if (m_ceElement.Kind == vsCMElement.vsCMElementFunction || m_ceElement.Kind == vsCMElement.vsCMElementDeclareDecl)
              {
                  try
                  {
                      // As in Line, the Navigate point counts only if the name starts exactly
                      // there.
                      EditPoint startpoint = m_ceElement.GetStartPoint(vsCMPart.vsCMPartNavigate).CreateEditPoint();
                      if (startpoint.GetText(m_ceElement.Name.Length) == m_ceElement.Name)
                      { 
                      
                          m_iCol = startpoint.LineCharOffset;
                      }
                  }
                  catch 
                  {
                  }

                  if (m_iCol == -1)
                  {
                      try
                      {
                          EditPoint startpoint = m_ceElement.GetStartPoint(vsCMPart.vsCMPartHeader).CreateEditPoint();
                          EditPoint endpoint = m_ceElement.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint();

                          // Scans one character at a time from the header start up to the body
                          // start and takes the first offset where the text begins with the name.
                          // Example: a header 'public void Run()' starting at column 5 matches at
                          // column 17.
                          while (endpoint.GreaterThan(startpoint))
                          {
                              if (startpoint.GetText(m_ceElement.Name.Length).IndexOf(m_ceElement.Name) == 0)
                              {
                                  m_iCol = startpoint.LineCharOffset;
                                  break;
                              }
                              startpoint.CharRight(1);
                          }
                      }
                      catch
                      {
                      }
                  }
              }
              else if (m_ceElement.Kind == vsCMElement.vsCMElementProperty)
              {
                  try
                  {
                      EditPoint startPoint = m_ceElement.StartPoint.CreateEditPoint();
                      EditPoint endPoint = m_ceElement.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint();

                      // Properties are scanned the same way, from the element's start point up to
                      // its body.
                      while (endPoint.GreaterThan(startPoint))
                      {
                          if (startPoint.GetText(m_ceElement.Name.Length).IndexOf(m_ceElement.Name) == 0)
                          {
                              m_iCol = startPoint.LineCharOffset;
                              break;
                          }
                          startPoint.CharRight(1);
                      }
                  }
                  catch
                  {
                  }
              }
              else
              {
                  try
                  {
                      m_iCol = m_ceElement.GetStartPoint(vsCMPart.vsCMPartNavigate).LineCharOffset;
                  }
                  catch
                  {
                  }
              }

              // Falling back to StartPoint also sets EndCol to the same column.
              if (m_iCol == -1)
              {
                  m_iCol = m_ceElement.StartPoint.LineCharOffset;
                  m_iEndCol = m_iCol;
              }
          }

          else if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") // VB
          {
              try
              {
                  m_iCol = m_ceElement.GetStartPoint(vsCMPart.vsCMPartName).LineCharOffset;
              }
              catch
              {
              }
              if (m_iCol == -1)
              {
                  m_iCol = m_ceElement.StartPoint.LineCharOffset;
                  m_iEndCol = m_iCol;
              }
          }

      }
      return m_iCol;
    }
  }
  public bool IsUsed
  {
    get { return m_isUsed; }
    set { m_isUsed = value; }
  }
  public int EndLine
  {
    get 
    {
      // Defaults to the start line, so a member spans one line unless EndLine is set.
      if (m_iEndLine == -1)
        m_iEndLine = Line;

      return m_iEndLine;
    }
    set { m_iEndLine = value; }
  }
  public int EndCol
  {
    get 
    {
      // Defaults to the column just after the name: Col 17 with the name Run gives 20.
      if (m_iEndCol == -1)
        m_iEndCol = this.Col + m_ceElement.Name.Length;

      return m_iEndCol;
    }
    set { m_iEndCol = value; }
  }
}
}
