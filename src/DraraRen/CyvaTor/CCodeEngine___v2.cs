/*
 * Declares a ComImport interface for a COM code engine that works with EnvDTE documents and code
 * elements. It has the same members and dispatch ids as the other CCodeEngine___ interfaces here,
 * and only the Guid tells them apart. Init passes in the DTE, AddIn, two CAppSettings and an
 * IDispatch data object. Later calls look up elements by line, return collections, and refresh or
 * clear document state.
 */
using System;
using System.Runtime.InteropServices;
using EnvDTE;

namespace CyvaTor
{
    #region "V2 Interface Definition"
    /// <summary>
    /// Casting a COM object to this type makes the runtime request this Guid through
    /// QueryInterface. FHidden hides the type from browsers only.
    /// </summary>
    [Guid("41730B84-A1B5-4178-AD34-734B3F39E9D5")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComImport]
    public interface CCodeEngine___v2
    {

        /// <summary>
        /// Slots follow declaration order for ComImport interfaces, so this sequence must stay as
        /// declared. DispIds serve callers that bind by dispatch id.
        /// </summary>
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface), In] DTE oDTE, [MarshalAs(UnmanagedType.Interface), In] AddIn oAddin, [MarshalAs(UnmanagedType.Interface), In] CAppSettings oAppHKCU, [MarshalAs(UnmanagedType.Interface), In] CAppSettings oAppHKLM, [MarshalAs(UnmanagedType.IDispatch), In] object oData);
        [DispId(1610809345)]
        void Shutdown();
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement GetCodeElementFromLine([MarshalAs(UnmanagedType.Interface), In] TextDocument tdX, [In] int iLine);
        /// <summary>
        /// The ref strings are marshaled as BSTRs in both directions, so the engine can overwrite
        /// each one.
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
        /// The same DispId on get and set lets both accessors act as one COM property.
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
