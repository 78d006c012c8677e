/*
 * Declares the dual COM interface through which managed code drives a grid-based pane: highlight
 * state, grouping, sorting, layouts, print preview, selecting in code and refreshing visuals.
 * Every member is implemented by the COM object, so there is no managed body to step into.
 * Parameters marked In, Out and passed by ref are marshalled both ways, so any value the COM side
 * writes back is visible to the caller once the call returns.
 */
namespace PelveRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Because the interface is dual, early-bound calls go through the vtable in declaration order,
    /// so members must not be reordered, inserted or removed unless the type library changes to
    /// match. The DispIds serve late-bound callers and need not be contiguous.
    /// </summary>
    [ComImport, Guid("90752909-AB11-423F-9497-7877EBE95079"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _DocCrossRefs
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        bool GetHighlightState();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        void SetHighlightState([In, Out] ref bool bState);
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        void ChangeGroupByBoxVisible();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        void GroupByThisColumn([In, Out] ref short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        bool IsGridRecordSelected();
        /// <summary>
        /// Nothing is returned directly; any value for sGuid comes back through the by-reference
        /// string.
        /// </summary>
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        void GetPaneKind([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        /// <summary>
        /// Callers that omit EmptyGrid get true, its declared default value.
        /// </summary>
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        void LoadLayout([In, Out, MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [In, Out, DefaultParameterValue(true), Optional] ref bool EmptyGrid);
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        void PrintPreview([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Header);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        void RefetchGridEx();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        void RemoveGroup([In, Out] ref short GroupIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        void Resize();
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall)]
        void SaveLayout();
        /// <summary>
        /// Returns an int, and both the search word and the output type are in-out, so the COM side
        /// may also change them.
        /// </summary>
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall)]
        int SelectInCode([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SearchedWord, [In, Out] ref OutputType otX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        void Grid_GroupBy();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        void Grid_ShowFields();
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall)]
        void Grid_Sort();
        [DispId(0x60030020), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns();
        [DispId(0x6003002f), MethodImpl(MethodImplOptions.InternalCall)]
        void SetToolbarSkin([In, Out] ref bool isVS11);
        [DispId(0x6003003f), MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateGridVisuals();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030040)]
        void UpdateCommandbarVisuals();
        /// <summary>
        /// The result is marshalled as a VARIANT and surfaces as object, so callers must cast it to
        /// whatever type the COM side stored.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030050)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object SetHistoryComboEnabled([In, Out] ref bool Enabled);
    }
}
