/*
 * Declares the managed view of a dual COM parser that reads an EnvDTE code element or raw text and
 * lets callers walk the result. Nodes never cross as objects: every navigation member takes and
 * returns an int handle. A handle from one call, such as a child, parent or sibling, is fed to the
 * next to read its symbol, value and start and end positions. Searches work the same way with an
 * int id. The grammar, the parsed nodes and any open search all live in the native object behind
 * these calls.
 */
using System;
using EnvDTE;

namespace QuadaRo {
    /// <summary>
    /// ComImport with this Guid makes a cast from a COM object query for exactly this interface. A
    /// failed query surfaces as InvalidCastException.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.Guid("5E48916E-7BF8-4B9F-93FE-B060097F6A1F")]
    public interface _CGrammar
    {

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809344)]
        void Init();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809345)]
        void Shutdown();

        /// <summary>
        /// The language name travels in only, as a BSTR, and the int result is the only thing
        /// reported back. A failing HRESULT becomes a COMException rather than a return value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809346)]
        int SetGrammar([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sLanguage);

        /// <summary>
        /// ceX is passed as an interface pointer and is not written back, so the outcome of the
        /// parse is reported only through the returned int.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809347)]
        int Parse([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] CodeElement ceX);

        /// <summary>
        /// The DispIds skip values between Parse and GetParent. The vtable ignores that gap, so
        /// GetParent's early-bound slot still directly follows Parse.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809350)]
        int GetParent([System.Runtime.InteropServices.In()] int iNode);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809351)]
        int GetGrandParent([System.Runtime.InteropServices.In()] int iNode);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809352)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string GetValue([System.Runtime.InteropServices.In()] int iNode);

        /// <summary>
        /// GetChild takes a node handle plus a position. A loop over a node's children is bounded
        /// by GetNumChildren on the same handle.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809353)]
        int GetChild([System.Runtime.InteropServices.In()] int iNode, [System.Runtime.InteropServices.In()] int iChildIndex);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809354)]
        int GetNumChildren([System.Runtime.InteropServices.In()] int iNode);

        /// <summary>
        /// Maps a symbol name to an int. That value can be compared with GetNodeSymbolID for a node
        /// instead of comparing strings from GetSymbolName.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809355)]
        int GetSymbolID([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string SymbolName);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809356)]
        int GetNodeSymbolID([System.Runtime.InteropServices.In()] int iNode);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809357)]
        int GetNodeIndex([System.Runtime.InteropServices.In()] int iNode);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809358)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string GetSymbolName([System.Runtime.InteropServices.In()] int iNode);

        /// <summary>
        /// A node's span takes four calls. The end column is declared before the end line, the
        /// reverse of the start pair, so callers must not assume a line-then-column order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809359)]
        int GetLine([System.Runtime.InteropServices.In()] int iNode);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809360)]
        int GetCol([System.Runtime.InteropServices.In()] int iNode);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809361)]
        int GetEndCol([System.Runtime.InteropServices.In()] int iNode);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809362)]
        int GetEndLine([System.Runtime.InteropServices.In()] int iNode);

        /// <summary>
        /// GetPrevSibling and GetNextSibling step across one level by handle, as an alternative to
        /// indexing through GetChild.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809363)]
        int GetPrevSibling([System.Runtime.InteropServices.In()] int iNode);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809364)]
        int GetNextSibling([System.Runtime.InteropServices.In()] int iNode);

        /// <summary>
        /// Takes a clause name as a BSTR and returns an int of the kind FindNext and EndSearch take
        /// as iSearchID.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809365)]
        int StartSearch([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string ClauseName);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809366)]
        int FindNext([System.Runtime.InteropServices.In()] int iSearchID);

        /// <summary>
        /// text is marshaled in and back out, so the caller's variable may be replaced after the
        /// call. Parse, by contrast, works from a code element and writes nothing back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809367)]
        int ParseText([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string text);

        /// <summary>
        /// The id is passed by reference, so the callee can overwrite the caller's variable. The
        /// DispId skips values after ParseText, which does not change the vtable order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809370)]
        void EndSearch([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref int iSearchID);
    }
}
