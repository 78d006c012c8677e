/*
 * Declares the event dispinterface of the DocSpChecker COM object, with events under DispIds 1 to
 * 8. It also declares managed handler delegates for ClearAll, CollapseAll, ExpandAll and
 * Highlight, each matching its event's signature.
 */
namespace CalreZo
{
    using GridEX20;
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __DocSpChecker_ClearAllEventHandler();

    [ComVisible(false)]
    public delegate void __DocSpChecker_CollapseAllEventHandler();

    [ComVisible(false)]
    public delegate void __DocSpChecker_ExpandAllEventHandler();

    /// <summary>
    /// bState is in/out, so a handler can change the highlight value and the new value goes back to
    /// the object raising the event.
    /// </summary>
    [ComVisible(false)]
    public delegate void __DocSpChecker_HighlightEventHandler([In, Out] ref bool bState);

    /// <summary>
    /// Events are dispatched by DispId through IDispatch, so the numbers 1 to 8 must stay as
    /// declared even if members are reordered.
    /// </summary>
    [ComImport, Guid("85DF339E-1C5B-4B29-9FD8-398EB92AB478"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __DocSpChecker
    {
        /// <summary>
        /// This popup event has five parameters, two fewer than its counterpart in __CSpChecker.
        /// Every one is in/out, including the hit test value and HitExtraInfo.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        void SpellMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        void SpellNewAsked();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)]
        void NewFindSpell();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        void Refresh();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
        void CollapseAll();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        void ExpandAll();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)]
        void Highlight([In, Out] ref bool bState);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
        void ClearAll();
    }
}
