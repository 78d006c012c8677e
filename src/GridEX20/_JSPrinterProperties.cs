/*
 * Declares COM printer settings. ChangePrinter takes a device name and a driver name and returns a
 * bool, PageSetup takes an owner window handle, and the footer string is read and written per
 * header/footer position.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComImport, Guid("A5F724FF-FBDD-484D-A32B-058B4AA78510"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface _JSPrinterProperties
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809400)]
        bool ChangePrinter([MarshalAs(UnmanagedType.BStr), In] string DeviceName, [In, MarshalAs(UnmanagedType.BStr)] string DriverName);
        /// <summary>
        /// The handle is typed int, so callers must convert a window handle to int before passing
        /// it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809402)]
        void PageSetup([In] int hWndOwner);
        /// <summary>
        /// get_FooterString and set_FooterString share one DispId, which makes them the getter and
        /// setter of a single property indexed by Position. C# exposes them as methods because it
        /// cannot declare such a property.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName, DispId(1745027083)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_FooterString([In] jgexHeaderFooterPositionConstants Position);
        [DispId(1745027083)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_FooterString([In] jgexHeaderFooterPositionConstants Position, [MarshalAs(UnmanagedType.BStr), In] string p1);
    }
}
