using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace EvriVel
{
	/// <summary>
	/// Declares the same members, in the same order and with the same DispIds, as
	/// DocDesignerAnalyzer___v1, but under a different GUID and with no placeholder for reserved
	/// slots. As a dual interface, its first method follows directly after the seven IUnknown and
	/// IDispatch slots. For that reason, a pointer obtained for one of the two interfaces cannot be
	/// used through the other without calls reaching different native entries. Late-bound callers
	/// still reach the same members because the DispIds are identical.
	/// </summary>
	[ComImport]
	[Guid("1337D24F-EBC5-4C7C-AD0E-B58B93EE57F3")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
	public interface _DocDesignerAnalyzer
	{
		/// <summary>
		/// This is the first custom vtable slot, so reordering members below it changes which
		/// native method each early-bound call invokes.
		/// </summary>
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void ChangeGroupByBoxVisible();

		/// <summary>
		/// The ColIndex value is passed by reference as a 16-bit integer, so a caller's variable
		/// can be changed by the native call on return.
		/// </summary>
		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void GroupByThisColumn([In][Out] ref short ColIndex);

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		bool IsGridRecordSelected();

		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void GridSetGroupExpandedState([In][Out] ref bool ExpandedState);

		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void SelectInCode();

		/// <summary>
		/// The optional EmptyGrid flag defaults to true when omitted, and the native code may
		/// rewrite both the layout name and the flag.
		/// </summary>
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void LoadLayout([In][Out][MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [In][Out][Optional][DefaultParameterValue(true)] ref bool EmptyGrid);

		/// <summary>
		/// Title and Header are marshaled as BSTRs in both directions, and a null managed string
		/// travels as a null BSTR.
		/// </summary>
		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void PrintPreview([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Title, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string Header);

		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void RefetchGridEx();

		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void RemoveGroup([In][Out] ref short GroupIndex);

		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Resize();

		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void SaveLayout();

		[DispId(1610809355)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Grid_GroupBy();

		[DispId(1610809356)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Grid_ShowFields();

		[DispId(1610809357)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Grid_Sort();

		/// <summary>
		/// The returned BSTR is copied into a managed string, and its native allocation is freed by
		/// the marshaler.
		/// </summary>
		[DispId(1610809370)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetGridVisibleColumns();

		[DispId(1610809371)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void DeleteAllResults();

		/// <summary>
		/// The flag is passed by reference as a VARIANT_BOOL, so the native code's value replaces
		/// the caller's after the call.
		/// </summary>
		[DispId(1610809384)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void SetToolbarSkin([In][Out] ref bool isVS11);

		[DispId(1610809397)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void UpdateGridVisuals();

		[DispId(1610809398)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void UpdateCommandbarVisuals();
	}
}
