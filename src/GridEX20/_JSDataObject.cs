/*
 * Declares the COM dual interface through which .NET code reaches a data object keyed by short
 * format codes. Each call is forwarded to the COM object, because ComImport methods have no
 * managed body.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("00503E93-2F0A-400B-B592-0735FA32D29E")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [ComImport]
    public interface _JSDataObject
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        void Clear();
        /// <summary>
        /// The result is marshalled from a COM VARIANT, so its runtime type is decided by the COM
        /// object and callers must check it before casting.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetData([In] short Format);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        bool GetFormat([In] short Format);
        /// <summary>
        /// Both arguments travel as VARIANTs, and C# passes Type.Missing for any one left out,
        /// which COM receives as an absent optional parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        void SetData([MarshalAs(UnmanagedType.Struct), Optional, In] object Value, [Optional, In, MarshalAs(UnmanagedType.Struct)] object Format);
    }
}
