/*
 * Declares another ComImport view of the COM code engine. It has the same members, marshaling and
 * dispatch ids as the other CCodeEngine___ interfaces in this namespace, and only its Guid
 * differs. Through it, callers initialise the engine with DTE, AddIn and settings objects, query
 * code elements or member details at a text line, get element collections for a document, and
 * refresh or clear cached document state.
 */
using System;
using System.Runtime.InteropServices;
using EnvDTE;

namespace CyvaTor
{
    #region "V1 Interface Definition"

    /// <summary>
    /// The COM object must answer QueryInterface for this Guid, or the cast to this interface
    /// fails. FHidden affects only type-library visibility.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [Guid("C54C2DD7-A55F-4B2D-B7EA-BB08340ACBF5")]
    [ComImport]
    public interface CCodeEngine___v1
    {
        /// <summary>
        /// Member order here is the vtable layout the COM object must follow. Moving a declaration
        /// shifts every later slot.
        /// </summary>
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface), In] DTE oDTE, [MarshalAs(UnmanagedType.Interface), In] AddIn oAddin, [MarshalAs(UnmanagedType.Interface), In] CAppSettings oAppHKCU, [MarshalAs(UnmanagedType.Interface), In] CAppSettings oAppHKLM, [MarshalAs(UnmanagedType.IDispatch), In] object oData);
        [DispId(1610809345)]
        void Shutdown();
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement GetCodeElementFromLine([MarshalAs(UnmanagedType.Interface), In] TextDocument tdX, [In] int iLine);
        [DispId(1610809353)]
        void GetMemberInformation([MarshalAs(UnmanagedType.Interface), In] TextDocument tdX, [In] int iLine, [MarshalAs(UnmanagedType.BStr), In, Out] ref string MemberName, [MarshalAs(UnmanagedType.BStr), In, Out] ref string MemberScope, [MarshalAs(UnmanagedType.BStr), In, Out] ref string MemberType, [MarshalAs(UnmanagedType.BStr), In, Out] ref string MemberReturnType);
        /// <summary>
        /// depth is an In/Out short: the engine reads the caller's value and may write a new one
        /// back.
        /// </summary>
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement GetCodeElementFromLineAndType([MarshalAs(UnmanagedType.Interface), In] TextDocument tdX, [In] int iLine, [In, Out] ref short depth);
        [DispId(1610809355)]
        void OptionsChanged();
        [DispId(1610809359)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CCodeEl GetElementObjectFromLine([MarshalAs(UnmanagedType.Interface), In] TextDocument tdX, [In] int iLine);

        /// <summary>
        /// Language is an In/Out BSTR, passed in and replaced by the engine's value on return.
        /// </summary>
        [DispId(1610809370)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CCodeEls GetCodeElementCollection([MarshalAs(UnmanagedType.Interface), In] Document docX, [MarshalAs(UnmanagedType.BStr), In, Out] ref string Language);
        [DispId(1610809371)]
        void Refresh([MarshalAs(UnmanagedType.Interface), In] Document oDocument);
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
