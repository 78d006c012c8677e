/*
 * Adds the browser's settable inputs and its read-only result to the interface. It also adds them,
 * with the same DispIds, to the class whose extern InternalCall members the runtime routes to the
 * COM object.
 */
namespace DraraRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The properties of the folder browser that its callers set before Browse (the values Init
    /// takes) and read after it (the folder chosen), in the DispIds that Init and Browse leave free
    /// before them.
    /// </summary>
    public partial interface _CBrowseForFolderEx
    {
        [DispId(0x60030000)]
        string InitialPath { [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// The owner window handle is carried as an int rather than an IntPtr.
        /// </summary>
        [DispId(0x60030001)]
        int HWndOwner { get; [param: In] set; }
        [DispId(0x60030002)]
        string DialogTitle { [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60030003)]
        EBrowseForFolderFlags Flags { get; [param: In] set; }
        /// <summary>
        /// No setter: the value comes only from the component, so callers cannot preset a result.
        /// </summary>
        [DispId(0x60030004)]
        string SelectedPath { [return: MarshalAs(UnmanagedType.BStr)] get; }
    }

    public partial class CBrowseForFolderExClass
    {
        /// <summary>
        /// Each DispId here has to equal the one on the interface member of the same name, since
        /// calls are dispatched by that number.
        /// </summary>
        [DispId(0x60030000)]
        public virtual extern string InitialPath { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60030001)]
        public virtual extern int HWndOwner { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(0x60030002)]
        public virtual extern string DialogTitle { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60030003)]
        public virtual extern EBrowseForFolderFlags Flags { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(0x60030004)]
        public virtual extern string SelectedPath { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
    }
}
