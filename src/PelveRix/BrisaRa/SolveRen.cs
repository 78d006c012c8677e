/*
 * Connects .NET delegates to events raised by a COM source object, with one provider class for
 * each of two event sets. Each provider wraps the source as an IConnectionPointContainer. On the
 * first add_ call it looks up one connection point and creates a list of sink helpers. Each add_
 * call makes a new sink helper that holds that single delegate, registers it with Advise and keeps
 * the returned cookie. Each remove_ call finds the first helper holding an equal delegate,
 * unregisters it by its cookie and, if it was the last one, releases the connection point so the
 * next add_ starts over. Each provider locks on its own instance for all of this, so one thread at
 * a time changes its fields.
 */
#pragma warning disable 1591

namespace BrisaRa
{
    using System;
    using System.Runtime.InteropServices;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices.ComTypes;

    internal sealed partial class __CRevStr_EventProvider : __CRevStr_Event, System.IDisposable
    {
        /// <summary>
        /// The COM source as given to the constructor; only Init reads it, to find the connection
        /// point.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One sink helper per active subscription, in the order they were added. It is null before
        /// the first add_ and again after the last subscription is removed, so every remove_ method
        /// checks it for null first.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// The connection point the sink helpers are advised on. A null value means "not
        /// connected", and every add_ method tests it to decide whether Init must run first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up the connection point for the outgoing interface identified by the GUID below
        /// and starts an empty helper list. It runs only from add_ methods, inside the lock, while
        /// m_ConnectionPoint is null; that is also the state after the last remove_, so replacing
        /// the list here never drops a live helper.
        /// </summary>
        private void Init()
        {
            IConnectionPoint tmpConnectionPoint = null;
            Guid tmpIID;

            // Guid(byte[]) needs exactly 16 bytes, or it throws; the bytes are used as given and
            // must match the interface the source exposes.
            tmpIID = new Guid(new byte[] {
                231, 183, 29, 98, 238, 25, 24, 75, 183, 124, 180, 167, 188, 241, 211, 52
            });

            // A failing HRESULT from FindConnectionPoint is raised as an exception. Both fields
            // below then keep their old values, the calling add_ does not advise, and its finally
            // block still releases the lock.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
            m_ConnectionPoint = tmpConnectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Each call adds a separate subscription, even when the same handler was added before;
        /// each gets its own helper and cookie, so each needs its own remove_ call.
        /// </summary>
        public void add_FindMenuPopupAsked(__CRevStr_FindMenuPopupAskedEventHandler handler)
        {
            // Every add_ and remove_ method of this class takes the same lock on this instance, so
            // Init, Advise and list changes never interleave between threads.
            System.Threading.Monitor.Enter(this);
            try
            {
                // This lazy connect runs the first time any event of this class is subscribed, and
                // again after a remove_ released the connection point.
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __CRevStr_SinkHelper tmpSinkHelper = new __CRevStr_SinkHelper();
                int tmpCookie = 0;
                // From this call the source can invoke the helper. The cookie identifies this one
                // connection and is the only handle remove_ can pass to Unadvise. If Advise
                // throws, the helper is never added to the list.
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // Only this event's delegate field is set, and the other delegate fields stay
                // null. That is how a remove_ method tells which event a helper serves.
                tmpSinkHelper.m_FindMenuPopupAskedDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Detaches at most one subscription per call: the first helper, in add order, whose
        /// delegate for this event equals the handler. For example, a handler added twice leaves
        /// two helpers; the first remove call drops one, and a second call drops the other.
        /// </summary>
        public void remove_FindMenuPopupAsked(__CRevStr_FindMenuPopupAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // A null list means nothing is subscribed yet, or everything was removed, so the
                // call does nothing. A handler that was never added also leaves all state
                // unchanged, because the loop finds no match.
                if (m_aEventSinkHelpers != null)
                {
                    // tmpCount is the count before any removal. The loop always breaks right after
                    // RemoveAt, so this old count is never used to index the shortened list.
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __CRevStr_SinkHelper tmpSinkHelper = (__CRevStr_SinkHelper)m_aEventSinkHelpers[i];
                        // Delegate equality compares target and method, so a new delegate built
                        // for the same method on the same object matches the stored one.
                        if ((!(tmpSinkHelper.m_FindMenuPopupAskedDelegate == null) && tmpSinkHelper.m_FindMenuPopupAskedDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            // Unadvise with the stored cookie stops the source from calling this
                            // helper. The helper is already out of the list, so it is not
                            // reachable through the provider either way.
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Because tmpCount was taken before RemoveAt, a value above 1 means
                            // other helpers remain, and the connection stays open. For example,
                            // with three subscriptions the removals see counts 3 and 2 and only
                            // leave the loop; the third sees 1 and falls through to release.
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            // Releases this provider's reference to the connection point object
                            // now, rather than waiting for garbage collection.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            // Nulling both fields puts the provider back in its starting state:
                            // remove_ calls become no-ops, and the next add_ runs Init again.
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same subscription steps as add_FindMenuPopupAsked; it stores the handler in the
        /// SelectInCode slot of a new helper, sharing the connection point and list.
        /// </summary>
        public void add_SelectInCode(__CRevStr_SelectInCodeEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __CRevStr_SinkHelper tmpSinkHelper = new __CRevStr_SinkHelper();
                int tmpCookie = 0;
                // Helpers for both events of this class are advised on the same connection point,
                // so each one receives every callback the source sends. The delegate fields decide
                // which handler a callback reaches.
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_SelectInCodeDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Mirrors remove_FindMenuPopupAsked, matching on the SelectInCode slot instead.
        /// </summary>
        public void remove_SelectInCode(__CRevStr_SelectInCodeEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __CRevStr_SinkHelper tmpSinkHelper = (__CRevStr_SinkHelper)m_aEventSinkHelpers[i];
                        // Helpers created by add_FindMenuPopupAsked have a null SelectInCode slot,
                        // so the null test skips them before Equals is called.
                        if ((!(tmpSinkHelper.m_SelectInCodeDelegate == null) && tmpSinkHelper.m_SelectInCodeDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount > 1)
                            {
                                // Other subscriptions, of either event, still rely on the
                                // connection point, so it is kept.
                                break;
                            }
                            // Reached only when this was the sole subscription of any event in
                            // this class.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Casting to IConnectionPointContainer throws InvalidCastException if the object does not
        /// support that interface. No connection is made here; that waits for the first add_ call.
        /// </summary>
        public __CRevStr_EventProvider(object container)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }
        /// <summary>
        /// Uses reflection to find a non-public instance method named Finalize and invokes it
        /// directly, then calls SuppressFinalize so the garbage collector does not run finalization
        /// for this object again.
        /// </summary>
        public void Dispose()
        {
            this.GetType().GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }

    internal sealed partial class __DocCrossRefs_EventProvider : __DocCrossRefs_Event, System.IDisposable
    {
        /// <summary>
        /// The COM source whose connection point Init looks up for this class's ten events.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Sink helpers for all ten events of this class, one per subscription; null before the
        /// first add_ and after the last remove_.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Shared by all ten events of this class; null means not connected, which makes the next
        /// add_ call Init.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Same steps as the other provider's Init, for a different outgoing interface. It runs
        /// only under the lock, and only when m_ConnectionPoint is null.
        /// </summary>
        private void Init()
        {
            IConnectionPoint tmpConnectionPoint = null;
            Guid tmpIID;

            // These 16 bytes form the interface ID passed to FindConnectionPoint; the source must
            // expose a connection point for exactly this ID.
            tmpIID = new Guid(new byte[] {
                91, 138, 209, 213, 61, 156, 96, 70, 147, 94, 193, 58, 147, 5, 164, 128
            });

            m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
            m_ConnectionPoint = tmpConnectionPoint;
            // The list is created together with the connection point, so the two are non-null
            // together after every successful Init.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Each call makes a new helper with its own cookie, holding the handler in the
        /// FindMenuPopupAsked slot.
        /// </summary>
        public void add_FindMenuPopupAsked(__DocCrossRefs_FindMenuPopupAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __DocCrossRefs_SinkHelper tmpSinkHelper = new __DocCrossRefs_SinkHelper();
                int tmpCookie = 0;
                // The cookie is stored before the helper joins the list, so every listed helper
                // has a cookie that remove_ can pass to Unadvise.
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_FindMenuPopupAskedDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Finds the first listed helper whose FindMenuPopupAsked slot equals the handler,
        /// unadvises it, and releases the connection if it was the last subscription.
        /// </summary>
        public void remove_FindMenuPopupAsked(__DocCrossRefs_FindMenuPopupAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __DocCrossRefs_SinkHelper tmpSinkHelper = (__DocCrossRefs_SinkHelper)m_aEventSinkHelpers[i];
                        if ((!(tmpSinkHelper.m_FindMenuPopupAskedDelegate == null) && tmpSinkHelper.m_FindMenuPopupAskedDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as the other add_ methods; only the FindNewAsked slot of the new helper is
        /// set.
        /// </summary>
        public void add_FindNewAsked(__DocCrossRefs_FindNewAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __DocCrossRefs_SinkHelper tmpSinkHelper = new __DocCrossRefs_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_FindNewAskedDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one FindNewAsked subscription per call; other events' helpers have a null slot
        /// here and are skipped.
        /// </summary>
        public void remove_FindNewAsked(__DocCrossRefs_FindNewAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __DocCrossRefs_SinkHelper tmpSinkHelper = (__DocCrossRefs_SinkHelper)m_aEventSinkHelpers[i];
                        if ((!(tmpSinkHelper.m_FindNewAskedDelegate == null) && tmpSinkHelper.m_FindNewAskedDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Helpers for any of the ten events count toward tmpCount, so the
                            // connection stays open while any subscription of this class remains.
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Registers a FindSelectInCode handler through a new helper and cookie; Init runs first if
        /// the provider is not connected.
        /// </summary>
        public void add_FindSelectInCode(__DocCrossRefs_FindSelectInCodeEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __DocCrossRefs_SinkHelper tmpSinkHelper = new __DocCrossRefs_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_FindSelectInCodeDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Scans for a matching FindSelectInCode slot; with no match, or a null list, nothing
        /// changes.
        /// </summary>
        public void remove_FindSelectInCode(__DocCrossRefs_FindSelectInCodeEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __DocCrossRefs_SinkHelper tmpSinkHelper = (__DocCrossRefs_SinkHelper)m_aEventSinkHelpers[i];
                        if ((!(tmpSinkHelper.m_FindSelectInCodeDelegate == null) && tmpSinkHelper.m_FindSelectInCodeDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Stores the handler in the NewFind slot of a new helper advised on the shared connection
        /// point.
        /// </summary>
        public void add_NewFind(__DocCrossRefs_NewFindEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __DocCrossRefs_SinkHelper tmpSinkHelper = new __DocCrossRefs_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_NewFindDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Only the first equal NewFind handler is removed, so a handler added n times needs n
        /// calls.
        /// </summary>
        public void remove_NewFind(__DocCrossRefs_NewFindEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __DocCrossRefs_SinkHelper tmpSinkHelper = (__DocCrossRefs_SinkHelper)m_aEventSinkHelpers[i];
                        if ((!(tmpSinkHelper.m_NewFindDelegate == null) && tmpSinkHelper.m_NewFindDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Refresh subscriptions follow the same path: lock, lazy Init, Advise, store cookie and
        /// delegate, append to list.
        /// </summary>
        public void add_Refresh(__DocCrossRefs_RefreshEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __DocCrossRefs_SinkHelper tmpSinkHelper = new __DocCrossRefs_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_RefreshDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Detaches one Refresh handler. When the list held just that helper, the connection point
        /// is released and both fields are nulled.
        /// </summary>
        public void remove_Refresh(__DocCrossRefs_RefreshEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __DocCrossRefs_SinkHelper tmpSinkHelper = (__DocCrossRefs_SinkHelper)m_aEventSinkHelpers[i];
                        if ((!(tmpSinkHelper.m_RefreshDelegate == null) && tmpSinkHelper.m_RefreshDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds a CollapseAll subscription; the lock is released in finally even if Init or Advise
        /// throws.
        /// </summary>
        public void add_CollapseAll(__DocCrossRefs_CollapseAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __DocCrossRefs_SinkHelper tmpSinkHelper = new __DocCrossRefs_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_CollapseAllDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first helper holding an equal CollapseAll delegate, unadvising it by its
        /// stored cookie.
        /// </summary>
        public void remove_CollapseAll(__DocCrossRefs_CollapseAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __DocCrossRefs_SinkHelper tmpSinkHelper = (__DocCrossRefs_SinkHelper)m_aEventSinkHelpers[i];
                        if ((!(tmpSinkHelper.m_CollapseAllDelegate == null) && tmpSinkHelper.m_CollapseAllDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds an ExpandAll subscription with its own helper and cookie.
        /// </summary>
        public void add_ExpandAll(__DocCrossRefs_ExpandAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __DocCrossRefs_SinkHelper tmpSinkHelper = new __DocCrossRefs_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_ExpandAllDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one ExpandAll subscription; the break after RemoveAt keeps the loop from using
        /// the count taken before removal.
        /// </summary>
        public void remove_ExpandAll(__DocCrossRefs_ExpandAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __DocCrossRefs_SinkHelper tmpSinkHelper = (__DocCrossRefs_SinkHelper)m_aEventSinkHelpers[i];
                        if ((!(tmpSinkHelper.m_ExpandAllDelegate == null) && tmpSinkHelper.m_ExpandAllDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds a HistorySearch subscription; only the HistorySearch slot of the new helper is set.
        /// </summary>
        public void add_HistorySearch(__DocCrossRefs_HistorySearchEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __DocCrossRefs_SinkHelper tmpSinkHelper = new __DocCrossRefs_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_HistorySearchDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one HistorySearch subscription. If it was the only subscription left in this
        /// class, the connection point is released and the next add_ reconnects.
        /// </summary>
        public void remove_HistorySearch(__DocCrossRefs_HistorySearchEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __DocCrossRefs_SinkHelper tmpSinkHelper = (__DocCrossRefs_SinkHelper)m_aEventSinkHelpers[i];
                        if ((!(tmpSinkHelper.m_HistorySearchDelegate == null) && tmpSinkHelper.m_HistorySearchDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds a Highlight subscription through a new helper advised on the shared connection
        /// point.
        /// </summary>
        public void add_Highlight(__DocCrossRefs_HighlightEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __DocCrossRefs_SinkHelper tmpSinkHelper = new __DocCrossRefs_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_HighlightDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first helper whose Highlight slot equals the handler; helpers for other
        /// events are skipped by the null test.
        /// </summary>
        public void remove_Highlight(__DocCrossRefs_HighlightEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __DocCrossRefs_SinkHelper tmpSinkHelper = (__DocCrossRefs_SinkHelper)m_aEventSinkHelpers[i];
                        if ((!(tmpSinkHelper.m_HighlightDelegate == null) && tmpSinkHelper.m_HighlightDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds a ClearAll subscription, connecting first through Init if needed.
        /// </summary>
        public void add_ClearAll(__DocCrossRefs_ClearAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __DocCrossRefs_SinkHelper tmpSinkHelper = new __DocCrossRefs_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_ClearAllDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one ClearAll subscription, and drops the connection point when no other
        /// subscription of this class remains.
        /// </summary>
        public void remove_ClearAll(__DocCrossRefs_ClearAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < tmpCount; i++)
                    {
                        __DocCrossRefs_SinkHelper tmpSinkHelper = (__DocCrossRefs_SinkHelper)m_aEventSinkHelpers[i];
                        if ((!(tmpSinkHelper.m_ClearAllDelegate == null) && tmpSinkHelper.m_ClearAllDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount > 1)
                            {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;

                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Throws InvalidCastException for a source that does not support
        /// IConnectionPointContainer; connecting waits for the first add_ call.
        /// </summary>
        public __DocCrossRefs_EventProvider(object container)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }
        /// <summary>
        /// Finds and invokes a non-public instance method named Finalize through reflection, then
        /// suppresses finalization so the garbage collector does not run it again.
        /// </summary>
        public void Dispose()
        {
            this.GetType().GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}
