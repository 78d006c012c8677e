namespace SolvaRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // The parameter parser of this edition's support library, which 090's AutoText creates: only the members it
    // calls, in the shape of DraraRen's _CParamParser. No file gives its IID or CLSID, so the GUIDs are new. Init's
    // and ParseInDocument's refs carry no [In, Out]: Mono hands a managed stand-in null through them.

    [ComImport, Guid("5E2A7C31-94B8-4D6F-A0E3-1B7C9D2F4A86")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CParamParser
    {
        [DispId(0x60030000)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);
        [DispId(0x60030001)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ParseInDocument([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument TextDoc, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition);
        [DispId(0x60030002)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetComputerName();
        [DispId(0x60030003)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetUserName();
        [DispId(0x60030004)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetCurrentDate();
        [DispId(0x60030005)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetCurrentTime();
    }

    [ComImport, Guid("5E2A7C31-94B8-4D6F-A0E3-1B7C9D2F4A86"), CoClass(typeof(CParamParserClass))]
    public interface CParamParser : _CParamParser
    {
    }

    [ComImport, Guid("C3F81D6A-27E5-4B90-8D14-6A9E0B5C7F23"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CParamParserClass : _CParamParser, CParamParser
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ParseInDocument([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument TextDoc, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetComputerName();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetUserName();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetCurrentDate();
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetCurrentTime();
    }
}
