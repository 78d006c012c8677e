/*
 * Declares a dispatch-only COM event interface whose two events match those of __CBrowser in
 * signature and DispId. Each event is invoked through IDispatch by its DispId, so ids 1 and 2 must
 * agree with the type library. The popup event's seven ref arguments travel both ways, while Line
 * travels in only.
 */
namespace PelveRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("0B56A81F-EAE5-4054-8E5D-87215D89D165"), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __CCommentsChecker
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void FindMenuPopupAsked([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void SelectInCode([In] int Line);
    }
}
