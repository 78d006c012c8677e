// The CodeSMART 2008 (VS 2005) bookmarks browser, declared from the bookmarks window that creates it:
// the members it calls, with this build's own GUIDs and DispIds.
namespace ObvaVo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dual and bound by vtable position like the DalroTo browser, but not interchangeable with it.
    /// Four marker members sit between Init and FindBookmarks, so FindBookmarks is the sixth slot
    /// and DispId 1610809349, where the DalroTo one is the second slot.
    /// </summary>
    [ComImport, Guid("87DAF5E6-EEDF-4D92-A68A-DE376684B3D7"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CBrowser
    {
        /// <summary>
        /// Takes a marker server Engine as a seventh argument, after EmptyGrid. EmptyGrid stays
        /// [In, Out], so the component can write it back.
        /// </summary>
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In, Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServer);
        /// <summary>
        /// bMarkersBookmarks is [In, Out]: the caller's variable may hold a different value when
        /// the call returns.
        /// </summary>
        [DispId(1610809345)]
        void ResetHighlightSettings([In, Out] ref bool bMarkersBookmarks);
        /// <summary>
        /// ClearMarkers and MarkAllInTextDocument take an EnvDTE.TextDocument by reference, whereas
        /// MarkAllInActiveTextDocument takes no document argument.
        /// </summary>
        [DispId(1610809346)]
        void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(1610809347)]
        void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(1610809348)]
        void MarkAllInActiveTextDocument();
        [DispId(1610809349)]
        void FindBookmarks();
        [DispId(1610809350)]
        void Shutdown();
        [DispId(1610809351)]
        void ExecuteCommand([In, Out] ref int CommandID);
        [DispId(1610809352)]
        void ShowResults();
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
    }

    /// <summary>
    /// Besides sharing _CBrowser's GUID for casts and naming CBrowserClass for new CBrowser(), it
    /// inherits ObvaVo.__CBrowser_Event. A handler attached through a CBrowser reference therefore
    /// goes to __CBrowser_EventProvider.
    /// </summary>
    [ComImport, Guid("87DAF5E6-EEDF-4D92-A68A-DE376684B3D7"), CoClass(typeof(CBrowserClass))]
    public interface CBrowser : _CBrowser, __CBrowser_Event { }

    /// <summary>
    /// ComSourceInterfaces names ObvaVo.__CBrowser, the two-event source interface, not the DalroTo
    /// one with FindMenuPopupAsked alone.
    /// </summary>
    [ComImport, Guid("4E6784F4-EB14-4B47-AF7E-91ED4110FCD5"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("ObvaVo.__CBrowser\0\0")]
    public class CBrowserClass : _CBrowser, CBrowser, __CBrowser_Event
    {
        /// <summary>
        /// The extern members implement _CBrowser, so a signature change there has to be repeated
        /// here or the class no longer compiles.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In, Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServer);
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
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        /// <summary>
        /// SelectInCode, absent from the DalroTo browser, hands a handler the line number as an int
        /// by value.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CBrowser_SelectInCodeEventHandler SelectInCode;
    }
}
