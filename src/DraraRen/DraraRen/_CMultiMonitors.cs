namespace DraraRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("1F3A8EF0-1D76-4B72-874A-128D0FA9A64B")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CMultiMonitors
    {
        /// <summary>
        /// The window handle is a 32-bit int; the result is the monitor object for that window.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030007)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CMultiMonitor get_MonitorForWindow([In] int hwnd);
        /// <summary>
        /// Index is passed by value, unlike most parameters in these interfaces.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030000)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CMultiMonitor get_Monitor([In] int Index);
        /// <summary>
        /// Refresh is a separate call, so results from get_Monitor reflect the last refresh.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6001000b)]
        void Refresh();
        /// <summary>
        /// The monitor that holds the screen point (x, y); called by the Globals' form placement.
        /// The DispId is new: no file gives this member's.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000C)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CMultiMonitor MonitorForPoint([In] int x, [In] int y);
    }
}
