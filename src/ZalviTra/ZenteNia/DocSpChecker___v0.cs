/*
 * Declares a hidden COM interface whose member order mirrors the native vtable. After a reserved
 * gap, slots run in declaration order. The same members appear with matching DispIds on
 * DocSpCheckerClass, so vtable and dispatch callers reach the same methods.
 */
namespace ZenteNia
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("B90D56B1-0B60-4257-899E-DCDD7677CC55"), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface DocSpChecker___v0
    {
        /// <summary>
        /// This SpecialName placeholder makes the runtime skip vtable slots instead of declaring
        /// methods for them, so GetHighlightState lands at its native slot. Removing it, or placing
        /// members above it, shifts every later call.
        /// </summary>
        [SpecialName]
        void _VtblGap7_469();
        [DispId(0x60010000)]
        bool GetHighlightState();
        [DispId(0x60010001)]
        void SetHighlightState(ref bool bState);
        [DispId(0x60010002)]
        void ChangeGroupByBoxVisible();
        [DispId(0x60010003)]
        void DeleteSpellResults();
        [DispId(0x60010004)]
        void GridSetGroupExpandedState(ref bool ExpandedState);
        [DispId(0x60010005)]
        void EndCorrection();
        [DispId(0x60010006)]
        void GroupByThisColumn(ref short ColIndex);
        [DispId(0x60010007)]
        int GridexRecCount();
        [DispId(0x60010008)]
        void Show();
        [DispId(0x60010009)]
        bool IsGridRecordSelected();
        [DispId(0x6001000a)]
        void LoadLayout([Optional, DefaultParameterValue(true)] ref bool EmptyGrid);
        [DispId(0x6001000b)]
        void PrintPreview();
        [DispId(0x6001000c)]
        void RefetchGridEx();
        [DispId(0x6001000d)]
        void RefreshGrid();
        [DispId(0x6001000e)]
        void RemoveGroup(ref short GroupIndex);
        [DispId(0x6001000f)]
        void Resize();
        [DispId(0x60010010)]
        void SaveLayout();
        [DispId(0x60010011)]
        int SelectInCode();
        /// <summary>
        /// Declaration order, not DispId value, fixes the vtable position, so these higher IDs
        /// occupy the last slots. Appending after UpdateCommandbarVisuals leaves earlier slots
        /// unchanged.
        /// </summary>
        [DispId(0x60010018)]
        void Grid_GroupBy();
        [DispId(0x60010019)]
        void Grid_ShowFields();
        [DispId(0x6001001a)]
        void Grid_Sort();
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x6001002b)]
        string GetGridVisibleColumns();
        [DispId(0x60010042)]
        void SetToolbarSkin(ref bool isVS11);
        [DispId(0x60010059)]
        void UpdateGridVisuals();
        [DispId(0x6001005a)]
        void UpdateCommandbarVisuals();
    }
}
