namespace RalbeVel
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	[ComImport, Guid("462A37F9-1F43-448E-984E-2FFF4C330BD2"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface __DocSolExplorer
	{
		[DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NodeExpanded([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);
		[DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NodeCollapsed([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);
		[DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NodeDblClick([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);
		[DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NodeClick([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);
		[DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void MenuPopupAsked([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);
		[DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void MruPopupAsked();
		[DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void DeleteAsked([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);
		[DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void RenameAsked([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);
		[DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void ToolbarButtonClicked([In, Out] ref short WhichButton);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(10)]
		void AfterLabelEdit([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewString, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MSComctlLib.Node SelectedNode);
		[DispId(17), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void RefreshAsked([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Item);
		[DispId(11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPaneNodeDblClicked([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSComctlLib.Node Node, [In, Out] ref short eType);
		[DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPaneToggleNodeGrouping([In, Out] ref bool Activated, [In, Out] ref short eType);
		[DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPaneOnKeyDown([In, Out] ref short KeyCode, [In, Out] ref short Shift, [In, Out] ref short eType);
		[DispId(14), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPaneStartNodeSearch([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out] ref short iOption);
		[DispId(15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPanePopupAsked([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSComctlLib.Node Node, [In, Out] ref short eType);
		[DispId(16), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPaneHistorySizeChanged([In, Out] ref bool Incremented);
	}

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NodeExpandedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NodeCollapsedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NodeDblClickEventHandler([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NodeClickEventHandler([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_MenuPopupAskedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_MruPopupAskedEventHandler();

	[ComVisible(false)]
	public delegate void __DocSolExplorer_DeleteAskedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_RenameAskedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MSComctlLib.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_ToolbarButtonClickedEventHandler([In, Out] ref short WhichButton);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPaneHistorySizeChangedEventHandler([In, Out] ref bool Incremented);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPaneOnKeyDownEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift, [In, Out] ref short eType);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler([In, Out] ref bool Activated, [In, Out] ref short eType);
}
