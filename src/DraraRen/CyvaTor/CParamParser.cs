/*
 * Declares the COM bindings of a parameter parser. The dual interface has methods that return
 * strings about the IDE session and methods that parse a code string against a function or a text
 * document. An alias interface shares its IID and names the creatable class. That class's extern
 * members forward each call to the component by DispId. The parser receives its EnvDTE.DTE through
 * Init, or together with a CCodeEngine through Init2.
 */
namespace CyvaTor
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // The parameter parser of this edition's support library, with the members its callers use, as
    // DraraRen._CParamParser declares them for the same library (this edition passes EnvDTE.DTE). The
    // IIDs and CLSID are not in the files, so the GUIDs are new.

    [ComImport, Guid("BF35850C-538F-41EE-A8C1-D2F85948C751")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CParamParser
    {
        /// <summary>
        /// DispIds start at 0x60030004, not 0. The numbers also skip 0x6003000a between
        /// GetMemberName and GetProjectName, so they can't be rebuilt from the order of the lines.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetClassName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetComputerName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetCurrentDate();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetCurrentTime();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetDocumentName();
        /// <summary>
        /// celX is by reference with no [In], so the marshaler copies the element back after the
        /// call, and the caller's variable may then hold a different CodeElement.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetMemberName([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement celX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetProjectName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSolutionName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetUserName();
        /// <summary>
        /// Init takes the DTE by reference, while Init2 takes the DTE and a CCodeEngine by value
        /// and marked [In]. Only Init can hand a replaced DTE back to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        void Init2([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE dteX, [In, MarshalAs(UnmanagedType.Interface)] CCodeEngine oCodeEngine);
        /// <summary>
        /// Code and cfX are plain by-reference parameters, so they marshal in and out, and the
        /// component may rewrite the caller's code string. The two flags are in/out bools, which
        /// COM interop marshals as VARIANT_BOOL. Each needs a variable whose value is read again
        /// after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ParseCodeFunction([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeFunction cfX, [In, Out] ref bool bIgnorePrompt, [In, Out] ref bool bIgnoreCodeReposition);
        /// <summary>
        /// This has the same shape as ParseCodeFunction, but the target is an EnvDTE.TextDocument
        /// rather than a CodeFunction. Both return a BStr that arrives as a managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ParseInDocument([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument TextDoc, [In, Out] ref bool bIgnorePrompt, [In, Out] ref bool bIgnoreCodeReposition);
    }

    /// <summary>
    /// Sharing the GUID of _CParamParser makes this the same COM interface. CoClass lets new
    /// CParamParser() create CParamParserClass.
    /// </summary>
    [ComImport, Guid("BF35850C-538F-41EE-A8C1-D2F85948C751"), CoClass(typeof(CParamParserClass))]
    public interface CParamParser : _CParamParser
    {
    }

    /// <summary>
    /// Every extern repeats its interface member's DispId and marshaling. The decimal-free hex here
    /// must change together with _CParamParser, or the class and the interface reach different
    /// methods.
    /// </summary>
    [ComImport, Guid("B6AE8AAB-33E1-461A-8D4F-EB3F6C82E22A"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CParamParserClass : _CParamParser, CParamParser
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetClassName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetComputerName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetCurrentDate();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetCurrentTime();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDocumentName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetMemberName([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement celX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetProjectName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSolutionName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetUserName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        public virtual extern void Init2([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE dteX, [In, MarshalAs(UnmanagedType.Interface)] CCodeEngine oCodeEngine);
        /// <summary>
        /// Because of the in/out flags, the values the caller passes may not be the values it reads
        /// back afterwards.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ParseCodeFunction([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeFunction cfX, [In, Out] ref bool bIgnorePrompt, [In, Out] ref bool bIgnoreCodeReposition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ParseInDocument([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument TextDoc, [In, Out] ref bool bIgnorePrompt, [In, Out] ref bool bIgnoreCodeReposition);
    }
}
