/*
 * Declares a COM interface that managed code uses to call a native object for grid grouping,
 * sorting, layout, printing, refresh and toolbar or visual updates. No InterfaceType attribute is
 * given, so the runtime treats it as dual and makes early-bound calls through the vtable. The
 * placeholder and the declaration order decide which native slot each method reaches, and the
 * DispIds give each member its dispatch identity. Each method body is provided by the runtime's
 * COM interop layer, not by managed code.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace EvriVel
{
	[Guid("DFFD22B7-3B08-4791-B932-8A193AA0F734")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface DocDesignerAnalyzer___v1
	{
		/// <summary>
		/// This SpecialName placeholder reserves the run of vtable slots given in its name, so
		/// ChangeGroupByBoxVisible and every later method land on the slots the native object
		/// expects. Removing it or adding a method above it would shift every call onto the wrong
		/// native entry.
		/// </summary>
		[SpecialName]
		void _VtblGap7_469();

		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void ChangeGroupByBoxVisible();

		/// <summary>
		/// The column index is a 16-bit short, so only values from -32768 to 32767 can be passed,
		/// and the native side may write a new value back through the ref.
		/// </summary>
		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void GroupByThisColumn([In][Out] ref short ColIndex);

		/// <summary>
		/// In a COM interface the bool return is marshaled as a VARIANT_BOOL and converted back to
		/// a managed true or false.
		/// </summary>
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
		/// Both arguments go in and come back by reference, so the native call can overwrite the
		/// caller's variables. C# callers of a COM interface may omit EmptyGrid, and true is then
		/// passed.
		/// </summary>
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void LoadLayout([In][Out][MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [In][Out][Optional][DefaultParameterValue(true)] ref bool EmptyGrid);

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
		/// The native side returns a BSTR, which the marshaler converts into a managed string and
		/// releases.
		/// </summary>
		[DispId(1610809370)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetGridVisibleColumns();

		[DispId(1610809371)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void DeleteAllResults();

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
