/*
 * Gathers, for one class, struct or interface from the code model, the facts a dead-code analysis
 * needs: base types, implemented interfaces, one MemberInfo per member, and flags such as
 * Equals/GetHashCode overrides, abstract/sealed state and a deserialization constructor. The
 * constructor only allocates the collections; Initialize must run next and fills them in a fixed
 * order. The interface member signatures gathered from m_Interfaces are later matched against each
 * member on the C# path. Members that outside code reaches implicitly are marked used up front.
 * String constants are indexed by their initializer text.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using EnvDTE;
using EnvDTE80;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
  /// <summary>
  /// 
  /// </summary>
  internal class TypeInfo
  {
    private CodeType          m_CodType;
    private List<CodeType>    m_Bases;
    private List<CodeType>    m_Interfaces;
    /// <summary>
    /// Signatures of the members of the implemented interfaces. GetImplementedInterfacesData fills
    /// it and CheckForInterfaceImplementor_CSharp searches it.
    /// </summary>
    private ArrayList         m_intfImplementors;
    private List<MemberInfo>  m_members;

    private bool m_overridesEquals;
    private bool m_overridesGetHashCode;
    private CodeFunction      m_deserializationConstructor;
    /// <summary>
    /// Tri-state: 1 true, 0 false, -1 unknown. Only classes set both fields; structs set only
    /// m_isAbstract; other kinds leave both at -1.
    /// </summary>
    private int               m_isSealed;
    private int               m_isAbstract;

    /// <summary>
    /// Maps the initializer text of a string constant to that constant's name. When two constants
    /// share the same text, only the first one is kept.
    /// </summary>
    private Hashtable         m_constants;
    private List<LocalInfo>   m_localconstants;
    
    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceType"></param>
    public TypeInfo( CodeElement ceType )
    {
      m_constants = new Hashtable();
      m_localconstants = new List<LocalInfo>();

      m_overridesEquals = false; 
      m_overridesGetHashCode = false;
      m_Bases = new List<CodeType>();
      m_Interfaces = new List<CodeType>();
      m_intfImplementors = new ArrayList();

      m_CodType = ceType as CodeType;
      // The member count is only an initial capacity; enum members and partial-class parts can add
      // more entries.
      m_members = new List<MemberInfo>( m_CodType.Members.Count );
    }

    /// <summary>
    /// 
    /// </summary>
    /// <returns></returns>
    public bool Initialize()
    {
      // Any exception from any step is swallowed and reported as false, so the collections may be
      // left partly filled.
      try
      {
        GetSpecificData( m_CodType );
        m_Bases = GetBaseClasses( m_CodType );
        m_Interfaces = GetImplementedInterfaces( m_CodType );
        // Must follow the line above because it reads m_Interfaces. GetMembersData must come after
        // it, because the C# interface check searches m_intfImplementors.
        m_intfImplementors = GetImplementedInterfacesData();
        GetMembersData( m_CodType );
        return true;
      }
      catch
      {
      }
      return false;
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceType"></param>
    private void GetSpecificData( CodeType ceType )
    {
      m_isAbstract = -1;
      m_isSealed = -1;
      // Interfaces, enums and other kinds keep both flags at -1, meaning unknown.
      if ( ceType.Kind == vsCMElement.vsCMElementClass )
      {
        CodeClass2 cc2 = (CodeClass2)ceType;
        m_isAbstract = cc2.IsAbstract ? 1 : 0;
        m_isSealed = cc2.InheritanceKind == vsCMInheritanceKind.vsCMInheritanceKindSealed ? 1 : 0;
      }
      else if ( ceType.Kind == vsCMElement.vsCMElementStruct )
      {
        CodeStruct cs = (CodeStruct)ceType;
        m_isAbstract = cs.IsAbstract ? 1 : 0;
      }
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceType"></param>
    private List<CodeType> GetBaseClasses( CodeType ceType )
    {
      List<CodeType> myList = new List<CodeType>();

      CodeType ctX = ceType;
      CodeElements ces = null;
      if ( ctX.Kind == vsCMElement.vsCMElementClass )
      {
        ces = ( (CodeClass)ctX ).Bases;
      }
      else if ( ctX.Kind == vsCMElement.vsCMElementStruct )
      {
        ces = ( (CodeStruct)ctX ).Bases;
      }
      if ( ces != null )
      {
        foreach ( CodeElement ceX in ces )
        {
          // Each base is handled in its own try block, so one base that cannot be resolved does
          // not drop the others.
          try
          {
          // System.Object is left out, compared case-insensitively, because every class derives
          // from it.
          if ( String.Compare( ceX.FullName, "System.Object", true ) != 0 )
          {
            CodeType ct = ceX as CodeType;
            if ( ct != null )
              myList.Add( ct );
          }
        }
        catch
        {
        }
      }
    }
    return myList;
  }

  /// <summary>
  /// 
  /// </summary>
  /// <param name="ceType"></param>

  private List<CodeType> GetImplementedInterfaces( CodeType ceType )
    {
      List<CodeType> myList = new List<CodeType>();

      CodeType ctX = ceType;
      CodeElements ces = null;
      if ( ctX.Kind == vsCMElement.vsCMElementClass )
      {
        ces = ( (CodeClass)ctX ).ImplementedInterfaces;
      }
      else if ( ctX.Kind == vsCMElement.vsCMElementStruct )
      {
        ces = ( (CodeStruct)ctX ).ImplementedInterfaces;
      }
      else if ( ctX.Kind == vsCMElement.vsCMElementInterface )
      {
        // For an interface, the interfaces it extends are treated as its implemented interfaces.
        ces = ( (CodeInterface)ctX ).Bases;
      }
      if ( ces != null )
      {
        foreach ( CodeElement ceX in ces )
        {
          CodeType ct = ceX as CodeType;
          if ( ct != null )
            myList.Add( ct );
        }
      }
      return myList;
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceType"></param>
    /// <param name="ceXs"></param>
    private void GetMembersData_AddChildren( CodeElement ceType, CodeElements ceXs )
    {
      MemberInfo miX = null;
      foreach ( CodeElement ceX in ceXs )
      {
        if ( Utils.IsCodeElementValid( ceX ) )
        {
          miX = null;

          switch ( ceX.Kind )
          {
            // Namespaces, parameters and attributes are not tracked as members.
            case vsCMElement.vsCMElementNamespace:
            case vsCMElement.vsCMElementParameter:
            case vsCMElement.vsCMElementAttribute:
              continue;

            case vsCMElement.vsCMElementVariable:
              CodeVariable2 cv2 = (CodeVariable2)ceX;

              // CanAddVariable can exclude component fields that a designer creates.
              if ( !CanAddVariable( cv2 ) )
                continue;

              miX = new MemberInfo( ceType, ceX );
              // Access is tested as a bit mask here, so any access value that includes the Private
              // flag counts as private.
              miX.IsPrivate = ( cv2.Access & vsCMAccess.vsCMAccessPrivate ) == vsCMAccess.vsCMAccessPrivate;
              // A const, but not a readonly field, is recorded as both constant and shared.
              if ( cv2.IsConstant && cv2.ConstKind != vsCMConstKind.vsCMConstKindReadOnly )
              {
                miX.IsConstant = true;
                miX.IsShared = true;
                if ( cv2.Type.AsFullName.Equals( typeof( string ).FullName ) )
                {
                  // The initializer text becomes the lookup key in Constants.
                  string v = cv2.InitExpression.ToString();
                  if ( !m_constants.ContainsKey( v ) )
                    m_constants.Add( v, cv2.Name );
                }
              }
              else
              {
                miX.IsShared = cv2.IsShared;
              }
              m_members.Add( miX );
              continue;

            case vsCMElement.vsCMElementProperty:
              miX = new MemberInfo( ceType, ceX );
              CodeProperty cpX = ceX as CodeProperty;
              // Unlike variables, a property counts as private only when its access is exactly
              // Private.
              miX.IsPrivate = cpX.Access == vsCMAccess.vsCMAccessPrivate;
              miX.IsShared = IsPropertyShared( cpX );
              // A member that implements an interface is marked used, since it can be reached
              // through the interface.
              if ( CheckForInterfaceImplementor( ceX ) )
              {
                miX.ImplementorKind = miX.ImplementorKind | ImplementorKind.Interface;
                miX.IsUsed = true;
              }
              m_members.Add( miX );
              continue;

            case vsCMElement.vsCMElementDeclareDecl:
              miX = new MemberInfo( ceType, ceX );
              CodeFunction cfX = (CodeFunction)ceX;
              miX.IsPrivate = cfX.Access == vsCMAccess.vsCMAccessPrivate;
              miX.IsShared = cfX.IsShared;
              m_members.Add( miX );
              continue;
              
            case vsCMElement.vsCMElementFunction:
              // Designer-generated setup methods are skipped entirely and get no MemberInfo.
              if ( Utils.IsInitializeComponentMethod( ceX ) || Utils.IsXamlConnectMethod( ceX ) )
                continue;

              miX = new MemberInfo( ceType, ceX );
              CodeFunction2 cf2 = (CodeFunction2)ceX;
              miX.IsPrivate = cf2.Access == vsCMAccess.vsCMAccessPrivate;
              miX.IsShared = cf2.IsShared;

              // Main is an entry point, so it counts as used.
              if ( Utils.IsCSharpMain( ceX ) )
              {
                miX.IsUsed = true;
              }
              else
              {
                bool isUsed = false;

                // Constructors, destructors and operators are invoked implicitly, so they count as
                // used.
                if ( cf2.FunctionKind == vsCMFunction.vsCMFunctionConstructor )
                  isUsed = true;
                if ( cf2.FunctionKind == vsCMFunction.vsCMFunctionDestructor )
                  isUsed = true;
                if ( cf2.FunctionKind == vsCMFunction.vsCMFunctionOperator )
                  isUsed = true;

                // In VB, a method with a Handles clause is wired to an event and counts as used.
                if ( CheckForEventImplementor( ceX ) )
                {
                  if ( !isUsed )
                    isUsed = true;
                  miX.ImplementorKind = miX.ImplementorKind | ImplementorKind.Event;
                }
                if ( CheckForInterfaceImplementor( ceX ) )
                {
                  if ( !isUsed )
                    isUsed = true;
                  miX.ImplementorKind = miX.ImplementorKind | ImplementorKind.Interface;
                }
                miX.IsUsed = isUsed;
              }
              m_members.Add( miX );

              if ( cf2.FunctionKind == vsCMFunction.vsCMFunctionConstructor )
              {
                // Only the first constructor whose unique signature ends with the
                // (SerializationInfo, StreamingContext) form is stored.
                if ( m_deserializationConstructor == null && cf2.get_Prototype( (int)(vsCMPrototype.vsCMPrototypeUniqueSignature) ).EndsWith( "#ctor(System.Runtime.Serialization.SerializationInfo,System.Runtime.Serialization.StreamingContext)" ) )
                  m_deserializationConstructor = cf2;
              }
              else
              {
                if ( !m_overridesEquals )
                {
                  // An Equals override is recognised only when it has exactly one parameter and
                  // returns System.Boolean.
                  if ( cf2.Name.Equals( "Equals" ) && cf2.OverrideKind == vsCMOverrideKind.vsCMOverrideKindOverride && cf2.Parameters.Count == 1 && cf2.Type.AsFullName == typeof( System.Boolean ).FullName )
                    m_overridesEquals = true;
                }
                if ( !m_overridesGetHashCode )
                {
                  // A GetHashCode override is recognised by name, the override kind and an Int32
                  // return type; its parameter count is not checked.
                  if ( cf2.Name.Equals( "GetHashCode" ) && cf2.OverrideKind == vsCMOverrideKind.vsCMOverrideKindOverride && cf2.Type.AsFullName == typeof( System.Int32 ).FullName )
                    m_overridesGetHashCode = true;
                }
              }
              continue;

            case vsCMElement.vsCMElementEvent:
              miX = new MemberInfo( ceType, ceX );
              if ( CheckForInterfaceImplementor( ceX ) )
              {
                miX.ImplementorKind = miX.ImplementorKind | ImplementorKind.Interface;
                miX.IsUsed = true;
              }
              m_members.Add( miX );
              continue;

            case vsCMElement.vsCMElementDelegate:
              miX = new MemberInfo( ceType, ceX );
              CodeDelegate cdleg = (CodeDelegate)ceX;
              miX.IsPrivate = cdleg.Access == vsCMAccess.vsCMAccessPrivate;
              m_members.Add( miX );
              continue;
              
            // The enum gets its own entry, and so does each enum member. The members inherit the
            // enum's private flag.
            case vsCMElement.vsCMElementEnum:
              {  
                miX = new MemberInfo( ceType, ceX );
                CodeEnum cEnum = (CodeEnum)ceX;
                bool isPrivate = cEnum.Access == vsCMAccess.vsCMAccessPrivate;
                miX.IsPrivate = isPrivate;
                m_members.Add( miX );
                // enum members...
                foreach ( CodeElement ceEnumX in cEnum.Members )
                {
                  miX = new MemberInfo( ceType, ceEnumX );
                  miX.IsPrivate = isPrivate;
                  m_members.Add( miX );
                }
              }
              continue;

            // Nested types record only their privacy; their own members are not read here.
            case vsCMElement.vsCMElementStruct:
              miX = new MemberInfo( ceType, ceX );
              CodeStruct cs = (CodeStruct)ceX;
              miX.IsPrivate = cs.Access == vsCMAccess.vsCMAccessPrivate;
              m_members.Add( miX );
              continue;

            case vsCMElement.vsCMElementInterface:
              miX = new MemberInfo( ceType, ceX );
              CodeInterface ci = (CodeInterface)ceX;
              miX.IsPrivate = ci.Access == vsCMAccess.vsCMAccessPrivate;
              m_members.Add( miX );
              continue;

            case vsCMElement.vsCMElementClass:
              miX = new MemberInfo( ceType, ceX );
              CodeClass cc = (CodeClass)ceX;
              miX.IsPrivate = cc.Access == vsCMAccess.vsCMAccessPrivate;
              m_members.Add( miX );
              continue;
          }
        }
      }
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="cpX"></param>
    /// <returns></returns>
    private bool IsPropertyShared( CodeProperty cpX )
    {
      // Uses CodeProperty2.IsShared when it is available. Otherwise it falls back to the getter,
      // then the setter, and false when the property has neither.
      CodeProperty2 cp2 = cpX as CodeProperty2;
      if ( cp2 != null )
        return cp2.IsShared;

      if ( cpX.Getter != null )
        return cpX.Getter.IsShared;

      if ( cpX.Setter != null )
        return cpX.Setter.IsShared;

      return false;
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="cvX"></param>
    /// <returns></returns>
    private bool CanAddVariable( CodeVariable2 cvX )
    {
      try
      {
        // A variable whose parent is not a class, such as a struct field, is always added.
        CodeClass myParentClass = cvX.Parent as CodeClass;
        if ( myParentClass == null )
          return true;

        // A field of a Control or Component type inside a Control or Component class is excluded.
        // In C# this happens unconditionally; in VB only when the class carries the
        // DesignerGenerated attribute. If this check throws, the variable is added.
        if ( cvX.Type.CodeType.get_IsDerivedFrom( "System.Windows.Forms.Control" ) || cvX.Type.CodeType.get_IsDerivedFrom( "System.ComponentModel.Component" ) )
        {
          if ( myParentClass.get_IsDerivedFrom( "System.Windows.Forms.Control" ) || myParentClass.get_IsDerivedFrom( "System.ComponentModel.Component" ) )
          {
            if ( Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB )
            {
              if ( Utils.HasAttribute( myParentClass as CodeType, "Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated" ) )
                return false;
            }
            else if ( Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp )
            {
              return false;
            }
          }
        }
      }
      catch
      {
      }
      return true;
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceType"></param>
    private void GetMembersData( CodeType ceType )
    {
      if ( ceType.Kind == vsCMElement.vsCMElementClass )
      {
        CodeClass2 ccX = ( (CodeClass2)ceType );
        CodeElements cesX = null;
        // Parts is a 1-based collection. Reading the members of every part of a partial class
        // collects them all.
        for ( int i = 1; i <= ccX.Parts.Count; i++ )
        {
          try
          {
            cesX = null;
            cesX = (ccX.Parts.Item( i ) as CodeClass).Members;
          }
          catch
          {
            // A part that cannot be cast or read is skipped.
            cesX = null;
          }
          if ( cesX != null )
          {
            GetMembersData_AddChildren( ceType as CodeElement, cesX );
          }
        }
      }
      else
      {
        // Structs, interfaces and other kinds are read through Members directly.
        GetMembersData_AddChildren( ceType as CodeElement, ceType.Members );
      }
    }

    /// <summary>
    /// 
    /// </summary>
    /// <returns></returns>
    private ArrayList GetImplementedInterfacesData()
    {
      ArrayList aIntfSgns = new ArrayList();
      foreach ( CodeType cti in m_Interfaces )
      {
        foreach ( CodeElement ceX in cti.Members )
        {
          try
          {
            // Members whose signature cannot be computed are skipped.
            aIntfSgns.Add( Utils.GetSignature( ceX ) );
          }
          catch
          {
          }
        }
      }
      return aIntfSgns;
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceX"></param>
    /// <returns></returns>
    private bool CheckForEventImplementor( CodeElement ceX )
    {
      if ( Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB )
      {
        string ss = "";
        try
        {
          // Reads the source text from the element's start to the end of its header, attributes
          // included, and looks for the text "Handles ".
          ss = ceX.StartPoint.CreateEditPoint().GetText( ceX.GetEndPoint( vsCMPart.vsCMPartHeaderWithAttributes ) );
          return ( ss.IndexOf( "Handles " ) >= 0 );
        }
        catch
        {
        }
      }
      else if ( Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp )
      {
        // For C#, this method always returns false.
        ; // Nothing!!! FEATURE IS NOT AVAILABLE FOR C#...
      }
      return false;
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceX"></param>
    /// <returns></returns>
    private bool CheckForInterfaceImplementor( CodeElement ceX )
    {
      // Languages other than VB and C# always report false.
      if ( Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB )
      {
        return CheckForInterfaceImplementor_VB( ceX );
      }
      else if ( Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp )
      {
        return CheckForInterfaceImplementor_CSharp( ceX );
      }
      return false;
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceX"></param>
    /// <returns></returns>
    private bool CheckForInterfaceImplementor_VB( CodeElement ceX )
    {
      string ss = "";
      try
      {
        // Same text scan as the event check above, but it looks for the text "Implements ".
        ss = ceX.StartPoint.CreateEditPoint().GetText( ceX.GetEndPoint( vsCMPart.vsCMPartHeaderWithAttributes ) );
        return ( ss.IndexOf( "Implements " ) >= 0 );
      }
      catch
      {
      }
      return false;
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceX"></param>
    /// <returns></returns>
    private bool CheckForInterfaceImplementor_CSharp( CodeElement ceX )
    {
      // A dot at a position past 0 in the name, as in "IDisposable.Dispose", marks an explicit
      // implementation. Otherwise the member's signature is looked up among the interface
      // signatures.
      if ( ceX.Name.IndexOf( "." ) > 0 )
        return true;
     
      return m_intfImplementors.Contains( Utils.GetSignature( ceX ) );
    }
    
    #region Properties

    public CodeType CodType
    {
      get{ return m_CodType; }
    }

    public List<CodeType> Bases
    {
      get{ return m_Bases; }
    }

    public List<CodeType> Interfaces
    {
      get{ return m_Interfaces; }
    }

    public List<MemberInfo> Members
    {
      get{ return m_members; }
    }

    public bool OverridesEquals
    {
      get{ return m_overridesEquals; }
    }

    public bool OverridesGetHashCode
    {
      get{ return m_overridesGetHashCode; }
    }

    /// <summary>
    /// Tri-state int (1, 0, -1), as set in GetSpecificData.
    /// </summary>
    public int IsSealed
    {
      get{ return m_isSealed; }
    }

    public int IsAbstract
    {
      get{ return m_isAbstract; }
    }

    public CodeFunction DeserializationConstructor
    {
      get{ return m_deserializationConstructor; }
    }

    public Hashtable Constants
    {
      get{ return m_constants; }
    }

    public List<LocalInfo> LocalConsts
    {
      get{ return m_localconstants; }
    }

    #endregion
    
    /// <summary>
    /// 
    /// </summary>
    /// <param name="ceX"></param>
    /// <returns></returns>
    public MemberInfo GetMemberInfo( CodeElement ceX )
    {
      // Returns the first member whose signature is equal to that of ceX, or null when no member
      // has it.
      string sgn = Utils.GetSignature( ceX );
      MemberInfo miX = m_members.Find
        (
          delegate( MemberInfo m )
          {
            return m.Signature == sgn;
          }
        );
      return miX;
    }
  }
}
