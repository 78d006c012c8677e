/*
 * Declares the COM contract for the document XML analyzer grid. Calls go into the grid through the
 * dual interface _DocXMLAnalyzer, and notifications come back out through the dispinterfaces
 * __DocXMLAnalyzer and __CXMLAnalyzer. Most event arguments are in/out, so a handler can write
 * values back to the object raising the event. The delegate types mirror those event methods'
 * signatures.
 */
using System;
using System.Runtime.InteropServices;
using GridEX20;

namespace SolreLin
{
    /// <summary>
    /// The declaration order of these members sets the vtable slots, so reordering or inserting
    /// members breaks early-bound calls. The DispIds must match those on DocXMLAnalyzerClass.
    /// </summary>
    [ComImport]
    [Guid("03FD7C05-1A67-42D3-885D-709FADB86E91")]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface _DocXMLAnalyzer
    {
        [DispId(1610809369)]
        //Methodes
		void ChangeGroupByBoxVisible();
        
		[DispId(1610809370)]
		void GroupByThisColumn([In, Out] ref short ColIndex);
        [DispId(1610809371)]
        bool IsGridRecordSelected();

        /// <summary>
        /// Marking EmptyGrid optional with a default of false lets callers leave it out; both
        /// arguments are still in/out.
        /// </summary>
        [DispId(1610809372)]
        void LoadLayout([In, Out, MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [Optional, DefaultParameterValue(false), In, Out] ref bool EmptyGrid);

        [DispId(1610809373)]
        void PrintPreview([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Header);

        [DispId(1610809374)]
        void RefetchGridEx();

        [DispId(1610809375)]
        void RemoveGroup([In, Out] ref short GroupIndex);

        [DispId(1610809376)]
        void Resize();

        [DispId(1610809377)]
        void SaveLayout();

        [DispId(1610809378)]
        void SelectInCode([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SearchedWord);

        [DispId(1610809379)]
        void Grid_GroupBy();

        [DispId(1610809380)]
        void Grid_ShowFields();

        [DispId(1610809381)]
        void Grid_Sort();

		[DispId(1610809391)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns();

        [DispId(1610809393)]
		void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
    }

    /// <summary>
    /// ComVisible(false) keeps these delegates out of the exported type library; this one takes the
    /// same parameters in the same order as __DocXMLAnalyzer.FindMenuPopupAsked.
    /// </summary>
    [ComVisible(false)]
	public delegate void __DocXMLAnalyzer_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

	[ComVisible(false)]
	public delegate void __DocXMLAnalyzer_FindNewAskedEventHandler();

	/// <summary>
	/// The grid control arrives as an IDispatch, so the handler sees it as a late-bound object.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocXMLAnalyzer_FindSelectInCodeEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);

	[ComVisible(false)]
    public delegate void __DocXMLAnalyzer_NewXmlAnalysisEventHandler();

	[ComVisible(false)]
	public delegate void __DocXMLAnalyzer_RefreshEventHandler();
    
    /// <summary>
    /// These delegates are declared with ExpandAll first, while the source interface numbers
    /// CollapseAll 6 and ExpandAll 7; delegate order carries no DispId.
    /// </summary>
    [ComVisible(false)]
    public delegate void __DocXMLAnalyzer_ExpandAllEventHandler();

    [ComVisible(false)]
    public delegate void __DocXMLAnalyzer_CollapseAllEventHandler();

    [ComVisible(false)]
    public delegate void __DocXMLAnalyzer_ClearAllEventHandler();

    /// <summary>
    /// Matches __CXMLAnalyzer.FindMenuPopupAsked, which adds Docked and CanRefresh to the five
    /// arguments of the document variant.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CXMLAnalyzer_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

	/// <summary>
	/// This is a pure IDispatch source interface, so events are dispatched by DispId only and
	/// member order does not matter.
	/// </summary>
	[ComImport]
	[Guid("C60E0EC5-8254-4777-A6E0-4AB596564555")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CXMLAnalyzer
    {
        /// <summary>
        /// PreserveSig keeps the method signature exactly as declared instead of turning a failing
        /// result into an exception.
        /// </summary>
        [DispId(1)]
        [PreserveSig]
        void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    }
    
    [ComImport]
    [Guid("55A355FC-1A8F-4DFB-A0AF-48C761F225D8")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __DocXMLAnalyzer
    {
        /// <summary>
        /// All five arguments are passed by reference, so values a handler sets are returned to the
        /// object raising the event.
        /// </summary>
        [DispId(1)]
        [PreserveSig]
        void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

        [DispId(2)]
        [PreserveSig]
        void FindNewAsked();

        [DispId(3)]
        [PreserveSig]
        void FindSelectInCode([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);

        [DispId(4)]
        [PreserveSig]
        void NewXmlAnalysis();

        [DispId(5)]
        [PreserveSig]
        void Refresh();

        [DispId(6)]
        [PreserveSig]
        void CollapseAll();

        [DispId(7)]
        [PreserveSig]
        void ExpandAll();

        [DispId(8)]
        [PreserveSig]
        void ClearAll();
	}
}
