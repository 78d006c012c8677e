/*
 * Declares a hidden dual COM interface, imported here, that works with Visual Studio automation
 * objects. Init hands it the DTE, the add-in, two settings objects, a DAO workspace and an
 * EmptyGrid flag. The other members run Find, execute commands by int id, show results, restore
 * positions, update visuals and return an EnvDTE.Window. Unlike the other two interfaces, it takes
 * no marker server engine and has no members for marking text documents.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PelveRix
{
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("3DB1565D-7F5D-4032-8842-7C163CF4667F")]
    [ComImport]
    public interface _CCommentsChecker
    {
        /// <summary>
        /// Unlike the other Init declarations, this one marks every argument In and Out, so the COM
        /// call can replace each reference and the caller reads the new value back.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [In] [Out] [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [In] [Out] [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [In] [Out] [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In] [Out] ref bool EmptyGrid);
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Shutdown();
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsVisible();
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ExecuteCommand([In] [Out] ref int CommandID);
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RestorePositions();
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowResults();
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Find();
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateVisuals();
    }
}
