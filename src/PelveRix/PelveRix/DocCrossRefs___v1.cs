/*
 * Declares a second hidden COM interface with exactly the members of DocCrossRefs___v0, in the
 * same order and with the same DispIds; only the GUID differs. The differing order of attributes
 * inside brackets has no effect on marshaling. Because this interface is dual by default, its
 * vtable layout must stay identical to the native one. Any edit to the member list has to be
 * matched on the native side, or early-bound calls will land on the wrong slot.
 */
namespace PelveRix
{
    using System;
    using System.Drawing.Design;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("195D9A91-8D39-4DCA-A7D7-7AC6934F3329"), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface DocCrossRefs___v1
    {
        /// <summary>
        /// Reserves the leading vtable slots, which the runtime skips because of the SpecialName
        /// _VtblGap name. Removing it would shift every later method onto a slot the native object
        /// uses for something else.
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
        void GridSetGroupExpandedState([Out, In] ref bool ExpandedState);
        [DispId(0x60090005)]
        void GroupByThisColumn([In, Out] ref short ColIndex);
        [DispId(0x60090006)]
        bool IsGridRecordSelected();
        [DispId(0x60090007)]
        void GetPaneKind([MarshalAs(UnmanagedType.BStr), In, Out] ref string sGuid);
        [DispId(0x60090008)]
        void LoadLayout([MarshalAs(UnmanagedType.BStr), In, Out] ref string LayoutName, [DefaultParameterValue(true), Out, Optional, In] ref bool EmptyGrid);
        [DispId(0x60090009)]
        void PrintPreview([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title, [Out, MarshalAs(UnmanagedType.BStr), In] ref string Header);
        [DispId(0x6009000a)]
        void RefetchGridEx();
        [DispId(0x6009000b)]
        void RemoveGroup([Out, In] ref short GroupIndex);
        [DispId(0x6009000c)]
        void Resize();
        [DispId(0x6009000d)]
        void SaveLayout();
        [DispId(0x6009000e)]
        int SelectInCode([Out, MarshalAs(UnmanagedType.BStr), In] ref string SearchedWord, [Out, In] ref OutputType otX);
        [DispId(0x6009000f)]
        void Grid_GroupBy();
        [DispId(0x60090010)]
        void Grid_ShowFields();
        [DispId(0x60090011)]
        void Grid_Sort();
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60090020)]
        string GetGridVisibleColumns();
        /// <summary>
        /// Returns the history combo as an IDispatch-backed object. Unlike the methods, this member
        /// has a getter only.
        /// </summary>
        [DispId(0x68030000)]
        object HistoryCombo { [DispId(0x68030000), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(0x6009002f)]
        void SetToolbarSkin([Out, In] ref bool isVS11);
        [DispId(0x6009003f)]
        void UpdateGridVisuals();
        [DispId(0x60090040)]
        void UpdateCommandbarVisuals();
        /// <summary>
        /// Passes Enabled by ref and returns a VARIANT marshaled as object, so both the argument
        /// and the result can carry data back from the server.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(0x60090050)]
        object SetHistoryComboEnabled([In, Out] ref bool Enabled);
    }
}
