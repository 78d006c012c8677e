/*
 * Wraps a COM data object whose four methods, each called by DispId, read, test, set and clear
 * data keyed by a short format code, with values carried as VARIANTs.
 */
namespace GridEX20
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("B74B7484-8997-48DE-9C3B-0335A773C4DE")]
    public class JSDataObjectClass : _JSDataObject, JSDataObject
    {
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetData([In] short Format);
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetFormat([In] short Format);
        /// <summary>
        /// Both arguments are optional VARIANTs, so Format here is not restricted to the short used
        /// by GetData and GetFormat.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetData([MarshalAs(UnmanagedType.Struct), Optional, In] object Value, [MarshalAs(UnmanagedType.Struct), Optional, In] object Format);
    }
}
