/*
 * Declares a COM coclass whose extern virtual methods have no managed bodies; the runtime forwards
 * each call to the native object created from the class Guid. Every DispId matches the one on the
 * same-named member of DocSpChecker___v0, so late-bound and vtable callers reach the same method.
 */
namespace ZenteNia
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComSourceInterfaces takes a null-separated list of event interface names ending in a double
    /// null. ClassInterface None stops the runtime from generating a class interface, so callers
    /// use the implemented interfaces.
    /// </summary>
    [ComImport, ComSourceInterfaces("ZenteNia.__DocSpChecker\0\0"), Guid("3FE07D6E-C63A-45ED-8903-9625984B920C"), ClassInterface(ClassInterfaceType.None)]
    public class DocSpCheckerClass : _DocSpChecker, DocSpChecker, __DocSpChecker_Event
    {
        /// <summary>
        /// The DispIds are not contiguous. Late-bound calls match the value, not the position, so
        /// each value must equal the interface's.
        /// </summary>
        [DispId(0x60010018)]
        public extern virtual void Grid_GroupBy();
        [DispId(0x60010019)]
        public extern virtual void Grid_ShowFields();
        [DispId(0x6001001a)]
        public extern virtual void Grid_Sort();
        [DispId(0x60010000)]
        public extern virtual bool GetHighlightState();
        /// <summary>
        /// The marshaler turns the returned BStr into a managed string.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x6001002b)]
        public extern virtual string GetGridVisibleColumns();
        [DispId(0x60010042)]
        public extern virtual void SetToolbarSkin(ref bool isVS11);
        [DispId(0x60010001)]
        public extern virtual void SetHighlightState(ref bool bState);
        [DispId(0x60010002)]
        public extern virtual void ChangeGroupByBoxVisible();
        [DispId(0x60010003)]
        public extern virtual void DeleteSpellResults();
        [DispId(0x60010004)]
        public extern virtual void GridSetGroupExpandedState(ref bool ExpandedState);
        [DispId(0x60010005)]
        public extern virtual void EndCorrection();
        [DispId(0x60010006)]
        public extern virtual void GroupByThisColumn(ref short ColIndex);
        [DispId(0x60010007)]
        public extern virtual int GridexRecCount();
        [DispId(0x60010008)]
        public extern virtual void Show();
        [DispId(0x60010059)]
        public extern virtual void UpdateGridVisuals();
        [DispId(0x6001005a)]
        public extern virtual void UpdateCommandbarVisuals();
        [DispId(0x60010009)]
        public extern virtual bool IsGridRecordSelected();
        /// <summary>
        /// A caller that leaves out EmptyGrid passes true, and by ref the native side can write
        /// back into the caller's variable.
        /// </summary>
        [DispId(0x6001000a)]
        public extern virtual void LoadLayout([Optional, DefaultParameterValue(true)] ref bool EmptyGrid);
        [DispId(0x6001000b)]
        public extern virtual void PrintPreview();
        [DispId(0x6001000c)]
        public extern virtual void RefetchGridEx();
        [DispId(0x6001000d)]
        public extern virtual void RefreshGrid();
        [DispId(0x6001000e)]
        public extern virtual void RemoveGroup(ref short GroupIndex);
        [DispId(0x6001000f)]
        public extern virtual void Resize();
        [DispId(0x60010010)]
        public extern virtual void SaveLayout();
        [DispId(0x60010011)]
        public extern virtual int SelectInCode();
    }
}
