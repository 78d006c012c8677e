/*
 * Declares the creatable COM classes behind the status-bar and parameter-parser interfaces, so
 * managed code can write new CEnvStatusBar() or new CParamParser(). The CoClass attribute on each
 * interface sends that expression to the matching class, and the class Guid is the CLSID the
 * runtime activates. Every class member is an extern InternalCall stub, so a call goes straight to
 * the COM object with no managed body in between. Strings cross as BSTRs and most arguments are by
 * ref, so the COM side can write values back into the caller's variables. Neither class keeps any
 * managed state of its own.
 */
namespace DraraRen
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // The coclasses of _CEnvStatusBar and _CParamParser that the callers create; the members are
    // those interfaces' own. The CLSIDs are not in the files, so the class GUIDs are new.

    [ComImport, Guid("8FDBE0ED-C2A1-4ED8-BA58-A58699ECA225"), CoClass(typeof(CEnvStatusBarClass))]
    public interface CEnvStatusBar : _CEnvStatusBar
    {
    }

    /// <summary>
    /// ClassInterface None means the runtime generates no class interface, so its members are
    /// reached through the interfaces it lists; FCanCreate marks it creatable, which the CoClass
    /// link on CEnvStatusBar needs.
    /// </summary>
    [ComImport, Guid("130CC02D-2297-49F6-8C0D-CC2C714CC74B"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CEnvStatusBarClass : _CEnvStatusBar, CEnvStatusBar
    {
        /// <summary>
        /// DispId 1610809344 is 0x60030000 in decimal, so this class's ids run from 0x60030000 to
        /// 0x60030005. Max and Label are optional by-ref arguments; a C# caller that omits them
        /// passes 0 and an empty string, and any value the callee writes back is discarded with the
        /// temporary.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [Optional, DefaultParameterValue(0)] ref int Max, [Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string Label);
        /// <summary>
        /// Takes only the DTE, by ref, so the callee may replace the reference held in the caller's
        /// variable.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void InitSimple([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject);
        /// <summary>
        /// [In, Out] is already the marshaller's default for a ref parameter, so these marks change
        /// nothing compared with the unmarked ref parameters elsewhere in this file. Both Step and
        /// Label are required here, unlike the optional arguments of Init.
        /// </summary>
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Increment([In, Out] ref int Step, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Label);
        /// <summary>
        /// Same as Increment, minus the Label argument.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void IncrementOnly([In, Out] ref int Step);
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetText([MarshalAs(UnmanagedType.BStr)] ref string Text);
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
    }

    /// <summary>
    /// As with CEnvStatusBar, new CParamParser() creates a CParamParserClass and returns it typed
    /// as this interface.
    /// </summary>
    [ComImport, Guid("7F201D3D-ADB6-49E7-AF01-0CA7A42D6CCE"), CoClass(typeof(CParamParserClass))]
    public interface CParamParser : _CParamParser
    {
    }

    [ComImport, Guid("B86CACF9-D93C-4CAD-BC85-95D4AAA706D1"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CParamParserClass : _CParamParser, CParamParser
    {
        /// <summary>
        /// Both results come back through the ref BSTRs rather than a return value, so the caller
        /// must pass variables and read them after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern void GetActiveMemberNameAndType([In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberType);
        /// <summary>
        /// Adds ReturnType and Scope, and all four are written back the same way. The ids then jump
        /// from 0x60030001 to 0x60030004; dispatch matches by id, so the ids need not be
        /// consecutive.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void GetActiveMemberInfo([In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberType, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ReturnType, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Scope);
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
        /// <summary>
        /// celX is plain ref here, while GetMemberType marks it [In, Out]; both marshal the same
        /// way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetMemberName([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement celX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetMemberType([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement celX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetProjectName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSolutionName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetUserName();
        /// <summary>
        /// Init passes the DTE by ref. Init2 passes it and a CCodeEngine by value as In, so nothing
        /// is written back to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 dteX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        public virtual extern void Init2([In, MarshalAs(UnmanagedType.Interface)] EnvDTE80.DTE2 dteX, [In, MarshalAs(UnmanagedType.Interface)] CCodeEngine oCodeEngine);
        /// <summary>
        /// The two trailing flags are optional and default to false; Code and cfX must be passed by
        /// ref.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ParseCodeFunction([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeFunction cfX, [In, Out, Optional, DefaultParameterValue(false)] ref bool bIgnorePrompt, [In, Out, Optional, DefaultParameterValue(false)] ref bool bIgnoreCodeReposition);
        /// <summary>
        /// Takes the same shape of arguments as ParseCodeFunction but targets a TextDocument, and
        /// both flags are required because neither is Optional.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ParseInDocument([MarshalAs(UnmanagedType.BStr)] ref string Code, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument TextDoc, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030016)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetMemberReturnType([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement celX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030019)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetMemberScope([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement celX);
    }
}
