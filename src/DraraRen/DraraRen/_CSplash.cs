/*
 * Declares the COM dual interface of a splash object driven through Init, Show, Inc, CloseIt and
 * Shutdown. Every argument is in-only, so unlike the other interfaces here nothing is copied back
 * to the caller.
 */
namespace DraraRen
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("6F5C3759-207B-4E29-8D49-834401E19D87"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual)]
    public interface _CSplash
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void Init([In, MarshalAs(UnmanagedType.IDispatch)] object obj1, [In, MarshalAs(UnmanagedType.IDispatch)] object obj2);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        void Show();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        void CloseIt();
        /// <summary>
        /// Step is a 16-bit short, so only values from -32768 to 32767 can be passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        void Inc([In, MarshalAs(UnmanagedType.BStr)] string Text, [In] short Step);
    }
}
