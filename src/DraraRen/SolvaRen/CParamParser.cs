/*
 * Declares the COM contract of the parameter parser. _CParamParser lists its members with their
 * DispIds and marshalling. CParamParser shares its GUID and names CParamParserClass as the class
 * to create, and the class repeats each member as an extern call the runtime passes to the COM
 * object. Calls can go late-bound or through the dual vtable, so both the DispIds and the member
 * order matter.
 */
namespace SolvaRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // The parameter parser of the VS 2003 edition's support library, with the members its callers use, as
    // CyvaTor._CParamParser declares them for the 2K5 library. The IIDs and CLSID are not in the files, so the
    // GUIDs are new.

    [ComImport, Guid("5D1E8B47-2C93-4A6F-B8E0-7F31C4A9D625")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CParamParser
    {
        /// <summary>
        /// DispIds run out of member order (Init 0x6003000e, the parsers 0x60030010 and 0x60030011,
        /// the getters 0x60030005 to 0x6003000d); each must equal its twin on CParamParserClass.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);
        /// <summary>
        /// Every parameter is by ref, so the string in Code and both flags are copied back after
        /// the call along with the returned BStr.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ParseCodeFunction([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeFunction cfX, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition);
        /// <summary>
        /// Same shape as ParseCodeFunction, with a TextDocument in place of the CodeFunction.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ParseInDocument([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument TextDoc, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition);
        /// <summary>
        /// The four getters take no arguments and each return one BStr as a string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetComputerName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetUserName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetCurrentDate();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetCurrentTime();
    }

    /// <summary>
    /// Same GUID as _CParamParser; CoClass lets new CParamParser() create a CParamParserClass.
    /// </summary>
    [ComImport, Guid("5D1E8B47-2C93-4A6F-B8E0-7F31C4A9D625"), CoClass(typeof(CParamParserClass))]
    public interface CParamParser : _CParamParser
    {
    }

    [ComImport, Guid("A82F6C19-E4D5-4B37-9C01-3E6B7D58F2A4"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CParamParserClass : _CParamParser, CParamParser
    {
        /// <summary>
        /// Extern with no body: the runtime forwards each call to the COM object through
        /// _CParamParser.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ParseCodeFunction([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeFunction cfX, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ParseInDocument([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument TextDoc, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetComputerName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetUserName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetCurrentDate();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetCurrentTime();
    }
}
