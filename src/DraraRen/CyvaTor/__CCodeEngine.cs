/*
 * Declares a dispatch-only COM event interface for notifications about code elements and refreshed
 * documents. It also declares managed delegate types, hidden from COM, whose signatures mirror
 * those events.
 */
namespace CyvaTor
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// events raised when code elements of a document change
    /// </summary>
    [ComImport]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("31F2ADFC-94AF-41CD-91FB-43052A6C92A9")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CCodeEngine
    {
        /// <summary>
        /// With an IDispatch-only interface, the event source reaches each member by DispId rather
        /// than by vtable position. The DispIds, not the order of the members, must therefore match
        /// what the source raises.
        /// </summary>
        [PreserveSig]
        [DispId(1)]
        void ElementAdded([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement Element);

        [PreserveSig]
        [DispId(2)]
        void ElementChanged([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement Element, [In] EnvDTE80.vsCMChangeKind Change);

        /// <summary>
        /// Parent crosses as a late-bound IDispatch object, while Element keeps the typed
        /// CodeElement interface.
        /// </summary>
        [PreserveSig]
        [DispId(3)]
        void ElementRemoved([In] [MarshalAs(UnmanagedType.IDispatch)] object Parent, [In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement Element);

        [PreserveSig]
        [DispId(4)]
        void DocumentRefreshed([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.Document oDocument);
    }

    /// <summary>
    /// Matches the single Document parameter of DocumentRefreshed.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CCodeEngine_DocumentRefreshedEventHandler([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.Document oDocument);

    [ComVisible(false)]
    public delegate void __CCodeEngine_ElementAddedEventHandler([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement Element);

    /// <summary>
    /// Matches ElementChanged, carrying the element together with its vsCMChangeKind.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CCodeEngine_ElementChangedEventHandler([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement Element, [In] EnvDTE80.vsCMChangeKind Change);
}
