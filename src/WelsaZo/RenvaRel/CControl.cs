/*
 * Declares the COM interop types for one hot key dialog entry in the RenvaRel namespace: the dual
 * default interface, the coclass interface that shares its IID, and the creatable class behind new
 * CControl(). These types carry their own GUIDs and DispIds, and no managed logic runs in them.
 */
namespace RenvaRel
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dual default interface of one entry of the hot key dialog: a designer control by its site
    /// name, parent key, class name, selection and caption. Declared from its callers (the Various
    /// parts' HotKey); the GUIDs are this declaration's own.
    /// </summary>
    [ComImport, Guid("FF0F18ED-4704-446C-975F-438F1B10EE62"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CControl
    {
        /// <summary>
        /// DispIds here start at 0x60020000 and rise by one for each of the five properties, and
        /// late-bound calls resolve members by these numbers.
        /// </summary>
        [DispId(0x60020000)]
        string Name { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// ParentKey, like Name, ClassName and Caption, crosses as a BSTR in both directions.
        /// </summary>
        [DispId(0x60020001)]
        string ParentKey { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60020002)]
        string ClassName { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// IsSelected is the only property that is not a string, and a bool on a COM interface
        /// marshals as VARIANT_BOOL by default.
        /// </summary>
        [DispId(0x60020003)]
        bool IsSelected { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x60020004)]
        string Caption { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
    }

    /// <summary>
    /// The coclass interface that callers declare and create (New CControl).
    /// </summary>
    [ComImport, Guid("FF0F18ED-4704-446C-975F-438F1B10EE62"), CoClass(typeof(CControlClass))]
    public interface CControl : _CControl
    {
    }

    /// <summary>
    /// The CoClass attribute on CControl makes new CControl() create an object of this CLSID and
    /// return it through the CControl interface.
    /// </summary>
    [ComImport, Guid("B0C0CCFF-FA50-48AA-B051-6556E50D2B96"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CControlClass : _CControl, CControl
    {
        /// <summary>
        /// Each accessor has no managed body; it is an extern InternalCall that the runtime routes
        /// to the COM object by DispId, so these numbers must match _CControl one for one.
        /// </summary>
        [DispId(0x60020000)]
        public virtual extern string Name { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60020001)]
        public virtual extern string ParentKey { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60020002)]
        public virtual extern string ClassName { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x60020003)]
        public virtual extern bool IsSelected { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// Assigning Caption passes the managed string to the component as a BSTR, and a null
        /// string is marshalled as a null BSTR.
        /// </summary>
        [DispId(0x60020004)]
        public virtual extern string Caption { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }
    }
}
