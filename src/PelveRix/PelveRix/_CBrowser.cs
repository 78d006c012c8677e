/*
 * Declares a COM interface that is imported, not implemented, here; its members work on Visual
 * Studio automation objects such as DTE2, AddIn, TextDocument, CodeElement and Window. Init
 * receives the DTE, the add-in, two settings objects, a DAO workspace, an EmptyGrid flag and a
 * marker server engine. The other members mark or clear text documents, check a class, run
 * commands by int id, show results, return an EnvDTE.Window and hold the last element and scope.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PelveRix
{
    /// <summary>
    /// FDual and FDispatchable let callers use the interface through its vtable or through
    /// IDispatch by DispId; FNonExtensible limits the IDispatch side at run time to the members
    /// declared here.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("32C0CDAF-CA80-4B07-809B-C68F66145491")]
    [ComImport]
    public interface _CBrowser
    {
        /// <summary>
        /// Every object argument is passed by ref, so the COM call can replace the reference the
        /// caller holds; EmptyGrid is marked In and Out, so its value goes in and comes back.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In] [Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerFindRefs);
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetHighlightSettings([In] [Out] ref bool bMarkersFindRefs);
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MarkAllInActiveTextDocument();
        /// <summary>
        /// ACodeClass is optional and marked IDispatchConstant, so a caller that leaves it out
        /// passes a DispatchWrapper that wraps null instead of a real CodeClass.
        /// </summary>
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CheckClassForDead([In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.CodeClass ACodeClass);
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Shutdown();
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsVisible();
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ExecuteCommand([In] [Out] ref int CommandID);
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RestorePositions();
        [DispId(1610809363)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowResults();
        [DispId(1610809364)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LoadAllInComboHistory();
        /// <summary>
        /// All five parameters are optional and passed by ref. When left out, the scope defaults to
        /// -1, the name to empty, the find value to -1 and bUnattended to true; the element gets an
        /// IDispatchConstant default, as in CheckClassForDead.
        /// </summary>
        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void BrowseRefs([In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.CodeElement ACodeElement, [In] [Out] [Optional] [DefaultParameterValue((short)-1)] ref short ASearchedScope, [In] [Out] [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] ref string AName, [In] [Out] [Optional] [DefaultParameterValue(-1)] ref int AFindID, [In] [Out] [Optional] [DefaultParameterValue(true)] ref bool bUnattended);
        [DispId(1610809367)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void BrowseRefsDesigner([In] [MarshalAs(UnmanagedType.BStr)] string RootComponent, [In] [MarshalAs(UnmanagedType.BStr)] string SelectedControl);
        /// <summary>
        /// LastCodeElement and LastSearchedScope are COM properties whose getter and setter share
        /// one DispId; LastSearchedScope is a short, the same type that BrowseRefs takes as
        /// ASearchedScope.
        /// </summary>
        [DispId(1745027074)]
        EnvDTE.CodeElement LastCodeElement { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027074)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027074)] [param: MarshalAs(UnmanagedType.Interface)] set; }
        [DispId(1745027073)]
        short LastSearchedScope { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027073)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027073)] set; }
        [DispId(1610809374)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateVisuals();
    }
}
