/*
 * Declares the dual COM interface of an analyzer that receives Visual Studio automation objects,
 * DAO databases and two settings objects. Through it a caller can run commands, show results,
 * find, restore positions and get the analyzer's window.
 */
using System;
using System.Runtime.InteropServices;
using EnvDTE;

namespace SolreLin
{
    /// <summary>
    /// Because this is a dual interface, the methods must stay in this order: early-bound callers
    /// reach them by vtable position, while late-bound callers use the DispIds.
    /// </summary>
    [ComImport]
    [Guid("2F47E6AD-8039-443E-9A09-053152791AC3")]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CXMLAnalyzer
    {
        /// <summary>
        /// Every argument is passed by reference, and each object is marshalled as a COM interface
        /// pointer; EmptyGrid may come back changed.
        /// </summary>
        [DispId(1610809344)]
        void Init(
            [MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject,
            [MarshalAs(UnmanagedType.Interface)] ref AddIn AddInObject,
            [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU,
            [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM,
            [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, 
            [MarshalAs(UnmanagedType.Interface)] ref DAO.Database TeamDB, 
            [MarshalAs(UnmanagedType.Interface)] ref DAO.Database PersonalDB, 
            [In, Out] ref bool EmptyGrid);

        [DispId(1610809345)]
        void Shutdown();

        [DispId(1610809346)]
        bool IsVisible();

        [DispId(1610809349)]
        void ExecuteCommand([In, Out] ref int CommandID);
        
        [DispId(1610809350)]
        void RestorePositions();
        
        [DispId(1610809351)]
        void ShowResults();

        /// <summary>
        /// The EnvDTE Window is returned as an interface pointer and reaches managed code through a
        /// runtime callable wrapper.
        /// </summary>
        [DispId(1610809352)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Window WindowObject();

        [DispId(1610809353)]
        void Find();
    }
}
