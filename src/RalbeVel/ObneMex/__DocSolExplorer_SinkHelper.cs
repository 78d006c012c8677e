/*
 * A sink object for the __DocSolExplorer event interface: the COM event source calls its methods,
 * and each method forwards its arguments to the matching delegate field when that field is set. It
 * holds one public delegate field per event plus the connection-point cookie, and the internal
 * constructor resets them all. Code in this assembly therefore creates the sink, fills the field
 * for the event it wants and advises it on a connection point. For methods with ref parameters,
 * the same variables are passed to the delegate, so values a handler assigns flow back to the
 * source.
 */
namespace ObneMex {
    
    /// <summary>
    /// Event sink helper class
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class @__DocSolExplorer_SinkHelper : __DocSolExplorer {
        /// <summary>
        /// Callback for __DocSolExplorer.NodeExpanded event
        /// </summary>
        public __DocSolExplorer_NodeExpandedEventHandler m_NodeExpandedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.NodeCollapsed event
        /// </summary>
        public __DocSolExplorer_NodeCollapsedEventHandler m_NodeCollapsedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.NodeDblClick event
        /// </summary>
        public __DocSolExplorer_NodeDblClickEventHandler m_NodeDblClickDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.NodeClick event
        /// </summary>
        public __DocSolExplorer_NodeClickEventHandler m_NodeClickDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.MenuPopupAsked event
        /// </summary>
        public __DocSolExplorer_MenuPopupAskedEventHandler m_MenuPopupAskedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.MruPopupAsked event
        /// </summary>
        public __DocSolExplorer_MruPopupAskedEventHandler m_MruPopupAskedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.DeleteAsked event
        /// </summary>
        public __DocSolExplorer_DeleteAskedEventHandler m_DeleteAskedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.RenameAsked event
        /// </summary>
        public __DocSolExplorer_RenameAskedEventHandler m_RenameAskedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.ToolbarButtonClicked event
        /// </summary>
        public __DocSolExplorer_ToolbarButtonClickedEventHandler m_ToolbarButtonClickedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.AfterLabelEdit event
        /// </summary>
        public __DocSolExplorer_AfterLabelEditEventHandler m_AfterLabelEditDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.NaviPaneNodeDblClicked event
        /// </summary>
        public __DocSolExplorer_NaviPaneNodeDblClickedEventHandler m_NaviPaneNodeDblClickedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.NaviPaneToggleNodeGrouping event
        /// </summary>
        public __DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler m_NaviPaneToggleNodeGroupingDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.NaviPaneOnKeyDown event
        /// </summary>
        public __DocSolExplorer_NaviPaneOnKeyDownEventHandler m_NaviPaneOnKeyDownDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.NaviPaneStartNodeSearch event
        /// </summary>
        public __DocSolExplorer_NaviPaneStartNodeSearchEventHandler m_NaviPaneStartNodeSearchDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.NaviPanePopupAsked event
        /// </summary>
        public __DocSolExplorer_NaviPanePopupAskedEventHandler m_NaviPanePopupAskedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.NaviPaneHistorySizeChanged event
        /// </summary>
        public __DocSolExplorer_NaviPaneHistorySizeChangedEventHandler m_NaviPaneHistorySizeChangedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.RefreshAsked event
        /// </summary>
        public __DocSolExplorer_RefreshAskedEventHandler m_RefreshAskedDelegate;
        
        /// <summary>
        /// Callback for __DocSolExplorer.KeyDown event
        /// </summary>
        public __DocSolExplorer_KeyDownEventHandler m_KeyDownDelegate;
        
        /// <summary>
        /// The IConnectionPoint cookie
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Forwards the expanded node unchanged. It does nothing while m_NodeExpandedDelegate is
        /// null.
        /// </summary>
        public void NodeExpanded(MsComCtl.EvleVia.Node a) {
            if ((this.m_NodeExpandedDelegate != null)) {
                this.m_NodeExpandedDelegate(a);
            }
        }
        
        /// <summary>
        /// Forwards the collapsed node unchanged. It does nothing while m_NodeCollapsedDelegate is
        /// null.
        /// </summary>
        public void NodeCollapsed(MsComCtl.EvleVia.Node a) {
            if ((this.m_NodeCollapsedDelegate != null)) {
                this.m_NodeCollapsedDelegate(a);
            }
        }
        
        /// <summary>
        /// Forwards the double-clicked node to m_NodeDblClickDelegate if that delegate is set.
        /// </summary>
        public void NodeDblClick(MsComCtl.EvleVia.Node a) {
            if ((this.m_NodeDblClickDelegate != null)) {
                this.m_NodeDblClickDelegate(a);
            }
        }
        
        /// <summary>
        /// Forwards the clicked node to m_NodeClickDelegate if that delegate is set.
        /// </summary>
        public void NodeClick(MsComCtl.EvleVia.Node a) {
            if ((this.m_NodeClickDelegate != null)) {
                this.m_NodeClickDelegate(a);
            }
        }
        
        /// <summary>
        /// Forwards the node the menu is asked for. It does nothing while m_MenuPopupAskedDelegate
        /// is null.
        /// </summary>
        public void MenuPopupAsked(MsComCtl.EvleVia.Node a) {
            if ((this.m_MenuPopupAskedDelegate != null)) {
                this.m_MenuPopupAskedDelegate(a);
            }
        }
        
        /// <summary>
        /// Parameterless forward. It is a no-op until m_MruPopupAskedDelegate is set.
        /// </summary>
        public void MruPopupAsked() {
            if ((this.m_MruPopupAskedDelegate != null)) {
                this.m_MruPopupAskedDelegate();
            }
        }
        
        /// <summary>
        /// Passes the node and the flag through by value, in the same order, so the handler cannot
        /// change what the source sees.
        /// </summary>
        public void DeleteAsked(MsComCtl.EvleVia.Node a, bool b) {
            if ((this.m_DeleteAskedDelegate != null)) {
                this.m_DeleteAskedDelegate(a, b);
            }
        }
        
        /// <summary>
        /// Forwards the node to m_RenameAskedDelegate if that delegate is set.
        /// </summary>
        public void RenameAsked(MsComCtl.EvleVia.Node a) {
            if ((this.m_RenameAskedDelegate != null)) {
                this.m_RenameAskedDelegate(a);
            }
        }
        
        /// <summary>
        /// The short is passed by ref, so a value the handler writes to it is what the source reads
        /// after the call.
        /// </summary>
        public void ToolbarButtonClicked(ref short a) {
            if ((this.m_ToolbarButtonClickedDelegate != null)) {
                this.m_ToolbarButtonClickedDelegate(ref a);
            }
        }
        
        /// <summary>
        /// Both the string and the node are passed by ref. A handler can replace either one, for
        /// example by assigning a different label string, and the source sees the replacement.
        /// </summary>
        public void AfterLabelEdit(ref string a, ref MsComCtl.EvleVia.Node b) {
            if ((this.m_AfterLabelEditDelegate != null)) {
                this.m_AfterLabelEditDelegate(ref a, ref b);
            }
        }
        
        /// <summary>
        /// Passes the node and the short by ref in the same order, so assignments made by the
        /// handler reach the source.
        /// </summary>
        public void NaviPaneNodeDblClicked(ref MsComCtl.EvleVia.Node a, ref short b) {
            if ((this.m_NaviPaneNodeDblClickedDelegate != null)) {
                this.m_NaviPaneNodeDblClickedDelegate(ref a, ref b);
            }
        }
        
        /// <summary>
        /// The bool and the short are both passed by ref. Any value the handler sets replaces what
        /// the source passed in.
        /// </summary>
        public void NaviPaneToggleNodeGrouping(ref bool a, ref short b) {
            if ((this.m_NaviPaneToggleNodeGroupingDelegate != null)) {
                this.m_NaviPaneToggleNodeGroupingDelegate(ref a, ref b);
            }
        }
        
        /// <summary>
        /// Forwards three shorts by ref in the same order. The handler can overwrite any of them
        /// before control returns to the source.
        /// </summary>
        public void NaviPaneOnKeyDown(ref short a, ref short b, ref short c) {
            if ((this.m_NaviPaneOnKeyDownDelegate != null)) {
                this.m_NaviPaneOnKeyDownDelegate(ref a, ref b, ref c);
            }
        }
        
        /// <summary>
        /// Passes the string and the short by ref, so a handler can hand back a changed string or
        /// number.
        /// </summary>
        public void NaviPaneStartNodeSearch(ref string a, ref short b) {
            if ((this.m_NaviPaneStartNodeSearchDelegate != null)) {
                this.m_NaviPaneStartNodeSearchDelegate(ref a, ref b);
            }
        }
        
        /// <summary>
        /// Passes the node and the short by ref, so the handler may substitute either value.
        /// </summary>
        public void NaviPanePopupAsked(ref MsComCtl.EvleVia.Node a, ref short b) {
            if ((this.m_NaviPanePopupAskedDelegate != null)) {
                this.m_NaviPanePopupAskedDelegate(ref a, ref b);
            }
        }
        
        /// <summary>
        /// The bool is passed by ref, so a handler assignment changes the value the source sees.
        /// </summary>
        public void NaviPaneHistorySizeChanged(ref bool a) {
            if ((this.m_NaviPaneHistorySizeChangedDelegate != null)) {
                this.m_NaviPaneHistorySizeChangedDelegate(ref a);
            }
        }
        
        /// <summary>
        /// The object is passed by ref. Whatever object the handler assigns, including null, is
        /// returned to the source.
        /// </summary>
        public void RefreshAsked(ref object a) {
            if ((this.m_RefreshAskedDelegate != null)) {
                this.m_RefreshAskedDelegate(ref a);
            }
        }
        
        /// <summary>
        /// Parameterless forward. It does nothing while m_KeyDownDelegate is null.
        /// </summary>
        public void KeyDown() {
            if ((this.m_KeyDownDelegate != null)) {
                this.m_KeyDownDelegate();
            }
        }
        
        /// <summary>
        /// Starts with cookie 0 and all eighteen delegates null, so every sink method is a no-op
        /// until its field is assigned.
        /// </summary>
        internal __DocSolExplorer_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_NodeExpandedDelegate = null;
            this.m_NodeCollapsedDelegate = null;
            this.m_NodeDblClickDelegate = null;
            this.m_NodeClickDelegate = null;
            this.m_MenuPopupAskedDelegate = null;
            this.m_MruPopupAskedDelegate = null;
            this.m_DeleteAskedDelegate = null;
            this.m_RenameAskedDelegate = null;
            this.m_ToolbarButtonClickedDelegate = null;
            this.m_AfterLabelEditDelegate = null;
            this.m_NaviPaneNodeDblClickedDelegate = null;
            this.m_NaviPaneToggleNodeGroupingDelegate = null;
            this.m_NaviPaneOnKeyDownDelegate = null;
            this.m_NaviPaneStartNodeSearchDelegate = null;
            this.m_NaviPanePopupAskedDelegate = null;
            this.m_NaviPaneHistorySizeChangedDelegate = null;
            this.m_RefreshAskedDelegate = null;
            this.m_KeyDownDelegate = null;
        }
    }
}
