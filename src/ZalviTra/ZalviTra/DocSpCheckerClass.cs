/*
 * Declares the managed face of a COM class identified by its Guid, so code here can create it with
 * new and call its grid and result members as ordinary methods. No method has a managed body: the
 * runtime forwards each extern call to the COM object through the _DocSpChecker interface the
 * class implements, and it marshals arguments both ways. ComSourceInterfaces names __DocSpChecker
 * as the outgoing event interface, whose callbacks the __DocSpChecker_*EventHandler delegates
 * mirror. Because ClassInterfaceType.None is set, no extra class interface is generated, so every
 * callable member comes from the implemented interfaces.
 */
namespace ZalviTra
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("781CF133-6FB4-412D-AD1E-3BD1F06FA756"), ComSourceInterfaces("ZalviTra.__DocSpChecker\0\0")]
    public partial class DocSpCheckerClass : _DocSpChecker, DocSpChecker, __DocSpChecker_Event
    {
        /// <summary>
        /// InternalCall with the Runtime code type means the runtime supplies the body and routes
        /// the call to the COM object. Each DispId here must equal the one on _DocSpChecker, or
        /// late-bound callers reach a different member.
        /// </summary>
        [DispId(0x60030028), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ChangeGroupByBoxVisible();
        /// <summary>
        /// ExpandedState is passed by reference with In and Out, so any value the COM side writes
        /// replaces the caller's variable when the call returns.
        /// </summary>
        [DispId(0x60030029), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [DispId(0x6003002b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void DeleteSpellResults();
        [DispId(0x6003002c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EndCorrection();
        /// <summary>
        /// ColIndex is a 16-bit short, so an index above 32767 cannot be passed.
        /// </summary>
        [DispId(0x6003002d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void GroupByThisColumn([In, Out] ref short ColIndex);
        [DispId(0x6003002e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GridexRecCount();
        [DispId(0x6003002f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsGridRecordSelected();
        /// <summary>
        /// EmptyGrid is optional with a default of false. Because the type is ComImport, C# callers
        /// may omit both the argument and the ref keyword.
        /// </summary>
        [DispId(0x60030030), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void LoadLayout([In, Out, Optional, DefaultParameterValue(false)] ref bool EmptyGrid);
        [DispId(0x60030031), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void PrintPreview();
        [DispId(0x60030032), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RefetchGridEx();
        [DispId(0x60030033), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RefreshGrid();
        [DispId(0x60030034), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RemoveGroup([In, Out] ref short GroupIndex);
        [DispId(0x60030035), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Resize();
        [DispId(0x60030036), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SaveLayout();
        [DispId(0x60030037), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SelectInCode();
        [DispId(0x60030046), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Grid_GroupBy();
        [DispId(0x60030047), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Grid_ShowFields();
        [DispId(0x60030048), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Grid_Sort();
        /// <summary>
        /// The returned BSTR is converted into a managed string and the marshaler releases the
        /// native copy, so callers get a plain string and free nothing.
        /// </summary>
        [DispId(0x60030057), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetGridVisibleColumns();
    }
}
