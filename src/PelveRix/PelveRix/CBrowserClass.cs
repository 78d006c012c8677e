/*
 * Exposes a COM component to managed code as a creatable class. Constructing CBrowserClass asks
 * COM to create the object registered under the Guid. Every extern member has no managed body, so
 * the runtime forwards each call to that object's interface. Arguments cross the boundary as COM
 * interface pointers or BSTR strings, as their MarshalAs attributes specify. Implementing the
 * event interface lets managed handlers attach to events raised through the source interface named
 * in ComSourceInterfaces.
 */
namespace PelveRix
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;


    [ComImport, Guid("088F305A-82BE-4DE2-B49D-D4F3F8805732"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("PelveRix.__CBrowser\0\0")]
    public partial class CBrowserClass : _CBrowser, CBrowser, __CBrowser_Event
    {
        /// <summary>
        /// Every argument is passed by ref, so the component may replace any object it is handed.
        /// EmptyGrid is marked In and Out, so the caller reads back whatever value the component
        /// leaves in it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030003)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In, Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerFindRefs);
        /// <summary>
        /// The flag is In and Out, so the call can change the caller's variable as well as read it.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ResetHighlightSettings([In, Out] ref bool bMarkersFindRefs);
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030006)]
        public virtual extern void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030007)]
        public virtual extern void MarkAllInActiveTextDocument();
        /// <summary>
        /// ACodeClass may be omitted, in which case the IDispatchConstant attribute supplies a
        /// dispatch default in its place.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030008)]
        public virtual extern void CheckClassForDead([Optional, In, Out, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.CodeClass ACodeClass);
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Shutdown();
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsVisible();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030011)]
        public virtual extern void ExecuteCommand([In, Out] ref int CommandID);
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RestorePositions();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030013)]
        public virtual extern void ShowResults();
        /// <summary>
        /// The window comes back as a COM interface pointer, which the runtime wraps for managed
        /// use.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030014)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void LoadAllInComboHistory();
        /// <summary>
        /// Every argument is optional. Left out, they default to an IDispatch constant for
        /// ACodeElement, -1 for ASearchedScope and AFindID, an empty string for AName, and true for
        /// bUnattended. A call of BrowseRefs() with no arguments therefore sends exactly those
        /// values, and each ref argument may come back changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030016)]
        public virtual extern void BrowseRefs([Optional, In, Out, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.CodeElement ACodeElement, [Optional, In, Out, DefaultParameterValue((short) (-1))] ref short ASearchedScope, [Optional, In, Out, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string AName, [Optional, In, Out, DefaultParameterValue(-1)] ref int AFindID, [Optional, In, Out, DefaultParameterValue(true)] ref bool bUnattended);
        /// <summary>
        /// Both names go in as BSTR strings marked In only, so nothing is copied back to the
        /// caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030017)]
        public virtual extern void BrowseRefsDesigner([In, MarshalAs(UnmanagedType.BStr)] string RootComponent, [In, MarshalAs(UnmanagedType.BStr)] string SelectedControl);
        /// <summary>
        /// The getter and setter share one DispId, and COM tells a read from a write by the kind of
        /// invoke rather than by a separate id.
        /// </summary>
        [DispId(0x68030002)]
        public virtual extern EnvDTE.CodeElement LastCodeElement { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030002)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030002)] [param: MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// Uses the same shared-DispId pairing as LastCodeElement and holds a short, the same type
        /// as the ASearchedScope argument of BrowseRefs.
        /// </summary>
        [DispId(0x68030001)]
        public virtual extern short LastSearchedScope { [DispId(0x68030001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030001)] set; }

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003001e)]
        public virtual extern void UpdateVisuals();
    }
}
