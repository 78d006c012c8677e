/*
 * Declares a dual COM interface, so each member can be called through the vtable in the order
 * written here or through IDispatch by its dispatch ID. The non-extensible flag limits late-bound
 * callers to these members. Init receives the host's DTE and add-in objects, two settings objects,
 * a DAO workspace and two marker engines as interface pointers. The other members take pane
 * numbers or text documents by reference.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AldeMex;

[ComImport]
[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
[Guid("1F4A3EEC-09F2-4FF6-B111-B6E9F8C83595")]
public interface _CExtFind
{
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809350)]
	void ExecuteCommand([In][Out] ref int CommandID, [In][Out] ref short PaneNo);

	/// <summary>
	/// Every interface argument is passed by ref, so the callee may replace any of the caller's
	/// references. EmptyGrid is the only non-interface argument and is also marshaled both ways.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809351)]
	void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In][Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerOne, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerTwo);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809352)]
	void ColorResultPaneIsChanged([In][Out][Optional][DefaultParameterValue((short)0)] ref short PaneNo);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809353)]
	void ResetHighlightSettings([In][Out] ref bool bMarkersExtFind, [In][Out] ref short iPane);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809354)]
	void RestorePositions();

	/// <summary>
	/// Leaving the pane out passes -1, whereas ColorResultPaneIsChanged defaults to 0.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809355)]
	void ShowFindDialog([In][Out][Optional][DefaultParameterValue((short)(-1))] ref short PaneNo);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809356)]
	void SearchUnattended([In][Out] ref short PaneNo, [In][Out] ref bool bSearchEntireSol);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809357)]
	void Shutdown();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809358)]
	void ShowResults([In][Out] ref short WhichOne);

	/// <summary>
	/// Returns an EnvDTE window interface pointer for the pane given, and the pane argument itself
	/// may be rewritten.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809359)]
	[return: MarshalAs(UnmanagedType.Interface)]
	EnvDTE.Window WindowObject([In][Out] ref short PaneNo);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809360)]
	bool IsVisible([In][Out] ref short WhichOne);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809361)]
	void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809368)]
	void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809369)]
	void MarkAllInActiveTextDocument();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809370)]
	void UpdateVisuals();
}
