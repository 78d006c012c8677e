/*
 * Declares the managed view of an existing COM interface for a code engine that works on EnvDTE
 * objects. Init receives the DTE, the AddIn, two CAppSettings objects and an IDispatch data
 * object. Other members find code elements or member details by text document and line, return
 * element collections, and refresh or clear per-document state. The interface is ComImport, so no
 * managed class implements it here, and calls go to the COM object.
 */
using System;
using System.Runtime.InteropServices;
using EnvDTE;

namespace CyvaTor
{
    #region "V0 Interface Definition"
    /// <summary>
    /// The Guid is the interface id the runtime requests through QueryInterface when a COM object
    /// is cast to this type. FHidden only keeps it out of type-library browsers.
    /// </summary>
    [Guid("420DF11C-4CF9-4103-9FEC-AA53A9FA6F51")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComImport]
    public interface CCodeEngine___v0
    {

        /// <summary>
        /// In a ComImport interface, declaration order fixes the vtable slots, so members must not
        /// be reordered or inserted. DispIds must match the COM side for late-bound calls.
        /// </summary>
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface), In] DTE oDTE, [MarshalAs(UnmanagedType.Interface), In] AddIn oAddin, [MarshalAs(UnmanagedType.Interface), In] CAppSettings oAppHKCU, [MarshalAs(UnmanagedType.Interface), In] CAppSettings oAppHKLM, [MarshalAs(UnmanagedType.IDispatch), In] object oData);
        [DispId(1610809345)]
        void Shutdown();
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement GetCodeElementFromLine([MarshalAs(UnmanagedType.Interface), In] TextDocument tdX, [In] int iLine);
        /// <summary>
        /// All four strings are ref In/Out BSTRs, so caller values go in and the engine's values
        /// come back.
        /// </summary>
        [DispId(1610809353)]
        void GetMemberInformation([MarshalAs(UnmanagedType.Interface), In] TextDocument tdX, [In] int iLine, [MarshalAs(UnmanagedType.BStr), In, Out] ref string MemberName, [MarshalAs(UnmanagedType.BStr), In, Out] ref string MemberScope, [MarshalAs(UnmanagedType.BStr), In, Out] ref string MemberType, [MarshalAs(UnmanagedType.BStr), In, Out] ref string MemberReturnType);
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement GetCodeElementFromLineAndType([MarshalAs(UnmanagedType.Interface), In] TextDocument tdX, [In] int iLine, [In, Out] ref short depth);
        [DispId(1610809355)]
        void OptionsChanged();
        [DispId(1610809359)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CCodeEl GetElementObjectFromLine([MarshalAs(UnmanagedType.Interface), In] TextDocument tdX, [In] int iLine);

        [DispId(1610809370)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CCodeEls GetCodeElementCollection([MarshalAs(UnmanagedType.Interface), In] Document docX, [MarshalAs(UnmanagedType.BStr), In, Out] ref string Language);
        [DispId(1610809371)]
        void Refresh([MarshalAs(UnmanagedType.Interface), In] Document oDocument);
        /// <summary>
        /// Getter and setter share one DispId, as a COM property get and put do.
        /// </summary>
        [DispId(1745027100)]
        bool Suspended
        {
            [DispId(1745027100)]
            get;
            [DispId(1745027100)]
            [param: In]
            set;
        }
        [DispId(1610809383)]
        void Clear([MarshalAs(UnmanagedType.Interface), In] Document oDocument);
        [DispId(1610809384)]
        void ClearAll();
    }

    #endregion

}
