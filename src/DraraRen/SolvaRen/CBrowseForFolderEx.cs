/*
 * Declares the COM interop surface of a folder-picker dialog. _CBrowseForFolderEx lists the
 * members. CBrowseForFolderEx maps `new` through its CoClass attribute onto
 * CBrowseForFolderExClass, which forwards each extern member to the registered COM object.
 * Settings reach the server either through the four writable properties or through Init's optional
 * arguments.
 */
namespace SolvaRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // The folder browser (Init or the properties configure it, Browse shows it, SelectedPath is the
    // folder chosen) of this edition's support library, with the members DraraRen declares for the
    // same library. The IID and CLSID are not in the files, so the GUIDs are new.

    [ComImport, Guid("C755569C-0F9D-460B-AAAA-EADBA0791CEB")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CBrowseForFolderEx
    {
        /// <summary>
        /// Unlike the class, these accessors carry no MethodImpl attribute; order and DispIds must
        /// still match CBrowseForFolderExClass, since vtable slots follow declaration order.
        /// </summary>
        [DispId(0x60030000)]
        string InitialPath { [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60030001)]
        int HWndOwner { get; [param: In] set; }
        [DispId(0x60030002)]
        string DialogTitle { [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60030003)]
        EBrowseForFolderFlags Flags { get; [param: In] set; }
        [DispId(0x60030004)]
        string SelectedPath { [return: MarshalAs(UnmanagedType.BStr)] get; }
        /// <summary>
        /// 1610809349 and 1610809350 are 0x60030005 and 0x60030006 in decimal, continuing the
        /// property numbering. All four ref arguments are optional: InitialPath and DialogTitle
        /// default to an empty string and HWndOwner to 0, while Flags declares no default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        void Init([In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string InitialPath, [In, Out, Optional, DefaultParameterValue(0)] ref int HWndOwner, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string DialogTitle, [In, Out, Optional] ref EBrowseForFolderFlags Flags);
        /// <summary>
        /// Takes no arguments, so the dialog can use only what Init or the setters stored
        /// beforehand.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        bool Browse();
    }

    /// <summary>
    /// Has the same GUID as _CBrowseForFolderEx and no members of its own, so that `new
    /// CBrowseForFolderEx()` compiles to creating CBrowseForFolderExClass.
    /// </summary>
    [ComImport, Guid("C755569C-0F9D-460B-AAAA-EADBA0791CEB"), CoClass(typeof(CBrowseForFolderExClass))]
    public interface CBrowseForFolderEx : _CBrowseForFolderEx
    {
    }

    /// <summary>
    /// ClassInterface None exposes only the declared interfaces; this GUID is the class identifier
    /// used for creation, distinct from the interface GUID.
    /// </summary>
    [ComImport, Guid("CE1BF476-41E2-49F0-8B6C-9FAB0C6E8F99"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CBrowseForFolderExClass : _CBrowseForFolderEx, CBrowseForFolderEx
    {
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
        /// <summary>
        /// Defaults and DispIds repeat the interface declaration and must change in step with it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        public virtual extern void Init([In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string InitialPath, [In, Out, Optional, DefaultParameterValue(0)] ref int HWndOwner, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string DialogTitle, [In, Out, Optional] ref EBrowseForFolderFlags Flags);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        public virtual extern bool Browse();
    }
}
