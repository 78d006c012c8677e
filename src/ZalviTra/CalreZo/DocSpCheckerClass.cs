/*
 * Declares a managed wrapper for a second COM class whose members are all externs forwarded by the
 * runtime to the native object. By their signatures they read and set a highlight flag, return a
 * record count, a selection flag, an int from SelectInCode and a string of visible columns, and
 * take short column and group indexes. Each DispId matches the one in _DocSpChecker, and
 * __DocSpChecker is named as its event source.
 */
namespace CalreZo
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// This class has no TypeLibType attribute, so unlike CSpCheckerClass it is not flagged
    /// FCanCreate in its type library metadata.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("CalreZo.__DocSpChecker\0\0"), Guid("799BD4C8-9631-4365-8F40-69EDBA8B1E5E")]
    public class DocSpCheckerClass : _DocSpChecker, DocSpChecker, __DocSpChecker_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809387)]
        public virtual extern bool GetHighlightState();
        /// <summary>
        /// bState is passed by ref, so any value the native side writes into it is copied back to
        /// the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809388)]
        public virtual extern void SetHighlightState([In, Out] ref bool bState);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809389)]
        public virtual extern void ChangeGroupByBoxVisible();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809390)]
        public virtual extern void DeleteSpellResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809391)]
        public virtual extern void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809392)]
        public virtual extern void EndCorrection();
        /// <summary>
        /// ColIndex is a 16-bit short to match the COM signature. Because it is passed by ref, a
        /// caller must hold it in a short variable rather than pass an int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809393)]
        public virtual extern void GroupByThisColumn([In, Out] ref short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809394)]
        public virtual extern int GridexRecCount();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809395)]
        public virtual extern bool IsGridRecordSelected();
        /// <summary>
        /// EmptyGrid defaults to false when omitted, and being in/out it may come back changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809396)]
        public virtual extern void LoadLayout([Optional, DefaultParameterValue(false), In, Out] ref bool EmptyGrid);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809397)]
        public virtual extern void PrintPreview();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809398)]
        public virtual extern void RefetchGridEx();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809399)]
        public virtual extern void RefreshGrid();
        /// <summary>
        /// GroupIndex follows the same rule as ColIndex: it needs a short variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809400)]
        public virtual extern void RemoveGroup([In, Out] ref short GroupIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809401)]
        public virtual extern void Resize();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809402)]
        public virtual extern void SaveLayout();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809403)]
        public virtual extern int SelectInCode();
        /// <summary>
        /// DispIds jump from 1610809403 to 1610809410 here and later to 1610809429. They must stay
        /// equal to the server's values and to those in _DocSpChecker, so do not renumber them to
        /// close the gaps.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809410)]
        public virtual extern void Grid_GroupBy();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809411)]
        public virtual extern void Grid_ShowFields();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809412)]
        public virtual extern void Grid_Sort();
        /// <summary>
        /// The string comes back as a BSTR, which the marshaler copies into a managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809429)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetGridVisibleColumns();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809430)]
        public virtual extern void Show();
    }
}
