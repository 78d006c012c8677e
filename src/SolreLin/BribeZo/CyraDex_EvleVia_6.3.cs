/*
 * Connects .NET delegate handlers to a COM object's outgoing events through the standard
 * connection-point mechanism. Each provider class wraps an object that must implement
 * IConnectionPointContainer and, on the first handler added, looks up one connection point for a
 * fixed event-interface ID. Every add creates a fresh sink helper that holds one delegate,
 * subscribes it with Advise and keeps the returned cookie in a shared list. Every remove finds the
 * first helper holding an equal delegate, unsubscribes it with that cookie and, once the list is
 * empty, releases the connection point so a later add starts over. All of this runs under a lock
 * on the provider instance, so adds and removes on one provider are serialized.
 */
namespace BribeZo
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using Microsoft.Win32;

    #region IEventProvider Implementation
    internal sealed partial class __DocXMLAnalyzer_EventProvider : __DocXMLAnalyzer_Event, IDisposable
    {
        /// <summary>
        /// Set only by the constructor and used only by Init to locate the event connection point.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One sink helper per subscribed handler, across every event of this class, kept so
        /// removal can find the cookie for Unadvise; null before the first add and again after the
        /// last remove.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Lazily obtained connection point shared by all events of this class; a null value is
        /// what tells an add method to run Init first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Must run before any Advise: it fills in the connection point and creates the helper list
        /// together, which is the pair the add and remove methods rely on.
        /// </summary>
        private void Init()
        {
            IConnectionPoint tmpConnectionPoint = null;
            // Interface ID of the outgoing event interface whose connection point is requested
            // from the container.
            Guid tmpIID = new Guid(new byte[] { 0x7, 0xc9, 0x8e, 0xdd, 0xb5, 0x4e, 0xb3, 0x41, 0x91, 0x80, 0xf8, 0xd4, 0xef, 0x3f, 0x8a, 0x81 });

            // The container returns the matching connection point through the out parameter, and
            // that single point serves every event handled by this class.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
            m_ConnectionPoint = (IConnectionPoint)tmpConnectionPoint;
            // The list is created only here, so it exists exactly while a connection point is
            // held.
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Each call subscribes a new sink even if the same handler is already present, so adding
        /// one handler twice yields two helpers and two cookies.
        /// </summary>
        public void add_FindMenuPopupAsked(__DocXMLAnalyzer_FindMenuPopupAskedEventHandler handler)
        {
            lock (this)
            {
                // Covers both the first add ever and the first add after the last remove released
                // the point.
                if (null == m_ConnectionPoint) Init();

                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int cookie = 0;
                // Advise hands the helper to the COM side as the event sink and returns a cookie
                // identifying this one subscription.
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                // The cookie is stored on the helper because Unadvise needs exactly this value to
                // detach this sink later.
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_FindMenuPopupAskedDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        /// <summary>
        /// Removes at most one subscription: the first helper whose delegate for this event equals
        /// the handler; a handler not present, or null, leaves everything unchanged.
        /// </summary>
        public void remove_FindMenuPopupAsked(__DocXMLAnalyzer_FindMenuPopupAskedEventHandler handler)
        {
            lock (this)
            {
                // Nothing has been added since construction or since the last full release, so
                // there is nothing to detach.
                if (null == m_aEventSinkHelpers) return;

                // Count is read before RemoveAt, so it is the size including the helper about to
                // be removed.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; index++)
                {
                    __DocXMLAnalyzer_SinkHelper tmpSinkHelper = (__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[index]);
                    // Helpers created for other events have a null delegate in this field and are
                    // skipped, so only subscriptions to this event can match.
                    if ((null != tmpSinkHelper.m_FindMenuPopupAskedDelegate) && (tmpSinkHelper.m_FindMenuPopupAskedDelegate.Equals(handler)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                        // True when the removed helper was the only one left, e.g. with two
                        // helpers the first remove sees 2 and keeps the point, the next sees 1 and
                        // releases it; the count covers helpers of every event, not just this one.
                        if (1 >= count)
                        {
                            // Releases the runtime wrapper for the connection point, and the two
                            // nulls put the provider back in its pre-Init state for the next add.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        // Leaving right after RemoveAt keeps the loop from reading shifted indexes
                        // or a list that may now be null.
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Same subscription steps as the other add methods, storing the handler in the
        /// FindNewAsked slot of a new helper.
        /// </summary>
        public void add_FindNewAsked(__DocXMLAnalyzer_FindNewAskedEventHandler handler)
        {
            lock (this)
            {
                if (null == m_ConnectionPoint) Init();

                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_FindNewAskedDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        /// <summary>
        /// Matches only helpers whose FindNewAsked slot holds an equal delegate, and releases the
        /// shared point if that helper was the last of any kind.
        /// </summary>
        public void remove_FindNewAsked(__DocXMLAnalyzer_FindNewAskedEventHandler handler)
        {
            lock (this)
            {
                if (null == m_aEventSinkHelpers) return;

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; index++)
                {
                    __DocXMLAnalyzer_SinkHelper tmpSinkHelper = (__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[index]);
                    if ((null != tmpSinkHelper.m_FindNewAskedDelegate) && (tmpSinkHelper.m_FindNewAskedDelegate.Equals(handler)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                        if (1 >= count)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Subscribes a new sink carrying only the FindSelectInCode handler; the connection point
        /// is shared with all other events of this class.
        /// </summary>
        public void add_FindSelectInCode(__DocXMLAnalyzer_FindSelectInCodeEventHandler handler)
        {
            lock (this)
            {
                if (null == m_ConnectionPoint) Init();

                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_FindSelectInCodeDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        /// <summary>
        /// Detaches the first FindSelectInCode helper equal to the handler; later duplicates stay
        /// subscribed until removed by further calls.
        /// </summary>
        public void remove_FindSelectInCode(__DocXMLAnalyzer_FindSelectInCodeEventHandler handler)
        {
            lock (this)
            {
                if (null == m_aEventSinkHelpers) return;

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; index++)
                {
                    __DocXMLAnalyzer_SinkHelper tmpSinkHelper = (__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[index]);
                    if ((null != tmpSinkHelper.m_FindSelectInCodeDelegate) && (tmpSinkHelper.m_FindSelectInCodeDelegate.Equals(handler)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                        if (1 >= count)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Adds a separate helper and cookie for the NewXmlAnalysis handler, initializing the
        /// connection point on demand.
        /// </summary>
        public void add_NewXmlAnalysis(__DocXMLAnalyzer_NewXmlAnalysisEventHandler handler)
        {
            lock (this)
            {
                if (null == m_ConnectionPoint) Init();

                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_NewXmlAnalysisDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        /// <summary>
        /// Removes one NewXmlAnalysis subscription; the release branch depends on the total helper
        /// count, not on how many NewXmlAnalysis handlers remain.
        /// </summary>
        public void remove_NewXmlAnalysis(__DocXMLAnalyzer_NewXmlAnalysisEventHandler handler)
        {
            lock (this)
            {
                if (null == m_aEventSinkHelpers) return;

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; index++)
                {
                    __DocXMLAnalyzer_SinkHelper tmpSinkHelper = (__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[index]);
                    if ((null != tmpSinkHelper.m_NewXmlAnalysisDelegate) && (tmpSinkHelper.m_NewXmlAnalysisDelegate.Equals(handler)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                        if (1 >= count)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Subscribes the Refresh handler through its own helper so it can be unadvised
        /// independently of the others.
        /// </summary>
        public void add_Refresh(__DocXMLAnalyzer_RefreshEventHandler handler)
        {
            lock (this)
            {
                if (null == m_ConnectionPoint) Init();

                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_RefreshDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        /// <summary>
        /// Finds the Refresh helper by delegate equality, unadvises it with its stored cookie, and
        /// tears down the point when the list empties.
        /// </summary>
        public void remove_Refresh(__DocXMLAnalyzer_RefreshEventHandler handler)
        {
            lock (this)
            {
                if (null == m_aEventSinkHelpers) return;

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; index++)
                {
                    __DocXMLAnalyzer_SinkHelper tmpSinkHelper = (__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[index]);
                    if ((null != tmpSinkHelper.m_RefreshDelegate) && (tmpSinkHelper.m_RefreshDelegate.Equals(handler)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                        if (1 >= count)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Creates a helper whose only set delegate is the CollapseAll handler and records its
        /// cookie in the shared list.
        /// </summary>
        public void add_CollapseAll(__DocXMLAnalyzer_CollapseAllEventHandler handler)
        {
            lock (this)
            {
                if (null == m_ConnectionPoint) Init();

                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_CollapseAllDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        /// <summary>
        /// Detaches one CollapseAll subscription; other events' helpers are untouched because their
        /// CollapseAll slot is null.
        /// </summary>
        public void remove_CollapseAll(__DocXMLAnalyzer_CollapseAllEventHandler handler)
        {
            lock (this)
            {
                if (null == m_aEventSinkHelpers) return;

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; index++)
                {
                    __DocXMLAnalyzer_SinkHelper tmpSinkHelper = (__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[index]);
                    if ((null != tmpSinkHelper.m_CollapseAllDelegate) && (tmpSinkHelper.m_CollapseAllDelegate.Equals(handler)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                        if (1 >= count)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Subscribes the ExpandAll handler with a new sink and cookie, after lazily initializing
        /// if needed.
        /// </summary>
        public void add_ExpandAll(__DocXMLAnalyzer_ExpandAllEventHandler handler)
        {
            lock (this)
            {
                if (null == m_ConnectionPoint) Init();

                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_ExpandAllDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        /// <summary>
        /// Removes the first matching ExpandAll helper and releases the connection point once no
        /// helpers of any event remain.
        /// </summary>
        public void remove_ExpandAll(__DocXMLAnalyzer_ExpandAllEventHandler handler)
        {
            lock (this)
            {
                if (null == m_aEventSinkHelpers) return;

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; index++)
                {
                    __DocXMLAnalyzer_SinkHelper tmpSinkHelper = (__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[index]);
                    if ((null != tmpSinkHelper.m_ExpandAllDelegate) && (tmpSinkHelper.m_ExpandAllDelegate.Equals(handler)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                        if (1 >= count)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Adds a ClearAll subscription using the same Advise-then-record sequence as every other
        /// add.
        /// </summary>
        public void add_ClearAll(__DocXMLAnalyzer_ClearAllEventHandler handler)
        {
            lock (this)
            {
                if (null == m_ConnectionPoint) Init();

                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_ClearAllDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        /// <summary>
        /// Detaches one ClearAll helper; when it was the last helper overall, the provider returns
        /// to its uninitialized state.
        /// </summary>
        public void remove_ClearAll(__DocXMLAnalyzer_ClearAllEventHandler handler)
        {
            lock (this)
            {
                if (null == m_aEventSinkHelpers) return;

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; index++)
                {
                    __DocXMLAnalyzer_SinkHelper tmpSinkHelper = (__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[index]);
                    if ((null != tmpSinkHelper.m_ClearAllDelegate) && (tmpSinkHelper.m_ClearAllDelegate.Equals(handler)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                        if (1 >= count)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// The cast fails with InvalidCastException if the object does not implement
        /// IConnectionPointContainer; no connection point is looked up until the first handler is
        /// added.
        /// </summary>
        public __DocXMLAnalyzer_EventProvider(object container)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }
        /// <summary>
        /// Runs Finalize directly and then tells the garbage collector not to run it again for this
        /// instance.
        /// </summary>
        public void Dispose()
        {
            Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
    #endregion

    #region IEventProvider Implementation
    internal sealed partial class __CXmlAnalyzer_EventProvider : __CXmlAnalyzer_Event, IDisposable
    {
        /// <summary>
        /// Used only by this class's Init to find its own event connection point, independent of
        /// the other provider.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Helpers for both events of this class, each holding one delegate and the cookie from its
        /// Advise call; null whenever no handler is subscribed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Shared by both events here; null means Init has not run or the last handler was removed.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Same lazy setup as the other provider but for a different event interface ID, creating
        /// the point and helper list together.
        /// </summary>
        private void Init()
        {
            IConnectionPoint tmpConnectionPoint = null;
            // Event interface ID requested from this container's connection points.
            Guid tmpIID = new Guid(new byte[] { 0xaf, 0x3b, 0x50, 0xa, 0xc5, 0xfd, 0xd, 0x4e, 0x8f, 0xc0, 209, 112, 140, 253, 25, 196 });

            m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
            m_ConnectionPoint = (IConnectionPoint)tmpConnectionPoint;
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Each add makes its own sink helper, so duplicate handlers produce duplicate
        /// subscriptions.
        /// </summary>
        public void add_FindMenuPopupAsked(__CXmlAnalyzer_FindMenuPopupAskedEventHandler handler)
        {
            lock (this)
            {
                if (null == m_ConnectionPoint) Init();

                __CXmlAnalyzer_SinkHelper tmpSinkHelper = new __CXmlAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_FindMenuPopupAskedDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper with an equal FindMenuPopupAsked delegate; with count taken
        /// before RemoveAt, a value of 1 means the list is now empty and the point is released.
        /// </summary>
        public void remove_FindMenuPopupAsked(__CXmlAnalyzer_FindMenuPopupAskedEventHandler handler)
        {
            lock (this)
            {
                if (null == m_aEventSinkHelpers) return;

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; index++)
                {
                    __CXmlAnalyzer_SinkHelper tmpSinkHelper = (__CXmlAnalyzer_SinkHelper)(m_aEventSinkHelpers[index]);
                    if ((null != tmpSinkHelper.m_FindMenuPopupAskedDelegate) && (tmpSinkHelper.m_FindMenuPopupAskedDelegate.Equals(handler)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                        if (1 >= count)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Subscribes the SelectInCode handler through a new helper and stores its cookie for later
        /// Unadvise.
        /// </summary>
        public void add_SelectInCode(__CXmlAnalyzer_SelectInCodeEventHandler handler)
        {
            lock (this)
            {
                if (null == m_ConnectionPoint) Init();

                __CXmlAnalyzer_SinkHelper tmpSinkHelper = new __CXmlAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_SelectInCodeDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        /// <summary>
        /// Detaches one SelectInCode subscription; release happens only when no FindMenuPopupAsked
        /// or SelectInCode helpers remain.
        /// </summary>
        public void remove_SelectInCode(__CXmlAnalyzer_SelectInCodeEventHandler handler)
        {
            lock (this)
            {
                if (null == m_aEventSinkHelpers) return;

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; index++)
                {
                    __CXmlAnalyzer_SinkHelper tmpSinkHelper = (__CXmlAnalyzer_SinkHelper)(m_aEventSinkHelpers[index]);
                    if ((null != tmpSinkHelper.m_SelectInCodeDelegate) && (tmpSinkHelper.m_SelectInCodeDelegate.Equals(handler)))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                        if (1 >= count)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Only stores the container; the connection point is found on the first add, and a
        /// non-container argument fails here with InvalidCastException.
        /// </summary>
        public __CXmlAnalyzer_EventProvider(object container)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }
        /// <summary>
        /// Invokes Finalize immediately and suppresses the collector's own call, so it does not run
        /// a second time.
        /// </summary>
        public void Dispose()
        {
            Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
    #endregion
}
