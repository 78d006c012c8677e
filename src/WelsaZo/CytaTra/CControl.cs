/*
 * Declares the COM interop types for one hot key dialog entry: a dual interface with five string
 * or bool properties, a coclass interface sharing its IID, and the creatable class that new
 * CControl() instantiates. Every member call passes through the runtime's COM marshalling to the
 * object behind the class, and no managed logic runs here.
 */
namespace CytaTra
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dual default interface of one entry of the hot key dialog: a designer control by its site
    /// name, parent key, class name, selection and caption. Declared from its callers (the Various
    /// parts' HotKey); the GUIDs are this declaration's own.
    /// </summary>
    [ComImport, Guid("575402BC-B016-4AB4-B25B-52DA67717F53"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CControl
    {
        /// <summary>
        /// Members are bound by these DispIds, which count up from 0x60030000; CControlClass must
        /// repeat each one exactly.
        /// </summary>
        [DispId(0x60030000)]
        string Name { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60030001)]
        string ParentKey { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60030002)]
        string ClassName { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// On a COM interface a bool is marshalled as VARIANT_BOOL by default, unlike the four
        /// properties that cross as BStr strings.
        /// </summary>
        [DispId(0x60030003)]
        bool IsSelected { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x60030004)]
        string Caption { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
    }

    /// <summary>
    /// The coclass interface that callers declare and create (New CControl).
    /// </summary>
    [ComImport, Guid("575402BC-B016-4AB4-B25B-52DA67717F53"), CoClass(typeof(CControlClass))]
    public interface CControl : _CControl
    {
    }

    /// <summary>
    /// The CoClass attribute on CControl creates objects of this CLSID, not of the interface IID.
    /// ClassInterfaceType.None keeps the runtime from generating a class interface of its own.
    /// </summary>
    [ComImport, Guid("215FD3DF-6D9D-4AAC-9A85-CF8A5014AAD5"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CControlClass : _CControl, CControl
    {
        /// <summary>
        /// These extern members with InternalCall have no managed body, and the runtime forwards
        /// each access to the COM object through the interface member with the matching DispId.
        /// </summary>
        [DispId(0x60030000)]
        public virtual extern string Name { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60030001)]
        public virtual extern string ParentKey { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60030002)]
        public virtual extern string ClassName { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60030003)]
        public virtual extern bool IsSelected { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// Caption is the value the dialog may edit; setting it sends the managed string to the
        /// component as a BSTR.
        /// </summary>
        [DispId(0x60030004)]
        public virtual extern string Caption { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
    }
}
