/*
 * Wraps a COM object as a .NET class in which every member is an extern InternalCall stub, so the
 * runtime forwards each call to the native object and none of them runs managed code.
 * ClassInterfaceType.None means no class interface is generated, so callers reach these members
 * through the interfaces the class lists. Events come through the source interface named in
 * ComSourceInterfaces, whose string ends in two null characters as that attribute's format
 * requires. Each DispId must match the server's, because late-bound calls are routed by that
 * number and not by name.
 */
namespace PelveRix
{
    using System;
    using System.Drawing.Design;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("ECFC3C12-C424-4E57-82DC-0A6C5FB500A6"), ComSourceInterfaces("PelveRix.__DocCrossRefs\0\0"), ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public partial class DocCrossRefsClass : _DocCrossRefs, DocCrossRefs, __DocCrossRefs_Event
    {
        /// <summary>
        /// Reads the current highlight flag. SetHighlightState below writes it, taking the new
        /// value by ref, so the server may also write a value back into the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60090001)]
        public virtual extern bool GetHighlightState();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60090002)]
        public virtual extern void SetHighlightState([In, Out] ref bool bState);
        [DispId(0x60090003), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ChangeGroupByBoxVisible();
        [DispId(0x60090004), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60090005)]
        public virtual extern void GroupByThisColumn([In, Out] ref short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60090006)]
        public virtual extern bool IsGridRecordSelected();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60090007)]
        public virtual extern void GetPaneKind([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        /// <summary>
        /// EmptyGrid is optional and is passed as true when left out. Both arguments go by ref, so
        /// the server may change the caller's LayoutName.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60090008)]
        public virtual extern void LoadLayout([In, Out, MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [Optional, DefaultParameterValue(true), In, Out] ref bool EmptyGrid);
        [DispId(0x60090009), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PrintPreview([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title, [MarshalAs(UnmanagedType.BStr), In, Out] ref string Header);
        [DispId(0x6009000a), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RefetchGridEx();
        [DispId(0x6009000b), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RemoveGroup([In, Out] ref short GroupIndex);
        [DispId(0x6009000c), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Resize();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6009000d)]
        public virtual extern void SaveLayout();
        /// <summary>
        /// Returns an int from the server. SearchedWord and otX travel in both directions, so their
        /// values after the call may differ from what was passed in.
        /// </summary>
        [DispId(0x6009000e), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int SelectInCode([MarshalAs(UnmanagedType.BStr), In, Out] ref string SearchedWord, [In, Out] ref OutputType otX);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6009000f)]
        public virtual extern void Grid_GroupBy();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60090010)]
        public virtual extern void Grid_ShowFields();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60090011)]
        public virtual extern void Grid_Sort();
        /// <summary>
        /// The result comes back from the server as a BSTR and is marshaled to a .NET string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60090020)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetGridVisibleColumns();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6009002f)]
        public virtual extern void SetToolbarSkin([In, Out] ref bool isVS11);
        [DispId(0x6009003f), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void UpdateGridVisuals();
        [DispId(0x60090040), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void UpdateCommandbarVisuals();
        /// <summary>
        /// The result is marshaled from a VARIANT into object, so its runtime type depends on what
        /// the server stores in it. Check that type before casting.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60090050)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object SetHistoryComboEnabled([In, Out] ref bool Enabled);
    }
}
