/*
 * Holds one code-model element that belongs to an analyzed type, along with the flags the analysis
 * fills in: private, constant, shared and used. Both constructors record the element and its
 * containing type, then call Init, which resets usage, signature, position and implementor kind to
 * their not-yet-computed markers. Kind, ImplementorKind, Signature, Line and Col each query the
 * code model or Utils on first read and store the answer, so later reads return the stored value.
 * A value assigned through a setter replaces the computed one.
 */
using System;
using EnvDTE;
using System.Windows.Forms;
using AxCsCodeAnalyzerNet.AxtEditorEngine;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    internal class MemberInfo : IElement
    {
        /// <summary>
        /// The element this entry describes. Every lazily computed property reads from it, and it
        /// is assigned only in the constructors.
        /// </summary>
        EnvDTE.CodeElement m_ceElement;
        /// <summary>
        /// The type in which the element was found. Enum items get the enclosing type here, not the
        /// enum.
        /// </summary>
        EnvDTE.CodeElement m_ceAnalyzedType;
        /// <summary>
        /// DeadCodeKind.NotSet means the element has not been classified yet; Kind then computes
        /// it.
        /// </summary>
        DeadCodeKind m_kind;
        bool m_isUsed;
        string m_sSignature;
        /// <summary>
        /// -1 means Line and Col have not yet been read from the code model.
        /// </summary>
        int m_iLine;
        int m_iCol;
        /// <summary>
        /// Stays NotSet until ImplementorKind is first read. A compound assignment such as |= on
        /// that property reads it first, so the computed flags are kept and the new flag is added
        /// to them.
        /// </summary>
        ImplementorKind m_implKind;

        //Parameters for Per Class / Mixed view

        // Prv: private fields or properties
        bool m_isPrivate;
        
        // Cns: constant fields
        bool m_isConstant;

        // Stc: static members
        bool m_isShared;

        public MemberInfo(EnvDTE.CodeElement typeX, EnvDTE.CodeElement ceX)
        {
            this.m_ceAnalyzedType = typeX;
            this.m_ceElement = ceX;

            this.m_kind = DeadCodeKind.NotSet;
            this.m_isPrivate = false;
            this.m_isShared = false;
            this.m_isConstant = false;

            this.Init();
        }

        /// <summary>
        /// Copies the element, type, kind and the three flags. Init then clears usage, signature,
        /// position and implementor kind, so the copy starts unused and recomputes those on demand.
        /// </summary>
        public MemberInfo(MemberInfo memberX)
        {
            this.m_ceAnalyzedType = memberX.AnalyzedType;
            this.m_ceElement = memberX.CodElement;

            this.m_kind = memberX.Kind;
            this.m_isPrivate = memberX.IsPrivate;
            this.m_isShared = memberX.IsShared;
            this.m_isConstant = memberX.IsConstant;

            this.Init();
        }

        void Init()
        {
            this.m_isUsed = false;
            this.m_sSignature = null;
            this.m_iLine = -1;
            this.m_iCol = -1;
            this.m_implKind = ImplementorKind.NotSet;
        }

        public EnvDTE.CodeElement AnalyzedType
        {
            get { return this.m_ceAnalyzedType; }
        }

        public bool IsConstant
        {
            get { return this.m_isConstant; }
            set { this.m_isConstant = value; }
        }
        public bool IsPrivate
        {
            get { return this.m_isPrivate; }
            set { this.m_isPrivate = value; }
        }
        public bool IsShared
        {
            get { return this.m_isShared; }
            set { this.m_isShared = value; }
        }

        public ImplementorKind ImplementorKind
        {
            get 
            {
                if (m_implKind == ImplementorKind.NotSet)
                    m_implKind = GetImplKind();
                return m_implKind;
            }
            set { this.m_implKind = value; }
        }

        public bool IsImplementor
        {
            get { return (this.ImplementorKind != ImplementorKind.None); }
        }

        /// <summary>
        /// Describes how a function or property takes part in inheritance; any other element kind
        /// yields None. OverrideKind is compared for equality, so at most one of Abstract, Override
        /// and Virtual is set. For a function, Overload can be added to it: an overloaded virtual
        /// method gives Overload | Virtual. Properties never get Overload, and a property element
        /// that is not a CodeProperty2 yields None.
        /// </summary>
        private ImplementorKind GetImplKind()
        {
            if((m_ceElement.Kind != vsCMElement.vsCMElementFunction) && (m_ceElement.Kind != vsCMElement.vsCMElementProperty))
                return ImplementorKind.None;

            ImplementorKind eKind = ImplementorKind.None;
            if(m_ceElement.Kind == vsCMElement.vsCMElementFunction)
            {
                CodeFunction2 memberFunc = new CodeFunction2((EnvDTE.CodeFunction)m_ceElement);
                if(memberFunc.IsOverloaded)
                    eKind |= ImplementorKind.Overload;
                if(memberFunc.OverrideKind == vsCMOverrideKind.vsCMOverrideKindAbstract)
                    eKind |= ImplementorKind.Abstract;
                if(memberFunc.OverrideKind == vsCMOverrideKind.vsCMOverrideKindOverride)
                    eKind |= ImplementorKind.Override;
                if(memberFunc.OverrideKind == vsCMOverrideKind.vsCMOverrideKindVirtual)
                    eKind |= ImplementorKind.Virtual;
            }
            else if(m_ceElement.Kind == vsCMElement.vsCMElementProperty)
            {
                CodeProperty2 memberProperty = m_ceElement as CodeProperty2;
                if(memberProperty != null)
                {
                    if(memberProperty.OverrideKind == vsCMOverrideKind.vsCMOverrideKindAbstract)
                        eKind |= ImplementorKind.Abstract;
                    if(memberProperty.OverrideKind == vsCMOverrideKind.vsCMOverrideKindOverride)
                        eKind |= ImplementorKind.Override;
                    if(memberProperty.OverrideKind == vsCMOverrideKind.vsCMOverrideKindVirtual)
                        eKind |= ImplementorKind.Virtual;
                }
            }

            return eKind;
        }

        /// <summary>
        /// Maps the element's code-model kind to a dead-code category. Kinds not listed, such as
        /// namespaces, give None.
        /// </summary>
        private DeadCodeKind GetElementKind()
        {
            switch (m_ceElement.Kind)
            {
                case vsCMElement.vsCMElementFunction:
                    // Functions that Utils recognizes as API functions are reported as API, the
                    // same as declare statements.
                    if (Utils.IsAPIFunction(m_ceElement))
                        return DeadCodeKind.API;
                    return DeadCodeKind.Method;

                case vsCMElement.vsCMElementProperty:
                    return DeadCodeKind.Property;

                case vsCMElement.vsCMElementVariable:
                    EnvDTE.CodeVariable cvX = (EnvDTE.CodeVariable)m_ceElement;
                    // A constant whose parent is an enum is an enum item, such as Red in enum
                    // Color. Any other constant is Const, and a non-constant variable is Var.
                    if (cvX.IsConstant)
                    {
                        EnvDTE.CodeEnum ceEnumX = cvX.Parent as EnvDTE.CodeEnum;
                        if (ceEnumX == null)
                            return DeadCodeKind.Const;
                        return DeadCodeKind.EnumItem;
                    }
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
                if (m_kind == DeadCodeKind.NotSet)
                    m_kind = GetElementKind();
                return m_kind;
            }
            set { this.m_kind = value; }
        }

        public EnvDTE.CodeElement CodElement
        {
            get { return this.m_ceElement; }
        }

        public string Signature
        {
            get 
            {
                if (m_sSignature == null)
                {
                    // Computed once by Utils and reused. TypeInfo.GetMemberInfo compares these
                    // strings to find a member.
                    m_sSignature = Utils.GetSignature(m_ceElement);
                }
                return m_sSignature;
            }
        }

        public string Name
        {
            get { return this.m_ceElement.Name; }
        }

        public int Line
        {
            get
            {
                // Uses Utils.GetStartPoint rather than the element's StartPoint, and keeps the
                // result after the first read.
                if (m_iLine == -1)
                    m_iLine = Utils.GetStartPoint(m_ceElement).Line;
                return m_iLine;
            }
        }

        public int Col
        {
            get
            {
                if (m_iCol == -1)
                {
                    // Functions use their own start column. Other elements first try the navigate
                    // point; any exception there is swallowed and leaves -1, which triggers the
                    // Utils.GetStartPoint fallback.
                    if (m_ceElement.Kind == vsCMElement.vsCMElementFunction)
                        m_iCol = m_ceElement.StartPoint.LineCharOffset;
                    else
                    {
                        try
                        {
                            m_iCol = m_ceElement.GetStartPoint(vsCMPart.vsCMPartNavigate).LineCharOffset;
                        }
                        catch
                        { }

                        if (m_iCol == -1)
                            m_iCol = Utils.GetStartPoint(m_ceElement).LineCharOffset;
                    }
                }
                return m_iCol;
            }
        }

        /// <summary>
        /// Starts false. TypeInfo sets it for members it treats as used without searching for
        /// references, such as constructors and interface implementors.
        /// </summary>
        public bool IsUsed
        {
            get { return m_isUsed; }
            set { m_isUsed = value; }
        }
    }
}
