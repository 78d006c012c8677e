/*
 * Declares the outgoing event interface for three callbacks a COM source raises to its
 * subscribers. InterfaceType(2) makes the interface dispatch-only, so each call arrives through
 * IDispatch::Invoke, matched by DispId 1, 2 or 3.
 */
namespace ZalviTra
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComImport, Guid("9AE3F3D2-D9A0-43C9-985D-E69D61A4E09B"), TypeLibType((short) 0x1090), InterfaceType(2)]
    public interface __CSpChecker
    {
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CorrectionEnded();
        /// <summary>
        /// All four arguments are ref. A handler can rewrite Action, ChangedWord, MoveNext or
        /// SkipIgnored, and the raising object sees the new values after the call returns.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SpellAction([In, Out] ref short Action, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ChangedWord, [In, Out] ref bool MoveNext, [In, Out] ref bool SkipIgnored);
        /// <summary>
        /// iHitTest is a GridEX20 hit-test enumeration value. The other six arguments, including
        /// the BSTR HitExtraInfo, are also ref and can be changed by a handler.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SpellMenuPopupAsked([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    }
}
