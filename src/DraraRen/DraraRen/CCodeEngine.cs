/*
 * Declares COM interop classes for three components: a window handler, a code engine working over
 * EnvDTE documents, and the element collection that the engine returns. The handler and the engine
 * also name source interfaces, so managed code can subscribe to their events through the generated
 * _Event interfaces. The engine receives DTE2, AddIn, two CAppSettings objects and a data object
 * in Init. It then maps a TextDocument plus a line number to code elements, builds a collection
 * for a whole document, and clears cached state for one document or for all of them.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using EnvDTE;
using EnvDTE80;

namespace DraraRen
{
#region The CCodeWndHandler class
    [Guid("4FF4F211-67B9-4F18-BDBE-5959BE56D36F"), ComSourceInterfaces(typeof(__CCodeWndHandler)),
     ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public partial class CCodeWndHandlerClass : _CCodeWndHandler, CCodeWndHandler, __CCodeWndHandler_Event {
        /// <summary>
        /// The DTE2 reference is In/Out by ref, so the component may replace the caller's reference
        /// on return.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 oDTE);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void Shutdown();
    }
#endregion // The CCodeWndHandler class
    
#region The CCodeEngine class
    [Guid("9FDA0834-3E78-458E-8AD4-B5D1E42B4FA0"), ComSourceInterfaces(typeof(__CCodeEngine)),
     ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public partial class CCodeEngineClass : _CCodeEngine, CCodeEngine, __CCodeEngine_Event {
        /// <summary>
        /// Every argument is In only. oData is marshaled as IDispatch, so the object passed must be
        /// reachable from COM through late binding.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void Init(
            [In, MarshalAs(UnmanagedType.Interface)] DTE2 oDTE,
            [In, MarshalAs(UnmanagedType.Interface)] AddIn oAddin,
            [In, MarshalAs(UnmanagedType.Interface)] CAppSettings oAppHKCU,
            [In, MarshalAs(UnmanagedType.Interface)] CAppSettings oAppHKLM,
            [In, MarshalAs(UnmanagedType.IDispatch)] object oData);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        public virtual extern void Refresh([In, MarshalAs(UnmanagedType.Interface)] Document oDocument);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void OptionsChanged();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        public virtual extern void Shutdown();

        /// <summary>
        /// This returns the component's own CCodeEl wrapper for the line, whereas
        /// GetCodeElementFromLine below returns the EnvDTE CodeElement itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809352)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CCodeEl GetElementObjectFromLine(
            [In, MarshalAs(UnmanagedType.Interface)] TextDocument tdX,
            [In] int iLine);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CodeElement GetCodeElementFromLine(
            [In, MarshalAs(UnmanagedType.Interface)] TextDocument tdX,
            [In] int iLine);

        /// <summary>
        /// No return value: the four BStr ref parameters carry the results, so callers pass string
        /// variables and read them after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809354)]
        public virtual extern void GetMemberInformation(
            [In, MarshalAs(UnmanagedType.Interface)] TextDocument tdX,
            [In] int iLine,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberName,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberScope,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberType,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberReturnType);

        /// <summary>
        /// depth is an In/Out short, so the callee can both read it and report a different value
        /// back to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809355)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CodeElement GetCodeElementFromLineAndType(
            [In, MarshalAs(UnmanagedType.Interface)] TextDocument tdX,
            [In] int iLine,
            [In, Out] ref short depth);

        /// <summary>
        /// Language is an In/Out BStr, so the component can hand back a language string with the
        /// collection.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809363)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CCodeEls GetCodeElementCollection(
            [In, MarshalAs(UnmanagedType.Interface)] Document docX,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Language);

        /// <summary>
        /// Clear acts on one Document, while ClearAll takes no argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809365)]
        public virtual extern void Clear([In, MarshalAs(UnmanagedType.Interface)] Document oDocument);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809366)]
        public virtual extern void ClearAll();
    }
#endregion // The CCodeEngine class

#region The CCodeElsClass class
    /// <summary>
    /// Item carries DispId 0 and the class names it as DefaultMember, so indexed access and
    /// late-bound default calls resolve to Item. The IEnumerable implementation lets foreach walk
    /// the collection.
    /// </summary>
    [Guid("3AFBE62E-9688-46FD-A0CA-F8DFB29BE15A"),
     ClassInterface(ClassInterfaceType.None), DefaultMember("Item")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public class CCodeElsClass : _CCodeEls, CCodeEls, IEnumerable {
        /// <summary>
        /// The item is passed by ref, and varKey is an optional VARIANT, so callers may add an
        /// element without a key.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        public virtual extern void Add(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref CCodeEl cCoItem,
            [In, Optional, MarshalAs(UnmanagedType.Struct)] object varKey);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void Insert(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref CCodeEl cCoItem,
            [In, Optional, MarshalAs(UnmanagedType.Struct)] object varKey);

        /// <summary>
        /// Remove, Item and Exists take any value marshaled as a VARIANT, so one signature serves
        /// every index type the component accepts.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        public virtual extern void Remove([In, MarshalAs(UnmanagedType.Struct)] object varIndex);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CCodeEl Item([In, MarshalAs(UnmanagedType.Struct)] object varIndex);

        /// <summary>
        /// Finds an element from an EnvDTE CodeElement instead of from an index or key.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CCodeEl GetElementByCodeElement([In, MarshalAs(UnmanagedType.Interface)] CodeElement ceX);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        public virtual extern bool Exists([In, MarshalAs(UnmanagedType.Struct)] object varIndex);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809351)]
        public virtual extern void Clear();

        /// <summary>
        /// DispId -4 is the standard COM new-enum identifier. The EnumeratorToEnumVariantMarshaler
        /// turns the returned COM IEnumVARIANT into a .NET IEnumerator, which is what makes foreach
        /// work.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }
#endregion // The CCodeElsClass class
}
