/*
 * Declares a hidden COM interface, keyed by its own GUID, whose members mirror the
 * DocCrossRefsClass methods with the same DispIds, plus a read-only HistoryCombo property. No
 * InterfaceType attribute is given, so the interface is treated as dual. Calls bind by vtable
 * position as well as by DispId, which makes the order of declarations part of the contract.
 * Reordering, inserting or removing a member would send early-bound calls to the wrong native
 * slot.
 */
namespace PelveRix
{
    using System;
    using System.Drawing.Design;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("58789E11-29BD-40CE-BF85-F0E45EE79451"), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface DocCrossRefs___v0
    {
        /// <summary>
        /// The runtime treats a SpecialName method named _VtblGap as a run of skipped vtable slots.
        /// That places GetHighlightState and the members after it at the offsets the native
        /// interface expects, so this method must stay first and must never be called.
        /// </summary>
        [SpecialName]
        void _VtblGap7_469();
        [DispId(0x60090001)]
        bool GetHighlightState();
        [DispId(0x60090002)]
        void SetHighlightState([In, Out] ref bool bState);
        [DispId(0x60090003)]
        void ChangeGroupByBoxVisible();
        [DispId(0x60090004)]
        void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [DispId(0x60090005)]
        void GroupByThisColumn([In, Out] ref short ColIndex);
        [DispId(0x60090006)]
        bool IsGridRecordSelected();
        [DispId(0x60090007)]
        void GetPaneKind([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        [DispId(0x60090008)]
        void LoadLayout([MarshalAs(UnmanagedType.BStr), In, Out] ref string LayoutName, [DefaultParameterValue(true), In, Out, Optional] ref bool EmptyGrid);
        [DispId(0x60090009)]
        void PrintPreview([In, MarshalAs(UnmanagedType.BStr), Out] ref string Title, [Out, MarshalAs(UnmanagedType.BStr), In] ref string Header);
        [DispId(0x6009000a)]
        void RefetchGridEx();
        [DispId(0x6009000b)]
        void RemoveGroup([In, Out] ref short GroupIndex);
        [DispId(0x6009000c)]
        void Resize();
        [DispId(0x6009000d)]
        void SaveLayout();
        [DispId(0x6009000e)]
        int SelectInCode([Out, In, MarshalAs(UnmanagedType.BStr)] ref string SearchedWord, [Out, In] ref OutputType otX);
        [DispId(0x6009000f)]
        void Grid_GroupBy();
        [DispId(0x60090010)]
        void Grid_ShowFields();
        [DispId(0x60090011)]
        void Grid_Sort();
        [DispId(0x60090020)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns();
        /// <summary>
        /// Read-only property whose getter returns an IDispatch pointer typed as object. Its
        /// members are reached late-bound or by casting to a known interface.
        /// </summary>
        [DispId(0x68030000)]
        object HistoryCombo { [DispId(0x68030000), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(0x6009002f)]
        void SetToolbarSkin([In, Out] ref bool isVS11);
        [DispId(0x6009003f)]
        void UpdateGridVisuals();
        [DispId(0x60090040)]
        void UpdateCommandbarVisuals();
        [DispId(0x60090050)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object SetHistoryComboEnabled([Out, In] ref bool Enabled);
    }
}
