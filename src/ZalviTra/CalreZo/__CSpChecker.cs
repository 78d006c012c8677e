/*
 * Declares the event dispinterface through which the CSpChecker COM object raises events, plus
 * delegate types that mirror its events for managed handlers. Events arrive as IDispatch calls
 * with DispIds 1 to 4. Their ref parameters let a handler's assignments flow back to the raising
 * object.
 */
namespace CalreZo
{
    using GridEX20;
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComVisible(false) keeps these handler delegates out of COM, so they are visible only to
    /// managed code.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CSpChecker_CorrectionEndedEventHandler();

    /// <summary>
    /// InterfaceIsIDispatch makes this a pure dispinterface, so binding depends on DispIds and
    /// parameter types rather than member order. PreserveSig on each member means no HRESULT is
    /// turned into an exception.
    /// </summary>
    [ComImport, Guid("E7120EEA-07D8-44EE-B011-F68B239BCCA5"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __CSpChecker
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        void CorrectionEnded();
        /// <summary>
        /// Action, ChangedWord, MoveNext and SkipIgnored are all in/out, so a handler can overwrite
        /// each of them for the raising object to see.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        void SpellAction([In, Out] ref short Action, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ChangedWord, [In, Out] ref bool MoveNext, [In, Out] ref bool SkipIgnored);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)]
        void SpellMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        /// <summary>
        /// Line is passed by value with [In] only, so a handler cannot send a changed line back.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        void SelectInCode([In] int Line);
    }

    [ComVisible(false)]
    public delegate void __CSpChecker_SelectInCodeEventHandler([In] int Line);

    [ComVisible(false)]
    public delegate void __CSpChecker_SpellActionEventHandler([In, Out] ref short Action, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ChangedWord, [In, Out] ref bool MoveNext, [In, Out] ref bool SkipIgnored);

    /// <summary>
    /// This signature has Docked and CanRefresh, which the SpellMenuPopupAsked event of
    /// __DocSpChecker lacks, so one handler cannot serve both.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CSpChecker_SpellMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
}
