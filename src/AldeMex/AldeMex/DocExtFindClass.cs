/*
 * Declares a managed proxy for a COM coclass so .NET code can drive it. Every method is an extern
 * marked InternalCall, so the runtime forwards each call to the COM object and no managed body
 * runs. Each DispId ties a member to the dispatch identifier the component assigns. Most
 * parameters are passed by ref with In and Out, so the COM side gets the caller's value and may
 * write a new one back into the caller's variable.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AldeMex
{
    [ComImport]
    [ComSourceInterfaces("AldeMex.__DocExtFind\0\0")]
    [Guid("2E23F778-8935-436E-929D-0E7CE4320B1F")]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class DocExtFindClass : _DocExtFind, DocExtFind, __DocExtFind_Event
    {
        /// <summary>
        /// PaneNo defaults to 1 when the caller leaves it out. The method returns void, so anything
        /// it reports comes back through the PaneNo variable after the call.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GetPaneNo([Optional, DefaultParameterValue((Int16)1), In, Out] ref short PaneNo);
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ChangeGroupByBoxVisible();
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GroupByThisColumn([In, Out] ref short ColIndex);
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsGridRecordSelected();
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetHighlightState();
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetHighlightState([In, Out] ref bool bState);
        /// <summary>
        /// LayoutName is marshalled as a BSTR in both directions. EmptyGrid defaults to true when
        /// it is omitted.
        /// </summary>
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void LoadLayout(
            [MarshalAs(UnmanagedType.BStr), In, Out] ref string LayoutName, 
            [Optional, DefaultParameterValue(true), In, Out] ref bool EmptyGrid);
        /// <summary>
        /// Title and Header are both BSTR ref parameters, so the COM side can change either string
        /// the caller passed in.
        /// </summary>
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PrintPreview(
            [MarshalAs(UnmanagedType.BStr), In, Out] ref string Title, 
            [MarshalAs(UnmanagedType.BStr), In, Out] ref string Header);
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RefetchGridEx();
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RemoveGroup([In, Out] ref short GroupIndex);
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Resize();
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveLayout();
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void OpenAll();
        /// <summary>
        /// The int result comes from the COM side. iUseWildCards is a short rather than a bool, so
        /// callers pass a numeric flag, and SearchedWord travels as a BSTR both ways.
        /// </summary>
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int SelectInCode(
            [MarshalAs(UnmanagedType.BStr), In, Out] 
            ref string SearchedWord, 
            [In, Out] ref short iUseWildCards);
        [DispId(1610809363)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Grid_GroupBy([In, Out] ref short PaneNo);
        [DispId(1610809364)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Grid_ShowFields();
        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Grid_Sort();
        /// <summary>
        /// The result arrives as a BSTR, and the marshaller turns it into a managed string.
        /// </summary>
        [DispId(1610809383)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetGridVisibleColumns();
        [DispId(1610809384)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ResizeGridOnRefresh();
        [DispId(1610809385)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FocusOnEditBox();
        /// <summary>
        /// The return is marshalled as a VARIANT and surfaced as object, so the caller has to
        /// inspect or cast it because no type is fixed here.
        /// </summary>
        [DispId(1610809403)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object SetHistoryComboEnabled([In, Out] ref bool Enabled);
        [DispId(1610809404)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetToolbarSkin([In, Out] ref bool isVS11);
        /// <summary>
        /// The DispIds jump from 1610809404 to 1610809422. These numbers come from the component,
        /// so they must stay exactly as the COM side assigns them; renumbering would route calls to
        /// other members.
        /// </summary>
        [DispId(1610809422)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void UpdateGridVisuals();
        [DispId(1610809423)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void UpdateCommandbarVisuals();
    }
}
