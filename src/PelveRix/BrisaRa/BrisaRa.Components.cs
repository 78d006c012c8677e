// The CodeSMART 2008 (VS 2005) cross references browser and review strings components, in the shapes
// of the PelveRix ones with the VS 2005 edition's types: the members the find references windows
// call, with this build's own GUIDs.
namespace BrisaRa
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dual interface of the browser component: the runtime lays out its vtable in the order the
    /// members are declared here, so moving a member shifts the slot every later call goes through.
    /// Late-bound callers reach the same members through IDispatch by the DispIds shown.
    /// </summary>
    [ComImport, Guid("1D6CB5BF-82CF-4075-AC76-C9EAC87857B6"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CBrowser
    {
        /// <summary>
        /// Every argument is passed by reference as an interface pointer, except EmptyGrid, which
        /// is an [In][Out] bool: the caller's value goes in, and whatever the component stores
        /// there comes back. The two CAppSettings arguments are separate objects, named for HKCU
        /// and HKLM.
        /// </summary>
        [DispId(1610809347)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In] [Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerFindRefs);
        /// <summary>
        /// bMarkersFindRefs is [In][Out], so after the call the caller holds whatever value the
        /// component left in it.
        /// </summary>
        [DispId(1610809348)]
        void ResetHighlightSettings([In] [Out] ref bool bMarkersFindRefs);
        /// <summary>
        /// tdX is a by-reference EnvDTE.TextDocument. MarkAllInTextDocument takes the same kind of
        /// argument, while MarkAllInActiveTextDocument takes none.
        /// </summary>
        [DispId(1610809349)]
        void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(1610809350)]
        void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(1610809351)]
        void MarkAllInActiveTextDocument();
        /// <summary>
        /// ACodeClass is optional, and [IDispatchConstant] records its default as an IDispatch
        /// constant. Being [In][Out] by reference, the CodeClass the component leaves in it is what
        /// the caller sees afterwards.
        /// </summary>
        [DispId(1610809352)]
        void CheckClassForDead([In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.CodeClass ACodeClass);
        /// <summary>
        /// DispIds are not consecutive (CheckClassForDead is 1610809352, Shutdown 1610809355), and
        /// late-bound callers must use the numbers exactly as written.
        /// </summary>
        [DispId(1610809355)]
        void Shutdown();
        /// <summary>
        /// CommandID goes in and comes back out, so the component can change the caller's variable.
        /// </summary>
        [DispId(1610809361)]
        void ExecuteCommand([In] [Out] ref int CommandID);
        [DispId(1610809363)]
        void ShowResults();
        /// <summary>
        /// The return value is marshalled as an interface pointer and arrives as an EnvDTE.Window.
        /// </summary>
        [DispId(1610809364)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        [DispId(1610809365)]
        void LoadAllInComboHistory();
        /// <summary>
        /// All five arguments are optional and by reference. The recorded defaults are -1 for
        /// ASearchedScope, -1 for AFindID and true for bUnattended, and ACodeElement carries an
        /// IDispatch constant default.
        /// </summary>
        [DispId(1610809366)]
        void BrowseRefs([In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.CodeElement ACodeElement, [In] [Out] [Optional] [DefaultParameterValue((short)-1)] ref short ASearchedScope, [In] [Out] [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] ref string AName, [In] [Out] [Optional] [DefaultParameterValue(-1)] ref int AFindID, [In] [Out] [Optional] [DefaultParameterValue(true)] ref bool bUnattended);
        /// <summary>
        /// Both strings are passed by value as BSTRs, so values flow only into the component and
        /// nothing comes back through them.
        /// </summary>
        [DispId(1610809367)]
        void BrowseRefsDesigner([In] [MarshalAs(UnmanagedType.BStr)] string RootComponent, [In] [MarshalAs(UnmanagedType.BStr)] string SelectedControl);
        /// <summary>
        /// Read-only: there is no setter. The property and its getter carry the same DispId, which
        /// keeps late-bound reads resolving to this getter.
        /// </summary>
        [DispId(1745027073)]
        short LastSearchedScope { [DispId(1745027073)] get; }
    }

    /// <summary>
    /// Shares _CBrowser's IID, so casting to CBrowser queries the same COM interface. CoClass lets
    /// C# write new CBrowser(), which creates CBrowserClass, and the __CBrowser_Event base adds the
    /// two events to the same type.
    /// </summary>
    [ComImport, Guid("1D6CB5BF-82CF-4075-AC76-C9EAC87857B6"), CoClass(typeof(CBrowserClass))]
    public interface CBrowser : _CBrowser, __CBrowser_Event { }

    /// <summary>
    /// Its Guid is the CLSID the runtime creates the COM object from. ClassInterface None adds no
    /// generated class interface, and ComSourceInterfaces names __CBrowser by its full name, with
    /// the double null ending the list, as the source the events attach to.
    /// </summary>
    [ComImport, Guid("998ABBD8-B0AF-4225-8C98-B6C2D1908475"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("BrisaRa.__CBrowser\0\0")]
    public class CBrowserClass : _CBrowser, CBrowser, __CBrowser_Event
    {
        /// <summary>
        /// Each extern InternalCall member has no managed body: the runtime forwards the call to
        /// the COM object through the matching interface slot. Its DispId must equal the one on
        /// _CBrowser (1610809347 for Init).
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In] [Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerFindRefs);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        public virtual extern void ResetHighlightSettings([In] [Out] ref bool bMarkersFindRefs);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        public virtual extern void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        public virtual extern void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809351)]
        public virtual extern void MarkAllInActiveTextDocument();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809352)]
        public virtual extern void CheckClassForDead([In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.CodeClass ACodeClass);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809355)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809361)]
        public virtual extern void ExecuteCommand([In] [Out] ref int CommandID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809363)]
        public virtual extern void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809364)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809365)]
        public virtual extern void LoadAllInComboHistory();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809366)]
        public virtual extern void BrowseRefs([In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.CodeElement ACodeElement, [In] [Out] [Optional] [DefaultParameterValue((short)-1)] ref short ASearchedScope, [In] [Out] [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] ref string AName, [In] [Out] [Optional] [DefaultParameterValue(-1)] ref int AFindID, [In] [Out] [Optional] [DefaultParameterValue(true)] ref bool bUnattended);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809367)]
        public virtual extern void BrowseRefsDesigner([In] [MarshalAs(UnmanagedType.BStr)] string RootComponent, [In] [MarshalAs(UnmanagedType.BStr)] string SelectedControl);
        /// <summary>
        /// The DispId sits on both the property and its getter, matching _CBrowser's 1745027073 in
        /// both places.
        /// </summary>
        [DispId(1745027073)]
        public virtual extern short LastSearchedScope { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027073)] get; }
        /// <summary>
        /// The runtime wires these extern events through __CBrowser_Event to
        /// __CBrowser_EventProvider, which ties handlers to the object's connection point for
        /// __CBrowser.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        /// <summary>
        /// Handlers receive one int, Line, which the COM side passes in.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CBrowser_SelectInCodeEventHandler SelectInCode;
    }

    /// <summary>
    /// Review strings counterpart of _CBrowser with the same Init arguments, marker members and
    /// window members, but no reference browsing. Its DispIds are numbered per interface, so
    /// Shutdown here shares 1610809347 with _CBrowser.Init without clashing.
    /// </summary>
    [ComImport, Guid("E50FDD09-5A8B-4010-83E9-4D69487A931A"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CRevStr
    {
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In] [Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerReviewStr);
        /// <summary>
        /// bMarkersReviewStrings is [In][Out], so the caller reads back whatever value the
        /// component stores.
        /// </summary>
        [DispId(1610809345)]
        void ResetHighlightSettings([In] [Out] ref bool bMarkersReviewStrings);
        [DispId(1610809346)]
        void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        /// <summary>
        /// The member order here differs from _CBrowser: Shutdown comes before the two Mark
        /// methods. Since declaration order fixes the vtable slots, this order has to stay as it
        /// is.
        /// </summary>
        [DispId(1610809347)]
        void Shutdown();
        [DispId(1610809349)]
        void MarkAllInActiveTextDocument();
        [DispId(1610809350)]
        void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        /// <summary>
        /// CommandID is [In][Out], so the component can replace the caller's value.
        /// </summary>
        [DispId(1610809354)]
        void ExecuteCommand([In] [Out] ref int CommandID);
        [DispId(1610809356)]
        void ShowResults();
        [DispId(1610809357)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        /// <summary>
        /// Takes no arguments.
        /// </summary>
        [DispId(1610809358)]
        void BrowseStrings();
    }

    /// <summary>
    /// Same IID as _CRevStr. Through CoClass, new CRevStr() creates CRevStrClass, and the
    /// __CRevStr_Event base supplies its events.
    /// </summary>
    [ComImport, Guid("E50FDD09-5A8B-4010-83E9-4D69487A931A"), CoClass(typeof(CRevStrClass))]
    public interface CRevStr : _CRevStr, __CRevStr_Event { }

    /// <summary>
    /// The CLSID of the review strings component. ComSourceInterfaces names BrisaRa.__CRevStr as
    /// its only source interface.
    /// </summary>
    [ComImport, Guid("6657CD09-1C5F-40FF-81D2-157422FC6D3D"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("BrisaRa.__CRevStr\0\0")]
    public class CRevStrClass : _CRevStr, CRevStr, __CRevStr_Event
    {
        /// <summary>
        /// Every DispId on this class must repeat the one _CRevStr gives the same member, or
        /// late-bound calls reach the wrong method.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In] [Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerReviewStr);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void ResetHighlightSettings([In] [Out] ref bool bMarkersReviewStrings);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        public virtual extern void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        public virtual extern void MarkAllInActiveTextDocument();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        public virtual extern void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809354)]
        public virtual extern void ExecuteCommand([In] [Out] ref int CommandID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809356)]
        public virtual extern void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809357)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809358)]
        public virtual extern void BrowseStrings();
        /// <summary>
        /// These extern events are routed through __CRevStr_Event to __CRevStr_EventProvider.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CRevStr_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CRevStr_SelectInCodeEventHandler SelectInCode;
    }
}
