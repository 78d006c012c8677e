/*
 * Declares the dual COM interface behind DocSpCheckerClass, listing the grid and highlight members
 * the native object exposes. Each member carries the DispId that the class repeats. Callers can
 * bind either through the vtable or through IDispatch.
 */
namespace CalreZo
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The same flags as on _CSpChecker apply. The declared order fixes the vtable slots, so
    /// members must stay in the server's order even where the DispIds skip numbers.
    /// </summary>
    [ComImport, Guid("954DB289-E029-44E1-BC69-513BBB756511"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _DocSpChecker
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809387)]
        bool GetHighlightState();
        /// <summary>
        /// bState is in/out, so the native side can write a value back into the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809388)]
        void SetHighlightState([In, Out] ref bool bState);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809389)]
        void ChangeGroupByBoxVisible();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809390)]
        void DeleteSpellResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809391)]
        void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809392)]
        void EndCorrection();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809393)]
        void GroupByThisColumn([In, Out] ref short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809394)]
        int GridexRecCount();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809395)]
        bool IsGridRecordSelected();
        /// <summary>
        /// EmptyGrid is optional and defaults to false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809396)]
        void LoadLayout([Optional, DefaultParameterValue(false), In, Out] ref bool EmptyGrid);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809397)]
        void PrintPreview();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809398)]
        void RefetchGridEx();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809399)]
        void RefreshGrid();
        /// <summary>
        /// GroupIndex is a short passed by ref, so a caller must hold it in a short variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809400)]
        void RemoveGroup([In, Out] ref short GroupIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809401)]
        void Resize();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809402)]
        void SaveLayout();
        /// <summary>
        /// SelectInCode here is a method returning an int. It shares only its name with the
        /// SelectInCode event of __CSpChecker, which has a different DispId and carries a line
        /// number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809403)]
        int SelectInCode();
        /// <summary>
        /// The DispIds skip from 1610809403 to 1610809410, and again before GetGridVisibleColumns.
        /// Keep them as declared, since IDispatch callers look members up by these numbers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809410)]
        void Grid_GroupBy();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809411)]
        void Grid_ShowFields();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809412)]
        void Grid_Sort();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809429)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809430)]
        void Show();
    }
}
