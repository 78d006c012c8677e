/*
 * Declares the component's two events as a pure IDispatch interface, so calls arrive by DispId 1
 * and 2 and not through a vtable.
 */
namespace SoldeLia
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), Guid("337A5AFE-02E5-4FD9-B8D7-67503D0EF994")]
    public interface __CPropertyTips
    {
        /// <summary>
        /// PreserveSig keeps the void signature as it is.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1), PreserveSig]
        void OnTimer();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2), PreserveSig]
        void CloseOnTimer();
    }
}
