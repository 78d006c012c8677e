/*
 * Declares a COM interface with the same attributes, member names and dispatch identifiers as
 * _CCommentsChecker, but a different GUID, so a caller binds to it separately. Only its last
 * member differs: BrowseStrings sits where Find does at the same DispId. Init again receives the
 * host objects, two settings objects, a DAO workspace and an EmptyGrid flag.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;
using System.Runtime.Versioning;

namespace GarveRix
{
	/// <summary>
	/// The GUID identifies this interface to COM and must match the server's registration.
	/// ComImport keeps the runtime from expecting a managed implementation.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("5341F299-A8D3-44B4-AF5D-ABCE620E5536")]
	[ComImport]
	public interface _CRevStr
	{
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In][Out] ref bool EmptyGrid);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809345)]
		void Shutdown();

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		bool IsVisible();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809349)]
		void ExecuteCommand([In][Out] ref int CommandID);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809350)]
		void RestorePositions();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809351)]
		void ShowResults();

		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		EnvDTE.Window WindowObject();

		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void BrowseStrings();
	}
}
