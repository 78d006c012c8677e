/*
 * Wraps a COM object that drives a GridEX grid of analysis results, covering grouping, layouts,
 * printing, refetching, sorting and selecting in code. Creating the class activates the COM object
 * registered under its Guid. The runtime forwards each extern member to that object through
 * _DocXMLAnalyzer, matched by DispId. Events come back through the __DocXMLAnalyzer source
 * interface named in ComSourceInterfaces.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using GridEX20;

namespace SolreLin
{
    [ComImport]
    [Guid("8769C1CF-3FDE-4BFE-B697-2DEAF9B81D78")]
    [ComSourceInterfaces("SolreLin.__DocXMLAnalyzer")]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class DocXMLAnalyzerClass : _DocXMLAnalyzer, DocXMLAnalyzer, __DocXMLAnalyzer_Event
    {
		//Methodes
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809369)]
		public virtual extern void ChangeGroupByBoxVisible();

		/// <summary>
		/// ColIndex is passed by reference, so the COM side may write a changed index back into the
		/// caller's variable.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809370)]
		public virtual extern void GroupByThisColumn([In, Out] ref short ColIndex);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809371)]
        public virtual extern bool IsGridRecordSelected();

        /// <summary>
        /// EmptyGrid defaults to false when omitted, and LayoutName crosses as a BSTR; both can
        /// come back changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809372)]
        public virtual extern void LoadLayout([In, Out, MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [In, Out, Optional, DefaultParameterValue(false)] ref bool EmptyGrid);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809373)]
        public virtual extern void PrintPreview([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Header);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809374)]
        public virtual extern void RefetchGridEx();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809375)]
        public virtual extern void RemoveGroup([In, Out] ref short GroupIndex);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809376)]
        public virtual extern void Resize();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809377)]
        public virtual extern void SaveLayout();

        /// <summary>
        /// SearchedWord is marshalled as a BSTR and may be rewritten by the callee.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809378)]
        public virtual extern void SelectInCode([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SearchedWord);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809379)]
        public virtual extern void Grid_GroupBy();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809380)]
        public virtual extern void Grid_ShowFields();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809381)]
        public virtual extern void Grid_Sort();

		/// <summary>
		/// The marshaller copies the BSTR result into a managed string and frees the BSTR.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809391)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetGridVisibleColumns();

        /// <summary>
        /// ExpandedState is in/out like the other ref flags here, and this DispId must stay equal
        /// to the one on the matching interface member.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809393)]
		public virtual extern void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
	}
}
