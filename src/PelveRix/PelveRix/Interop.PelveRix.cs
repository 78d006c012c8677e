/*
 * Declares a COM-imported class through which managed code reaches an external parser object. Each
 * extern method is marked InternalCall and has a DispId, so the runtime forwards the call to the
 * COM object and no managed body runs. Strings cross the boundary as BSTRs, and nodes are
 * addressed by plain int values, so an int returned by one call, such as GetChild or FindNext, can
 * be passed as the lngID of another.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PelveRix
{
    /// <summary>
    /// ComImport with FCanCreate lets callers create the class with new, which creates the COM
    /// object registered under this Guid; ClassInterfaceType.None generates no extra class
    /// interface, so callers reach its members through the two interfaces it implements.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("BE5C01F4-467B-4DF3-8186-232E3FE77C31")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class ParserClass : _Parser, Parser
    {
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool Init([In] [MarshalAs(UnmanagedType.BStr)] string Language);

        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Shutdown();

        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string SymbolName([In] int lngID);

        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool Parse();

        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int FindNext([In] int lngSearch);

        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetLine([In] int lngID);

        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetCharPos([In] int lngID);

        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetParent([In] int lngID);

        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetChild([In] int lngParentID, [In] int ChildIndex);

        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetNextSibling([In] int lngID);

        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetPrevSibling([In] int lngID);

        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValue([In] int lngID);

        /// <summary>
        /// The clause goes over as a BSTR, and the int result comes back from the COM object
        /// unchanged; the declaration sets no range for it.
        /// </summary>
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int SetSearchStart([In] [MarshalAs(UnmanagedType.BStr)] string sClause);

        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetNumChildren([In] int lngID);

        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsLeafNode([In] int lngID);
    }
}
