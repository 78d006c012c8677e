/*
 * Declares a dispatch-only COM event interface with two events, delivered by DispIds 1 and 2
 * rather than by vtable order. FindMenuPopupAsked passes the hit-test result and grid state by
 * reference, so a handler can read and change them, while SelectInCode passes a line number in one
 * direction.
 */
namespace PelveRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("FB8DD096-B308-4E01-867A-4CCD37CB3105"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CBrowser
    {
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(1)]
        void FindMenuPopupAsked([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2)]
        void SelectInCode([In] int Line);
    }
}
