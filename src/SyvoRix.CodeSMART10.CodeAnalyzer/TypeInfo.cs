/*
 * Gathers what the analyzer needs about one class, struct or interface from the Visual Studio code
 * model: abstract and sealed flags, base types, implemented interfaces and a MemberInfo for each
 * relevant member. The constructor only allocates storage, and Initialize must be called
 * afterwards to fill it. Initialize runs the kind flags, base and interface lookups, the interface
 * member signature list and finally the member scan, in that order, because the member scan reads
 * the interface signatures to mark implementors. While scanning members it also records string
 * constants, Equals and GetHashCode overrides and a serialization constructor. The results are
 * then read through properties, and GetMemberInfo finds a member by signature.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using EnvDTE;
using EnvDTE80;
using VSLangProj;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    // ==================================================================================================
    internal class TypeInfo
    {
        // A type could be a class, struct or interface
        private CodeType m_CodType;
        private List<CodeType> m_Bases;
        private List<CodeType> m_Interfaces;
        /// <summary>
        /// Signatures of every member of the implemented interfaces; C# members are matched against
        /// this list in CheckForInterfaceImplementor_CSharp.
        /// </summary>
        private ArrayList m_intfImplementors;
        private List<MemberInfo> m_members;
        
        private bool m_overridesEquals;
        private bool m_overridesGetHashCode;
        private CodeFunction m_deserializationConstructor;
        /// <summary>
        /// Three-valued flag: 1 sealed, 0 not sealed, -1 when the type is not a class, so structs
        /// and interfaces keep -1.
        /// </summary>
        private int m_isSealed;
        /// <summary>
        /// 1 abstract, 0 not abstract, -1 for kinds other than class or struct, such as interfaces.
        /// </summary>
        private int m_isAbstract;
        /// <summary>
        /// Maps the literal text of a string constant's initializer, quotes included, to that
        /// constant's name; the first constant seen for a given literal keeps the entry.
        /// </summary>
        private Hashtable m_constants;
        /// <summary>
        /// Created empty here; this type only hands it out through LocalConsts.
        /// </summary>
        private List<LocalInfo> m_localconstants;

        public TypeInfo(CodeElement ceType)
        {
            m_constants = new Hashtable();
            m_localconstants = new List<LocalInfo>();
            m_overridesEquals = false;
            m_overridesGetHashCode = false;
            m_Bases = new List<CodeType>();
            m_Interfaces = new List<CodeType>();
            m_intfImplementors = new ArrayList();

            m_CodType = ceType as CodeType;
            // The capacity is only a starting size: enum values are added as separate entries, so
            // the list can grow past it.
            m_members = new List<MemberInfo>(m_CodType.Members.Count);
        }

        /// <summary>
        /// Returns false if any step throws. Fields filled by earlier steps keep their values, so a
        /// failed instance can be partly populated.
        /// </summary>
        public bool Initialize()
        {
            try
            {
                GetSpecificData(m_CodType);
                m_Bases = GetBaseClasses(m_CodType);
                m_Interfaces = GetImplementedInterfaces(m_CodType);
                // Must follow GetImplementedInterfaces, which it reads through m_Interfaces, and
                // come before GetMembersData, whose C# interface check reads the list built here.
                m_intfImplementors = GetImplementedInterfacesData();
                GetMembersData(m_CodType);
                return true;
            }
            catch
            {
            }
            return false;
        }

        private void GetSpecificData(CodeType ceType)
        {
            // Defaults to -1 so that kinds other than class and struct report unknown rather than
            // false.
            m_isAbstract = -1;
            m_isSealed = -1;
            if (ceType.Kind == vsCMElement.vsCMElementClass)
            {
                CodeClass2 ceClass = (CodeClass2)ceType;
                m_isAbstract = (ceClass.IsAbstract ? 1 : 0);
                // Sealing is read only for classes; structs leave m_isSealed at -1.
                m_isSealed = (ceClass.InheritanceKind == vsCMInheritanceKind.vsCMInheritanceKindSealed) ? 1 : 0;
            }
            else if (ceType.Kind == vsCMElement.vsCMElementStruct)
            {
                CodeStruct ceStruct = (CodeStruct)ceType;
                m_isAbstract = (ceStruct.IsAbstract ? 1 : 0);
            }
        }

        /// <summary>
        /// Lists the direct base types of a class or struct, skipping System.Object (compared
        /// case-insensitively) and any element that is not a CodeType; other kinds yield an empty
        /// list.
        /// </summary>
        private List<CodeType> GetBaseClasses(CodeType ceType)
        {
            List<CodeType> retVal = new List<CodeType>();
            CodeType type = ceType;

            CodeElements ceStuff = null;
			if (type.Kind == vsCMElement.vsCMElementClass)
			{
				ceStuff = ((CodeClass)type).Bases;
			}
			else if (type.Kind == vsCMElement.vsCMElementStruct)
			{
				ceStuff = ((CodeStruct)type).Bases;
			}

			if (ceStuff != null)
			{
				foreach (CodeElement ce in ceStuff)
				{
					// A base whose FullName cannot be read is skipped, and the rest of the list is
					// still built.
					try
					{
						if (String.Compare(ce.FullName, "System.Object", StringComparison.OrdinalIgnoreCase) != 0)
						{
							CodeType ct = ce as CodeType;
							if (ct != null)
							{
								retVal.Add(ct);
							}
						}
					}
					catch
					{
					}
				}
			}
            return retVal;
        }

        /// <summary>
        /// Classes and structs use ImplementedInterfaces, while an interface's Bases are the
        /// interfaces it extends and are collected the same way; other kinds give an empty list.
        /// </summary>
        private List<CodeType> GetImplementedInterfaces(CodeType ceType)
        {
            List<CodeType> retVal = new List<CodeType>();
            CodeType type = ceType;

            CodeElements ceStuff = null;
			if (type.Kind == vsCMElement.vsCMElementClass)
			{
				ceStuff = ((CodeClass)type).ImplementedInterfaces;
			}
			else if (type.Kind == vsCMElement.vsCMElementStruct)
			{
				ceStuff = ((CodeStruct)type).ImplementedInterfaces;
			}
			else if (type.Kind == vsCMElement.vsCMElementInterface)
			{
				ceStuff = ((CodeInterface)type).Bases;
			}

			if (ceStuff != null)
			{
				foreach (object obj in ceStuff)
				{
					CodeType ct = obj as CodeType;
					if (ct != null)
					{
						retVal.Add(ct);
					}
				}
			}
            return retVal;
        }

        /// <summary>
        /// Turns each valid child element into a MemberInfo appended to m_members, setting privacy,
        /// shared status and the used flag according to its kind. ceType is passed into every
        /// MemberInfo as the owner, even when ceXs comes from a single partial part.
        /// </summary>
        private void GetMembersData_AddChildren(CodeElement ceType, CodeElements ceXs)
        {
            MemberInfo member = null;
            foreach (CodeElement ce in ceXs)
            {
                if (Utils.IsCodeElementValid(ce))
                {
                    member = null;
                    switch (ce.Kind)
                    {
                        // Namespaces, parameters and attributes produce no member.
                        case vsCMElement.vsCMElementNamespace:
                        case vsCMElement.vsCMElementParameter:
                        case vsCMElement.vsCMElementAttribute:
                            break;

                        case vsCMElement.vsCMElementVariable:
                            CodeVariable2 cv = (CodeVariable2) ce;
                            // Designer-owned control or component fields are left out entirely;
                            // see CanAddVariable.
                            if (!this.CanAddVariable(cv))
                            {
                                continue;
                            }

                            member = new MemberInfo(ceType, ce);
                            // Access is tested as a bit mask, so any access value that includes
                            // the private bit counts as private.
                            member.IsPrivate = (((int)cv.Access) & ((int)vsCMAccess.vsCMAccessPrivate)) == ((int)vsCMAccess.vsCMAccessPrivate);
                            // Any kind of constants will be replaced with values
                            if ((cv.IsConstant == true) && (cv.ConstKind != vsCMConstKind.vsCMConstKindReadOnly))
                            {
                                // Constants are marked shared whatever their declaration says;
                                // readonly fields are excluded above and take IsShared from the
                                // variable instead.
                                member.IsConstant = true;
                                member.IsShared = true;
                                // We only replace literals
                                if (cv.Type.AsFullName.Equals(typeof(String).FullName))
                                {
                                    // This might be the value, but it's got quote marks around it.
                                    string value = cv.InitExpression.ToString();
                                    // The key is the raw initializer text, so when two constants
                                    // share the same literal, the name seen first is kept.
                                    if (!m_constants.ContainsKey(value))
                                    {
                                        m_constants.Add(value, cv.Name);
                                    }
                                }
                            }
                            else
                            {
                                member.IsShared = cv.IsShared;
                            }                        
                            m_members.Add(member);
                            break;

                        case vsCMElement.vsCMElementProperty:
                            member = new MemberInfo(ceType, ce);

                            CodeProperty cp = ce as CodeProperty;
                            member.IsPrivate = (cp.Access == vsCMAccess.vsCMAccessPrivate);
                            // IsPropertyShared falls back to the accessors when the element is not
                            // a CodeProperty2.
                            member.IsShared = IsPropertyShared(cp);
                            // A property that implements an interface member is counted as used.
                            if (CheckForInterfaceImplementor(ce))
                            {
                                member.ImplementorKind |= ImplementorKind.Interface;
                                member.IsUsed = true;
                            }
                            m_members.Add(member);
                            break;

                        case vsCMElement.vsCMElementDeclareDecl:
                            // Declare statements are recorded with privacy and shared status only;
                            // nothing here marks them used.
                            member = new MemberInfo(ceType, ce);

                            CodeFunction cf1 = (CodeFunction)ce;
                            member.IsPrivate = (cf1.Access == vsCMAccess.vsCMAccessPrivate);
                            member.IsShared = (cf1.IsShared);
                            m_members.Add(member);
                            break;

                        case vsCMElement.vsCMElementFunction:
                            // Designer InitializeComponent and XAML Connect methods are skipped
                            // and get no MemberInfo.
                            if (Utils.IsInitializeComponentMethod(ce) || Utils.IsXamlConnectMethod(ce))
                            {
                                continue;
                            }
                            member = new MemberInfo(ceType, ce);

                            CodeFunction2 cf2 = (CodeFunction2) ce;
                            member.IsPrivate = (cf2.Access == vsCMAccess.vsCMAccessPrivate);
                            member.IsShared = cf2.IsShared;
                            
                            // Main is always treated as used, which bypasses the constructor,
                            // event and interface checks below.
                            if (Utils.IsCSharpMain(ce))
                            {
                                // Main method in C#...must check case,
                                // because of the <Namespace>.program
                                member.IsUsed = true;
                            }
                            else
                            {
                                bool used = false;
                                // Constructors count as used.
                                if (cf2.FunctionKind == vsCMFunction.vsCMFunctionConstructor)
                                {
                                    used = true;
                                }
                                // Two further FunctionKind values, compared as raw integers, are
                                // also treated as used.
                                if ((int)cf2.FunctionKind == 512)
								{
                                    used = true;
                                }
								if ((int)cf2.FunctionKind == 1024)
								{
                                    used = true;
                                }
                                // A VB method with a Handles clause is marked used and tagged as
                                // an event implementor; in C# this check always returns false.
                                if (CheckForEventImplementor(ce))
                                {
                                    if (!used)
                                    {
                                        used = true;
                                    }
                                    member.ImplementorKind |= ImplementorKind.Event;
                                }
                                // The interface tag is added even when the method is already used,
                                // so ImplementorKind can hold both Event and Interface.
                                if (CheckForInterfaceImplementor(ce))
                                {
                                    if (!used)
                                    {
                                        used = true;
                                    }
                                    member.ImplementorKind |= ImplementorKind.Interface;
                                }
                                member.IsUsed = used;
                            }
                            m_members.Add(member);
                            // Constructors are already added to m_members; the continue statements
                            // below skip the Equals and GetHashCode checks for them.
                            if (cf2.FunctionKind == vsCMFunction.vsCMFunctionConstructor)
                            {
                                // Only the first constructor that matches the serialization
                                // signature is kept.
                                if (m_deserializationConstructor != null)
                                {
                                    continue;
                                }
                                // Matches the end of the unique-signature prototype, so only a
                                // constructor taking SerializationInfo and then StreamingContext
                                // qualifies.
                                if (cf2.get_Prototype((int)vsCMPrototype.vsCMPrototypeUniqueSignature).EndsWith("#ctor(System.Runtime.Serialization.SerializationInfo,System.Runtime.Serialization.StreamingContext)"))
                                {
                                    m_deserializationConstructor = cf2;
                                }
                                continue;
                            }
                            // GetHashCode is looked for independently of Equals, so the member
                            // order does not matter.
                            if (!m_overridesEquals)
                            {
                                // Equals counts only as an override with exactly one parameter
                                // returning System.Boolean; the parameter's type is not checked.
                                if (cf2.Name.Equals("Equals") && (cf2.OverrideKind == vsCMOverrideKind.vsCMOverrideKindOverride) && (cf2.Parameters.Count == 1) && (cf2.Type.AsFullName == typeof(bool).FullName))
                                {
                                    m_overridesEquals = true;
                                }
                            }
                            // GetHashCode counts only as an override returning System.Int32; its
                            // parameters are not checked.
                            if (!m_overridesGetHashCode && cf2.Name.Equals("GetHashCode") && (cf2.OverrideKind == vsCMOverrideKind.vsCMOverrideKindOverride) && (cf2.Type.AsFullName == typeof(int).FullName))
                            {
                                m_overridesGetHashCode = true;
                            }
                            break;

                        case vsCMElement.vsCMElementEvent:
                            member = new MemberInfo(ceType, ce);
                            // An event that implements an interface member is counted as used.
                            if (CheckForInterfaceImplementor(ce))
                            {
                                member.ImplementorKind |= ImplementorKind.Interface;
                                member.IsUsed = true;
                            }
                            m_members.Add(member);
                            break;

                        case vsCMElement.vsCMElementDelegate:
                            member = new MemberInfo(ceType, ce);

                            CodeDelegate cde = (CodeDelegate) ce;
                            member.IsPrivate = (cde.Access == vsCMAccess.vsCMAccessPrivate);
                            m_members.Add(member);
                            break;

                        case vsCMElement.vsCMElementEnum:
                            member = new MemberInfo(ceType, ce);

                            CodeEnum cen = (CodeEnum) ce;
                            bool isEnumPrivate = (cen.Access == vsCMAccess.vsCMAccessPrivate);
                            member.IsPrivate = isEnumPrivate;
                            m_members.Add(member);
                            // Each enum value becomes its own MemberInfo owned by the outer type
                            // and takes the enum's privacy.
                            foreach (CodeElement member2 in cen.Members)
                            {
                                MemberInfo memberInfo = new MemberInfo(ceType, member2);
                                memberInfo.IsPrivate = isEnumPrivate;
                                m_members.Add(memberInfo);
                            }
                            break;

                        // Nested structs, interfaces and classes are recorded as single members
                        // with privacy only; their own members are not scanned here.
                        case vsCMElement.vsCMElementStruct:
                            member = new MemberInfo(ceType, ce);

                            CodeStruct cs = (CodeStruct) ce;
                            member.IsPrivate = (cs.Access == vsCMAccess.vsCMAccessPrivate);
                            m_members.Add(member);
                            break;

                        case vsCMElement.vsCMElementInterface:
                            member = new MemberInfo(ceType, ce);

                            CodeInterface ci = (CodeInterface) ce;
                            member.IsPrivate = (ci.Access == vsCMAccess.vsCMAccessPrivate);
                            m_members.Add(member);
                            break;

                        case vsCMElement.vsCMElementClass:
                            member = new MemberInfo(ceType, ce);

                            CodeClass cc = (CodeClass) ce;
                            member.IsPrivate = (cc.Access == vsCMAccess.vsCMAccessPrivate);
                            m_members.Add(member);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Prefers CodeProperty2.IsShared, otherwise uses the getter, then the setter, and returns
        /// false when neither accessor is available.
        /// </summary>
        private bool IsPropertyShared(CodeProperty cpX)
        {
            CodeProperty2 cp2 = cpX as CodeProperty2;
            if (cp2 != null)
            {
                return cp2.IsShared;
            }

            if (cpX.Getter != null)
            {
                return cpX.Getter.IsShared;
            }
            else if (cpX.Setter != null)
            {
                return cpX.Setter.IsShared;
            }
            return false;
        }

        /// <summary>
        /// Returns false only for a field whose type derives from Control or Component, inside a
        /// class that also derives from one of them, when the class is a VB designer-generated
        /// class or the language is C#. Module-level variables, and any case where the type lookups
        /// throw, are kept.
        /// </summary>
        private bool CanAddVariable(CodeVariable2 cvX)
        {
            try
            {
                // If this is a custom control or form, we may want to not process this variable.
                CodeClass ccX = cvX.Parent as CodeClass;
                if (ccX == null)
                {
                    // A code module: always process a variable declared in a module.
                    return true;
                }

                // Is this this variable of a Component or Control?
                if (cvX.Type.CodeType.get_IsDerivedFrom("System.Windows.Forms.Control") || cvX.Type.CodeType.get_IsDerivedFrom("System.ComponentModel.Component"))
                {
                    // Containing class of this variable must be a Component or Control
                    if (ccX.get_IsDerivedFrom("System.Windows.Forms.Control") || ccX.get_IsDerivedFrom("System.ComponentModel.Component"))
                    {
                        // If this is a VB form, then the variables are used by the designer, so ignore.
                        if ((Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB) && Utils.HasAttribute(ccX as CodeType, "Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated"))
                        {
                            return false;
                        }

                        // If this is a C# form
                        if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                        {
                            // In C#, any such control or component class qualifies; there is no
                            // designer-attribute check as in VB.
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


        // Forms and Classes can have members that are declared in separate definitions.
        // All of the members need to be gathered.
        private void GetMembersData(CodeType ceType)
        {
            // A class may be split across partial declarations, so the Members of each part are
            // scanned, with Parts indexed from 1; a part that cannot be read as a CodeClass is
            // skipped.
            if (ceType.Kind == vsCMElement.vsCMElementClass)
            {
                CodeClass2 cc2 = (CodeClass2) ceType;
                CodeElements membersX = null;
                for (int iPart = 1; iPart <= cc2.Parts.Count; iPart++)
                {
                    membersX = null;
                    try
                    {
                        membersX = (cc2.Parts.Item(iPart) as CodeClass).Members;
                    }
                    catch
                    {
                        membersX = null;
                    }

                    if (membersX != null)
                    {
                        // Members from every part are attributed to the combined type ceType, not
                        // to the part itself.
                        this.GetMembersData_AddChildren(ceType as CodeElement, membersX);
                    }
                }
            }
            else
            {
                // Structs and interfaces are scanned through their own Members directly.
                this.GetMembersData_AddChildren(ceType as CodeElement, ceType.Members);
            }
        }

        /// <summary>
        /// Collects the signature of every member of every implemented interface, in m_Interfaces
        /// order and keeping duplicates; members whose signature cannot be computed are skipped.
        /// </summary>
        private ArrayList GetImplementedInterfacesData()
        {
            ArrayList intfImplementors = new ArrayList();
            foreach(CodeType type in m_Interfaces)
            {
                foreach (CodeElement ce in type.Members)
                {
                    try
                    {
                        intfImplementors.Add(Utils.GetSignature(ce));
                    }
                    catch
                    {
                    }
                }
            }
            
            return intfImplementors;
        }

        private bool CheckForEventImplementor(CodeElement ceX)
        {
            // For VB, reads the declaration header text and looks for "Handles "; an error or any
            // other language gives false.
            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
            {
				try
				{
					TextPoint tpEnd = ceX.GetEndPoint(vsCMPart.vsCMPartHeaderWithAttributes);
					EditPoint epEnd = ceX.StartPoint.CreateEditPoint();
					// The text runs from the element's start to the end of its header including
					// attributes.
					return epEnd.GetText(tpEnd).IndexOf("Handles ") >= 0;
				}
				catch
				{
				}
            }
            else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
            {
                // Do nothing...
                // The check for event handlers must be done in a later stage 
                // by searching for a specific pattern 
            }

            return false;
        }

        private bool CheckForInterfaceImplementor(CodeElement ceX)
        {
            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
            {
                return CheckForInterfaceImplementor_VB(ceX);
            }
            else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
            {
                return CheckForInterfaceImplementor_CSharp(ceX);
            }

            return false;
        }

        /// <summary>
        /// Looks for "Implements " in the VB declaration header, from the element's start to the
        /// end of the header with attributes; any error gives false.
        /// </summary>
        private bool CheckForInterfaceImplementor_VB(CodeElement ceX)
        {
            try
            {
                TextPoint tpEnd = ceX.GetEndPoint(vsCMPart.vsCMPartHeaderWithAttributes);
                EditPoint epEnd = ceX.StartPoint.CreateEditPoint();
                return epEnd.GetText(tpEnd).IndexOf("Implements ") >= 0;
            }
            catch
            {
            }
            return false;
        }

        private bool CheckForInterfaceImplementor_CSharp(CodeElement ceX)
        {
            // A name with a dot after its first character, such as "IDisposable.Dispose", is taken
            // as an explicit interface implementation.
            if (ceX.Name.IndexOf(".") > 0)
            {
                return true;
            }
            else
            {
                // Otherwise the signature must equal one collected from the interfaces, so this
                // relies on Initialize having filled m_intfImplementors first.
                return (m_intfImplementors.Contains(Utils.GetSignature(ceX)));                
            }
        }

        public CodeType CodType
        {
            get { return m_CodType; }
        }

        public List<CodeType> Bases
        {
            get { return m_Bases; }
        }

        public List<CodeType> Interfaces
        {
            get { return m_Interfaces; }
        }

        public List<MemberInfo> Members
        {
            get { return m_members; }
        }

        public bool OverridesEquals
        {
            get
            {
                return m_overridesEquals;
            }
        }

        public bool OverridesGetHashCode
        {
            get
            {
                return m_overridesGetHashCode;
            }
        }

        /// <summary>
        /// Returns the three-valued flag described at m_isSealed, not a bool.
        /// </summary>
        public int IsSealed
        {
            get
            {
                return m_isSealed;
            }
        }

        public int IsAbstract
        {
            get
            {
                return m_isAbstract;
            }
        }

        /// <summary>
        /// Null when no constructor matched the serialization signature.
        /// </summary>
        public CodeFunction DeserializationConstructor
        {
            get
            {
                return m_deserializationConstructor;
            }
        }

        /// <summary>
        /// Keys are literal initializer texts with quotes, and values are constant names.
        /// </summary>
        public Hashtable Constants
        {
            get
            {
                return m_constants;
            }
        }

        public List<LocalInfo> LocalConsts
        {
            get
            {
                return m_localconstants;
            }
        }

        // ----------------------------------------------------------------------------------------------
        public MemberInfo GetMemberInfo(CodeElement ceX)
        {
            // Compares exact signature strings and returns the first match, or null when none
            // matches.
            string sgn = Utils.GetSignature(ceX);
			return m_members.Find(delegate(MemberInfo m) { return m.Signature == sgn; });
        }
    }
}
