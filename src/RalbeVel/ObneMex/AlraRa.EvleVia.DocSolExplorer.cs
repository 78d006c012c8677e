/*
 * Exposes notifications from a COM object as .NET events by way of a connection point. The
 * constructor only stores the source object as an IConnectionPointContainer; the first handler
 * added to any event calls Init, which finds one connection point and creates the shared list of
 * sink helpers. Every add makes a new __DocSolExplorer_SinkHelper holding just that handler,
 * advises it on the connection point, keeps the returned cookie on it and appends it to the list.
 * Every remove looks for the first listed helper whose field for that event equals the handler,
 * unadvises its cookie and drops it. When that helper was the only one listed, the connection
 * point is released and both fields are nulled, so the next add starts again with Init. All
 * accessors lock the instance because every event shares the same connection point and list.
 */
#pragma warning disable 1591

namespace ObneMex {
    
    
    /// <summary>
    /// Solution explorer client event provider
    /// </summary>
    internal sealed partial class __DocSolExplorer_EventProvider : __DocSolExplorer_Event, System.IDisposable {
        
        /// <summary>
        /// Connection point container
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds one sink helper per added handler, for all events together, in the order they were
        /// added. It is null until the first add and null again after the last helper is removed.
        /// Its Count decides whether a remove also tears down the connection point.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Set only by Init and cleared only by a remove that drops the last helper. Each add
        /// accessor tests it for null to decide whether Init must run first.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Called only from the add accessors while they hold the lock, and only when
        /// m_ConnectionPoint is null. It asks the container stored by the constructor for the
        /// connection point of one outgoing interface, then starts a fresh, empty helper list. If
        /// FindConnectionPoint throws, the exception leaves both fields unchanged and reaches the
        /// caller of the add accessor.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            // The interface id is built from the sixteen bytes as they stand with the Guid(byte[])
            // constructor, and is the only id this class ever connects to.
            System.Guid IID_Icsswitch_events = new System.Guid(new byte[] { 0xB5, 0x01, 0x66, 0x48, 0x82, 0xA8, 0xDA, 0x45, 0x82, 0x1C, 0xC8, 0x86, 0x2A, 0x12, 0x0B, 0xD4 });
            // The id is passed by ref because the IConnectionPointContainer signature requires it;
            // the call fills pCP with the matching connection point.
            m_ConnectionPointContainer.FindConnectionPoint(ref IID_Icsswitch_events, out pCP);
            m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pCP));
            // The list is created only here, right after the connection point, so the two are set
            // up together. A remove that drops the last helper clears them together as well.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Handlers added here are stored in m_NodeExpandedDelegate on their own helper. The other
        /// seventeen events repeat this add and remove code and differ only in the helper field
        /// they use.
        /// </summary>
        public event __DocSolExplorer_NodeExpandedEventHandler NodeExpanded {
            add {
                // The lock makes the null test, the optional Init, Advise and the list append one
                // step, so handlers added at once from several threads cannot both run Init or
                // append to a list that is being replaced.
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        // Lazy connect: runs for the first handler ever added and again for the
                        // first one after a remove has torn everything down.
                        Init();
                    }
                    // A new helper is made for every handler, even for the same event. Two
                    // handlers therefore mean two Advise calls, two cookies and two list entries.
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    // Advise registers the helper as a sink on the source. If it throws, the
                    // helper is never stored, so the list keeps only helpers that are actually
                    // connected.
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    // The cookie is kept on the helper because the remove accessor needs it to
                    // call Unadvise for exactly this connection.
                    eventSinkHelper.m_dwCookie = mCookie;
                    // On a fresh helper this field is still null, so Delegate.Combine returns
                    // value itself. Only this event's field is assigned, and that is what lets a
                    // remove tell this helper apart from helpers made for other events.
                    eventSinkHelper.m_NodeExpandedDelegate = ((__DocSolExplorer_NodeExpandedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_NodeExpandedDelegate, value)));
                    // The helper is appended only after Advise succeeded, so every listed helper
                    // carries a cookie from this connection point.
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                // Uses the same lock as every add accessor, so a remove never interleaves with an
                // add on any event.
                lock (this) {
                    // A null list means nothing is connected, and the remove does nothing.
                    // Removing a handler that was never added also does nothing, because the loop
                    // then finds no match.
                    if ((m_aEventSinkHelpers != null)) {
                        // The count covers helpers of every event and is taken before anything is
                        // removed. It serves both as the loop bound and as the test of whether the
                        // match is the last helper.
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            // The null test skips helpers made for other events. Equals on a
                            // single-cast delegate compares the target and the method, so a new
                            // delegate for the same method on the same object matches the stored
                            // one.
                            if (((eventSinkHelper.m_NodeExpandedDelegate != null) 
                                        && eventSinkHelper.m_NodeExpandedDelegate.Equals(value))) {
                                // Calling RemoveAt inside the loop is harmless because every path
                                // after a match ends with break, so the shifted indices are never
                                // read.
                                m_aEventSinkHelpers.RemoveAt(i);
                                // Ends this helper's connection with the cookie saved when it was
                                // added. Other helpers, including ones for the same event, stay
                                // advised.
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                // cnt still counts the helper just removed. For example, with
                                // three helpers cnt is 3, two remain after RemoveAt, and the loop
                                // ends with the connection point kept open.
                                if ((cnt > 1)) {
                                    break;
                                }
                                // Reached only when cnt was 1, meaning the helper just removed was
                                // the last one for any event. The COM reference to the connection
                                // point is then released.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                // Both fields are nulled together so the next add sees a null
                                // connection point and runs Init, which rebuilds the connection
                                // point and the list.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Same accessor pair as NodeExpanded, reading and writing m_NodeCollapsedDelegate. A
        /// helper created for NodeExpanded has nothing in this field, so it never matches a
        /// NodeCollapsed remove.
        /// </summary>
        public event __DocSolExplorer_NodeCollapsedEventHandler NodeCollapsed {
            add {
                lock (this) {
                    // Whatever event was subscribed first, the connection point is shared, so a
                    // NodeCollapsed add after a NodeExpanded add skips Init and reuses it.
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    // Adding the same handler twice makes two helpers. Each later remove drops
                    // only the first match in list order, so two removes are needed to disconnect
                    // both.
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_NodeCollapsedDelegate = ((__DocSolExplorer_NodeCollapsedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_NodeCollapsedDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        // Counts helpers of every event. With one NodeExpanded helper and one
                        // NodeCollapsed helper, removing the collapsed handler sees cnt 2, keeps
                        // the connection point, and the NodeExpanded handler keeps receiving
                        // calls.
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_NodeCollapsedDelegate != null) 
                                        && eventSinkHelper.m_NodeCollapsedDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                // Releasing happens only after Unadvise returned. If Unadvise
                                // throws, the helper is already out of the list but the connection
                                // point and both fields are left in place.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_NodeDblClickDelegate; everything else follows the NodeExpanded
        /// pattern, including lazy Init on add.
        /// </summary>
        public event __DocSolExplorer_NodeDblClickEventHandler NodeDblClick {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    // Each helper carries only this one delegate and its own cookie, so the list
                    // entries stay independent of each other.
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_NodeDblClickDelegate = ((__DocSolExplorer_NodeDblClickEventHandler)(System.Delegate.Combine(eventSinkHelper.m_NodeDblClickDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        // The loop stops at the first match. A duplicate handler further down the
                        // list stays advised until another remove is made.
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_NodeDblClickDelegate != null) 
                                        && eventSinkHelper.m_NodeDblClickDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_NodeClickDelegate, a field separate from the one NodeDblClick uses,
        /// so the two click events never match each other's handlers.
        /// </summary>
        public event __DocSolExplorer_NodeClickEventHandler NodeClick {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_NodeClickDelegate = ((__DocSolExplorer_NodeClickEventHandler)(System.Delegate.Combine(eventSinkHelper.m_NodeClickDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        // With a single listed helper, for example one NodeClick handler, cnt is
                        // 1. After Unadvise the connection point is released and both fields
                        // become null.
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_NodeClickDelegate != null) 
                                        && eventSinkHelper.m_NodeClickDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_MenuPopupAskedDelegate, using the same connection point and list as
        /// every other event.
        /// </summary>
        public event __DocSolExplorer_MenuPopupAskedEventHandler MenuPopupAsked {
            add {
                lock (this) {
                    // A null connection point here means either that no handler was ever added or
                    // that the last one was removed; both cases take the Init path.
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_MenuPopupAskedDelegate = ((__DocSolExplorer_MenuPopupAskedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_MenuPopupAskedDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        // If the list was nulled by an earlier teardown, this line is never
                        // reached because the null check above skips the whole loop.
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_MenuPopupAskedDelegate != null) 
                                        && eventSinkHelper.m_MenuPopupAskedDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_MruPopupAskedDelegate, separate from the m_MenuPopupAskedDelegate
        /// field used by MenuPopupAsked.
        /// </summary>
        public event __DocSolExplorer_MruPopupAskedEventHandler MruPopupAsked {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_MruPopupAskedDelegate = ((__DocSolExplorer_MruPopupAskedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_MruPopupAskedDelegate, value)));
                    // The list order is the order of adds across all events, and removes search it
                    // from the start.
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_MruPopupAskedDelegate != null) 
                                        && eventSinkHelper.m_MruPopupAskedDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_DeleteAskedDelegate; add and remove follow the shared pattern.
        /// </summary>
        public event __DocSolExplorer_DeleteAskedEventHandler DeleteAsked {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    // The out parameter of Advise receives the cookie. mCookie starts at 0 only
                    // because C# requires out arguments to be declared first.
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_DeleteAskedDelegate = ((__DocSolExplorer_DeleteAskedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_DeleteAskedDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_DeleteAskedDelegate != null) 
                                        && eventSinkHelper.m_DeleteAskedDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                // Any other helper still listed, for this or another event, keeps
                                // the connection point alive.
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_RenameAskedDelegate; add and remove follow the shared pattern.
        /// </summary>
        public event __DocSolExplorer_RenameAskedEventHandler RenameAsked {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_RenameAskedDelegate = ((__DocSolExplorer_RenameAskedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_RenameAskedDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            // Only a helper whose m_RenameAskedDelegate is set and equal to value
                            // is removed. Handlers of other events are left untouched even if they
                            // are the same method.
                            if (((eventSinkHelper.m_RenameAskedDelegate != null) 
                                        && eventSinkHelper.m_RenameAskedDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_ToolbarButtonClickedDelegate; add and remove follow the shared
        /// pattern.
        /// </summary>
        public event __DocSolExplorer_ToolbarButtonClickedEventHandler ToolbarButtonClicked {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_ToolbarButtonClickedDelegate = ((__DocSolExplorer_ToolbarButtonClickedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_ToolbarButtonClickedDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    // Removing while nothing is connected is a no-op rather than an error, so a
                    // remove without a prior add is harmless.
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_ToolbarButtonClickedDelegate != null) 
                                        && eventSinkHelper.m_ToolbarButtonClickedDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_AfterLabelEditDelegate; add and remove follow the shared pattern.
        /// </summary>
        public event __DocSolExplorer_AfterLabelEditEventHandler AfterLabelEdit {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_AfterLabelEditDelegate = ((__DocSolExplorer_AfterLabelEditEventHandler)(System.Delegate.Combine(eventSinkHelper.m_AfterLabelEditDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_AfterLabelEditDelegate != null) 
                                        && eventSinkHelper.m_AfterLabelEditDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                // Release runs while the lock is still held, so no add can reuse
                                // the connection point between Unadvise and the nulling below.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_NaviPaneNodeDblClickedDelegate, separate from the NodeDblClick field,
        /// so the two double-click events keep separate handlers.
        /// </summary>
        public event __DocSolExplorer_NaviPaneNodeDblClickedEventHandler NaviPaneNodeDblClicked {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    // The cookie is stored right after Advise and before the list append, so a
                    // listed helper never lacks a cookie.
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_NaviPaneNodeDblClickedDelegate = ((__DocSolExplorer_NaviPaneNodeDblClickedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_NaviPaneNodeDblClickedDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_NaviPaneNodeDblClickedDelegate != null) 
                                        && eventSinkHelper.m_NaviPaneNodeDblClickedDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_NaviPaneToggleNodeGroupingDelegate; add and remove follow the shared
        /// pattern.
        /// </summary>
        public event __DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler NaviPaneToggleNodeGrouping {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_NaviPaneToggleNodeGroupingDelegate = ((__DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler)(System.Delegate.Combine(eventSinkHelper.m_NaviPaneToggleNodeGroupingDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        // For example, with one handler on each of two events, removing either one
                        // sees cnt 2 and keeps the connection point. Removing the other afterwards
                        // sees cnt 1 and tears it down.
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_NaviPaneToggleNodeGroupingDelegate != null) 
                                        && eventSinkHelper.m_NaviPaneToggleNodeGroupingDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_NaviPaneOnKeyDownDelegate, separate from the field used by the
        /// KeyDown event at the end of the class.
        /// </summary>
        public event __DocSolExplorer_NaviPaneOnKeyDownEventHandler NaviPaneOnKeyDown {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_NaviPaneOnKeyDownDelegate = ((__DocSolExplorer_NaviPaneOnKeyDownEventHandler)(System.Delegate.Combine(eventSinkHelper.m_NaviPaneOnKeyDownDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_NaviPaneOnKeyDownDelegate != null) 
                                        && eventSinkHelper.m_NaviPaneOnKeyDownDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_NaviPaneStartNodeSearchDelegate; add and remove follow the shared
        /// pattern.
        /// </summary>
        public event __DocSolExplorer_NaviPaneStartNodeSearchEventHandler NaviPaneStartNodeSearch {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_NaviPaneStartNodeSearchDelegate = ((__DocSolExplorer_NaviPaneStartNodeSearchEventHandler)(System.Delegate.Combine(eventSinkHelper.m_NaviPaneStartNodeSearchDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_NaviPaneStartNodeSearchDelegate != null) 
                                        && eventSinkHelper.m_NaviPaneStartNodeSearchDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                // After this teardown every event is disconnected at once, because
                                // all of them share this connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_NaviPanePopupAskedDelegate, separate from the MenuPopupAsked and
        /// MruPopupAsked fields.
        /// </summary>
        public event __DocSolExplorer_NaviPanePopupAskedEventHandler NaviPanePopupAsked {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_NaviPanePopupAskedDelegate = ((__DocSolExplorer_NaviPanePopupAskedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_NaviPanePopupAskedDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_NaviPanePopupAskedDelegate != null) 
                                        && eventSinkHelper.m_NaviPanePopupAskedDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_NaviPaneHistorySizeChangedDelegate; add and remove follow the shared
        /// pattern.
        /// </summary>
        public event __DocSolExplorer_NaviPaneHistorySizeChangedEventHandler NaviPaneHistorySizeChanged {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_NaviPaneHistorySizeChangedDelegate = ((__DocSolExplorer_NaviPaneHistorySizeChangedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_NaviPaneHistorySizeChangedDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_NaviPaneHistorySizeChangedDelegate != null) 
                                        && eventSinkHelper.m_NaviPaneHistorySizeChangedDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_RefreshAskedDelegate; add and remove follow the shared pattern.
        /// </summary>
        public event __DocSolExplorer_RefreshAskedEventHandler RefreshAsked {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_RefreshAskedDelegate = ((__DocSolExplorer_RefreshAskedEventHandler)(System.Delegate.Combine(eventSinkHelper.m_RefreshAskedDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_RefreshAskedDelegate != null) 
                                        && eventSinkHelper.m_RefreshAskedDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handlers go into m_KeyDownDelegate, separate from m_NaviPaneOnKeyDownDelegate, so the
        /// two key events never remove each other's handlers.
        /// </summary>
        public event __DocSolExplorer_KeyDownEventHandler KeyDown {
            add {
                lock (this) {
                    if ((m_ConnectionPoint == null)) {
                        Init();
                    }
                    __DocSolExplorer_SinkHelper eventSinkHelper = new __DocSolExplorer_SinkHelper();
                    int mCookie = 0;
                    m_ConnectionPoint.Advise(eventSinkHelper, out mCookie);
                    eventSinkHelper.m_dwCookie = mCookie;
                    eventSinkHelper.m_KeyDownDelegate = ((__DocSolExplorer_KeyDownEventHandler)(System.Delegate.Combine(eventSinkHelper.m_KeyDownDelegate, value)));
                    m_aEventSinkHelpers.Add(eventSinkHelper);
                }
            }
            remove {
                lock (this) {
                    if ((m_aEventSinkHelpers != null)) {
                        int cnt = m_aEventSinkHelpers.Count;
                        int i = 0;
                        for (
                        ; (i < cnt); i = (i + 1)
                        ) {
                            __DocSolExplorer_SinkHelper eventSinkHelper = ((__DocSolExplorer_SinkHelper)(m_aEventSinkHelpers[i]));
                            if (((eventSinkHelper.m_KeyDownDelegate != null) 
                                        && eventSinkHelper.m_KeyDownDelegate.Equals(value))) {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((cnt > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Only stores the source object cast to IConnectionPointContainer; no connection is made
        /// until a handler is added. A source that does not support that interface makes the cast
        /// throw InvalidCastException.
        /// </summary>
        public __DocSolExplorer_EventProvider(object ARG_CPContainer) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(ARG_CPContainer));
        }
        
        /// <summary>
        /// Finds a non-public instance method named Finalize by reflection and invokes it on this
        /// object, then calls GC.SuppressFinalize so the garbage collector skips finalizing it.
        /// Dispose itself neither unadvises helpers nor clears the fields.
        /// </summary>
        public void Dispose() {
            typeof(__DocSolExplorer_EventProvider).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}
#pragma warning restore 1591
