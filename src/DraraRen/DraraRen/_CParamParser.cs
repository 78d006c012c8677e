/*
 * Declares the COM dual interface through which managed code calls a COM parser object. It is set
 * up with a DTE2 automation object, through Init2 together with a CCodeEngine. It then answers
 * queries about the active code member, the solution, project and document, and the machine and
 * user. It also parses code text against one CodeFunction or one whole TextDocument. Every call
 * has no managed body: COM interop forwards it, marshalling strings as BSTRs and interface
 * arguments as COM interface pointers.
 */
namespace DraraRen
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid must equal the COM interface's IID, or casting the COM object to this interface
    /// fails. Because the interface is dual, early-bound calls use vtable slots taken from
    /// declaration order, not from the DispIds, so members must not be reordered or inserted
    /// between others.
    /// </summary>
    [ComImport, Guid("7F201D3D-ADB6-49E7-AF01-0CA7A42D6CCE"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual)]
    public interface _CParamParser
    {
        /// <summary>
        /// Both strings are sent in and then overwritten with the callee's values, so callers pass
        /// two variables and read them after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void GetActiveMemberNameAndType([In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberType);
        /// <summary>
        /// Same in-and-out pattern, filling four strings in one round trip.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void GetActiveMemberInfo([In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberType, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ReturnType, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Scope);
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
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetMemberName([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement celX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetMemberType([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement celX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetProjectName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSolutionName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetUserName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 dteX);
        /// <summary>
        /// Unlike Init, both arguments are in-only, so a reference the callee replaces never
        /// reaches the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        void Init2([In, MarshalAs(UnmanagedType.Interface)] EnvDTE80.DTE2 dteX, [In, MarshalAs(UnmanagedType.Interface)] CCodeEngine oCodeEngine);
        /// <summary>
        /// C# lets callers omit these optional ref flags only because the type is COM-imported, and
        /// omitted flags are false. Being ref, they can come back changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ParseCodeFunction([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeFunction cfX, [In, Out, Optional, DefaultParameterValue(false)] ref bool bIgnorePrompt, [In, Out, Optional, DefaultParameterValue(false)] ref bool bIgnoreCodeReposition);
        /// <summary>
        /// Same contract as ParseCodeFunction but targets a whole text document instead of one
        /// function. The ref arguments carry no [In, Out] (here and on the class): a ref is in and
        /// out anyway, and Mono hands nothing in through a ref that is marked [Out].
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ParseInDocument([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument TextDoc, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition);
        /// <summary>
        /// Takes the element by ref in and out like GetMemberType and GetMemberScope, so the
        /// caller's variable may be replaced.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030016)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetMemberReturnType([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement celX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030019)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetMemberScope([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement celX);
    }
}
