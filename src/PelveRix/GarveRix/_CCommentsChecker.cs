/*
 * Declares a COM interface that managed code calls on a component implemented outside .NET, so no
 * member here has a C# body. Init passes in the host's DTE and add-in objects, two settings
 * objects and a DAO workspace, together with an EmptyGrid flag. The other members take no data or
 * only a command number, and they return at most a flag, a window or nothing.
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
	/// ComImport marks the type as defined by the COM server, so the GUID must equal that server's
	/// interface identifier. FDual lets callers bind through the vtable or late-bind through
	/// IDispatch.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("1D93F358-99E6-429B-997A-E993EED4D4B7")]
	[ComImport]
	public interface _CCommentsChecker
	{
		/// <summary>
		/// InternalCall with MethodCodeType.Runtime hands the body to the runtime's COM interop
		/// layer. Each DispId is the dispatch identifier late-bound callers use and must match the
		/// type library.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809344)]
		void Init([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [In][Out][MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [In][Out][MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [In][Out][MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In][Out] ref bool EmptyGrid);

		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Shutdown();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809346)]
		bool IsVisible();

		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void ExecuteCommand([In][Out] ref int CommandID);

		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void RestorePositions();

		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void ShowResults();

		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		EnvDTE.Window WindowObject();

		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Find();
	}
}
