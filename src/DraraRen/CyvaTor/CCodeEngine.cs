/*
 * Declares managed wrappers for a code-element engine exposed through COM, where every method and
 * property is an extern InternalCall and the runtime forwards each call to the registered
 * component that the Guid identifies. CCodeEngineClass is the entry point: Init hands it the
 * EnvDTE DTE and AddIn, two CAppSettings objects and an IDispatch data object, and Shutdown ends
 * that session. Line lookups take an EnvDTE TextDocument and a line number and return either an
 * EnvDTE CodeElement or the component's own CCodeEl. GetCodeElementCollection returns a CCodeEls
 * for a whole Document. CCodeEl___v1 lists the properties of one element, and CCodeElsClass is the
 * keyed, enumerable collection that holds them.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace CyvaTor
{
    [ComImport()]
    [Guid("BD408682-687C-4AAB-AE52-345C81A4DCEB")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("CyvaTor.__CCodeEngine\0\0")]
    public partial class CCodeEngineClass : _CCodeEngine, CCodeEngine, __CCodeEngine_Event
    {
        // Methods:
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        public virtual extern void Init([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE oDTE, [In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.AddIn oAddin, [In] [MarshalAs(UnmanagedType.Interface)] CAppSettings oAppHKCU, [In] [MarshalAs(UnmanagedType.Interface)] CAppSettings oAppHKLM, [In] [MarshalAs(UnmanagedType.IDispatch)] object oData);
        /// <summary>
        /// Late-bound IDispatch callers reach each member by its DispId, such as 1610809345 here,
        /// rather than by name, so renumbering any of these breaks callers that bind by number even
        /// when the name is unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        public virtual extern void Shutdown();
        /// <summary>
        /// The line number is passed by value and is not checked on the managed side. The result
        /// comes back as a COM interface pointer marshaled to EnvDTE.CodeElement.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.CodeElement GetCodeElementFromLine([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine);
        /// <summary>
        /// Nothing is returned directly. The four strings are In/Out BSTRs, so the caller passes
        /// its variables in and reads the member name, scope, type and return type that the
        /// component writes back through them. C# requires each variable to be assigned before the
        /// call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        public virtual extern void GetMemberInformation([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string MemberName, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string MemberScope, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string MemberType, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string MemberReturnType);
        /// <summary>
        /// depth is an In/Out 16-bit short, so the value the caller supplies is sent in and may be
        /// replaced. Callers should read it after the call instead of assuming it is unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.CodeElement GetCodeElementFromLineAndType([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine, [In] [Out] ref short depth);
        /// <summary>
        /// OptionsChanged carries no arguments, so any updated settings have to come from state the
        /// component already holds, such as the objects handed to Init.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        public virtual extern void OptionsChanged();
        /// <summary>
        /// Unlike GetCodeElementFromLine, this returns the component's CCodeEl wrapper. Its
        /// properties, such as Element, PointStart, PointEnd and Key, carry extra data alongside
        /// the EnvDTE element.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CCodeEl GetElementObjectFromLine([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine);
        /// <summary>
        /// Language is an In/Out BSTR, so the component can write a language value back into the
        /// caller's variable while building the CCodeEls collection for docX.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809370)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CCodeEls GetCodeElementCollection([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string Language);
        /// <summary>
        /// Refresh and Clear take a whole EnvDTE.Document rather than a TextDocument, so they act
        /// on a document as a unit rather than on a line.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809371)]
        public virtual extern void Refresh([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.Document oDocument);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809383)]
        public virtual extern void Clear([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.Document oDocument);
        /// <summary>
        /// ClearAll takes no document and has its own DispId, 1610809384, next to Clear's
        /// 1610809383.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809384)]
        public virtual extern void ClearAll();
    }

    /// <summary>
    /// FHidden hides this interface from type-library browsers. Every property has both a getter
    /// and a setter under the same DispId, so a late-bound get and put go through one id. The ids
    /// run from 1745027072 for Key to 1745027098 for IsDuplicated, and they do not follow the
    /// declaration order.
    /// </summary>
    [ComImport()]
    [Guid("286E78FB-FBE6-4422-8C84-2D17B3D382F2")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface CCodeEl___v1
    {
        // Properties:
        [DispId(1745027088)]
        short HistImage { [DispId(1745027088), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027088), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        /// <summary>
        /// HistAccess is typed as EnvDTE.vsCMAccess, so it holds an access-level enum value rather
        /// than text, unlike the string-typed Scope.
        /// </summary>
        [DispId(1745027087)]
        EnvDTE.vsCMAccess HistAccess { [DispId(1745027087), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027087), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1745027086)]
        string HistUniqueSgn { [DispId(1745027086), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027086), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027085)]
        string HistFullName { [DispId(1745027085), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027085), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027084)]
        string HistName { [DispId(1745027084), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027084), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027083)]
        string HLParentKey { [DispId(1745027083), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027083), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027082)]
        string HLKey { [DispId(1745027082), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027082), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027081)]
        string Scope { [DispId(1745027081), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027081), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027080)]
        string ReturnType { [DispId(1745027080), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027080), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027079)]
        string TypeText { [DispId(1745027079), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027079), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027078)]
        string Name { [DispId(1745027078), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027078), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027077)]
        string ParentKey { [DispId(1745027077), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027077), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// Kind uses EnvDTE.vsCMElement, the same enum EnvDTE code elements use to describe what
        /// sort of element they are.
        /// </summary>
        [DispId(1745027076)]
        EnvDTE.vsCMElement Kind { [DispId(1745027076), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027076), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        /// <summary>
        /// PointStart, PointEnd, MKNamePoint and CVAPointStart are EditPoint interface pointers, so
        /// setting one stores a COM reference to a position in the text buffer.
        /// </summary>
        [DispId(1745027075)]
        EnvDTE.EditPoint PointEnd { [DispId(1745027075), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; [DispId(1745027075), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.Interface)] set; }
        [DispId(1745027074)]
        EnvDTE.EditPoint PointStart { [DispId(1745027074), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; [DispId(1745027074), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.Interface)] set; }
        [DispId(1745027073)]
        EnvDTE.CodeElement Element { [DispId(1745027073), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; [DispId(1745027073), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.Interface)] set; }
        [DispId(1745027072)]
        string Key { [DispId(1745027072), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027072), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027094)]
        string MKName { [DispId(1745027094), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027094), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027093)]
        EnvDTE.EditPoint MKNamePoint { [DispId(1745027093), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; [DispId(1745027093), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.Interface)] set; }
        /// <summary>
        /// The boolean properties marshal with the default rules for interface members.
        /// </summary>
        [DispId(1745027092)]
        bool CVADontParseChildren { [DispId(1745027092), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027092), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1745027091)]
        bool CVAIsAbstract { [DispId(1745027091), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027091), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1745027090)]
        EnvDTE.EditPoint CVAPointStart { [DispId(1745027090), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; [DispId(1745027090), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.Interface)] set; }
        [DispId(1745027089)]
        string CVAEolText { [DispId(1745027089), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027089), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027096)]
        bool MKEligible { [DispId(1745027096), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027096), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1745027095)]
        bool CVAEligible { [DispId(1745027095), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027095), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1745027098)]
        bool IsDuplicated { [DispId(1745027098), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1745027098), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1745027097)]
        string CppDeclText { [DispId(1745027097), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027097), MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
    }

    /// <summary>
    /// DefaultMember("Item"), paired with Item at DispId 0, makes Item the default member, so
    /// late-bound and VB-style callers can index the collection directly. IEnumerable is met
    /// through GetEnumerator at DispId -4, so foreach works over it.
    /// </summary>
    [ComImport()]
    [System.Reflection.DefaultMember("Item")]
    [Guid("CC9613EE-0E59-46B4-AF44-3047DC5C4D07")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class CCodeElsClass : _CCodeEls, CCodeEls, System.Collections.IEnumerable
    {
        // Methods:
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        public virtual extern void Add([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref CCodeEl cCoItem, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] object varKey);
        /// <summary>
        /// Insert has the same signature as Add. cCoItem is passed by ref as In/Out, so the
        /// component can replace the caller's reference during the call. varKey is an optional
        /// VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        public virtual extern void Insert([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref CCodeEl cCoItem, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] object varKey);
        /// <summary>
        /// varIndex is marshaled as a VARIANT, so the managed side does not restrict its type.
        /// Remove, Item and Exists all take their index this way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        public virtual extern void Remove([In] [MarshalAs(UnmanagedType.Struct)] object varIndex);
        /// <summary>
        /// DispId 0 is the COM default-value id. A late-bound call on the collection object itself
        /// resolves to Item.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CCodeEl Item([In] [MarshalAs(UnmanagedType.Struct)] object varIndex);
        /// <summary>
        /// This looks up an entry by its EnvDTE CodeElement instead of by index or key. It returns
        /// the CCodeEl that the component associates with ceX.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CCodeEl GetElementByCodeElement([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement ceX);
        /// <summary>
        /// Exists lets a caller test an index or key before calling Item or Remove with it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        public virtual extern bool Exists([In] [MarshalAs(UnmanagedType.Struct)] object varIndex);
        /// <summary>
        /// Clear takes no arguments, unlike Remove, which takes a single index.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        public virtual extern void Clear();
        /// <summary>
        /// DispId -4 is the standard COM id for a new enumerator. EnumeratorToEnumVariantMarshaler
        /// converts the returned COM IEnumVARIANT into a .NET IEnumerator, which lets IEnumerable
        /// and foreach work over the collection.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
    }
}
