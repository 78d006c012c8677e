/*
 * Bridges a COM connection point to .NET delegate handlers for the document cross-reference
 * events. The COM container is held only through a weak reference. The first time any handler is
 * added, the provider asks the container for one connection point. Every added handler then gets
 * its own sink helper, which is advised on that connection point and kept, with its cookie, in a
 * list shared by all events. Removing a handler finds its helper by delegate equality and
 * unadvises it; once the last helper is gone the connection point is released, so the next add
 * starts over through Init. All add and remove methods lock on the instance, so changes to the
 * shared list and the connection point happen one at a time.
 */
#pragma warning disable 1591

namespace PelveRix
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;

    [ComVisible(false)]
    internal sealed partial class __DocCrossRefs_EventProvider : __DocCrossRefs_Event, IDisposable
    {
        /// <summary>
        /// Weak reference to the container given to the constructor. It is read only in Init, and
        /// the provider does not keep the container alive by itself.
        /// </summary>
        System.WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per registered handler, for all event kinds together. It is null
        /// before the first add and again after the last remove.
        /// </summary>
        ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Connection point found in Init. Null means no handler is registered, so the next add
        /// must call Init first.
        /// </summary>
        IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Runs the class's Finalize method directly. GC.SuppressFinalize then tells the runtime
        /// not to run the finalizer again for this object.
        /// </summary>
        public void Dispose()
        {
           this.Finalize();
           System.GC.SuppressFinalize(this);
        }


        /// <summary>
        /// Called only from the add methods, under the lock, when m_ConnectionPoint is null. It
        /// builds the interface ID, looks up the matching connection point on the weakly held
        /// container, and starts a fresh, empty helper list.
        /// </summary>
        private void Init()
        {
            IConnectionPoint pCP;
            Guid mIID;
            // FindConnectionPoint takes the interface ID by ref, so it is built into a local Guid
            // first from this fixed 16-byte array.
            mIID = new System.Guid(new byte[] { 17, 178, 30, 241, 26, 113, 31, 77, 165, 33, 225, 239, 27, 234, 212, 51 });
            ((IConnectionPointContainer)(m_wkConnectionPointContainer.Target)).FindConnectionPoint(ref mIID, out pCP);
            m_ConnectionPoint = (IConnectionPoint)pCP;
            // Init makes a new list each time it runs. The previous list was set to null on the
            // last remove, so helpers from an earlier connection point never mix with new ones.
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Registers one handler. Each call makes a new sink helper and a new Advise, even for a
        /// delegate that is already registered. Adding the same handler twice therefore gives two
        /// cookies and two separate registrations, and it takes two removes to undo them.
        /// </summary>
        public void add_FindMenuPopupAsked(__DocCrossRefs_FindMenuPopupAskedEventHandler ev)
        {
            lock(this)
            {
                // Lazy setup: the connection point exists only while at least one handler of any
                // event is registered.
                if(m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocCrossRefs_SinkHelper helper = new __DocCrossRefs_SinkHelper();
                int cookie;
                // Advise hands the helper to the COM source and returns the cookie that Unadvise
                // will need later. The helper is added to the list only after Advise returns, so
                // if Advise throws, the list is unchanged.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                // Only this event's delegate field is set on the helper. The remove methods rely
                // on this to tell apart helpers that belong to different events.
                helper.m_FindMenuPopupAskedDelegate = ev;
                m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes one registration of the given handler: the first helper whose FindMenuPopupAsked
        /// delegate equals ev. If nothing matches, or nothing was ever added, the call does
        /// nothing.
        /// </summary>
        public void remove_FindMenuPopupAsked(__DocCrossRefs_FindMenuPopupAskedEventHandler ev)
        {
            lock(this)
            {
                // Null here means no handler is registered, because the last remove sets the list
                // to null.
                if(m_aEventSinkHelpers != null)
                {
                    // iLen is the count before any removal. The loop breaks right after RemoveAt,
                    // so the shifted indexes are never read with the stale bound.
                    int iLen = m_aEventSinkHelpers.Count;
                    __DocCrossRefs_SinkHelper helper;
                    for(int i=0; i<iLen; i++)
                    {
                        helper = (__DocCrossRefs_SinkHelper) m_aEventSinkHelpers[i];
                        // Helpers registered for other events leave this field null, so the null
                        // check skips them before Equals is called.
                        if((helper.m_FindMenuPopupAskedDelegate != null) && helper.m_FindMenuPopupAskedDelegate.Equals(ev))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            // Unadvise uses the cookie stored at add time. The helper has already
                            // been taken out of the list.
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // iLen <= 1 means the helper just removed was the only one left.
                            // Example: with two helpers, removing one sees iLen 2 and keeps the
                            // connection point; removing the other then sees iLen 1 and releases
                            // it.
                            if(iLen <= 1)
                            {
                                // Drops the runtime wrapper's reference to the connection point,
                                // then nulls both fields. The next add then calls Init and advises
                                // on a newly found connection point.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }

        }

        /// <summary>
        /// Same pattern as add_FindMenuPopupAsked, but the handler is stored in the helper's
        /// FindNewAsked field. The helper shares the list and the connection point with every other
        /// event.
        /// </summary>
        public void add_FindNewAsked(__DocCrossRefs_FindNewAskedEventHandler ev)
        {
            lock(this)
            {
                if(m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocCrossRefs_SinkHelper helper = new __DocCrossRefs_SinkHelper();
                int cookie;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_FindNewAskedDelegate = ev;
                m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Matches only on the FindNewAsked field, so helpers registered for other events never
        /// match here.
        /// </summary>
        public void remove_FindNewAsked(__DocCrossRefs_FindNewAskedEventHandler ev)
        {
            lock(this)
            {
                if(m_aEventSinkHelpers != null)
                {
                    int iLen = m_aEventSinkHelpers.Count;
                    __DocCrossRefs_SinkHelper helper;
                    for(int i=0; i<iLen; i++)
                    {
                        helper = (__DocCrossRefs_SinkHelper) m_aEventSinkHelpers[i];
                        if((helper.m_FindNewAskedDelegate != null) && helper.m_FindNewAskedDelegate.Equals(ev))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // The count covers helpers for all events, so the connection point
                            // stays as long as any handler of any event remains.
                            if(iLen <= 1)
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

        }

        /// <summary>
        /// Registers a FindSelectInCode handler with its own helper and cookie. It calls Init first
        /// if no handler of any event is currently registered.
        /// </summary>
        public void add_FindSelectInCode(__DocCrossRefs_FindSelectInCodeEventHandler ev)
        {
            lock(this)
            {
                if(m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocCrossRefs_SinkHelper helper = new __DocCrossRefs_SinkHelper();
                int cookie;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_FindSelectInCodeDelegate = ev;
                m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes the first helper whose FindSelectInCode delegate equals ev, and does nothing
        /// when no helper matches.
        /// </summary>
        public void remove_FindSelectInCode(__DocCrossRefs_FindSelectInCodeEventHandler ev)
        {
            lock(this)
            {
                if(m_aEventSinkHelpers != null)
                {
                    int iLen = m_aEventSinkHelpers.Count;
                    __DocCrossRefs_SinkHelper helper;
                    for(int i=0; i<iLen; i++)
                    {
                        helper = (__DocCrossRefs_SinkHelper) m_aEventSinkHelpers[i];
                        if((helper.m_FindSelectInCodeDelegate != null) && helper.m_FindSelectInCodeDelegate.Equals(ev))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if(iLen <= 1)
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

        }

        /// <summary>
        /// Registers a NewFind handler. The helper has only its NewFind field set and is appended
        /// to the shared list after Advise succeeds.
        /// </summary>
        public void add_NewFind(__DocCrossRefs_NewFindEventHandler ev)
        {
            lock(this)
            {
                if(m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocCrossRefs_SinkHelper helper = new __DocCrossRefs_SinkHelper();
                int cookie;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_NewFindDelegate = ev;
                m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes one NewFind registration. If ev was added more than once, only the earliest
        /// remaining helper for it goes.
        /// </summary>
        public void remove_NewFind(__DocCrossRefs_NewFindEventHandler ev)
        {
            lock(this)
            {
                if(m_aEventSinkHelpers != null)
                {
                    int iLen = m_aEventSinkHelpers.Count;
                    __DocCrossRefs_SinkHelper helper;
                    for(int i=0; i<iLen; i++)
                    {
                        helper = (__DocCrossRefs_SinkHelper) m_aEventSinkHelpers[i];
                        if((helper.m_NewFindDelegate != null) && helper.m_NewFindDelegate.Equals(ev))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if(iLen <= 1)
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

        }

        /// <summary>
        /// Registers a Refresh handler on the shared connection point, creating the connection
        /// point first if it is null.
        /// </summary>
        public void add_Refresh(__DocCrossRefs_RefreshEventHandler ev)
        {
            lock(this)
            {
                if(m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocCrossRefs_SinkHelper helper = new __DocCrossRefs_SinkHelper();
                int cookie;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_RefreshDelegate = ev;
                m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes one Refresh registration by delegate equality. The connection point is released
        /// only when this helper was the last one in the list.
        /// </summary>
        public void remove_Refresh(__DocCrossRefs_RefreshEventHandler ev)
        {
            lock(this)
            {
                if(m_aEventSinkHelpers != null)
                {
                    int iLen = m_aEventSinkHelpers.Count;
                    __DocCrossRefs_SinkHelper helper;
                    for(int i=0; i<iLen; i++)
                    {
                        helper = (__DocCrossRefs_SinkHelper) m_aEventSinkHelpers[i];
                        if((helper.m_RefreshDelegate != null) && helper.m_RefreshDelegate.Equals(ev))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if(iLen <= 1)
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

        }

        /// <summary>
        /// Registers a CollapseAll handler. Every call advises a new helper, so duplicates are kept
        /// as separate entries.
        /// </summary>
        public void add_CollapseAll(__DocCrossRefs_CollapseAllEventHandler ev)
        {
            lock(this)
            {
                if(m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocCrossRefs_SinkHelper helper = new __DocCrossRefs_SinkHelper();
                int cookie;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_CollapseAllDelegate = ev;
                m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes the first CollapseAll helper that matches ev. The list count checked below
        /// includes helpers of every other event too.
        /// </summary>
        public void remove_CollapseAll(__DocCrossRefs_CollapseAllEventHandler ev)
        {
            lock(this)
            {
                if(m_aEventSinkHelpers != null)
                {
                    int iLen = m_aEventSinkHelpers.Count;
                    __DocCrossRefs_SinkHelper helper;
                    for(int i=0; i<iLen; i++)
                    {
                        helper = (__DocCrossRefs_SinkHelper) m_aEventSinkHelpers[i];
                        if((helper.m_CollapseAllDelegate != null) && helper.m_CollapseAllDelegate.Equals(ev))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if(iLen <= 1)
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

        }

        /// <summary>
        /// Registers an ExpandAll handler. It follows the same lock, lazy Init, Advise and then
        /// list-add order as the other add methods.
        /// </summary>
        public void add_ExpandAll(__DocCrossRefs_ExpandAllEventHandler ev)
        {
            lock(this)
            {
                if(m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocCrossRefs_SinkHelper helper = new __DocCrossRefs_SinkHelper();
                int cookie;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ExpandAllDelegate = ev;
                m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes one ExpandAll registration. When no ExpandAll helper matches, the list and the
        /// connection point are left as they are.
        /// </summary>
        public void remove_ExpandAll(__DocCrossRefs_ExpandAllEventHandler ev)
        {
            lock(this)
            {
                if(m_aEventSinkHelpers != null)
                {
                    int iLen = m_aEventSinkHelpers.Count;
                    __DocCrossRefs_SinkHelper helper;
                    for(int i=0; i<iLen; i++)
                    {
                        helper = (__DocCrossRefs_SinkHelper) m_aEventSinkHelpers[i];
                        if((helper.m_ExpandAllDelegate != null) && helper.m_ExpandAllDelegate.Equals(ev))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if(iLen <= 1)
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

        }

        /// <summary>
        /// Registers a HistorySearch handler with its own sink helper and cookie on the shared
        /// connection point.
        /// </summary>
        public void add_HistorySearch(__DocCrossRefs_HistorySearchEventHandler ev)
        {
            lock(this)
            {
                if(m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocCrossRefs_SinkHelper helper = new __DocCrossRefs_SinkHelper();
                int cookie;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_HistorySearchDelegate = ev;
                m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes the first helper whose HistorySearch delegate equals ev, unadvising it with its
        /// stored cookie.
        /// </summary>
        public void remove_HistorySearch(__DocCrossRefs_HistorySearchEventHandler ev)
        {
            lock(this)
            {
                if(m_aEventSinkHelpers != null)
                {
                    int iLen = m_aEventSinkHelpers.Count;
                    __DocCrossRefs_SinkHelper helper;
                    for(int i=0; i<iLen; i++)
                    {
                        helper = (__DocCrossRefs_SinkHelper) m_aEventSinkHelpers[i];
                        if((helper.m_HistorySearchDelegate != null) && helper.m_HistorySearchDelegate.Equals(ev))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if(iLen <= 1)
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

        }

        /// <summary>
        /// Registers a Highlight handler. It calls Init if this is the first handler, or the first
        /// one after everything was removed.
        /// </summary>
        public void add_Highlight(__DocCrossRefs_HighlightEventHandler ev)
        {
            lock(this)
            {
                if(m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocCrossRefs_SinkHelper helper = new __DocCrossRefs_SinkHelper();
                int cookie;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_HighlightDelegate = ev;
                m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes one Highlight registration. Releasing the connection point here clears the state
        /// for all events, since they share it.
        /// </summary>
        public void remove_Highlight(__DocCrossRefs_HighlightEventHandler ev)
        {
            lock(this)
            {
                if(m_aEventSinkHelpers != null)
                {
                    int iLen = m_aEventSinkHelpers.Count;
                    __DocCrossRefs_SinkHelper helper;
                    for(int i=0; i<iLen; i++)
                    {
                        helper = (__DocCrossRefs_SinkHelper) m_aEventSinkHelpers[i];
                        if((helper.m_HighlightDelegate != null) && helper.m_HighlightDelegate.Equals(ev))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if(iLen <= 1)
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

        }

        /// <summary>
        /// Registers a ClearAll handler. The helper's ClearAll field is the only delegate field set
        /// on it.
        /// </summary>
        public void add_ClearAll(__DocCrossRefs_ClearAllEventHandler ev)
        {
            lock(this)
            {
                if(m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocCrossRefs_SinkHelper helper = new __DocCrossRefs_SinkHelper();
                int cookie;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ClearAllDelegate = ev;
                m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Removes the first matching ClearAll helper. If it was the last helper of any kind, the
        /// connection point is released and both fields return to null.
        /// </summary>
        public void remove_ClearAll(__DocCrossRefs_ClearAllEventHandler ev)
        {
            lock(this)
            {
                if(m_aEventSinkHelpers != null)
                {
                    int iLen = m_aEventSinkHelpers.Count;
                    __DocCrossRefs_SinkHelper helper;
                    for(int i=0; i<iLen; i++)
                    {
                        helper = (__DocCrossRefs_SinkHelper) m_aEventSinkHelpers[i];
                        if((helper.m_ClearAllDelegate != null) && helper.m_ClearAllDelegate.Equals(ev))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if(iLen <= 1)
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

        }

        /// <summary>
        /// The argument must implement IConnectionPointContainer, or the cast throws
        /// InvalidCastException. No COM call happens here; the connection point is looked up on the
        /// first add.
        /// </summary>
        public __DocCrossRefs_EventProvider(Object pContainer)
        {
            // The false argument makes this a short weak reference, so its target is not tracked
            // once the container becomes eligible for finalization.
            m_wkConnectionPointContainer = new System.WeakReference((IConnectionPointContainer) pContainer, false);
        }

    }

}

#pragma warning restore 1591
