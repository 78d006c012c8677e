/*
 * Binds managed classes to two creatable COM controls. Each class carries a CLSID in its Guid, so
 * constructing it with new makes the runtime create the COM object and hand back a wrapper
 * implementing the interfaces in its base list. Every member is extern with InternalCall and has
 * no managed body, so the runtime dispatches each call into the COM object. The DispIds must agree
 * with those on the matching interfaces for calls through the class to reach the same members. The
 * tree view class also implements JalviTraTimer._ISubclass, exposing a message response setting
 * and a window procedure that pass raw 32-bit values.
 */
namespace ObneMex
{
    /// <summary>
    /// Class wrapping the ActiveX control CSolutionExplorer
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [global::System.Runtime.InteropServices.GuidAttribute("7CA166D6-AB94-428E-A2EF-441247BCCF31")]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [global::System.Runtime.InteropServices.ComSourceInterfacesAttribute(((string)("ObneMex.__CSolutionExplorer\0\0")))]
    public partial class CSolutionExplorerClass : global::ObneMex._CSolutionExplorer, global::ObneMex.CSolutionExplorer, global::ObneMex.__CSolutionExplorer_Event
    {
        /// <summary>
        /// Read-only here. Writing goes through set_SyncSelection, which has the same DispId and so
        /// targets this same property.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1745027216)]
        public virtual extern bool SyncSelection { [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; }
        
        /// <summary>
        /// SpecialName flags the method as a property accessor to the runtime, although C# sees an
        /// ordinary method. p0 is marked In and Out, so the control may write a value back into the
        /// caller's variable.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialNameAttribute()]
        [global::System.Runtime.InteropServices.DispIdAttribute(1745027216)]
        public virtual extern void set_SyncSelection([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool p0);
        
        /// <summary>
        /// Carries its own DispId, separate from the SyncSelection property, so it is a method
        /// invocation rather than a property write.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809489)]
        public virtual extern void ForceSyncSelection();
        
        /// <summary>
        /// RefreshOperation is passed by reference, so the control can write a value back into the
        /// caller's variable.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809490)]
        public virtual extern void Rebuild(ref bool RefreshOperation);
        
        /// <summary>
        /// The image list comes back only as a bare IDispatch typed as object. Using it needs a
        /// cast to a known interface or late binding.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809491)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object ImageList();
        
        /// <summary>
        /// Keeps the same parameter order and marshaling as _CSolutionExplorer.Init. The seven
        /// by-reference arguments may be replaced by the control, while the code engine is In only
        /// and by value, so the caller's reference to it is never swapped.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809492)]
        public virtual extern void Init([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::EnvDTE.DTE oDte, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::EnvDTE.AddIn oAddIn, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::CyvaTor.CAppSettings AppSettingsObject_HKCU, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::CyvaTor.CAppSettings AppSettingsObject_HKLM, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::DAO.Database oPersonalDb, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::DAO.Database oTeamDb, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::DAO.Workspace csWorkspace, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::CyvaTor.CCodeEngine oCodeEngine);
        
        /// <summary>
        /// The result is marshaled as an interface pointer and typed as EnvDTE.Window, the same
        /// type that SyncronizeWithCodeWindow takes by reference.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809493)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::EnvDTE.Window WindowObject();
        
        /// <summary>
        /// Takes no arguments and returns nothing, so any effect of the call shows only through the
        /// control's later state or its results, such as IsVisible.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809494)]
        public virtual extern void ShowWindow();
        
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809495)]
        public virtual extern void Shutdown();
        
        /// <summary>
        /// The COM boolean result is converted by the runtime to a managed bool.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809496)]
        public virtual extern bool IsVisible();
        
        /// <summary>
        /// CommandID is a 16-bit value passed by reference. Data is marked Optional and In, so
        /// callers may leave it out and the control cannot replace it.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809497)]
        public virtual extern void ExecuteCommand(ref short CommandID, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IUnknown)] [global::System.Runtime.CompilerServices.IDispatchConstantAttribute()] object Data);
        
        /// <summary>
        /// wndX is passed by reference as an interface pointer, so the control may write back a
        /// different window into the caller's variable.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809498)]
        public virtual extern void SyncronizeWithCodeWindow([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::EnvDTE.Window wndX);
        
        /// <summary>
        /// CommandName is marshaled as a BSTR and passed by reference, so a string the control
        /// writes back replaces the caller's variable. The bool result is whatever the control
        /// reports for that name.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809499)]
        public virtual extern bool HandleCommand([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string CommandName);
    }
    
    /// <summary>
    /// Class wrapping the ActiveX control CDocSolExplorer
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.GuidAttribute("311C3987-974C-454A-9965-70AAEB6A4BFA")]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [global::System.Runtime.InteropServices.ComSourceInterfacesAttribute(((string)("ObneMex.__DocSolExplorer\0\0")))]
    public partial class DocSolExplorerClass : global::ObneMex._DocSolExplorer, global::ObneMex.DocSolExplorer, global::ObneMex.__DocSolExplorer_Event, global::JalviTraTimer._ISubclass
    {
        /// <summary>
        /// Pressed is Optional with a default of true, so it can be left out and true is sent. All
        /// three arguments are marked In and Out, so values may come back changed.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809711)]
        public virtual extern void SetToolbarButtonVisibility([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref short WhichButton, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool bVisible, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] ref bool Pressed);
        
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809712)]
        public virtual extern void Resize();

        /// <summary>
        /// Expand is the only input and is marked In and Out, so its value after the call is
        /// whatever the control leaves there.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809756)]
        public virtual extern void ExpandOrCollapseAllProjects([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool Expand);

        /// <summary>
        /// Like Resize and ToggleResultPanes, it takes no arguments and maps to the same DispId
        /// used on both tree view interfaces.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809757)]
        public virtual extern void SetControlsState();

        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809758)]
        public virtual extern void ToggleResultPanes();

        /// <summary>
        /// get_MsgResponse and set_MsgResponse form the MsgResponse accessor pair of
        /// JalviTraTimer._ISubclass, marked SpecialName. Unlike the dispatch members above, they
        /// carry no DispId.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialNameAttribute()]
        public virtual extern global::JalviTraTimer.EMsgResponse get_MsgResponse();
        
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialNameAttribute()]
        public virtual extern void set_MsgResponse([global::System.Runtime.InteropServices.InAttribute()] global::JalviTraTimer.EMsgResponse MsgResponse);
        
        /// <summary>
        /// Receives a window handle, a message number, wParam and lParam as 32-bit ints in the
        /// usual window procedure order, and returns a 32-bit result. Like the MsgResponse pair, it
        /// has no DispId.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int WindowProc([global::System.Runtime.InteropServices.InAttribute()] int hwnd, [global::System.Runtime.InteropServices.InAttribute()] int iMsg, [global::System.Runtime.InteropServices.InAttribute()] int wParam, [global::System.Runtime.InteropServices.InAttribute()] int lParam);
    }
}
