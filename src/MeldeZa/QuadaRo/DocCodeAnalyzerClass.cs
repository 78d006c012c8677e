/*
 * Binds a creatable COM class that exposes the analysis view's grid, layout, highlight and
 * printing operations, together with an event source. Its methods mirror DocCodeAnalyzer___v0 one
 * for one, with the same names, parameters and DispIds, but without the vtable placeholder.
 */
namespace QuadaRo
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterfaceType.None stops the runtime from generating a class interface, so callers
    /// reach the members only through the listed interfaces. The event interface name ends in two
    /// null characters because that string form of ComSourceInterfaces separates names with nulls
    /// and uses the double null to end the list.
    /// </summary>
    [ComImport, Guid("E9F9E9E2-4223-47BD-85D7-E36C971AA9BF"), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("QuadaRo.__DocCodeAnalyzer\0\0")]
    public class DocCodeAnalyzerClass : _DocCodeAnalyzer, DocCodeAnalyzer, __DocCodeAnalyzer_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern bool GetHighlightState();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void SetHighlightState([In, Out] ref bool bState);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        public virtual extern void ChangeGroupByBoxVisible();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        public virtual extern void GroupByThisColumn([In, Out] ref short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        public virtual extern bool IsGridRecordSelected();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        public virtual extern void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        public virtual extern void SelectInCode();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern void LoadLayout([In, Out, MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [In, Out, Optional, DefaultParameterValue(true)] ref bool EmptyGrid);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        public virtual extern void PrintPreview([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Header);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        public virtual extern void RefetchGridEx();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        public virtual extern void RemoveGroup([In, Out] ref short GroupIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        public virtual extern void Resize();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        public virtual extern void SaveLayout();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        public virtual extern void Grid_GroupBy();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        public virtual extern void Grid_ShowFields();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        public virtual extern void Grid_Sort();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetGridVisibleColumns();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001e)]
        public virtual extern void DeleteAllResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001f)]
        public virtual extern void DeterminePixelPerInch();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003002e)]
        public virtual extern void SetToolbarSkin([In, Out] ref bool isVS11);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003003d)]
        public virtual extern void UpdateGridVisuals();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003003e)]
        public virtual extern void UpdateCommandbarVisuals();
    }
}
