/*
 * Declares the call interface of the solution explorer COM object; CSolutionExplorerClass
 * implements it and CSolutionExplorer extends it. It sets no InterfaceType, so the runtime treats
 * it as dual. Calls bind through vtable slots taken in declaration order, while DispIds serve
 * late-bound callers. Reordering, adding or removing members shifts every later slot and breaks
 * calls into the COM object.
 */
namespace RalbeVel
{
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using EnvDTE;
    
    
    [GuidAttribute("EE2E113D-2777-4748-AC89-A868ABFDFEE7")]
    [TypeLibTypeAttribute(((short)(4304)))]
    [ComImport()]
    public interface _CSolutionExplorer
    {

        /// <summary>
        /// The property is get-only in C#; writes go through set_SyncSelection below, which shares
        /// this DispId.
        /// </summary>
        [DispIdAttribute(1745027108)]
        bool SyncSelection { [MethodImplAttribute(MethodImplOptions.InternalCall)] get; }
        
        /// <summary>
        /// SpecialName and the shared DispId tie this method to the property's put slot. Callers
        /// pass the new value by ref, for example set_SyncSelection(ref flag).
        /// </summary>
        [SpecialName]
        [DispIdAttribute(1745027108)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void set_SyncSelection([In] [Out] ref bool p0);
        
        [DispIdAttribute(1610809381)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void ForceSyncSelection();
        
        [DispIdAttribute(1610809382)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void Rebuild();
        
        [DispIdAttribute(1610809383)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        object ImageList();
        
        /// <summary>
        /// Arguments are positional, so these eight must keep this order and these marshalling
        /// types to match the COM signature.
        /// </summary>
        [DispIdAttribute(1610809384)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref DTE oDTE, [MarshalAs(UnmanagedType.Interface)] ref AddIn oAddIn, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oTeamDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [MarshalAs(UnmanagedType.IDispatch)] ref object oCmdSpy);
        
        [DispIdAttribute(1610809385)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        EnvDTE.Window WindowObject();
        
        [DispIdAttribute(1610809386)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void ShowWindow();
        
        [DispIdAttribute(1610809387)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void Shutdown();
        
        [DispIdAttribute(1610809388)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        bool IsVisible();
        
        [DispIdAttribute(1610809389)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void ExecuteCommand([In] [Out] ref short CommandID);
        
        /// <summary>
        /// The command name is marshalled as a BSTR by ref, and the bool result comes from the COM
        /// side.
        /// </summary>
        [DispIdAttribute(1610809397)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        bool HandleCommand([MarshalAs(UnmanagedType.BStr)] ref string CommandName);
        
        [DispIdAttribute(1610809398)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void SyncronizeWithCodeWindow([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Window wndX);
    }
}
