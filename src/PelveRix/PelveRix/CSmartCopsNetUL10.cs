/*
 * Declares COM interop contracts for three components that run against the Visual Studio
 * automation model. They are a reference browser interface, a comments checker class with its
 * hidden interface, and a string review class with its hidden interface. Each component's Init
 * receives the same host objects by ref: the DTE2, the add-in, two CAppSettings objects, a DAO
 * Workspace and an EmptyGrid flag. The browser and the string review also receive a marker engine.
 * The rest of each surface is argument-light commands such as ShowResults, RestorePositions,
 * ExecuteCommand, UpdateVisuals and Shutdown. The declarations themselves impose no call order,
 * and every call is forwarded to the COM object.
 */
namespace PelveRix
{
    /// <summary>
    /// DispIds in this interface must match the type library exactly; late-bound dispatch uses
    /// them, and the gaps between numbers are part of the contract, not free slots.
    /// </summary>
    [System.Runtime.InteropServices.Guid("C9271DE7-0896-4F8B-9915-301FD0D1B2B3")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ComImport()]
    public interface CBrowser___v0
    {
        /// <summary>
        /// Every argument is in/out by ref, so COM may write back to any of the caller's variables,
        /// including the shared objects; pass variables, not values you expect to stay unchanged.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809347)]
        void Init(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE80.DTE2 DTEObject,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE.AddIn AddInObject,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKCU,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKLM, 
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DAO.Workspace WorkspaceObject,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool EmptyGrid,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        	ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerFindRefs);
        /// <summary>
        /// The flag is in/out, so the callee can overwrite the caller's bool. If a field is passed
        /// here, that field itself may hold a different value after the call returns.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809348)]
        void ResetHighlightSettings([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool bMarkersFindRefs);
        /// <summary>
        /// The document is passed by ref, so the callee may replace the caller's reference.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809349)]
        void ClearMarkers(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE.TextDocument tdX);
        /// <summary>
        /// Both this method and ClearMarkers take the document by ref. A caller that marks and then
        /// clears the same document should keep using its own variable between the calls, because
        /// either call may hand back a different reference in it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        void MarkAllInTextDocument(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] 
            ref EnvDTE.TextDocument tdX);
        /// <summary>
        /// With no argument, the target document is picked on the COM side. Use
        /// MarkAllInTextDocument when a particular document must be marked. In this interface the
        /// active-document form comes after the explicit form, while CRevStr numbers them the other
        /// way round.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809351)]
        void MarkAllInActiveTextDocument();
        /// <summary>
        /// The optional class argument defaults to a null dispatch through IDispatchConstant, so a
        /// call with no argument still reaches COM as a valid VARIANT.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809352)]
        void CheckClassForDead(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant]
            ref EnvDTE.CodeClass ACodeClass);
        /// <summary>
        /// The method is not marked PreserveSig, so a failing HRESULT from the component reaches
        /// the caller as an exception rather than as a return code.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809355)]
        void Shutdown();
        /// <summary>
        /// The bool return uses the default COM marshaling as a VARIANT_BOOL, as do the ref bool
        /// arguments in this file. The runtime converts it, so callers see an ordinary true or
        /// false.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809356)]
        bool IsVisible();
        /// <summary>
        /// The command id is in/out, so the callee can change the caller's value after the call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809361)]
        void ExecuteCommand([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int CommandID);
        /// <summary>
        /// Takes and returns nothing, so whatever positions are restored come only from state the
        /// COM object keeps between calls.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809362)]
        void RestorePositions();
        /// <summary>
        /// Takes and returns nothing. Any results shown depend on what earlier calls left in the
        /// component, and the window holding them is reached through WindowObject.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809363)]
        void ShowResults();
        /// <summary>
        /// The returned tool window is marshaled as an interface pointer; it may be null if the
        /// window has not been created.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809364)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        /// <summary>
        /// Has no arguments and returns nothing, so the history it loads comes from the component's
        /// own state or from the settings objects handed to Init.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809365)]
        void LoadAllInComboHistory();
        /// <summary>
        /// Every argument is optional with a typed default, so late-bound callers may omit any of
        /// them; omitted ones arrive as -1, -1, an empty string, true, and a null dispatch for the
        /// code element.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809366)]
        void BrowseRefs(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant]
            ref EnvDTE.CodeElement ACodeElement, 
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue((short)-1)]
            ref short ASearchedScope,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(""), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            ref string AName,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue((int)-1)] 
            ref int AFindID,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(true)]
            ref bool bUnattended);
        /// <summary>
        /// These two strings are passed by value and in only, unlike most members here, which
        /// marshal every argument in and out by ref.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809367)]
        void BrowseRefsDesigner(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            string RootComponent, 
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            string SelectedControl);
        /// <summary>
        /// The getter and setter share one DispId because COM sees them as a single property; with
        /// separate get_/set_ methods callers must use the method form, not property syntax.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027074)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        EnvDTE.CodeElement get_LastCodeElement();
        /// <summary>
        /// This setter takes the element by ref in/out. Unlike a plain property set, it may leave a
        /// different reference in the caller's variable when it returns.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027074)]
        void set_LastCodeElement(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE.CodeElement p0);
        /// <summary>
        /// This shares a DispId with its setter, so both halves stay one COM property; the setter
        /// takes the value by ref.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027073)]
        short get_LastSearchedScope();
        /// <summary>
        /// The short is in/out here too. BrowseRefs takes ASearchedScope as the same short type
        /// with -1 as its default, so a value read from get_LastSearchedScope can be passed
        /// straight back as that argument.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027073)]
        void set_LastSearchedScope([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);
        /// <summary>
        /// Unlike LastCodeElement and LastSearchedScope, this one is declared as a real C#
        /// property, so callers can use plain property syntax.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        string LastName { [System.Runtime.InteropServices.DispId(1745027072)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] get; [param: System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.DispId(1745027072)] set; }
        /// <summary>
        /// Each of the three components declares UpdateVisuals with no arguments, but at different
        /// DispIds: 1610809374 here, 1610809358 in the comments checker and 1610809362 in the
        /// string review. The id therefore cannot be reused from one declaration to another.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809374)]
        void UpdateVisuals();
    }
}
namespace PelveRix
{
    /// <summary>
    /// The second string holds the COM source interface name with doubled null terminators, the
    /// list format the runtime expects for event source interfaces; the events come through the
    /// __CCommentsChecker_Event interface it implements.
    /// </summary>
    [System.Runtime.InteropServices.ComSourceInterfaces("PelveRix.__CCommentsChecker\0\0")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.Guid("DCEA0DB8-1803-4306-9FF4-DF25147A99D5")]
    [System.Runtime.InteropServices.ComImport()]
    public partial class CCommentsCheckerClass : _CCommentsChecker, CCommentsChecker, __CCommentsChecker_Event
    {
        /// <summary>
        /// This Init has no marker-server argument, unlike the other two tools; in-out bool
        /// EmptyGrid follows the same by-ref contract as the other arguments.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809344)]
        public virtual extern void Init(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE80.DTE2 DTEObject,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE.AddIn AddInObject,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKCU,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKLM, 
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DAO.Workspace WorkspaceObject, 
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool EmptyGrid);
        /// <summary>
        /// The method is extern with no body. On a ComImport class the runtime forwards the call to
        /// the COM object created from this class, and with ClassInterfaceType.None that object
        /// exposes no generated class interface.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809345)]
        public virtual extern void Shutdown();
        /// <summary>
        /// The comments checker numbers IsVisible 1610809346, while the browser uses 1610809356 and
        /// the string review 1610809348. DispIds are local to each component and must not be copied
        /// between them.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809346)]
        public virtual extern bool IsVisible();
        /// <summary>
        /// CommandID is written back into the caller's int. Pass a local copy when the original
        /// command id has to survive the call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        public virtual extern void ExecuteCommand([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int CommandID);
        /// <summary>
        /// Has no arguments, so the positions restored depend only on the checker's internal state.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809351)]
        public virtual extern void RestorePositions();
        /// <summary>
        /// Takes nothing, so the results shown are whatever the checker has accumulated, for
        /// example after a call to Find.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809352)]
        public virtual extern void ShowResults();
        /// <summary>
        /// The window comes back as an interface pointer typed as EnvDTE.Window. Callers should
        /// check it before use, because the marshaler passes a null pointer through as null.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809353)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        /// <summary>
        /// Find is the only search entry point in the comments checker and takes no arguments. Its
        /// scope is therefore decided entirely inside the component, unlike BrowseRefs in the
        /// browser, which accepts a code element, scope, name and find id.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809354)]
        public virtual extern void Find();
        /// <summary>
        /// The gap between 1610809354 and 1610809358 is kept as in the type library, so
        /// UpdateVisuals must stay at this id even though the slots in between are unused here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809358)]
        public virtual extern void UpdateVisuals();
    }
}
namespace PelveRix
{
    /// <summary>
    /// This hidden interface mirrors the DispIds of CCommentsCheckerClass one for one; a change in
    /// one must be made in the other.
    /// </summary>
    [System.Runtime.InteropServices.Guid("3CDEDF3E-640F-4000-AF86-79B906077A18")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ComImport()]
    public interface CCommentsChecker___v0
    {
        /// <summary>
        /// The parameter list, order and in/out attributes match the class Init exactly. Because
        /// the parameters are positional in COM, reordering or adding an argument in one
        /// declaration alone would send each value into the wrong slot.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809344)]
        void Init(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE80.DTE2 DTEObject,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE.AddIn AddInObject,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKCU,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKLM,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DAO.Workspace WorkspaceObject, 
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool EmptyGrid);
        /// <summary>
        /// This DispId must equal the one on CCommentsCheckerClass.Shutdown, since both
        /// declarations describe the same member.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809345)]
        void Shutdown();
        /// <summary>
        /// The bool return marshals as a VARIANT_BOOL here, just as in the class declaration.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809346)]
        bool IsVisible();
        /// <summary>
        /// Like the class member, this writes the command id back through the ref argument.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        void ExecuteCommand([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int CommandID);
        /// <summary>
        /// No arguments, so nothing has to be marshaled beyond the call itself.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809351)]
        void RestorePositions();
        /// <summary>
        /// No arguments. Its id follows RestorePositions without a gap, as in the class.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809352)]
        void ShowResults();
        /// <summary>
        /// The return is marshaled as an interface pointer, the same as on the class, so both
        /// declarations yield the same window reference.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809353)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        /// <summary>
        /// Find at 1610809354 is followed by a gap up to UpdateVisuals. Both ids must stay equal to
        /// the class declaration.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809354)]
        void Find();
        /// <summary>
        /// The DispId equals CCommentsCheckerClass.UpdateVisuals, which keeps the two declarations
        /// in step as required above.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809358)]
        void UpdateVisuals();
    }
}
namespace PelveRix
{
    /// <summary>
    /// The same event wiring applies here: the __CRevStr source interface is named in a
    /// null-terminated list, and the class exposes its events through __CRevStr_Event.
    /// </summary>
    [System.Runtime.InteropServices.ComSourceInterfaces("PelveRix.__CRevStr\0\0")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.Guid("627EAD67-57A2-4212-AECF-C7F19A7CAAAC")]
    [System.Runtime.InteropServices.ComImport()]
    public partial class CRevStrClass : _CRevStr, CRevStr, __CRevStr_Event
    {
        /// <summary>
        /// The last argument hands over the marker engine used to highlight strings; it is typed to
        /// the same engine as the reference browser but is a separate parameter.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809344)]
        public virtual extern void Init(
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE80.DTE2 DTEObject,
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE.AddIn AddInObject,
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKCU,
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKLM, 
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DAO.Workspace WorkspaceObject, 
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool EmptyGrid, 
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerReviewStr);
        /// <summary>
        /// Every member of CRevStrClass carries MethodImplOptions.InternalCall, which hands the
        /// call to the runtime's COM stub. Here the flag keeps explicit In and Out while most ref
        /// arguments in this class omit them, but a ref parameter marshals both ways by default, so
        /// the two spellings behave alike.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809345)]
        public virtual extern void ResetHighlightSettings([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool bMarkersReviewStrings);
        /// <summary>
        /// Although In and Out are not written here, the document is still passed by ref. The
        /// caller's variable may therefore be replaced, just as with the explicit in/out form in
        /// CRevStr___v0.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809346)]
        public virtual extern void ClearMarkers(
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE.TextDocument tdX);
        /// <summary>
        /// Shutdown sits at 1610809347 in this component, after ClearMarkers, whereas the browser
        /// places it much later at 1610809355.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809347)]
        public virtual extern void Shutdown();
        /// <summary>
        /// Returns a bool that the runtime converts from a VARIANT_BOOL. There are no arguments to
        /// marshal.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809348)]
        public virtual extern bool IsVisible();
        /// <summary>
        /// In this component the active-document form comes just before MarkAllInTextDocument, at
        /// 1610809349, the reverse of the browser's order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809349)]
        public virtual extern void MarkAllInActiveTextDocument();
        /// <summary>
        /// The explicit document form is passed by ref with interface marshaling. A null reference
        /// reaches COM as a null pointer, and the callee may write a new reference back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809350)]
        public virtual extern void MarkAllInTextDocument(
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] 
            ref EnvDTE.TextDocument tdX);
        /// <summary>
        /// The gap from 1610809350 to 1610809354 is part of the contract, so ExecuteCommand has to
        /// stay at this id. The command id is written back into the caller's int.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809354)]
        public virtual extern void ExecuteCommand([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int CommandID);
        /// <summary>
        /// Takes nothing, so restoring depends only on state inside the string review component.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809355)]
        public virtual extern void RestorePositions();
        /// <summary>
        /// Takes nothing. The results window can afterwards be reached through WindowObject.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809356)]
        public virtual extern void ShowResults();
        /// <summary>
        /// The window is returned as an interface pointer and arrives as null if the component
        /// hands back none.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809357)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        /// <summary>
        /// BrowseStrings is the search entry point of the string review and has no arguments,
        /// unlike the browser's BrowseRefs, which takes optional scope, name and id arguments.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809358)]
        public virtual extern void BrowseStrings();
        /// <summary>
        /// A gap from 1610809358 to 1610809362 comes before this id. It must stay as declared to
        /// match CRevStr___v0.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809362)]
        public virtual extern void UpdateVisuals();
    }
}
namespace PelveRix
{
    /// <summary>
    /// This hidden interface mirrors the DispIds of CRevStrClass one for one; keep the two
    /// declarations in step.
    /// </summary>
    [System.Runtime.InteropServices.Guid("3B5894CA-D891-40BB-8C31-2A9459368F2A")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ComImport()]
    public interface CRevStr___v0
    {
        /// <summary>
        /// This Init repeats CRevStrClass.Init with In and Out spelled out on every ref argument,
        /// including the marker engine. The marshaling is the same, because ref parameters go both
        /// ways by default.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809344)]
        void Init(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE80.DTE2 DTEObject,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE.AddIn AddInObject,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKCU,
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKLM, 
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref DAO.Workspace WorkspaceObject, 
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool EmptyGrid, 
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerReviewStr);
        /// <summary>
        /// This flag is in/out, like its class counterpart, so the caller's bool can change after
        /// the call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809345)]
        void ResetHighlightSettings([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool bMarkersReviewStrings);
        /// <summary>
        /// Here the document carries explicit In and Out, which matches the class's bare ref
        /// document in effect.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809346)]
        void ClearMarkers(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE.TextDocument tdX);
        /// <summary>
        /// The DispId must match CRevStrClass.Shutdown.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809347)]
        void Shutdown();
        /// <summary>
        /// Returns a VARIANT_BOOL converted to a bool, as on the class.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809348)]
        bool IsVisible();
        /// <summary>
        /// The active-document form comes before the explicit form in this component's numbering,
        /// as on the class.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809349)]
        void MarkAllInActiveTextDocument();
        /// <summary>
        /// The explicit document is passed by ref, so the caller's variable may be replaced on
        /// return.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        void MarkAllInTextDocument(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            ref EnvDTE.TextDocument tdX);
        /// <summary>
        /// ExecuteCommand follows the same gap as the class, and the command id is written back to
        /// the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809354)]
        void ExecuteCommand([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int CommandID);
        /// <summary>
        /// No arguments. The id must match CRevStrClass.RestorePositions.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809355)]
        void RestorePositions();
        /// <summary>
        /// No arguments. The id must match CRevStrClass.ShowResults.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809356)]
        void ShowResults();
        /// <summary>
        /// The window comes back as an interface pointer, the same marshaling as on the class.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809357)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        /// <summary>
        /// The only string search entry point and it takes no arguments. Its id matches the class.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809358)]
        void BrowseStrings();
        /// <summary>
        /// This id equals CRevStrClass.UpdateVisuals and keeps the gap after BrowseStrings.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809362)]
        void UpdateVisuals();
    }
}
