/*
 * Declares a managed wrapper for a COM class with two methods that take a DAO `Database` and a
 * 16-bit index. One returns a string for that index; the other takes a string and returns a
 * VARIANT.
 */
namespace SolvaRen {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using DAO;

    [ComImport()]
    [Guid("88478582-C760-4974-AEF6-DA0B4ED48DB1")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class CMCPBuffersClass : _CMCPBuffers, CMCPBuffers {

        /// <summary>
        /// The `Database` goes over as a COM interface pointer, and the result comes back as a BSTR
        /// converted to a managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetMCPBuffer([MarshalAs(UnmanagedType.Interface)] ref Database gDbCode, ref short Index);

        /// <summary>
        /// The VARIANT result arrives as a managed `object`. `Code` is `[In]` only, so the caller's
        /// string is not written back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object LetMCPBuffer([MarshalAs(UnmanagedType.Interface)] ref Database gDbCode, ref short Index, [In] [MarshalAs(UnmanagedType.BStr)] ref string Code);
    }
}
