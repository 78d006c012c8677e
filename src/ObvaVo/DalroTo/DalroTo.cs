// The CodeSMART 2008 (VS 2003) components that the bookmark and code flow windows create, declared
// from their callers: the members they call, with this build's own GUIDs and DispIds.
// The bookmarks browser raises the events of __CBrowser, in the shape of the SynoLia one; these files
// hold no event provider for it.
namespace DalroTo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using GridEX20;

    /// <summary>
    /// Dual interface called through its vtable: the runtime maps each member to a slot by its
    /// position in this declaration. Members must keep this order, because a member added or
    /// removed in between shifts every later call onto the wrong method. The DispIds matter only to
    /// callers that bind late through IDispatch.
    /// </summary>
    [ComImport, Guid("F1C8397F-7B1D-4A9F-A9F6-2A9E6D65B7F5"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CBrowser
    {
        /// <summary>
        /// Hands the browser the IDE and add-in objects, two settings objects and a DAO workspace.
        /// EmptyGrid is [In, Out], so the component can write a new value into it that the caller
        /// reads once Init returns. Bools in these COM signatures cross as VARIANT_BOOL.
        /// </summary>
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In, Out] ref bool EmptyGrid);
        /// <summary>
        /// This browser has no marker members, so FindBookmarks takes the DispId right after Init.
        /// The id that the ObvaVo and SynoLia browsers give FindBookmarks, 1610809349, belongs to
        /// WindowObject here, so a late-bound call must use the ids of the build it talks to.
        /// </summary>
        [DispId(1610809345)]
        void FindBookmarks();
        [DispId(1610809346)]
        void Shutdown();
        /// <summary>
        /// CommandID is [In, Out]: the component may overwrite the number, and the caller's
        /// variable holds the new value after the call.
        /// </summary>
        [DispId(1610809347)]
        void ExecuteCommand([In, Out] ref int CommandID);
        [DispId(1610809348)]
        void ShowResults();
        /// <summary>
        /// The returned window crosses as a COM interface pointer, so the caller gets a runtime
        /// callable wrapper for whatever EnvDTE.Window object the component hands back.
        /// </summary>
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
    }

    /// <summary>
    /// Carries _CBrowser's GUID, so casting the component to CBrowser queries for _CBrowser. The
    /// CoClass attribute makes new CBrowser() in C# create a CBrowserClass, and the
    /// __CBrowser_Event base puts the event on the same type.
    /// </summary>
    [ComImport, Guid("F1C8397F-7B1D-4A9F-A9F6-2A9E6D65B7F5"), CoClass(typeof(CBrowserClass))]
    public interface CBrowser : _CBrowser, __CBrowser_Event { }

    /// <summary>
    /// The GUID is the class ID that COM uses when new CBrowserClass() or new CBrowser() runs.
    /// ClassInterfaceType.None keeps the runtime from generating a class interface, and
    /// ComSourceInterfaces names DalroTo.__CBrowser, with the list ending at the double null.
    /// </summary>
    [ComImport, Guid("977BD5FB-2BB2-4A9A-A5AB-651C605B6980"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("DalroTo.__CBrowser\0\0")]
    public class CBrowserClass : _CBrowser, CBrowser, __CBrowser_Event
    {
        /// <summary>
        /// Like every extern InternalCall member of these classes, Init has no managed body: the
        /// runtime forwards the call to the COM object behind the wrapper through the interface
        /// that declares the member.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In, Out] ref bool EmptyGrid);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void FindBookmarks();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void ExecuteCommand([In, Out] ref int CommandID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        public virtual extern void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        /// <summary>
        /// The event's add and remove are runtime-supplied too, and a handler must match
        /// __CBrowser_FindMenuPopupAskedEventHandler, with all seven arguments by reference.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    /// <summary>
    /// Same dual, position-bound layout as _CBrowser. Its Init takes one settings object, where the
    /// browser and code flow take AppSettingsObject_HKCU and AppSettingsObject_HKLM.
    /// </summary>
    [ComImport, Guid("7F333185-A665-40E0-8005-ECE502890BF4"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CBookmark
    {
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject);
        /// <summary>
        /// FromCodeWindow is [Optional]: a C# caller may leave it out, and the compiler then passes
        /// false, the default of bool.
        /// </summary>
        [DispId(1610809345)]
        void InsertCSBookmarks([In, Optional] bool FromCodeWindow);
        [DispId(1610809346)]
        void RemoveCSBookmarks([In, Optional] bool FromCodeWindow);
        [DispId(1610809347)]
        void InsertBookmark();
    }

    [ComImport, Guid("7F333185-A665-40E0-8005-ECE502890BF4"), CoClass(typeof(CBookmarkClass))]
    public interface CBookmark : _CBookmark { }

    [ComImport, Guid("D04174B7-A62A-4F55-A708-CC810FC26BD1"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CBookmarkClass : _CBookmark, CBookmark
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void InsertCSBookmarks([In, Optional] bool FromCodeWindow);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        public virtual extern void RemoveCSBookmarks([In, Optional] bool FromCodeWindow);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void InsertBookmark();
    }

    /// <summary>
    /// The code flow Init takes the browser's two settings objects but no DAO workspace or
    /// EmptyGrid. Its six members are bound by position like the others.
    /// </summary>
    [ComImport, Guid("FDEE55F8-A6CC-4AD4-A31D-17E9A30273BD"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeFlow
    {
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM);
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

    [ComImport, Guid("FDEE55F8-A6CC-4AD4-A31D-17E9A30273BD"), CoClass(typeof(CCodeFlowClass))]
    public interface CCodeFlow : _CCodeFlow { }

    [ComImport, Guid("485D7B72-6219-45B6-A4B1-2FA29D4B89F6"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CCodeFlowClass : _CCodeFlow, CCodeFlow
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM);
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

    /// <summary>
    /// An IDispatch-only source interface: the component raises its event by calling Invoke with
    /// DispId 1. So the DispId, not the member's place, ties an incoming call to
    /// FindMenuPopupAsked.
    /// </summary>
    [ComImport, Guid("B8A5C421-FEF3-43C8-84E2-C4FAF02A775D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CBrowser
    {
        /// <summary>
        /// All seven arguments are [In, Out] by reference, so a handler's changes, such as a new
        /// RowCount or HitExtraInfo string, travel back to the component that raised the event.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    }

    /// <summary>
    /// Matches the dispinterface member argument for argument, by reference and with HitExtraInfo
    /// as a BSTR. ComVisible(false) keeps the delegate out of COM.
    /// </summary>
    [ComVisible(false)] public delegate void __CBrowser_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

    /// <summary>
    /// The managed events of the source interface __CBrowser.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("5D3E8B21-9A47-4C6F-B1D2-7E0F4A96C35B")]
    public interface __CBrowser_Event
    {
        event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }
}
