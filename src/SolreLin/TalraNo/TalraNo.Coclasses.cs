/*
 * Declares managed bindings for two COM components, an XML analyzer and a document XML analyzer,
 * so managed code can create them and call their native implementations. Each component has hidden
 * interfaces and a class whose extern members the runtime forwards to the COM object through its
 * callable wrapper. Each class member repeats an interface member with the same DispId, which
 * late-bound callers use to find the method. Most arguments are ref, so they are marshaled both
 * ways and the component can write new values back into the caller's variables.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.Versioning;
using System.Security;
using System.Security.Permissions;

namespace TalraNo
{
	/// <summary>
	/// Casting the wrapper to this interface issues a QueryInterface for its Guid, so the Guid must
	/// match what the component exposes. Members bind by vtable slot in declaration order, so
	/// reordering them would send calls to the wrong methods.
	/// </summary>
	[ComImport]
	[Guid("FAD578DB-E699-4422-AF3A-4CFC1F9EE3C9")]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface CXmlAnalyzer___v0
	{
		/// <summary>
		/// Receives the EnvDTE root and add-in, two CAppSettings objects, a DAO workspace, two DAO
		/// databases and EmptyGrid. Every argument is ref, so the component may replace any of
		/// them, and the caller sees the new values after return.
		/// </summary>
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Init([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [In][Out][MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [In][Out][MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [In][Out][MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In][Out][MarshalAs(UnmanagedType.Interface)] ref DAO.Database TeamDB, [In][Out][MarshalAs(UnmanagedType.Interface)] ref DAO.Database PersonalDB, [In][Out] ref bool EmptyGrid);

		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Shutdown();

		/// <summary>
		/// The bool return is marshaled as a COM VARIANT_BOOL by default, not as a one-byte value.
		/// </summary>
		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool IsVisible();

		/// <summary>
		/// DispIds jump from ...346 to ...350 here, so they are not a running count. Keep each
		/// DispId paired with its own method.
		/// </summary>
		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ExecuteCommand([In][Out] ref int CommandID);

		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RestorePositions();

		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ShowResults();

		/// <summary>
		/// Returns a COM interface pointer that the runtime wraps as an EnvDTE.Window.
		/// </summary>
		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		EnvDTE.Window WindowObject();

		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Find();

		/// <summary>
		/// Another gap in DispIds, from ...354 to ...358, which must match the component's dispatch
		/// table.
		/// </summary>
		[DispId(1610809358)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void UpdateVisuals();
	}

	[ComImport]
	[Guid("51CFB3BA-BE91-46D4-901D-8C03C9F54505")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComSourceInterfaces("TalraNo.__CXmlAnalyzer\0\0")]
	[ClassInterface(ClassInterfaceType.None)]
	public partial class CXmlAnalyzerClass : _CXmlAnalyzer, CXmlAnalyzer, __CXmlAnalyzer_Event
	{
		/// <summary>
		/// The class has no managed bodies. Each extern virtual member is routed by the runtime to
		/// the COM object behind the wrapper, using the DispId it shares with the matching
		/// interface member.
		/// </summary>
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database TeamDB, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database PersonalDB, [In][Out] ref bool EmptyGrid);

		/// <summary>
		/// Shares DispId ...345 with the interface's Shutdown, so late-bound and early-bound calls
		/// reach the same method.
		/// </summary>
		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Shutdown();

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern bool IsVisible();

		/// <summary>
		/// CommandID is passed by reference, so after the call it holds whatever value the
		/// component wrote back.
		/// </summary>
		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ExecuteCommand([In][Out] ref int CommandID);

		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void RestorePositions();

		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ShowResults();

		/// <summary>
		/// The returned Window is a runtime wrapper around the component's interface pointer.
		/// </summary>
		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern EnvDTE.Window WindowObject();

		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Find();

		/// <summary>
		/// Shares DispId ...358 with UpdateVisuals on the interface.
		/// </summary>
		[DispId(1610809358)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void UpdateVisuals();
	}

	/// <summary>
	/// Hidden interface for the document analyzer. Its Guid and slot order must match the
	/// component's layout.
	/// </summary>
	[ComImport]
	[Guid("7143B23E-4B2E-41FB-B2FD-41E6397A8D4A")]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface DocXMLAnalyzer___v0
	{
		/// <summary>
		/// The runtime treats a SpecialName method with this name pattern as a placeholder that
		/// reserves vtable slots, the trailing number giving the count. Without it, every member
		/// after it would bind to a slot too early.
		/// </summary>
		[SpecialName]
		void _VtblGap7_469();

		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ChangeGroupByBoxVisible();

		/// <summary>
		/// ColIndex is a 16-bit integer passed by reference, so the component can change it in
		/// place.
		/// </summary>
		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void GroupByThisColumn([In][Out] ref short ColIndex);

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool IsGridRecordSelected();

		/// <summary>
		/// LoadLayout takes the layout name as a BSTR. EmptyGrid is marked optional with a default
		/// of true, so callers that omit it pass true.
		/// </summary>
		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void LoadLayout([In][Out][MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [Optional][DefaultParameterValue(true)][In][Out] ref bool EmptyGrid);

		/// <summary>
		/// Title and Header are BSTRs passed by reference, so either may come back changed.
		/// </summary>
		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void PrintPreview([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Title, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string Header);

		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RefetchGridEx();

		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RemoveGroup([In][Out] ref short GroupIndex);

		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Resize();

		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SaveLayout();

		/// <summary>
		/// Returns an int and may rewrite SearchedWord, since it is marshaled both ways.
		/// </summary>
		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int SelectInCode([In][Out][MarshalAs(UnmanagedType.BStr)] ref string SearchedWord);

		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Grid_GroupBy();

		[DispId(1610809355)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Grid_ShowFields();

		[DispId(1610809356)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Grid_Sort();

		/// <summary>
		/// DispIds jump from ...356 to ...366 here, so the gaps must be kept as they are.
		/// </summary>
		[DispId(1610809366)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void GridSetGroupExpandedState([In][Out] ref bool ExpandedState);

		/// <summary>
		/// The BSTR result is copied into a managed string, and the runtime frees the native
		/// buffer.
		/// </summary>
		[DispId(1610809370)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetGridVisibleColumns();

		/// <summary>
		/// isVS11 is a by-reference bool marshaled as VARIANT_BOOL.
		/// </summary>
		[DispId(1610809384)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetToolbarSkin([In][Out] ref bool isVS11);

		[DispId(1610809398)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void UpdateGridVisuals();

		[DispId(1610809399)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void UpdateCommandbarVisuals();
	}

	/// <summary>
	/// Same members, DispIds and slot gap as DocXMLAnalyzer___v0, but under a different Guid. A
	/// cast to either interface finds the same layout under its own identity.
	/// </summary>
	[ComImport]
	[Guid("410B373B-79F8-4535-84EF-55609A260E44")]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface DocXMLAnalyzer___v1
	{
		/// <summary>
		/// Reserves the same leading vtable slots as in the first interface, so the members below
		/// line up with it.
		/// </summary>
		[SpecialName]
		void _VtblGap7_469();

		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ChangeGroupByBoxVisible();

		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void GroupByThisColumn([In][Out] ref short ColIndex);

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool IsGridRecordSelected();

		/// <summary>
		/// EmptyGrid defaults to true here as well, matching the other interface and the class.
		/// </summary>
		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void LoadLayout([In][Out][MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [Optional][DefaultParameterValue(true)][In][Out] ref bool EmptyGrid);

		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void PrintPreview([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Title, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string Header);

		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RefetchGridEx();

		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RemoveGroup([In][Out] ref short GroupIndex);

		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Resize();

		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SaveLayout();

		/// <summary>
		/// Same as in the first interface: an int result, with SearchedWord able to change on
		/// return.
		/// </summary>
		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int SelectInCode([In][Out][MarshalAs(UnmanagedType.BStr)] ref string SearchedWord);

		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Grid_GroupBy();

		[DispId(1610809355)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Grid_ShowFields();

		[DispId(1610809356)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Grid_Sort();

		[DispId(1610809366)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void GridSetGroupExpandedState([In][Out] ref bool ExpandedState);

		[DispId(1610809370)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetGridVisibleColumns();

		[DispId(1610809384)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetToolbarSkin([In][Out] ref bool isVS11);

		[DispId(1610809398)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void UpdateGridVisuals();

		[DispId(1610809399)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void UpdateCommandbarVisuals();
	}

	[ComImport]
	[Guid("2A47EA03-636F-44B5-B614-2F1621DD83BB")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("TalraNo.__DocXMLAnalyzer\0\0")]
	public partial class DocXMLAnalyzerClass : _DocXMLAnalyzer, DocXMLAnalyzer, __DocXMLAnalyzer_Event
	{
		/// <summary>
		/// The class exposes no Init or Shutdown. Its first member shares DispId ...344 with
		/// ChangeGroupByBoxVisible on both hidden interfaces.
		/// </summary>
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ChangeGroupByBoxVisible();

		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void GroupByThisColumn([In][Out] ref short ColIndex);

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern bool IsGridRecordSelected();

		/// <summary>
		/// Keeps the optional EmptyGrid default of true, so calls through the class and through the
		/// interfaces behave the same when it is omitted.
		/// </summary>
		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void LoadLayout([In][Out][MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [Optional][DefaultParameterValue(true)][In][Out] ref bool EmptyGrid);

		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void PrintPreview([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Title, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string Header);

		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void RefetchGridEx();

		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void RemoveGroup([In][Out] ref short GroupIndex);

		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Resize();

		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SaveLayout();

		/// <summary>
		/// Extern forward of SelectInCode. Its int result and the rewritten SearchedWord both come
		/// from the component.
		/// </summary>
		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int SelectInCode([In][Out][MarshalAs(UnmanagedType.BStr)] ref string SearchedWord);

		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Grid_GroupBy();

		[DispId(1610809355)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Grid_ShowFields();

		[DispId(1610809356)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Grid_Sort();

		[DispId(1610809366)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void GridSetGroupExpandedState([In][Out] ref bool ExpandedState);

		/// <summary>
		/// The BSTR result is marshaled into a new managed string on each call.
		/// </summary>
		[DispId(1610809370)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetGridVisibleColumns();

		[DispId(1610809384)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetToolbarSkin([In][Out] ref bool isVS11);

		[DispId(1610809398)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void UpdateGridVisuals();

		/// <summary>
		/// DispId ...399 directly follows UpdateGridVisuals' ...398 and closes the component's
		/// dispatch table as declared.
		/// </summary>
		[DispId(1610809399)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void UpdateCommandbarVisuals();
	}
}
