/*
 * Receives calls made through the __DocSolExplorer interface and relays each one to a matching
 * public delegate field. Each interface method checks its own field and calls it when set;
 * otherwise the call returns with no effect. The fields are independent, so any subset can be
 * wired. By-reference arguments are passed on to the delegate, so a handler's changes reach the
 * caller.
 */
using System.Runtime.InteropServices;
using MsComCtl.EvleVia;

namespace RalbeVel
{
	/// <summary>
	/// ClassInterfaceType.None stops COM from getting an automatic class interface, so callers
	/// reach this object only through the interfaces it implements.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	internal sealed class __DocSolExplorer_SinkHelper : __DocSolExplorer
	{
		/// <summary>
		/// There is one delegate per interface method, and a null field means that call is ignored.
		/// Being public, these fields can be assigned and cleared directly from outside the class.
		/// </summary>
		public __DocSolExplorer_NaviPaneHistorySizeChangedEventHandler m_NaviPaneHistorySizeChangedDelegate;
		public __DocSolExplorer_NaviPanePopupAskedEventHandler m_NaviPanePopupAskedDelegate;
		public __DocSolExplorer_NaviPaneStartNodeSearchEventHandler m_NaviPaneStartNodeSearchDelegate;
		public __DocSolExplorer_NaviPaneOnKeyDownEventHandler m_NaviPaneOnKeyDownDelegate;
		public __DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler m_NaviPaneToggleNodeGroupingDelegate;
		public __DocSolExplorer_NaviPaneNodeDblClickedEventHandler m_NaviPaneNodeDblClickedDelegate;
		public __DocSolExplorer_RefreshAskedEventHandler m_RefreshAskedDelegate;
		public __DocSolExplorer_AfterLabelEditEventHandler m_AfterLabelEditDelegate;
		public __DocSolExplorer_ToolbarButtonClickedEventHandler m_ToolbarButtonClickedDelegate;
		public __DocSolExplorer_RenameAskedEventHandler m_RenameAskedDelegate;
		public __DocSolExplorer_DeleteAskedEventHandler m_DeleteAskedDelegate;
		public __DocSolExplorer_MruPopupAskedEventHandler m_MruPopupAskedDelegate;
		public __DocSolExplorer_MenuPopupAskedEventHandler m_MenuPopupAskedDelegate;
		public __DocSolExplorer_NodeClickEventHandler m_NodeClickDelegate;
		public __DocSolExplorer_NodeDblClickEventHandler m_NodeDblClickDelegate;
		public __DocSolExplorer_NodeCollapsedEventHandler m_NodeCollapsedDelegate;
		public __DocSolExplorer_NodeExpandedEventHandler m_NodeExpandedDelegate;
		/// <summary>
		/// This field starts at zero, and nothing in this class reads or changes it.
		/// </summary>
		public int m_dwCookie;

		/// <summary>
		/// Every field starts empty, so until handlers are assigned, each incoming call returns
		/// without doing anything.
		/// </summary>
		internal __DocSolExplorer_SinkHelper()
		{
			m_dwCookie = 0;
			m_NaviPaneHistorySizeChangedDelegate = null;
			m_NaviPanePopupAskedDelegate = null;
			m_NaviPaneStartNodeSearchDelegate = null;
			m_NaviPaneOnKeyDownDelegate = null;
			m_NaviPaneToggleNodeGroupingDelegate = null;
			m_NaviPaneNodeDblClickedDelegate = null;
			m_RefreshAskedDelegate = null;
			m_AfterLabelEditDelegate = null;
			m_ToolbarButtonClickedDelegate = null;
			m_RenameAskedDelegate = null;
			m_DeleteAskedDelegate = null;
			m_MruPopupAskedDelegate = null;
			m_MenuPopupAskedDelegate = null;
			m_NodeClickDelegate = null;
			m_NodeDblClickDelegate = null;
			m_NodeCollapsedDelegate = null;
			m_NodeExpandedDelegate = null;
		} // __DocSolExplorer_SinkHelper
		public void NaviPaneHistorySizeChanged(ref bool
			 a)
		{
			
			// The delegate gets the same ref variable, so if it sets a to true or false, the
			// caller sees that value when this method returns.
			if (m_NaviPaneHistorySizeChangedDelegate != null) {
				m_NaviPaneHistorySizeChangedDelegate(ref a);
				return ;
			}
		} // NaviPaneHistorySizeChanged
		public void NaviPanePopupAsked(ref Node a,
			 ref short b)
		{
			
			if (m_NaviPanePopupAskedDelegate != null) {
				m_NaviPanePopupAskedDelegate(ref a, 
					ref b);
				return ;
			}
		} // NaviPanePopupAsked
		public void NaviPaneStartNodeSearch(ref string
			 a, ref short b)
		{
			
			if (m_NaviPaneStartNodeSearchDelegate != null) {
				m_NaviPaneStartNodeSearchDelegate(ref a, 
					ref b);
				return ;
			}
		} // NaviPaneStartNodeSearch
		public void NaviPaneOnKeyDown(ref short a, ref short
			 b, ref short c)
		{
			
			// All three shorts are passed by reference. If a handler changes a from 13 to 0, the
			// caller gets 0 back in that argument.
			if (m_NaviPaneOnKeyDownDelegate != null) {
				m_NaviPaneOnKeyDownDelegate(ref a, ref b, 
					ref c);
				return ;
			}
		} // NaviPaneOnKeyDown
		public void NaviPaneToggleNodeGrouping(ref bool
			 a, ref short b)
		{
			
			if (m_NaviPaneToggleNodeGroupingDelegate != null) {
				m_NaviPaneToggleNodeGroupingDelegate(ref a, 
					ref b);
				return ;
			}
		} // NaviPaneToggleNodeGrouping
		public void NaviPaneNodeDblClicked(ref Node a,
			 ref short b)
		{
			
			if (m_NaviPaneNodeDblClickedDelegate != null) {
				m_NaviPaneNodeDblClickedDelegate(ref a, 
					ref b);
				return ;
			}
		} // NaviPaneNodeDblClicked
		public void RefreshAsked(ref object a)
		{
			
			// a is an object passed by reference, so a handler may replace it with another object
			// or null, and the caller receives that replacement.
			if (m_RefreshAskedDelegate != null) {
				m_RefreshAskedDelegate(ref a);
				return ;
			}
		} // RefreshAsked
		public void AfterLabelEdit(ref string a, ref Node
			 b)
		{
			
			if (m_AfterLabelEditDelegate != null) {
				m_AfterLabelEditDelegate(ref a, ref b);
				return ;
			}
		} // AfterLabelEdit
		public void ToolbarButtonClicked(ref short a)
		{
			
			if (m_ToolbarButtonClickedDelegate != null) {
				m_ToolbarButtonClickedDelegate(ref a);
				return ;
			}
		} // ToolbarButtonClicked
		/// <summary>
		/// This method and the node methods below take Node by value. A handler can act on the
		/// node, but it cannot swap in another Node for the caller.
		/// </summary>
		public void RenameAsked(Node a)
		{
			
			if (m_RenameAskedDelegate != null) {
				m_RenameAskedDelegate(a);
				return ;
			}
		} // RenameAsked
		public void DeleteAsked(Node a)
		{
			
			if (m_DeleteAskedDelegate != null) {
				m_DeleteAskedDelegate(a);
				return ;
			}
		} // DeleteAsked
		/// <summary>
		/// This method takes no arguments, so the call carries only the fact that the event
		/// happened.
		/// </summary>
		public void MruPopupAsked()
		{
			
			if (m_MruPopupAskedDelegate != null) {
				m_MruPopupAskedDelegate();
				return ;
			}
		} // MruPopupAsked
		public void MenuPopupAsked(Node a)
		{
			
			if (m_MenuPopupAskedDelegate != null) {
				m_MenuPopupAskedDelegate(a);
				return ;
			}
		} // MenuPopupAsked
		public void NodeClick(Node a)
		{
			
			if (m_NodeClickDelegate != null) {
				m_NodeClickDelegate(a);
				return ;
			}
		} // NodeClick
		public void NodeDblClick(Node a)
		{
			
			if (m_NodeDblClickDelegate != null) {
				m_NodeDblClickDelegate(a);
				return ;
			}
		} // NodeDblClick
		public void NodeCollapsed(Node a)
		{
			
			if (m_NodeCollapsedDelegate != null) {
				m_NodeCollapsedDelegate(a);
				return ;
			}
		} // NodeCollapsed
		/// <summary>
		/// The return inside the check only ends the method early. With no delegate the method ends
		/// as well, so neither path returns a value or raises anything.
		/// </summary>
		public void NodeExpanded(Node a)
		{
			
			if (m_NodeExpandedDelegate != null) {
				m_NodeExpandedDelegate(a);
				return ;
			}
		} // NodeExpanded
	} // __DocSolExplorer_SinkHelper
} // RalbeVel
