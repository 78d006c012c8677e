/*
 * Declares a dual COM interface with an Init that takes the DTE object, methods to open, abort and
 * close a named context, and a read-only IsOpen property.
 */
namespace CyvaTor
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// groups editor changes into a single undo step
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("0A1187A5-F976-4556-8C34-CDC5612742FE")]
    public interface _CUndoContext
    {
        [DispId(1610809348)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteMain);

        /// <summary>
        /// Strict defaults to false when omitted. Name and Strict both cross by reference.
        /// </summary>
        [DispId(1610809349)]
        void OpenContext([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string Name, [In] [Out] [Optional] [DefaultParameterValue(false)] ref bool Strict);

        [DispId(1610809350)]
        void SetAborted();

        [DispId(1610809351)]
        void CloseContext();

        [DispId(1610809352)]
        bool IsOpen { get; }
    }
}
