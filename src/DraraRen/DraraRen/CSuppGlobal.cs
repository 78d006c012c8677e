/*
 * Adds five read-only properties to the _CSuppGlobal interface and the matching extern getters to
 * CSuppGlobalClass, so the same value can be read through either type. Each getter is an
 * InternalCall stub: reading it calls the COM object and marshals the result back as a BSTR or an
 * interface pointer.
 */
namespace DraraRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The rest of _CSuppGlobal (SuppLibrary_TLB.cs): the read-only properties its callers read that
    /// the fuller copies of its members (CSuppGlobal___v0 to ___v4) declare, with the same DispIds.
    /// </summary>
    public partial interface _CSuppGlobal
    {
        /// <summary>
        /// 0x68030008 is 1745027080 in decimal, the id CSuppGlobal___v0 gives AppDataFolder. The
        /// ids must match, or a call by id would reach a different member.
        /// </summary>
        [DispId(0x68030008)]
        string AppDataFolder { [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(0x68030007)]
        string MyCsDocsFolder { [return: MarshalAs(UnmanagedType.BStr)] get; }
        /// <summary>
        /// These two return interface pointers, not BSTRs.
        /// </summary>
        [DispId(0x68030005)]
        CHtmlHelp htmlhelp { [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x68030004)]
        AxVisualLogger.VisualLogger VLogger { [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x68030000)]
        string STANDARD_SCC_MESSAGE { [return: MarshalAs(UnmanagedType.BStr)] get; }
    }

    public partial class CSuppGlobalClass
    {
        /// <summary>
        /// Only getters are declared, so assigning any of these properties does not compile.
        /// </summary>
        [DispId(0x68030008)]
        public virtual extern string AppDataFolder { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(0x68030007)]
        public virtual extern string MyCsDocsFolder { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(0x68030005)]
        public virtual extern CHtmlHelp htmlhelp { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x68030004)]
        public virtual extern AxVisualLogger.VisualLogger VLogger { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(0x68030000)]
        public virtual extern string STANDARD_SCC_MESSAGE { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
    }
}
