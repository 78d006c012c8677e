/*
 * Declares a ComImport interface for a COM code engine. It matches the other CCodeEngine___
 * interfaces in members, marshaling and DispIds, and carries its own Guid. Init receives the DTE,
 * AddIn, two CAppSettings and an IDispatch object. Calls then resolve code elements, member
 * details and element collections from text documents or documents, refresh or clear cached state,
 * and toggle Suspended.
 */
using System;
using System.Runtime.InteropServices;
using EnvDTE;
namespace CyvaTor
{
    #region "V3 Interface Definition"
    /// <summary>
    /// This Guid is the interface id requested from the COM object when casting. The object must
    /// support it, or the cast fails.
    /// </summary>
    [Guid("ABF740F1-7102-4796-A724-469A93B7680D")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComImport]
    public interface CCodeEngine___v3
    {

        /// <summary>
        /// Declaration order defines vtable slots, so inserting or reordering members would send
        /// calls to the wrong method.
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
        /// The engine reads depth as passed and can write a new value back to the caller.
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
        /// Language is In/Out, so the value passed in is replaced by whatever the engine returns.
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
