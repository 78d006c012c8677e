/*
 * Declares a dispatch-only COM event interface with ten events covering the popup menu, starting,
 * refreshing and replaying searches, expanding or collapsing, highlighting and clearing. Events
 * are delivered through IDispatch by DispIds 1 to 10, so those ids, not declaration order, must
 * match the type library. Several events carry sGuid as a by-reference BSTR, which a handler may
 * overwrite.
 */
namespace PelveRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("F11EB211-711A-4D1F-A521-E1EF1BEAD433"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __DocCrossRefs
    {
        /// <summary>
        /// This event takes five arguments and lacks the Docked and CanRefresh flags of the other
        /// interfaces' popup events, so their handler delegates do not fit here.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void FindMenuPopupAsked([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void FindNewAsked();
        /// <summary>
        /// The grid control arrives as a by-reference IDispatch object, so a handler works with it
        /// late-bound and may replace the reference.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void FindSelectInCode([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void NewFind([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void Refresh([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void CollapseAll([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        [DispId(7), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void ExpandAll([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(8)]
        void HistorySearch([In] int FindID);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(9)]
        void Highlight([In, Out] ref bool bState);
        [DispId(10), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void ClearAll();
    }
}
