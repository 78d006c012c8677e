/*
 * Declares a dispatch-only COM interface whose three members are reached through DispIds 1 to 3,
 * along with one delegate per member that mirrors its signature for managed event handling.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
namespace CytaTra
{
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible), Guid("ABA5D709-6D45-4401-BBAA-1F9FF0F99420"), ComImport]
    public interface __CTabOrderDesigner
    {
        [MethodImpl(MethodImplOptions.InternalCall), PreserveSig, DispId(1)]
        void SelectControl([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Name);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2), PreserveSig]
        void ReloadControls([In, Out] ref bool OnlyWithTabStop, [In, Out] ref bool ShowLabels);
        [PreserveSig, DispId(3), MethodImpl(MethodImplOptions.InternalCall)]
        void ApplyOrder();
    }
    [ComVisible(false)]
    public delegate void __CTabOrderDesigner_ApplyOrderEventHandler();
    [ComVisible(false)]
    public delegate void __CTabOrderDesigner_ReloadControlsEventHandler([In, Out] ref bool OnlyWithTabStop, [In, Out] ref bool ShowLabels);
    [ComVisible(false)]
    public delegate void __CTabOrderDesigner_SelectControlEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Name);
}
