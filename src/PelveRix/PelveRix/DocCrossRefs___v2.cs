/*
 * Declares a third hidden COM interface whose member list, order and DispIds are the same as in
 * DocCrossRefs___v0 and DocCrossRefs___v1; only its GUID sets it apart. Treated as dual, it binds
 * calls both through vtable slots and through IDispatch. The slot order that follows the gap
 * placeholder therefore has to match the native interface exactly. Any change made here needs the
 * same change in the sibling interfaces and the class, or their DispIds and slots drift apart.
 */
namespace PelveRix
{
    using System;
    using System.Drawing.Design;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("D36E55EC-5603-49B5-818B-9AA57CA23081"), TypeLibType(TypeLibTypeFlags.FHidden), ComImport]
    public interface DocCrossRefs___v2
    {
        /// <summary>
        /// Placeholder for skipped vtable slots, recognised by the runtime from its SpecialName
        /// _VtblGap name. It keeps GetHighlightState on the native slot and is not callable.
        /// </summary>
        [SpecialName]
        void _VtblGap7_469();
        [DispId(0x60090001)]
        bool GetHighlightState();
        [DispId(0x60090002)]
        void SetHighlightState([Out, In] ref bool bState);
        [DispId(0x60090003)]
        void ChangeGroupByBoxVisible();
        [DispId(0x60090004)]
        void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [DispId(0x60090005)]
        void GroupByThisColumn([Out, In] ref short ColIndex);
        [DispId(0x60090006)]
        bool IsGridRecordSelected();
        [DispId(0x60090007)]
        void GetPaneKind([Out, MarshalAs(UnmanagedType.BStr), In] ref string sGuid);
        /// <summary>
        /// EmptyGrid is optional with a default of true. Both parameters are in-out, so LayoutName
        /// may be rewritten by the server.
        /// </summary>
        [DispId(0x60090008)]
        void LoadLayout([Out, In, MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [Optional, Out, DefaultParameterValue(true), In] ref bool EmptyGrid);
        [DispId(0x60090009)]
        void PrintPreview([In, MarshalAs(UnmanagedType.BStr), Out] ref string Title, [In, MarshalAs(UnmanagedType.BStr), Out] ref string Header);
        [DispId(0x6009000a)]
        void RefetchGridEx();
        [DispId(0x6009000b)]
        void RemoveGroup([In, Out] ref short GroupIndex);
        [DispId(0x6009000c)]
        void Resize();
        [DispId(0x6009000d)]
        void SaveLayout();
        [DispId(0x6009000e)]
        int SelectInCode([MarshalAs(UnmanagedType.BStr), In, Out] ref string SearchedWord, [In, Out] ref OutputType otX);
        [DispId(0x6009000f)]
        void Grid_GroupBy();
        [DispId(0x60090010)]
        void Grid_ShowFields();
        [DispId(0x60090011)]
        void Grid_Sort();
        [DispId(0x60090020)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns();
        [DispId(0x68030000)]
        object HistoryCombo { [DispId(0x68030000), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(0x6009002f)]
        void SetToolbarSkin([In, Out] ref bool isVS11);
        [DispId(0x6009003f)]
        void UpdateGridVisuals();
        [DispId(0x60090040)]
        void UpdateCommandbarVisuals();
        /// <summary>
        /// Enabled travels both ways, and the return value is a VARIANT surfaced as object whose
        /// runtime type depends on the server.
        /// </summary>
        [DispId(0x60090050)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object SetHistoryComboEnabled([Out, In] ref bool Enabled);
    }
}
