/*
 * Declares a hidden dual COM interface, imported here, whose members operate in the Visual Studio
 * automation model. Init takes the same DTE, add-in, settings, DAO workspace and EmptyGrid
 * arguments as the other Init declarations, plus a marker server engine. The remaining members
 * reset highlight settings through a by-ref flag, mark or clear text documents, browse strings,
 * execute commands by int id, show results and return an EnvDTE.Window.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PelveRix
{
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("4D580A9A-D278-4728-9178-117203757728")]
    [ComImport]
    public interface _CRevStr
    {
        /// <summary>
        /// Every argument is passed by ref, but only EmptyGrid is marked In and Out; the marker
        /// server engine comes last, after EmptyGrid.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In] [Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerReviewStr);
        /// <summary>
        /// The flag is passed by ref and marked In and Out, so the COM call can read it and write a
        /// new value back to the caller.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetHighlightSettings([In] [Out] ref bool bMarkersReviewStrings);
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Shutdown();
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsVisible();
        /// <summary>
        /// This overload takes no document; MarkAllInTextDocument and ClearMarkers take one by ref,
        /// so the COM call may replace the caller's reference.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MarkAllInActiveTextDocument();
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ExecuteCommand([In] [Out] ref int CommandID);
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RestorePositions();
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowResults();
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void BrowseStrings();
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateVisuals();
    }
}
