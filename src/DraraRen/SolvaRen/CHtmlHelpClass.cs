/*
 * Declares a managed wrapper for a COM class holding a file name, a window name and a caller
 * window handle as COM properties. Its methods `ShowContents`, `ShowIndex`, `ShowTopic` and
 * `Shutdown` take no state besides a topic string. Every member forwards to the COM object through
 * `InternalCall`, so whatever those methods do with the stored properties happens on the COM side.
 */
namespace SolvaRen {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComImport()]
    [Guid("433091DF-6669-430C-BD8D-51695843B556")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class CHtmlHelpClass : _CHtmlHelp, CHtmlHelp {

        /// <summary>
        /// `Init` receives the file name as a BSTR by reference. A file name can also be set
        /// through `set_FileName` below, which has a separate dispatch ID.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        public virtual extern void Init([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string FileName);

        /// <summary>
        /// The caller handle is a 32-bit int, and its getter and setter share dispatch ID
        /// 1745027092.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027092)]
        public virtual extern void set_CallerHWnd([In] [Out] ref int p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027092)]
        public virtual extern int get_CallerHWnd();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027091)]
        public virtual extern void set_FileName([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// The `return: MarshalAs(BStr)` attribute makes the runtime convert the COM string into a
        /// managed string on return.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027091)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_FileName();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027090)]
        public virtual extern void set_WindowName([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027090)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_WindowName();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809366)]
        public virtual extern void ShowContents();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809367)]
        public virtual extern void ShowIndex();

        /// <summary>
        /// The topic is passed as a BSTR by reference, so the caller's string variable may be
        /// changed by the COM side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809368)]
        public virtual extern void ShowTopic([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string Topic);

        /// <summary>
        /// `Shutdown` has dispatch ID 1610809370, skipping 1610809369, which no member in this
        /// class declares.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809370)]
        public virtual extern void Shutdown();
    }
}
