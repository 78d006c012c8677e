/*
 * Gathers what the analysis needs about one class, struct or interface from the Visual Studio code
 * model. The constructor only creates empty collections; Initialize must then be called, and it
 * runs in order: abstract and sealed flags, base types, implemented interfaces, the signatures of
 * those interfaces' members, and finally the member list, which relies on those signatures to spot
 * C# interface implementors. While walking members it marks some as used without a reference
 * search, indexes string constants by value, and records a deserialization constructor and
 * Equals/GetHashCode overrides. GetMemberInfo later finds a member by signature.
 */
using System;
using EnvDTE;
using System.Windows.Forms;
using System.Collections;
using AxCsSupportNet.AxtVBParser;
using AxCsSupportNet.AxtCppParser;
using AxCsSupportNet.AxtJSParser;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    internal class TypeInfo
    {
        EnvDTE.CodeType m_CodType;
        /// <summary>
        /// Empty until Initialize replaces it with the result of GetBaseClasses.
        /// </summary>
        CodeTypeCollection m_Bases = null;
        CodeTypeCollection m_Interfaces = null;
        /// <summary>
        /// Signatures of every member of the directly implemented interfaces.
        /// CheckForInterfaceImplementor_CSharp looks member signatures up in this list.
        /// </summary>
        System.Collections.ArrayList m_intfImplementors;
        MemberInfoCollection m_members;
        bool m_overridesEquals;
        bool m_overridesGetHashCode;
        /// <summary>
        /// The first constructor whose prototype ends with the serialization parameter list, or
        /// null if there is none.
        /// </summary>
        EnvDTE.CodeFunction m_deserializationConstructor;
        /// <summary>
        /// Tri-state set by GetSpecificData: -1 unknown, 0 false, 1 true. Only classes are checked
        /// for sealed, so structs and interfaces keep -1.
        /// </summary>
        int m_isSealed;
        /// <summary>
        /// Same tri-state: 0 or 1 for classes and structs, -1 for anything else.
        /// </summary>
        int m_isAbstract;
        /// <summary>
        /// Maps the initializer text of each string constant to that constant's name.
        /// </summary>
        System.Collections.Hashtable m_constants;
        LocalInfoCollection m_localconstants;

        public TypeInfo(EnvDTE.CodeElement ceType)
        {
            this.m_constants = new Hashtable();
            this.m_localconstants = new LocalInfoCollection();
            this.m_overridesEquals = false;
            this.m_overridesGetHashCode = false;
            this.m_Bases = new CodeTypeCollection();
            this.m_Interfaces = new CodeTypeCollection();
            this.m_intfImplementors = new System.Collections.ArrayList();
            // The cast gives null for an element that is not a CodeType; Initialize then throws on
            // its first step and returns false.
            this.m_CodType = ceType as EnvDTE.CodeType;
            this.m_members = new MemberInfoCollection();
        }

        /// <summary>
        /// Exceptions from any step are swallowed. Fields assigned before the failure keep their
        /// values, so a false result can leave a partly filled instance.
        /// </summary>
        public bool Initialize()
        {
            try
            {
                GetSpecificData(this.m_CodType);
                this.m_Bases = GetBaseClasses(this.m_CodType);
                this.m_Interfaces = GetImplementedInterfaces(this.m_CodType);
                this.m_intfImplementors = GetImplementedInterfacesData();
                GetMembersData(this.m_CodType);

                return true;
            }
            catch
            { }
            return false;
        }

        private void GetSpecificData(EnvDTE.CodeType ceType)
        {
            m_isAbstract = -1;
            m_isSealed = -1;

            if (ceType.Kind == vsCMElement.vsCMElementClass)
            {
                CodeClass2 cc = new CodeClass2((CodeClass)ceType);
                this.m_isAbstract = (cc.IsAbstract)?1:0;
                // Only the exact Sealed inheritance kind counts as sealed.
                this.m_isSealed = (cc.InheritanceKind == vsCMInheritanceKind.vsCMInheritanceKindSealed)?1:0;
            }
            else if (ceType.Kind == vsCMElement.vsCMElementStruct)
            {
                CodeStruct sc = (CodeStruct)ceType;
                this.m_isAbstract = (sc.IsAbstract) ? 1 : 0;
            }
        }

        private CodeTypeCollection GetBaseClasses(EnvDTE.CodeType ceType)
        {
            CodeTypeCollection baseClasses = new CodeTypeCollection();

            EnvDTE.CodeType ceType1 = ceType;
            
            EnvDTE.CodeElements ceXs = null;
            if (ceType1.Kind == vsCMElement.vsCMElementClass)
                ceXs = ((EnvDTE.CodeClass)ceType1).Bases;
            else if (ceType1.Kind == vsCMElement.vsCMElementStruct)
                ceXs = ((EnvDTE.CodeStruct)ceType1).Bases;

            // Types other than class or struct have no base list here. Like languages other than
            // C# and VB, they yield an empty collection.
            if (ceXs != null)
            {
                // For C#, only the first Bases entry is examined (code-model collections start at
                // 1), because a C# type names at most one base class. System.Object is skipped
                // using a case-insensitive name compare, and any exception leaves the list empty.
                if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                {
                    try
                    {
                        EnvDTE.CodeElement ceX = ceXs.Item(1);
                        if (string.Compare(ceX.FullName, "System.Object", true) != 0)
                        {
                            EnvDTE.CodeType ceBase = ceX as EnvDTE.CodeType;
                            if (ceBase != null)
                                baseClasses.Add(ceBase);
                        }
                    }
                    catch
                    { }
                }
                else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                {
                    // For VB, every base entry except System.Object is kept; an entry that throws
                    // is skipped on its own.
                    foreach(EnvDTE.CodeElement ceX1 in ceXs)
                    {
                        try
                        {
                            if (string.Compare(ceX1.FullName, "System.Object", true) != 0)
                            {
                                EnvDTE.CodeType ceBase = ceX1 as EnvDTE.CodeType;
                                if (ceBase != null)
                                    baseClasses.Add(ceBase);
                            }
                        }
                        catch
                        { }
                    }
                }
            }

            return baseClasses;
        }

        private CodeTypeCollection GetImplementedInterfaces(EnvDTE.CodeType ceType)
        {
            CodeTypeCollection intfs = new CodeTypeCollection();

            EnvDTE.CodeType ceType1 = ceType;
            
            // For an interface, its base interfaces stand in for an implemented-interface list.
            EnvDTE.CodeElements ceXs = null;
            if (ceType1.Kind == vsCMElement.vsCMElementClass)
                ceXs = ((EnvDTE.CodeClass)ceType1).ImplementedInterfaces;
            else if (ceType1.Kind == vsCMElement.vsCMElementStruct)
                ceXs = ((EnvDTE.CodeStruct)ceType1).ImplementedInterfaces;
            else if (ceType1.Kind == vsCMElement.vsCMElementInterface)
                ceXs = ((EnvDTE.CodeInterface)ceType1).Bases;

            if (ceXs != null)
            {
                foreach (EnvDTE.CodeElement ceX in ceXs)
                {
                    // Entries that are not a CodeType are skipped.
                    EnvDTE.CodeType ceIntf = ceX as EnvDTE.CodeType;
                    if (ceIntf != null)
                        intfs.Add(ceIntf);
                }
            }

            return intfs;
        }

        /// <summary>
        /// Classifies each direct child of the type and builds a MemberInfo for the kinds it
        /// handles, setting privacy, shared and usage flags; namespaces, parameters and attributes
        /// are ignored. A continue inside the switch moves on to the next child, skipping the
        /// remaining checks and, when it comes before Add, the member itself.
        /// </summary>
        private void GetMembersData_AddChildren(EnvDTE.CodeElement ceType, EnvDTE.CodeElements ceXs)
        {
            MemberInfo miX = null;
            
            foreach (EnvDTE.CodeElement ceX in ceXs)
            {
                // Children that Utils reports as invalid are skipped entirely.
                if (!Utils.IsCodeElementValid(ceX))
                    continue;

                miX = null;
                switch (ceX.Kind)
                {
                    case vsCMElement.vsCMElementNamespace:
                    case vsCMElement.vsCMElementParameter:
                    case vsCMElement.vsCMElementAttribute:
                        {

                        } break;

                    case vsCMElement.vsCMElementVariable:
                        {
                            // Variables
                            CodeVariable2 cv  = new CodeVariable2((CodeVariable)ceX);
                            // Designer-generated component fields are left out of the member list;
                            // CanAddVariable decides which fields these are.
                            if (!CanAddVariable(cv.Variable))
                                continue;

                            miX = new MemberInfo(ceType, ceX);
                            // Access is tested as a bit flag, so any access value that contains
                            // the private bit counts as private.
                            miX.IsPrivate = ((int)cv.Access & (int)vsCMAccess.vsCMAccessPrivate) == (int)vsCMAccess.vsCMAccessPrivate;
                            // Only compile-time constants qualify; readonly fields fall into the
                            // else branch. Constants are implicitly static, so they are marked
                            // shared.
                            if (cv.IsConstant && cv.ConstKind != vsCMConstKind.vsCMConstKindReadOnly)
                            {
                                miX.IsConstant = true;
                                miX.IsShared = true;
                                // Only string constants are indexed, keyed by the initializer
                                // text. When two constants have the same initializer text, the
                                // first name met keeps the entry.
                                if (cv.Type.AsFullName.Equals(typeof(string).FullName))
                                {
                                    string sValue = cv.InitExpression.ToString();
                                    if (!m_constants.ContainsKey(sValue))
                                    {
                                        this.m_constants.Add(sValue, cv.Name);
                                    }
                                }
                            }
                            else
                            {
                                miX.IsShared = cv.IsShared;
                            }
                            
                            m_members.Add(miX);
                        } break;

                    case vsCMElement.vsCMElementProperty:
                        {
                            // Properties
                            miX = new MemberInfo(ceType, ceX);
                            CodeProperty cp = ceX as CodeProperty;
                            // Privacy here is an exact comparison, not the bit test used for
                            // variables.
                            miX.IsPrivate = (cp.Access == vsCMAccess.vsCMAccessPrivate);
                            miX.IsShared = IsPropertyShared(cp);
                            
                            // An interface implementor is treated as used without searching for
                            // references. The |= reads ImplementorKind first, so the override
                            // flags computed by MemberInfo are kept.
                            if (CheckForInterfaceImplementor(ceX) == true)
                            {
                                miX.ImplementorKind |= ImplementorKind.Interface;

                                // CCV marks the parameters as used.
                                miX.IsUsed = true;
                            }

                            m_members.Add(miX);
                        } break;

                    case vsCMElement.vsCMElementDeclareDecl:
                        {
                            // API declarations
                            miX = new MemberInfo(ceType, ceX);
                            // Declare statements are read through CodeFunction for access and
                            // shared state only; IsUsed stays false.
                            CodeFunction cfDecl = (CodeFunction)ceX;
                            miX.IsPrivate = (cfDecl.Access == vsCMAccess.vsCMAccessPrivate);
                            miX.IsShared = cfDecl.IsShared;
                            m_members.Add(miX);
                        } break;

                    // Methods that Utils identifies as InitializeComponent are dropped entirely.
                    // API functions are added with only privacy and shared set, and they skip
                    // every later check. C# Main, constructors, destructors, operators, VB event
                    // handlers and interface implementors are marked used; all other methods start
                    // unused.
                    case vsCMElement.vsCMElementFunction:
                        {
                            // Functions
                            if (Utils.IsInitializeComponentMethod(ceX))
                                continue;

                            miX = new MemberInfo(ceType, ceX);
                            CodeFunction2 cf = new CodeFunction2((CodeFunction)ceX);
                            miX.IsPrivate = (cf.Access == vsCMAccess.vsCMAccessPrivate);
                            miX.IsShared = cf.IsShared;

                            if (Utils.IsAPIFunction(ceX))
                            {
                                m_members.Add(miX);
                                continue;
                            }
                            
                            if (Utils.IsCSharpMain(ceX))
                            {
                                miX.IsUsed = true;
                            }
                            else
                            {
                                // Check for used functions
                                bool isUsed = false;

                                // Check for default ctor
                                if (cf.FunctionKind == vsCMFunction.vsCMFunctionConstructor)
                                {
                                    isUsed = true; // default ctor
                                }

                                // Check for destructor
                                if ((int)cf.FunctionKind == (int)vsCMFunction.vsCMFunctionDestructor)
                                {
                                    isUsed = true; // destructor
                                }

                                // Check for operator
                                if ((int)cf.FunctionKind == (int)vsCMFunction.vsCMFunctionOperator)
                                {
                                    isUsed = true; // operator
                                }

                                // In VB, a Handles clause identifies an event handler. For C#,
                                // this check always returns false, so C# handlers are not marked
                                // used here.
                                if (CheckForEventImplementor(ceX) == true)
                                {
                                    // Event handlers
                                    if(!isUsed)
                                        isUsed = true;
                                    miX.ImplementorKind |= ImplementorKind.Event;
                                }

                                // Check for interface implementors
                                if (CheckForInterfaceImplementor(ceX) == true)
                                {
                                    if(!isUsed)
                                        isUsed = true;
                                    miX.ImplementorKind |= ImplementorKind.Interface;
                                }

                                miX.IsUsed = isUsed;
                            }
                            // The member is added before the constructor and Equals/GetHashCode
                            // checks, so their continue statements cannot drop it.
                            m_members.Add(miX);

                            // Check for custom ctor
                            if (cf.FunctionKind == vsCMFunction.vsCMFunctionConstructor)
                            {
                                // Is this a custom ctor?
                                if ((m_deserializationConstructor != null))
                                    continue;
                                // Only the first constructor whose unique-signature prototype ends
                                // with (SerializationInfo, StreamingContext) is recorded. A
                                // constructor that matches still falls through to the
                                // Equals/GetHashCode checks, which its name does not pass.
                                if (!cf.get_Prototype((int)vsCMPrototype.vsCMPrototypeUniqueSignature).EndsWith("#ctor(System.Runtime.Serialization.SerializationInfo,System.Runtime.Serialization.StreamingContext)"))
                                    continue;
                                m_deserializationConstructor = cf.Function;
                            }

                            // Equals and GetHashCode are each matched by name, so their order in
                            // the source does not matter.
                            if (!m_overridesEquals && cf.Name.Equals("Equals"))
                            {
                                // Equals counts only as an override with one parameter that
                                // returns bool. Once it is found, later methods named Equals go to
                                // the GetHashCode branch and are dropped by its name check.
                                if (cf.OverrideKind != vsCMOverrideKind.vsCMOverrideKindOverride) continue;
                                if (cf.Parameters.Count != 1) continue;
                                if (cf.Type.AsFullName != typeof(bool).FullName) continue;
                                m_overridesEquals = true;
                            }
                            else if (!m_overridesGetHashCode)
                            {
                                if (!cf.Name.Equals("GetHashCode")) continue;
                                // GetHashCode counts only as an override that returns int; its
                                // parameter count is not checked.
                                if (cf.OverrideKind != vsCMOverrideKind.vsCMOverrideKindOverride) continue;
                                if (cf.Type.AsFullName != typeof(int).FullName) continue;
                                m_overridesGetHashCode = true;
                            }
                        } break;

                    case vsCMElement.vsCMElementEvent:
                        {
                            // Events
                            miX = new MemberInfo(ceType, ceX);
                            if (CheckForInterfaceImplementor(ceX) == true)
                            {
                                miX.ImplementorKind |= ImplementorKind.Interface;

                                // CCV marks the event as used.
                                miX.IsUsed = true;
                            }
                            m_members.Add(miX);
                        } break;

                    case vsCMElement.vsCMElementDelegate:
                        {
                            // Delegates
                            miX = new MemberInfo(ceType, ceX);
                            // Nested delegates, structs, interfaces and classes get only their
                            // privacy set, and their own members are not walked.
                            CodeDelegate cd = (CodeDelegate)ceX;
                            miX.IsPrivate = (cd.Access == vsCMAccess.vsCMAccessPrivate);
                            m_members.Add(miX);
                        } break;

                    case vsCMElement.vsCMElementEnum:
                        {
                            // Enums
                            miX = new MemberInfo(ceType, ceX);
                            CodeEnum ce = (CodeEnum)ceX;
                            // Each enum item is added as a member of its own, owned by the outer
                            // type rather than the enum, and it takes the enum's privacy.
                            bool isPrivate = (ce.Access == vsCMAccess.vsCMAccessPrivate);
                            miX.IsPrivate = isPrivate;
                            m_members.Add(miX);

                            // Enum Items
                            foreach (EnvDTE.CodeElement ceX1 in ce.Members)
                            {
                                MemberInfo miX1 = new MemberInfo(ceType, ceX1);
                                miX1.IsPrivate = isPrivate;
                                m_members.Add(miX1);
                            }
                        } break;

                    case vsCMElement.vsCMElementStruct:
                        {
                            // structures
                            miX = new MemberInfo(ceType, ceX);
                            CodeStruct cs = (CodeStruct)ceX;
                            miX.IsPrivate = (cs.Access == vsCMAccess.vsCMAccessPrivate);
                            m_members.Add(miX);
                        } break;

                    case vsCMElement.vsCMElementInterface:
                        {
                            // interfaces
                            miX = new MemberInfo(ceType, ceX);
                            CodeInterface ci = (CodeInterface)ceX;
                            miX.IsPrivate = (ci.Access == vsCMAccess.vsCMAccessPrivate);
                            m_members.Add(miX);
                        } break;

                    case vsCMElement.vsCMElementClass:
                        {
                            // classes
                            miX = new MemberInfo(ceType, ceX);
                            CodeClass cc = (CodeClass)ceX;
                            miX.IsPrivate = (cc.Access == vsCMAccess.vsCMAccessPrivate);
                            m_members.Add(miX);
                        } break;
                }
            }
        }

        /// <summary>
        /// Reads IsShared only when the property is also a CodeProperty2; otherwise the property is
        /// reported as not shared.
        /// </summary>
        private bool IsPropertyShared(EnvDTE.CodeProperty cpX)
        {
            CodeProperty2 cpX2 = cpX as CodeProperty2;
            return (cpX2 != null && cpX2.IsShared);
        }

        /// <summary>
        /// Decides whether a field enters the member list. A field whose type derives from Control
        /// or Component is left out when its class also derives from one of them: always for C#,
        /// and for VB only when the class carries the DesignerGenerated attribute. Fields whose
        /// parent is not a class, fields of other types, and any exception all keep the field.
        /// </summary>
        private bool CanAddVariable(EnvDTE.CodeVariable cvX)
        {
            try
            {
                EnvDTE.CodeClass ccX = cvX.Parent as EnvDTE.CodeClass;
                if (ccX == null) return true; // enum

                if (cvX.Type.CodeType.get_IsDerivedFrom("System.Windows.Forms.Control") ||
                    cvX.Type.CodeType.get_IsDerivedFrom("System.ComponentModel.Component"))
                {
                    if (ccX.get_IsDerivedFrom("System.Windows.Forms.Control") ||
                        ccX.get_IsDerivedFrom("System.ComponentModel.Component"))
                    {
                        if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB &&
                            Utils.HasAttribute(ccX as EnvDTE.CodeType, "Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated"))
                            return false;
                        if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                            return false;
                    }
                }
            }
            catch
            { }

            return true;
        }

        private void GetMembersData(EnvDTE.CodeType ceType)
		{
            // The type itself is passed as the owner of every MemberInfo created for its children.
            GetMembersData_AddChildren(ceType as EnvDTE.CodeElement, ceType.Members);
		}

        /// <summary>
        /// Builds the signature list for CheckForInterfaceImplementor_CSharp from the members of
        /// each interface in m_Interfaces, which holds only the directly listed interfaces. A
        /// member or interface whose lookup throws is skipped without stopping the rest.
        /// </summary>
        private System.Collections.ArrayList GetImplementedInterfacesData()
        {
            System.Collections.ArrayList implementors = new System.Collections.ArrayList();

            foreach (EnvDTE.CodeType intf in this.m_Interfaces)
            {
                try
                {
                    foreach (EnvDTE.CodeElement ceX in intf.Members)
                    {
                        try
                        {
                            implementors.Add(Utils.GetSignature(ceX));
                        }
                        catch
                        { }
                    }
                }
                catch
                { }
            }

            return implementors;
        }

        /// <summary>
        /// VB only: reads the source from the member's start up to its body and looks for "Handles
        /// ". For example, Sub Button1_Click(...) Handles Button1.Click matches. A read error gives
        /// false, and C# and other languages always get false.
        /// </summary>
        private bool CheckForEventImplementor(EnvDTE.CodeElement ceX)
        {
            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
            {
                string document = "";
                try
                {
                    document = ceX.StartPoint.CreateEditPoint().GetText(ceX.GetStartPoint(vsCMPart.vsCMPartBody));
                    return (document.IndexOf("Handles ") >= 0);
                }
                catch
                { }
            }
            else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
            {
                return false;
            }
            return false;
        }

        private bool CheckForInterfaceImplementor(EnvDTE.CodeElement ceX)
        {
            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                return CheckForInterfaceImplementor_VB(ceX);
            else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                return CheckForInterfaceImplementor_CSharp(ceX);

            return false;
        }

        /// <summary>
        /// Reads the text from the member's start to the end of its header and looks for
        /// "Implements ". For example, Function Count() As Integer Implements ICounter.Count
        /// matches. A read error gives false.
        /// </summary>
        private bool CheckForInterfaceImplementor_VB(EnvDTE.CodeElement ceX)
        {
            string document = "";
            try
            {
                document = ceX.StartPoint.CreateEditPoint().GetText(ceX.GetEndPoint(vsCMPart.vsCMPartHeaderWithAttributes));
                return (document.IndexOf("Implements ") >= 0);
            }
            catch
            { }
            return false;
        }

        /// <summary>
        /// A dot after the first character marks a qualified name such as IDisposable.Dispose. Any
        /// other member counts when its signature equals one collected from the implemented
        /// interfaces.
        /// </summary>
        private bool CheckForInterfaceImplementor_CSharp(EnvDTE.CodeElement ceX)
        {
            if (ceX.Name.IndexOf(".") > 0)
            {
                // explicit interace implementation
                return true;
            }
            else
            {
                // method or property
                return this.m_intfImplementors.Contains(Utils.GetSignature(ceX));
            }
        }

        public EnvDTE.CodeType CodType
        {
            get { return this.m_CodType; }
        }
      

        public CodeTypeCollection Bases
        {
            get { return this.m_Bases; }
        }

        public CodeTypeCollection Interfaces
        {
            get { return this.m_Interfaces; }
        }

        public MemberInfoCollection Members
        {
            get { return this.m_members; }
        }

        public bool OverridesEquals
        {
            get { return this.m_overridesEquals; }
        }

        public bool OverridesGetHashCode
        {
            get { return this.m_overridesGetHashCode; }
        }

        public int IsSealed
        {
            get { return this.m_isSealed; }
        }

        public int IsAbstract
        {
            get { return this.m_isAbstract; }
        }

        public EnvDTE.CodeFunction DeserializationConstructor
        {
            get { return this.m_deserializationConstructor; }
        }

        public System.Collections.Hashtable Constants
        {
            get { return this.m_constants; }
        }

        public LocalInfoCollection LocalConsts
        {
            get { return this.m_localconstants; }
        }

        /// <summary>
        /// Searches the member list in order and returns the first member whose Signature equals
        /// that of ceX, or null if none does. Each member's signature is computed the first time it
        /// is compared.
        /// </summary>
        public MemberInfo GetMemberInfo(EnvDTE.CodeElement ceX)
        {
            string expected = Utils.GetSignature(ceX);

            MemberInfo miFound = null;
            foreach (MemberInfo mi in this.m_members)
            {
                if (mi.Signature == expected)
                {
                    miFound = mi;
                    break;
                }
            }

            return miFound;
        }
    }
}
