/*
 * Declares the dual COM interface to a language parser whose results are exposed as a tree of
 * nodes identified by int IDs. Init takes a language name as a BSTR and reports success as a bool,
 * and Parse also returns a bool. The navigation methods take an ID and return another ID or a
 * count. IDs from GetParent, GetChild and the sibling methods can therefore be passed back into
 * GetLine, GetCharPos, GetValue or further navigation.
 */
namespace PelveRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Early-bound calls follow vtable order, so the declaration order must stay in step with the
    /// type library.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("0769D073-3122-4E0B-8F26-7F5EF30BA8EA")]
    public interface _Parser
    {
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        bool Init([In, MarshalAs(UnmanagedType.BStr)] string Language);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        void Shutdown();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string SymbolName([In] int lngID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        bool Parse();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        int FindNext([In] int lngSearch);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        int GetLine([In] int lngID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        int GetCharPos([In] int lngID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        int GetParent([In] int lngID);
        /// <summary>
        /// ChildIndex picks one child of lngParentID; GetNumChildren reports how many children
        /// there are to iterate over.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        int GetChild([In] int lngParentID, [In] int ChildIndex);
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall)]
        int GetNextSibling([In] int lngID);
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall)]
        int GetPrevSibling([In] int lngID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValue([In] int lngID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        int SetSearchStart([In, MarshalAs(UnmanagedType.BStr)] string sClause);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        int GetNumChildren([In] int lngID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        bool IsLeafNode([In] int lngID);
    }
}
