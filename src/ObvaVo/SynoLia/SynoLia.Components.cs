// The CodeSMART 10 components that the bookmark and code flow windows create, declared
// from their callers: the members they call, with this build's own GUIDs and DispIds.
namespace SynoLia
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Keeps the ObvaVo browser's first ten members with the same order and DispIds, and appends
    /// UpdateVisuals as the eleventh, so the slots line up between the two. Init's parameter types
    /// differ, though, and the interface GUID is this build's own.
    /// </summary>
    [ComImport, Guid("7A26F108-058D-4667-8355-6E7BD82AC31A"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CBrowser
    {
        /// <summary>
        /// Init takes an EnvDTE80.DTE2 where the other builds take EnvDTE.DTE. It also takes
        /// DraraRen settings objects and a marker server Engine from another namespace. EmptyGrid
        /// stays [In, Out].
        /// </summary>
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In, Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServer);
        /// <summary>
        /// bMarkersBookmarks is [In, Out], so the component can change the caller's flag.
        /// </summary>
        [DispId(1610809345)]
        void ResetHighlightSettings([In, Out] ref bool bMarkersBookmarks);
        [DispId(1610809346)]
        void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(1610809347)]
        void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        /// <summary>
        /// Takes no document, while the two members above need the EnvDTE.TextDocument passed by
        /// reference.
        /// </summary>
        [DispId(1610809348)]
        void MarkAllInActiveTextDocument();
        [DispId(1610809349)]
        void FindBookmarks();
        [DispId(1610809350)]
        void Shutdown();
        /// <summary>
        /// CommandID is [In, Out]: the caller's int may hold a new value when the call returns.
        /// </summary>
        [DispId(1610809351)]
        void ExecuteCommand([In, Out] ref int CommandID);
        [DispId(1610809352)]
        void ShowResults();
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        /// <summary>
        /// UpdateVisuals is the last slot, DispId 1610809354, one past WindowObject. A caller using
        /// the ObvaVo interface has no member for it.
        /// </summary>
        [DispId(1610809354)]
        void UpdateVisuals();
    }

    /// <summary>
    /// Inherits SynoLia.__CBrowser_Event, whose ComEventInterface attribute sends handler
    /// subscriptions to the SynoLia __CBrowser_EventProvider and its explicit event
    /// implementations.
    /// </summary>
    [ComImport, Guid("7A26F108-058D-4667-8355-6E7BD82AC31A"), CoClass(typeof(CBrowserClass))]
    public interface CBrowser : _CBrowser, __CBrowser_Event { }

    /// <summary>
    /// ComSourceInterfaces names SynoLia.__CBrowser. The event interface and provider for it are
    /// the SynoLia ones, not the ObvaVo ones that share their shapes.
    /// </summary>
    [ComImport, Guid("D118D8EF-C444-4102-8919-B3FBF460FA66"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("SynoLia.__CBrowser\0\0")]
    public class CBrowserClass : _CBrowser, CBrowser, __CBrowser_Event
    {
        /// <summary>
        /// The extern members implement _CBrowser, so any change to a signature there must be made
        /// here as well, or the class stops compiling.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In, Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServer);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void ResetHighlightSettings([In, Out] ref bool bMarkersBookmarks);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        public virtual extern void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        public virtual extern void MarkAllInActiveTextDocument();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        public virtual extern void FindBookmarks();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809351)]
        public virtual extern void ExecuteCommand([In, Out] ref int CommandID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809352)]
        public virtual extern void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809354)]
        public virtual extern void UpdateVisuals();
        /// <summary>
        /// Event accessors are runtime-supplied, and a handler must match
        /// __CBrowser_FindMenuPopupAskedEventHandler with its seven by-reference arguments.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        /// <summary>
        /// SelectInCode hands a handler the line as an int by value, so nothing the handler does to
        /// it reaches the component.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CBrowser_SelectInCodeEventHandler SelectInCode;
    }

    /// <summary>
    /// Same four members in the same slots and DispIds as the other bookmark interfaces. Only the
    /// GUID and Init's DTE2 and DraraRen types differ.
    /// </summary>
    [ComImport, Guid("7CF8E0F6-9EBC-43FB-B40A-8C6362494F22"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CBookmark
    {
        /// <summary>
        /// Takes one settings object where the browser takes two, and all three arguments are by
        /// reference.
        /// </summary>
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject);
        /// <summary>
        /// Leaving out the [Optional] FromCodeWindow in C# passes false, as with the other builds.
        /// </summary>
        [DispId(1610809345)]
        void InsertCSBookmarks([In, Optional] bool FromCodeWindow);
        [DispId(1610809346)]
        void RemoveCSBookmarks([In, Optional] bool FromCodeWindow);
        [DispId(1610809347)]
        void InsertBookmark();
    }

    /// <summary>
    /// Shares _CBookmark's GUID and, through CoClass, makes new CBookmark() create a
    /// CBookmarkClass.
    /// </summary>
    [ComImport, Guid("7CF8E0F6-9EBC-43FB-B40A-8C6362494F22"), CoClass(typeof(CBookmarkClass))]
    public interface CBookmark : _CBookmark { }

    /// <summary>
    /// No source interface is named, so the wrapper exposes no events.
    /// </summary>
    [ComImport, Guid("C1EE5F49-BF24-4701-B36F-52D96CAB0A8B"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CBookmarkClass : _CBookmark, CBookmark
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void InsertCSBookmarks([In, Optional] bool FromCodeWindow);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        public virtual extern void RemoveCSBookmarks([In, Optional] bool FromCodeWindow);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void InsertBookmark();
    }

    /// <summary>
    /// Six members in the same slot order as the other code flow interfaces, so code written
    /// against one lines up here except for Init's DTE2 and DraraRen parameter types.
    /// </summary>
    [ComImport, Guid("4D9CB1E5-F768-442F-8CA7-1B610FD8E989"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeFlow
    {
        /// <summary>
        /// The two settings objects keep the order AppSettingsObject_HKCU, AppSettingsObject_HKLM.
        /// Since they are one type, a swap at the call site still compiles.
        /// </summary>
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM);
        [DispId(1610809345)]
        void Create();
        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        [DispId(1610809347)]
        void ShowWindow();
        [DispId(1610809348)]
        void Shutdown();
        [DispId(1610809349)]
        void Parse();
    }

    /// <summary>
    /// new CCodeFlow() creates a CCodeFlowClass through the CoClass attribute.
    /// </summary>
    [ComImport, Guid("4D9CB1E5-F768-442F-8CA7-1B610FD8E989"), CoClass(typeof(CCodeFlowClass))]
    public interface CCodeFlow : _CCodeFlow { }

    /// <summary>
    /// ClassInterfaceType.None keeps the runtime from generating a class interface, and the object
    /// is used through _CCodeFlow and CCodeFlow.
    /// </summary>
    [ComImport, Guid("6D064E12-EADC-44B8-91BF-3AF1E1381D28"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CCodeFlowClass : _CCodeFlow, CCodeFlow
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void Create();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void ShowWindow();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        public virtual extern void Parse();
    }
}
