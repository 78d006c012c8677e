/*
 * Declares the dual COM interface that DocSpCheckerClass implements. Its DispId values fix the
 * late-bound dispatch IDs, and its declaration order fixes the vtable slot each early-bound call
 * lands on. The members cover grid grouping, layout saving and loading, record count and
 * selection, print preview, refetch and refresh, ending a correction and deleting results. All of
 * their behavior lives in the COM object.
 */
namespace ZalviTra
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [Guid("8272702C-3BA4-416C-A832-34B447870112"), ComImport, TypeLibType((short) 0x10d0)]
    public interface _DocSpChecker
    {
        /// <summary>
        /// A SpecialName method with this name reserves a run of vtable slots without exposing a
        /// callable member. This places ChangeGroupByBoxVisible and every later method at the slot
        /// offsets the COM object uses, so removing the gap would shift each of them onto the wrong
        /// native method.
        /// </summary>
        [SpecialName]
        void _VtblGap7_488();
        /// <summary>
        /// Members are listed in slot order. Reordering, inserting or deleting one moves every
        /// later slot and sends early-bound calls to the wrong native method, even though the
        /// DispIds still match.
        /// </summary>
        [DispId(0x60030028), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ChangeGroupByBoxVisible();
        [DispId(0x60030029), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [DispId(0x6003002b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DeleteSpellResults();
        [DispId(0x6003002c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void EndCorrection();
        /// <summary>
        /// ColIndex, and GroupIndex below, are 16-bit shorts passed by reference, so the COM side
        /// can write a changed index back to the caller.
        /// </summary>
        [DispId(0x6003002d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GroupByThisColumn([In, Out] ref short ColIndex);
        /// <summary>
        /// The count comes back as a 32-bit int read directly from the vtable call's result.
        /// </summary>
        [DispId(0x6003002e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GridexRecCount();
        [DispId(0x6003002f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsGridRecordSelected();
        /// <summary>
        /// EmptyGrid is optional and defaults to false, so callers may call LoadLayout with no
        /// argument.
        /// </summary>
        [DispId(0x60030030), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void LoadLayout([In, Out, Optional, DefaultParameterValue(false)] ref bool EmptyGrid);
        [DispId(0x60030031), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void PrintPreview();
        [DispId(0x60030032), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RefetchGridEx();
        [DispId(0x60030033), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RefreshGrid();
        [DispId(0x60030034), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RemoveGroup([In, Out] ref short GroupIndex);
        [DispId(0x60030035), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Resize();
        [DispId(0x60030036), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SaveLayout();
        [DispId(0x60030037), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SelectInCode();
        [DispId(0x60030046), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Grid_GroupBy();
        [DispId(0x60030047), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Grid_ShowFields();
        [DispId(0x60030048), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Grid_Sort();
        /// <summary>
        /// The BSTR result is marshaled into a managed string and its native copy is freed by the
        /// marshaler.
        /// </summary>
        [DispId(0x60030057), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns();
    }
}
