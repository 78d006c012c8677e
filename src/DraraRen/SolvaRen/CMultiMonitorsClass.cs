/*
 * Declares a managed wrapper for a COM class that yields `CMultiMonitor` objects by window handle,
 * by index or by x/y point. `Refresh` takes no arguments and returns nothing. All members forward
 * to the COM object through `InternalCall`.
 */
namespace SolvaRen {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComImport()]
    [Guid("12C0CEB0-265F-49AE-972D-1D10DDA83B33")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class CMultiMonitorsClass : _CMultiMonitors, CMultiMonitors {

        /// <summary>
        /// This is an indexed property getter: it takes the handle by value and returns a
        /// `CMultiMonitor` interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027103)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CMultiMonitor get_MonitorForWindow([In] int hwnd);

        /// <summary>
        /// `Index` is a 32-bit int passed by value. Which values are valid is decided on the COM
        /// side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027096)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CMultiMonitor get_Monitor([In] int Index);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809379)]
        public virtual extern void Refresh();

        /// <summary>
        /// `MonitorForPoint` is an ordinary method, not a property, and takes both coordinates by
        /// value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809380)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CMultiMonitor MonitorForPoint([In] int x, [In] int y);
    }
}
