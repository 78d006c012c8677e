/*
 * Declares the managed side of two COM event sources: the solution explorer and its document
 * window. For each, a coclass interface joins the default interface with a managed event
 * interface, and ComEventInterface on that event interface routes every add and remove to an event
 * provider. The coclass partials declare matching extern events that the runtime implements. For
 * the document window the dispinterface and one delegate per event are declared here, with DispIds
 * 1 to 18. The explorer's provider forwards each managed event to its add_ and remove_ methods,
 * and its Finalize unadvises all sinks still held and releases the connection point.
 */
namespace ObneMex
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	/// <summary>
	/// The coclass interface of the explorer (New CSolutionExplorerClass): the default interface
	/// _CSolutionExplorer joined with the events of __CSolutionExplorer.
	/// </summary>
	[ComImport, Guid("3D5C877F-31D3-4669-B888-B6687BAB332A"), CoClass(typeof(CSolutionExplorerClass))]
	public interface CSolutionExplorer : _CSolutionExplorer, __CSolutionExplorer_Event
	{
	}

	/// <summary>
	/// The managed events of __CSolutionExplorer; the runtime hands each subscription to
	/// __CSolutionExplorer_EventProvider. The event of NodeClick is named SolExpNodeClick, the name its
	/// handlers use.
	/// </summary>
	[ComEventInterface(typeof(__CSolutionExplorer), typeof(__CSolutionExplorer_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("9E4A6C12-3B7F-4D58-8A21-C5F0E7B3D964")]
	public interface __CSolutionExplorer_Event
	{
		/// <summary>
		/// Subscribing to any of these through a CSolutionExplorer reaches the provider's explicit
		/// implementations below, so adding an event here needs a matching member there or the
		/// provider no longer implements this interface.
		/// </summary>
		event __CSolutionExplorer_EmptyAreaMenuAskedEventHandler EmptyAreaMenuAsked;
		event __CSolutionExplorer_NaviAreaMenuAskedEventHandler NaviAreaMenuAsked;
		event __CSolutionExplorer_InsertCustomAttrClassEventHandler InsertCustomAttrClass;
		event __CSolutionExplorer_InsertCustomExcClassEventHandler InsertCustomExcClass;
		event __CSolutionExplorer_ImplementInterfaceEventHandler ImplementInterface;
		event __CSolutionExplorer_ImplementObjConstrDestrEventHandler ImplementObjConstrDestr;
		event __CSolutionExplorer_ImplementCommonObjOpsEventHandler ImplementCommonObjOps;
		event __CSolutionExplorer_ImplementMemberOverrideEventHandler ImplementMemberOverride;
		/// <summary>
		/// Only this event carries a name that differs from its source event, so renaming it means
		/// changing both this line and the provider's explicit implementation that maps it.
		/// </summary>
		event __CSolutionExplorer_NodeClickEventHandler SolExpNodeClick;
		event __CSolutionExplorer_OptionsChangedEventHandler OptionsChanged;
	}

	/// <summary>The kinds of node that NaviAreaMenuAsked reports in its NodeType.</summary>
	public enum ECodeNodeType : short
	{
		/// <summary>
		/// The underlying type is short so a NodeType value can be cast straight to this enum; the
		/// values must equal the numbers the native side sends, and 1 has no name here, so casting
		/// 1 yields an unnamed value.
		/// </summary>
		VSNODETYPE_CODEELEMENT = 0,
		VSNODETYPE_PROJECT = 2,
	}

	public partial class CSolutionExplorerClass
	{
		/// <summary>
		/// Each extern event is marked InternalCall, so the runtime supplies its add and remove for
		/// the COM class; the list mirrors __CSolutionExplorer_Event one for one, including the
		/// SolExpNodeClick name.
		/// </summary>
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_EmptyAreaMenuAskedEventHandler EmptyAreaMenuAsked;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_NaviAreaMenuAskedEventHandler NaviAreaMenuAsked;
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
		/// <summary>
		/// Declared under the managed name so the class and the event interface agree on it, even
		/// though the provider subscribes through add_NodeClick.
		/// </summary>
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_NodeClickEventHandler SolExpNodeClick;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CSolutionExplorer_OptionsChangedEventHandler OptionsChanged;
	}

	internal sealed partial class __CSolutionExplorer_EventProvider
	{
		/// <summary>
		/// The explicit implementations can only be reached through __CSolutionExplorer_Event,
		/// which is how the runtime calls them; each forwards the delegate unchanged to a provider
		/// method named after the event.
		/// </summary>
		event __CSolutionExplorer_EmptyAreaMenuAskedEventHandler __CSolutionExplorer_Event.EmptyAreaMenuAsked { add { add_EmptyAreaMenuAsked(value); } remove { remove_EmptyAreaMenuAsked(value); } }
		event __CSolutionExplorer_NaviAreaMenuAskedEventHandler __CSolutionExplorer_Event.NaviAreaMenuAsked { add { add_NaviAreaMenuAsked(value); } remove { remove_NaviAreaMenuAsked(value); } }
		event __CSolutionExplorer_InsertCustomAttrClassEventHandler __CSolutionExplorer_Event.InsertCustomAttrClass { add { add_InsertCustomAttrClass(value); } remove { remove_InsertCustomAttrClass(value); } }
		event __CSolutionExplorer_InsertCustomExcClassEventHandler __CSolutionExplorer_Event.InsertCustomExcClass { add { add_InsertCustomExcClass(value); } remove { remove_InsertCustomExcClass(value); } }
		event __CSolutionExplorer_ImplementInterfaceEventHandler __CSolutionExplorer_Event.ImplementInterface { add { add_ImplementInterface(value); } remove { remove_ImplementInterface(value); } }
		event __CSolutionExplorer_ImplementObjConstrDestrEventHandler __CSolutionExplorer_Event.ImplementObjConstrDestr { add { add_ImplementObjConstrDestr(value); } remove { remove_ImplementObjConstrDestr(value); } }
		event __CSolutionExplorer_ImplementCommonObjOpsEventHandler __CSolutionExplorer_Event.ImplementCommonObjOps { add { add_ImplementCommonObjOps(value); } remove { remove_ImplementCommonObjOps(value); } }
		event __CSolutionExplorer_ImplementMemberOverrideEventHandler __CSolutionExplorer_Event.ImplementMemberOverride { add { add_ImplementMemberOverride(value); } remove { remove_ImplementMemberOverride(value); } }
		/// <summary>
		/// This is where the managed SolExpNodeClick is bridged to the provider's add_NodeClick and
		/// remove_NodeClick, which keep the source event's name.
		/// </summary>
		event __CSolutionExplorer_NodeClickEventHandler __CSolutionExplorer_Event.SolExpNodeClick { add { add_NodeClick(value); } remove { remove_NodeClick(value); } }
		event __CSolutionExplorer_OptionsChangedEventHandler __CSolutionExplorer_Event.OptionsChanged { add { add_OptionsChanged(value); } remove { remove_OptionsChanged(value); } }

		/// <summary>
		/// Releases the event source connection that Dispose lets go: every sink still advised is
		/// unadvised, and the connection point is released, as the last remove does.
		/// </summary>
		private void Finalize()
		{
			// Locking on the provider keeps this teardown from running while an add or remove on
			// the same instance changes the connection point or the helper list, provided those
			// also lock on this.
			lock (this)
			{
				// A null connection point means there is nothing to release, either because none
				// was set up or because an earlier pass already cleared it, so a second call
				// simply returns.
				if (m_ConnectionPoint == null)
					return;
				// Each helper's m_dwCookie is the token its Advise returned, and the cookies are
				// only meaningful on this connection point, so every sink is unadvised before the
				// connection point is released.
				foreach (__CSolutionExplorer_SinkHelper helper in m_aEventSinkHelpers)
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);
				// ReleaseComObject drops the runtime callable wrapper's reference at once instead
				// of waiting for garbage collection to let go of the native object.
				Marshal.ReleaseComObject(m_ConnectionPoint);
				// Clearing both fields makes the early return above apply to any later call and
				// lets the helpers be collected.
				m_ConnectionPoint = null;
				m_aEventSinkHelpers = null;
			}
		}
	}

	/// <summary>
	/// The coclass interface of the explorer's document window: the default interface _DocSolExplorer
	/// joined with the events of __DocSolExplorer.
	/// </summary>
	[ComImport, Guid("EAD8171B-7D57-4160-9E47-BBCED33464F8"), CoClass(typeof(DocSolExplorerClass))]
	public interface DocSolExplorer : _DocSolExplorer, __DocSolExplorer_Event
	{
	}

	/// <summary>
	/// Source interface of the document window, with the methods __DocSolExplorer_SinkHelper
	/// implements; its IID is the one __DocSolExplorer_EventProvider looks up, and the DispIds are
	/// those of the same events in RalbeVel.__DocSolExplorer, KeyDown following them.
	/// </summary>
	[ComImport, Guid("486601B5-A882-45DA-821C-C8862A120BD4"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface __DocSolExplorer
	{
		/// <summary>
		/// With PreserveSig the void return is taken as is, with no HRESULT translated into an
		/// exception; the DispIds run from 1 to 18 without gaps and must match the native source.
		/// </summary>
		[DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NodeExpanded([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);
		[DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NodeCollapsed([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);
		[DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NodeDblClick([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);
		/// <summary>
		/// The window's click event keeps the name NodeClick on both the source method and the
		/// managed event, unlike the explorer's SolExpNodeClick.
		/// </summary>
		[DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NodeClick([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);
		[DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void MenuPopupAsked([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);
		[DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void MruPopupAsked();
		/// <summary>
		/// VariantBool marshals the flag as a COM VARIANT_BOOL, where true is -1 and false is 0,
		/// and the runtime converts it to a managed bool.
		/// </summary>
		[DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void DeleteAsked([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node, [In, MarshalAs(UnmanagedType.VariantBool)] bool bValue);
		[DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void RenameAsked([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);
		/// <summary>
		/// The button number is passed in and out, so a value a handler assigns is copied back to
		/// the native caller when the call returns.
		/// </summary>
		[DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void ToolbarButtonClicked([In, Out] ref short WhichButton);
		/// <summary>
		/// Both the label text and the node are in and out, so a handler can replace the new label
		/// string or the node, and the changed values return to the native side.
		/// </summary>
		[DispId(10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void AfterLabelEdit([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewString, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MsComCtl.EvleVia.Node SelectedNode);
		[DispId(11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPaneNodeDblClicked([In, Out, MarshalAs(UnmanagedType.Interface)] ref MsComCtl.EvleVia.Node Node, [In, Out] ref short eType);
		[DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPaneToggleNodeGrouping([In, Out] ref bool Activated, [In, Out] ref short eType);
		/// <summary>
		/// Key code, shift state and node type are all in and out 16-bit values, so any change a
		/// handler makes to them goes back to the native caller.
		/// </summary>
		[DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPaneOnKeyDown([In, Out] ref short KeyCode, [In, Out] ref short Shift, [In, Out] ref short eType);
		[DispId(14), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPaneStartNodeSearch([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out] ref short iOption);
		[DispId(15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPanePopupAsked([In, Out, MarshalAs(UnmanagedType.Interface)] ref MsComCtl.EvleVia.Node Node, [In, Out] ref short eType);
		[DispId(16), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void NaviPaneHistorySizeChanged([In, Out] ref bool Incremented);
		/// <summary>
		/// The item arrives as a plain IDispatch object, so a handler has to cast it to a concrete
		/// interface before use.
		/// </summary>
		[DispId(17), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void RefreshAsked([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Item);
		/// <summary>
		/// This method carries no arguments, so its handler learns nothing about which key was
		/// pressed.
		/// </summary>
		[DispId(18), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		void KeyDown();
	}

	/// <summary>
	/// ComVisible false keeps these delegates out of what COM sees; each repeats the parameters and
	/// marshaling of the same-named method in __DocSolExplorer, and a change to one must be made to
	/// both.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocSolExplorer_NodeExpandedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NodeCollapsedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NodeDblClickEventHandler([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NodeClickEventHandler([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_MenuPopupAskedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);

	/// <summary>
	/// The handlers for MruPopupAsked and KeyDown take no parameters, matching their source
	/// methods.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocSolExplorer_MruPopupAskedEventHandler();

	[ComVisible(false)]
	public delegate void __DocSolExplorer_DeleteAskedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node, [In, MarshalAs(UnmanagedType.VariantBool)] bool bValue);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_RenameAskedEventHandler([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_ToolbarButtonClickedEventHandler([In, Out] ref short WhichButton);

	/// <summary>
	/// The ref parameters mirror the in and out source signature, so a handler's assignments to
	/// them take effect for the native caller.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocSolExplorer_AfterLabelEditEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewString, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MsComCtl.EvleVia.Node SelectedNode);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPaneNodeDblClickedEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref MsComCtl.EvleVia.Node Node, [In, Out] ref short eType);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler([In, Out] ref bool Activated, [In, Out] ref short eType);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPaneOnKeyDownEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift, [In, Out] ref short eType);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPaneStartNodeSearchEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out] ref short iOption);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPanePopupAskedEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref MsComCtl.EvleVia.Node Node, [In, Out] ref short eType);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_NaviPaneHistorySizeChangedEventHandler([In, Out] ref bool Incremented);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_RefreshAskedEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Item);

	[ComVisible(false)]
	public delegate void __DocSolExplorer_KeyDownEventHandler();

	/// <summary>
	/// The managed events of __DocSolExplorer; the runtime hands each subscription to
	/// __DocSolExplorer_EventProvider.
	/// </summary>
	[ComEventInterface(typeof(__DocSolExplorer), typeof(__DocSolExplorer_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
	public interface __DocSolExplorer_Event
	{
		/// <summary>
		/// Unlike the explorer's event interface, every event here bears the name of its source
		/// method, from NodeExpanded at DispId 1 to KeyDown at DispId 18.
		/// </summary>
		event __DocSolExplorer_NodeExpandedEventHandler NodeExpanded;
		event __DocSolExplorer_NodeCollapsedEventHandler NodeCollapsed;
		event __DocSolExplorer_NodeDblClickEventHandler NodeDblClick;
		event __DocSolExplorer_NodeClickEventHandler NodeClick;
		event __DocSolExplorer_MenuPopupAskedEventHandler MenuPopupAsked;
		event __DocSolExplorer_MruPopupAskedEventHandler MruPopupAsked;
		event __DocSolExplorer_DeleteAskedEventHandler DeleteAsked;
		event __DocSolExplorer_RenameAskedEventHandler RenameAsked;
		event __DocSolExplorer_ToolbarButtonClickedEventHandler ToolbarButtonClicked;
		event __DocSolExplorer_AfterLabelEditEventHandler AfterLabelEdit;
		event __DocSolExplorer_NaviPaneNodeDblClickedEventHandler NaviPaneNodeDblClicked;
		event __DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler NaviPaneToggleNodeGrouping;
		event __DocSolExplorer_NaviPaneOnKeyDownEventHandler NaviPaneOnKeyDown;
		event __DocSolExplorer_NaviPaneStartNodeSearchEventHandler NaviPaneStartNodeSearch;
		event __DocSolExplorer_NaviPanePopupAskedEventHandler NaviPanePopupAsked;
		event __DocSolExplorer_NaviPaneHistorySizeChangedEventHandler NaviPaneHistorySizeChanged;
		event __DocSolExplorer_RefreshAskedEventHandler RefreshAsked;
		event __DocSolExplorer_KeyDownEventHandler KeyDown;
	}

	public partial class DocSolExplorerClass
	{
		/// <summary>
		/// These runtime-implemented events mirror __DocSolExplorer_Event one for one; adding an
		/// event to that interface needs a matching extern event here.
		/// </summary>
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_NodeExpandedEventHandler NodeExpanded;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_NodeCollapsedEventHandler NodeCollapsed;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_NodeDblClickEventHandler NodeDblClick;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_NodeClickEventHandler NodeClick;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_MenuPopupAskedEventHandler MenuPopupAsked;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_MruPopupAskedEventHandler MruPopupAsked;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_DeleteAskedEventHandler DeleteAsked;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_RenameAskedEventHandler RenameAsked;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_ToolbarButtonClickedEventHandler ToolbarButtonClicked;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_AfterLabelEditEventHandler AfterLabelEdit;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_NaviPaneNodeDblClickedEventHandler NaviPaneNodeDblClicked;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler NaviPaneToggleNodeGrouping;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_NaviPaneOnKeyDownEventHandler NaviPaneOnKeyDown;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_NaviPaneStartNodeSearchEventHandler NaviPaneStartNodeSearch;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_NaviPanePopupAskedEventHandler NaviPanePopupAsked;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_NaviPaneHistorySizeChangedEventHandler NaviPaneHistorySizeChanged;
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_RefreshAskedEventHandler RefreshAsked;
		/// <summary>
		/// KeyDown is the last of the eighteen events, matching the last DispId on the source
		/// interface.
		/// </summary>
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __DocSolExplorer_KeyDownEventHandler KeyDown;
	}
}
