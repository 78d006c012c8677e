/*
 * Supplies the event wiring for two COM explorer windows. It declares five handler delegates used
 * by the __DocSolExplorer sink, and the __CSolutionExplorer_Event interface, whose
 * ComEventInterface attribute pairs each managed event with __CSolutionExplorer_EventProvider. It
 * also declares the extern events of CSolutionExplorerClass, which the runtime implements. The
 * provider's explicit accessors pass each handler on to its own add_/remove_ methods. Each
 * provider's Finalize takes a lock on the provider, unadvises every sink helper's cookie from the
 * connection point and then drops both fields. The DocSolExplorerClass part adds a placeholder and
 * an add_/remove_ pair for each event the sink helper forwards.
 */
namespace RalbeVel
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	// The delegates of __DocSolExplorer that __DOCSOLEXPLORER.CS leaves out, with the signatures of
	// the interface's methods (the sink helper calls them so).

	[ComVisible(false)]
	public delegate void __DocSolExplorer_AfterLabelEditEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewString, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MSComctlLib.Node SelectedNode);

	/// <summary>
	/// Item is marshalled as IDispatch and passed by reference, so the handler receives a
	/// late-bound object and can hand a different one, or null, back through the same argument.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocSolExplorer_RefreshAskedEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Item);

	/// <summary>
	/// Node goes as a typed interface and eType as a 16-bit short, both by reference; the
	/// NaviPanePopupAsked delegate below has the same parameter shape.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPaneNodeDblClickedEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSComctlLib.Node Node, [In, Out] ref short eType);

	/// <summary>
	/// sText is marshalled as a BSTR and iOption as a short; both are ref, so a handler can change
	/// the search text or the option and the sink helper passes the change back to its caller.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPaneStartNodeSearchEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out] ref short iOption);

	/// <summary>
	/// Same parameter list as the double-click delegate above, but a separate delegate type, so a
	/// handler of one cannot be assigned to the other without wrapping it.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPanePopupAskedEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSComctlLib.Node Node, [In, Out] ref short eType);

	/// <summary>
	/// The managed events of the source interface __CSolutionExplorer; the runtime hands each
	/// subscription to __CSolutionExplorer_EventProvider. The event of NodeClick is named
	/// SolExpNodeClick, the name its handlers use.
	/// </summary>
	[ComEventInterface(typeof(__CSolutionExplorer), typeof(__CSolutionExplorer_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("5B0E8C2A-7D41-4F93-A6E2-3C9D1F0B7E54")]
	public interface __CSolutionExplorer_Event
	{
		/// <summary>
		/// Each event here needs an extern event of the same delegate type in
		/// CSolutionExplorerClass, which implements this interface, and an explicit accessor pair
		/// in __CSolutionExplorer_EventProvider.
		/// </summary>
		event __CSolutionExplorer_InsertCustomAttrClassEventHandler InsertCustomAttrClass;
		event __CSolutionExplorer_InsertCustomExcClassEventHandler InsertCustomExcClass;
		event __CSolutionExplorer_ImplementInterfaceEventHandler ImplementInterface;
		event __CSolutionExplorer_ImplementObjConstrDestrEventHandler ImplementObjConstrDestr;
		event __CSolutionExplorer_ImplementCommonObjOpsEventHandler ImplementCommonObjOps;
		event __CSolutionExplorer_ImplementMemberOverrideEventHandler ImplementMemberOverride;
		event __CSolutionExplorer_NodeClickEventHandler SolExpNodeClick;
		event __CSolutionExplorer_EmptyAreaMenuAskedEventHandler EmptyAreaMenuAsked;
		event __CSolutionExplorer_NaviAreaMenuAskedEventHandler NaviAreaMenuAsked;
		event __CSolutionExplorer_OptionsChangedEventHandler OptionsChanged;
	}

	public partial class CSolutionExplorerClass
	{
		/// <summary>
		/// The method target puts InternalCall on the generated add and remove accessors, so
		/// neither has a managed body and the runtime supplies them for this ComImport class.
		/// </summary>
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_InsertCustomAttrClassEventHandler InsertCustomAttrClass;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_InsertCustomExcClassEventHandler InsertCustomExcClass;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_ImplementInterfaceEventHandler ImplementInterface;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_ImplementObjConstrDestrEventHandler ImplementObjConstrDestr;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_ImplementCommonObjOpsEventHandler ImplementCommonObjOps;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_ImplementMemberOverrideEventHandler ImplementMemberOverride;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_NodeClickEventHandler SolExpNodeClick;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_EmptyAreaMenuAskedEventHandler EmptyAreaMenuAsked;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_NaviAreaMenuAskedEventHandler NaviAreaMenuAsked;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_OptionsChangedEventHandler OptionsChanged;
	}

	internal sealed partial class __CSolutionExplorer_EventProvider
	{
		/// <summary>
		/// Each explicit accessor hands the delegate straight to the provider's own add_/remove_
		/// method for that event and keeps nothing on this side.
		/// </summary>
		event __CSolutionExplorer_InsertCustomAttrClassEventHandler __CSolutionExplorer_Event.InsertCustomAttrClass { add { add_InsertCustomAttrClass(value); } remove { remove_InsertCustomAttrClass(value); } }
		event __CSolutionExplorer_InsertCustomExcClassEventHandler __CSolutionExplorer_Event.InsertCustomExcClass { add { add_InsertCustomExcClass(value); } remove { remove_InsertCustomExcClass(value); } }
		event __CSolutionExplorer_ImplementInterfaceEventHandler __CSolutionExplorer_Event.ImplementInterface { add { add_ImplementInterface(value); } remove { remove_ImplementInterface(value); } }
		event __CSolutionExplorer_ImplementObjConstrDestrEventHandler __CSolutionExplorer_Event.ImplementObjConstrDestr { add { add_ImplementObjConstrDestr(value); } remove { remove_ImplementObjConstrDestr(value); } }
		event __CSolutionExplorer_ImplementCommonObjOpsEventHandler __CSolutionExplorer_Event.ImplementCommonObjOps { add { add_ImplementCommonObjOps(value); } remove { remove_ImplementCommonObjOps(value); } }
		event __CSolutionExplorer_ImplementMemberOverrideEventHandler __CSolutionExplorer_Event.ImplementMemberOverride { add { add_ImplementMemberOverride(value); } remove { remove_ImplementMemberOverride(value); } }
		/// <summary>
		/// The managed event is SolExpNodeClick, but the accessors call add_NodeClick and
		/// remove_NodeClick, so renaming either side means updating this line.
		/// </summary>
		event __CSolutionExplorer_NodeClickEventHandler __CSolutionExplorer_Event.SolExpNodeClick { add { add_NodeClick(value); } remove { remove_NodeClick(value); } }
		event __CSolutionExplorer_EmptyAreaMenuAskedEventHandler __CSolutionExplorer_Event.EmptyAreaMenuAsked { add { add_EmptyAreaMenuAsked(value); } remove { remove_EmptyAreaMenuAsked(value); } }
		event __CSolutionExplorer_NaviAreaMenuAskedEventHandler __CSolutionExplorer_Event.NaviAreaMenuAsked { add { add_NaviAreaMenuAsked(value); } remove { remove_NaviAreaMenuAsked(value); } }
		event __CSolutionExplorer_OptionsChangedEventHandler __CSolutionExplorer_Event.OptionsChanged { add { add_OptionsChanged(value); } remove { remove_OptionsChanged(value); } }

		/// <summary>
		/// Releases the event source connection that Dispose lets go: every sink still advised is
		/// unadvised, and the connection point is dropped, as the last remove does.
		/// </summary>
		private void Finalize()
		{
			// Locks on the provider instance, so other code that locks the same instance cannot
			// run while the helpers are being unadvised and the fields cleared.
			lock (this)
			{
				// With no connection point there is nothing to unadvise; because both fields are
				// nulled below, a second call returns here at once.
				if (m_ConnectionPoint == null)
					return;
				// Each helper's m_dwCookie identifies its own advise on the connection point, and
				// the cookie is what Unadvise takes, so every helper still in the list is
				// disconnected one by one.
				foreach (__CSolutionExplorer_SinkHelper helper in m_aEventSinkHelpers)
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);
				// Nulling the connection point only after the loop keeps it usable for every
				// Unadvise call and then marks the provider as unconnected.
				m_ConnectionPoint = null;
				// Dropping the list as well leaves the provider holding no sink helper.
				m_aEventSinkHelpers = null;
			}
		}
	}

	internal sealed partial class __DocSolExplorer_EventProvider
	{
		/// <summary>
		/// Releases the event source connection that Dispose lets go: every sink still advised is
		/// unadvised, and the connection point is dropped, as the last remove does.
		/// </summary>
		private void Finalize()
		{
			// Same steps as the __CSolutionExplorer provider above, over
			// __DocSolExplorer_SinkHelper objects: lock the provider, return if unconnected,
			// unadvise each cookie, then clear both fields.
			lock (this)
			{
				if (m_ConnectionPoint == null)
					return;
				foreach (__DocSolExplorer_SinkHelper helper in m_aEventSinkHelpers)
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);
				// Cleared after the loop, as above, so a repeated call takes the early return.
				m_ConnectionPoint = null;
				m_aEventSinkHelpers = null;
			}
		}
	}

	/// <summary>
	/// The members of _DocSolExplorer and __DocSolExplorer_Event that the class leaves out. The
	/// vtable gap stands for the slots of _DocSolExplorer that no caller reaches.
	/// </summary>
	public partial class DocSolExplorerClass
	{
		/// <summary>
		/// A parameterless placeholder with no managed body; unlike every member after it, it
		/// belongs to no event.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void _VtblGap7_472();
		/// <summary>
		/// Every add_ method takes a handler of its event's own delegate type, and its remove_
		/// partner takes the same type; the sink helper keeps one field per event of these same
		/// types.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_NodeExpanded(__DocSolExplorer_NodeExpandedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_NodeExpanded(__DocSolExplorer_NodeExpandedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_NodeCollapsed(__DocSolExplorer_NodeCollapsedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_NodeCollapsed(__DocSolExplorer_NodeCollapsedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_NodeDblClick(__DocSolExplorer_NodeDblClickEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_NodeDblClick(__DocSolExplorer_NodeDblClickEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_NodeClick(__DocSolExplorer_NodeClickEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_NodeClick(__DocSolExplorer_NodeClickEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_MenuPopupAsked(__DocSolExplorer_MenuPopupAskedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_MenuPopupAsked(__DocSolExplorer_MenuPopupAskedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_MruPopupAsked(__DocSolExplorer_MruPopupAskedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_MruPopupAsked(__DocSolExplorer_MruPopupAskedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_DeleteAsked(__DocSolExplorer_DeleteAskedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_DeleteAsked(__DocSolExplorer_DeleteAskedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_RenameAsked(__DocSolExplorer_RenameAskedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_RenameAsked(__DocSolExplorer_RenameAskedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_ToolbarButtonClicked(__DocSolExplorer_ToolbarButtonClickedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_ToolbarButtonClicked(__DocSolExplorer_ToolbarButtonClickedEventHandler P_1);
		/// <summary>
		/// Uses the delegate declared at the top of this file, so handlers get the new label text
		/// and the node by reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_AfterLabelEdit(__DocSolExplorer_AfterLabelEditEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_AfterLabelEdit(__DocSolExplorer_AfterLabelEditEventHandler P_1);
		/// <summary>
		/// The handler receives its item as an IDispatch-marshalled object, as the RefreshAsked
		/// delegate above declares.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_RefreshAsked(__DocSolExplorer_RefreshAskedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_RefreshAsked(__DocSolExplorer_RefreshAskedEventHandler P_1);
		/// <summary>
		/// From here to the end, three of the delegate types (NaviPaneNodeDblClicked,
		/// NaviPaneStartNodeSearch, NaviPanePopupAsked) are the ones declared at the top of this
		/// file.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_NaviPaneNodeDblClicked(__DocSolExplorer_NaviPaneNodeDblClickedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_NaviPaneNodeDblClicked(__DocSolExplorer_NaviPaneNodeDblClickedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_NaviPaneToggleNodeGrouping(__DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_NaviPaneToggleNodeGrouping(__DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_NaviPaneOnKeyDown(__DocSolExplorer_NaviPaneOnKeyDownEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_NaviPaneOnKeyDown(__DocSolExplorer_NaviPaneOnKeyDownEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_NaviPaneStartNodeSearch(__DocSolExplorer_NaviPaneStartNodeSearchEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_NaviPaneStartNodeSearch(__DocSolExplorer_NaviPaneStartNodeSearchEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_NaviPanePopupAsked(__DocSolExplorer_NaviPanePopupAskedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_NaviPanePopupAsked(__DocSolExplorer_NaviPanePopupAskedEventHandler P_1);
		/// <summary>
		/// Last pair; its handler gets a single bool by reference from the sink helper's
		/// NaviPaneHistorySizeChanged.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void add_NaviPaneHistorySizeChanged(__DocSolExplorer_NaviPaneHistorySizeChangedEventHandler P_1);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void remove_NaviPaneHistorySizeChanged(__DocSolExplorer_NaviPaneHistorySizeChangedEventHandler P_1);
	}
}
