/*
 * Declares the managed face of the solution explorer COM object. The runtime creates the object,
 * and every member here is an extern InternalCall stub that the runtime forwards to it, so no
 * managed body runs. ComSourceInterfaces names __CSolutionExplorer as the dispinterface whose
 * events this object raises. The members repeat _CSolutionExplorer one for one with the same
 * DispIds, and must stay in step with it.
 */
namespace RalbeVel
{ 
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using EnvDTE;
    
    
    /// <summary>
    ///A class to represent com CSolutionExplorerClass .
    ///</summary>
    [GuidAttribute("0BBBCFBC-31CC-4393-990C-7A886C566996")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [ComSourceInterfacesAttribute("RalbeVel.__CSolutionExplorer\0\0")]
    [TypeLibTypeAttribute(((short)(2)))]
    [ComImport()]
    public partial class CSolutionExplorerClass : _CSolutionExplorer, CSolutionExplorer, __CSolutionExplorer_Event
    {
        // Summary:
        //     Representation of COM property 'SyncSelection'
        [DispIdAttribute(1745027108)]
        public virtual extern   bool SyncSelection { [MethodImplAttribute(MethodImplOptions.InternalCall)] get; }

        // Summary:
        //     Representation of COM property 'SyncSelection'
        [SpecialName]
        [DispIdAttribute(1745027108)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void set_SyncSelection([In] [Out] ref bool p0);
        

        /// <summary>
        /// ForceSyncSelection and the eight methods after it take DispIds 1610809381 through
        /// 1610809389 in declaration order; each id must equal the one on the matching interface
        /// member.
        /// </summary>
        [DispIdAttribute(1610809381)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void ForceSyncSelection();
        
        [DispIdAttribute(1610809382)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void Rebuild();
        
        /// <summary>
        /// The result is an IDispatch marshalled as plain object, so callers must cast it or use
        /// late binding to reach its members.
        /// </summary>
        [DispIdAttribute(1610809383)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   object ImageList();
        
        /// <summary>
        /// Init hands the COM object eight references, all by ref: the DTE, the add-in, two
        /// CAppSettings objects, two DAO databases, a DAO workspace and an object passed as
        /// IDispatch. Because each one is by ref, the callee can replace the caller's reference.
        /// </summary>
        [DispIdAttribute(1610809384)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void Init(
            [MarshalAs(UnmanagedType.Interface)] ref DTE oDTE, 
            [MarshalAs(UnmanagedType.Interface)] ref AddIn oAddIn, 
            [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, 
            [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, 
            [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, 
            [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oTeamDb, 
            [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, 
            [MarshalAs(UnmanagedType.IDispatch)] ref object oCmdSpy);
        
        /// <summary>
        /// Returns the EnvDTE.Window marshalled as an interface pointer.
        /// </summary>
        [DispIdAttribute(1610809385)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   EnvDTE.Window WindowObject();
        
        [DispIdAttribute(1610809386)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void ShowWindow();
        
        [DispIdAttribute(1610809387)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void Shutdown();
        
        [DispIdAttribute(1610809388)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   bool IsVisible();
        
        /// <summary>
        /// The command id is an in/out short, so the COM side may write a new value back into the
        /// caller's variable.
        /// </summary>
        [DispIdAttribute(1610809389)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void ExecuteCommand([In] [Out] ref short CommandID);
        
        /// <summary>
        /// DispIds jump here from 1610809389 to 1610809397; they must equal the ids the COM object
        /// uses, not follow the earlier sequence. The name goes over as a BSTR by ref, and the bool
        /// result comes back from the COM side.
        /// </summary>
        [DispIdAttribute(1610809397)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   bool HandleCommand(
            [MarshalAs(UnmanagedType.BStr)] ref string CommandName);
        
        /// <summary>
        /// The window is passed by ref as an interface pointer.
        /// </summary>
        [DispIdAttribute(1610809398)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void SyncronizeWithCodeWindow(
            [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Window wndX);
    }
}
