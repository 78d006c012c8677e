/*
 * Bridges .NET event subscriptions to COM connection points for two event sources, with one
 * provider class per source. Each provider is built around the object passed to its constructor,
 * which must implement IConnectionPointContainer and is held only through a weak reference. On the
 * first handler added, Init looks up the connection point for a fixed interface ID and creates the
 * list of sink helpers. Each add then advises one new sink helper that carries just that delegate
 * and its cookie. Each remove finds the first helper holding an equal delegate and unadvises it by
 * cookie. When that was the only helper left, it releases the connection point and drops the list,
 * so the next add starts over through Init.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace QuadaRo
{
    #region CCodeAnalyzer Event provider class
    /// <summary>
    /// Implements the CCodeAnalyzer event interface by keeping one advised sink helper per
    /// subscribed delegate. The helper list and the connection point are null from construction
    /// until the first add, are set together by Init, and are cleared together when the last helper
    /// is removed.
    /// </summary>
    internal sealed class __CCodeAnalyzer_EventProvider : __CCodeAnalyzer_Event, IDisposable
    {
        /// <summary>
        /// Weak link to the COM source object. Init reads its Target each time the connection point
        /// must be acquired, so the provider does not by itself keep that object alive.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per add call, in the order they were added. Removal scans from
        /// index 0, so of two equal delegates the earlier one is removed first.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Also serves as the initialized flag: the add methods call Init whenever it is null.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Acquires the connection point for this source's events interface ID and starts an empty
        /// helper list. Callers run it under the lock and only when m_ConnectionPoint is null, so a
        /// list with advised helpers is never replaced.
        /// </summary>
        private void Init()
        {

            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCPT = null;
            // ID of the outgoing events interface this provider subscribes to. It is a local
            // variable because FindConnectionPoint takes the GUID by reference.
            System.Guid IID_IEvents = new System.Guid(0x0e22f294, 0x028c5, 0x047aa, 0x0aa, 0x0a1, 0x87, 0x78, 0x5e, 0x2c, 0x5c, 0x0bd);
            ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref IID_IEvents, out pCPT);
            // The connection point is assigned before the list is created, so if the lookup on the
            // line above throws, neither field is set and the next add retries Init.
            m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)pCPT;
            m_aEventSinkHelpers = new System.Collections.ArrayList();

        }




        /// <summary>
        /// Subscribes one delegate. Each call advises a fresh sink helper on the shared connection
        /// point, so adding the same delegate twice yields two helpers with two cookies, and each
        /// needs its own remove.
        /// </summary>
        public void add_MenuPopupAsked(__CCodeAnalyzer_MenuPopupAskedEventHandler value)
        {
            // The lock makes the Init check, Advise and the list append a single step with respect
            // to other add and remove calls on this provider.
            lock (this)
            {
                __CCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __CCodeAnalyzer_SinkHelper();
                // Advise hands the helper to the COM source as a sink and returns a cookie
                // identifying this registration. The cookie is stored on the helper because
                // Unadvise needs it later.
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                // Only this event's delegate field is filled on the helper. The remove methods
                // match on that field, so a helper created here is found only by
                // remove_MenuPopupAsked.
                h.m_MenuPopupAskedDelegate = value;
                // The helper is appended only after Advise returns, so every helper in the list
                // holds a cookie.
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// Unsubscribes the first helper whose MenuPopupAsked delegate equals value, where delegate
        /// equality means the same target and method. A value that was never added, or a call made
        /// before any add, changes nothing.
        /// </summary>
        public void remove_MenuPopupAsked(__CCodeAnalyzer_MenuPopupAskedEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __CCodeAnalyzer_SinkHelper h;

                // Null means no handler has been added since construction, or since the last
                // helper was removed.
                if (m_aEventSinkHelpers == null)
                    return;
                // Count is taken before any removal. The loop leaves right after its single
                // RemoveAt, so the shifted indices are never read.
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__CCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    // Helpers created for the other two events have a null field here and are
                    // skipped by the null check.
                    if (((h.m_MenuPopupAskedDelegate != null) && (h.m_MenuPopupAskedDelegate.Equals(value))))
                    {
                        // Example: with helpers [A, B], removing A sees nHelpers 2, so after
                        // Unadvise the loop breaks and B stays advised. Removing B next sees
                        // nHelpers 1, so the connection point is released.
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        // Releasing the runtime callable wrapper and clearing both fields returns
                        // the provider to its constructed state, so a later add reacquires the
                        // connection point through Init.
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Follows the same steps as add_MenuPopupAsked but stores the delegate in the
        /// OperationAsked field. All events of this provider share one connection point and one
        /// helper list.
        /// </summary>
        public void add_OperationAsked(__CCodeAnalyzer_OperationAskedEventHandler value)
        {
            lock (this)
            {
                __CCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __CCodeAnalyzer_SinkHelper();
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                // This field is what remove_OperationAsked looks for, and it is the only delegate
                // field set on this helper.
                h.m_OperationAskedDelegate = value;
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// Mirror of remove_MenuPopupAsked for the OperationAsked field. The count includes helpers
        /// of every event, so the shared connection point is released only when no helper of any
        /// event remains.
        /// </summary>
        public void remove_OperationAsked(__CCodeAnalyzer_OperationAskedEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __CCodeAnalyzer_SinkHelper h;

                if (m_aEventSinkHelpers == null)
                    return;
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__CCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    // At most one helper is removed per call, even if several hold equal
                    // delegates.
                    if (((h.m_OperationAskedDelegate != null) && (h.m_OperationAskedDelegate.Equals(value))))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Third subscription path for this source, identical to the other two apart from the
        /// delegate field it fills.
        /// </summary>
        public void add_BrowseInCodeAsked(__CCodeAnalyzer_BrowseInCodeAskedEventHandler value)
        {
            lock (this)
            {
                __CCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __CCodeAnalyzer_SinkHelper();
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                h.m_BrowseInCodeAskedDelegate = value;
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// Counterpart for BrowseInCodeAsked. The count tested below covers helpers of all three
        /// events, not just this one.
        /// </summary>
        public void remove_BrowseInCodeAsked(__CCodeAnalyzer_BrowseInCodeAskedEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __CCodeAnalyzer_SinkHelper h;

                if (m_aEventSinkHelpers == null)
                    return;
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__CCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    // The null check skips helpers advised for MenuPopupAsked or OperationAsked.
                    if (((h.m_BrowseInCodeAskedDelegate != null) && (h.m_BrowseInCodeAskedDelegate.Equals(value))))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        // Reached only when this helper was the last in the list, so no other
                        // event of this source still needs the connection point.
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// These explicit interface implementations route += and -= on __CCodeAnalyzer_Event to the
        /// public add and remove methods, so both ways of subscribing share the same lock and
        /// bookkeeping.
        /// </summary>
        event __CCodeAnalyzer_MenuPopupAskedEventHandler __CCodeAnalyzer_Event.MenuPopupAsked { add { add_MenuPopupAsked(value); } remove { remove_MenuPopupAsked(value); } }
        event __CCodeAnalyzer_OperationAskedEventHandler __CCodeAnalyzer_Event.OperationAsked { add { add_OperationAsked(value); } remove { remove_OperationAsked(value); } }
        event __CCodeAnalyzer_BrowseInCodeAskedEventHandler __CCodeAnalyzer_Event.BrowseInCodeAsked { add { add_BrowseInCodeAsked(value); } remove { remove_BrowseInCodeAsked(value); } }

        /// <summary>
        /// thisObj must implement IConnectionPointContainer, or the cast throws
        /// InvalidCastException. No connection point is looked up here; that waits for the first
        /// add.
        /// </summary>
        public __CCodeAnalyzer_EventProvider(object thisObj)
        {
            // With trackResurrection false, the reference stops tracking the object once it
            // becomes eligible for finalization.
            m_wkConnectionPointContainer = new System.WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)thisObj, false);
        }

        /// <summary>
        /// Only suppresses finalization. Sinks stay advised until their handlers are removed
        /// through the remove methods.
        /// </summary>
        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }
    }
    #endregion

    #region DocCodeAnalyzer Event provider class
    /// <summary>
    /// Applies the same scheme as the CCodeAnalyzer provider to the DocCodeAnalyzer source, with
    /// eight add and remove pairs sharing a single connection point and helper list.
    /// </summary>
    internal sealed class __DocCodeAnalyzer_EventProvider : __DocCodeAnalyzer_Event, IDisposable
    {
        /// <summary>
        /// Held weakly, as in the other provider. If the source has been collected, Target is null
        /// and the FindConnectionPoint call in Init throws NullReferenceException.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// Helpers for all eight events share this list, so its total count decides when the
        /// connection point is released.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Performs the same lookup as the other provider's Init but with this source's events
        /// interface ID, so each provider receives only the events of the interface whose ID it
        /// passes.
        /// </summary>
        private void Init()
        {

            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCPT = null;
            System.Guid IID_IEvents = new System.Guid(0x0a92f50ea, 0x0dcc6, 0x0499a, 0x0b3, 0x0d1, 0x07d, 0x0f6, 0x5b, 0x3d, 0x8b, 0x0bf);
            ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref IID_IEvents, out pCPT);
            m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)pCPT;
            m_aEventSinkHelpers = new System.Collections.ArrayList();

        }




        /// <summary>
        /// Advises one helper per delegate, as every add method here does. The helper's cookie and
        /// its FindMenuPopupAsked field are the only state tied to this subscription.
        /// </summary>
        public void add_FindMenuPopupAsked(__DocCodeAnalyzer_FindMenuPopupAskedEventHandler value)
        {
            lock (this)
            {
                __DocCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __DocCodeAnalyzer_SinkHelper();
                // If Advise throws, the helper is never appended, so the list holds only helpers
                // that received a cookie.
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                h.m_FindMenuPopupAskedDelegate = value;
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// Removes at most one matching helper per call, scanning helpers of all eight events in
        /// add order.
        /// </summary>
        public void remove_FindMenuPopupAsked(__DocCodeAnalyzer_FindMenuPopupAskedEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __DocCodeAnalyzer_SinkHelper h;

                // A remove before any add, or after the last helper was removed, returns here
                // without touching the connection point.
                if (m_aEventSinkHelpers == null)
                    return;
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    // Helpers advised for the other seven events have this field null and are
                    // skipped.
                    if (((h.m_FindMenuPopupAskedDelegate != null) && (h.m_FindMenuPopupAskedDelegate.Equals(value))))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        // Runs only when the list held exactly one helper before this removal, so
                        // the list is empty and the source no longer needs this connection point.
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Subscription path for FindSelectInCode, following the same steps as the other add
        /// methods.
        /// </summary>
        public void add_FindSelectInCode(__DocCodeAnalyzer_FindSelectInCodeEventHandler value)
        {
            lock (this)
            {
                __DocCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __DocCodeAnalyzer_SinkHelper();
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                h.m_FindSelectInCodeDelegate = value;
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// Matches on the FindSelectInCode field only, since every other delegate field is null for
        /// helpers created by add_FindSelectInCode.
        /// </summary>
        public void remove_FindSelectInCode(__DocCodeAnalyzer_FindSelectInCodeEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __DocCodeAnalyzer_SinkHelper h;

                if (m_aEventSinkHelpers == null)
                    return;
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    if (((h.m_FindSelectInCodeDelegate != null) && (h.m_FindSelectInCodeDelegate.Equals(value))))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Subscription path for NewFindCA. Once Init has run, each further add costs only one
        /// Advise call.
        /// </summary>
        public void add_NewFindCA(__DocCodeAnalyzer_NewFindCAEventHandler value)
        {
            lock (this)
            {
                __DocCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __DocCodeAnalyzer_SinkHelper();
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                h.m_NewFindCADelegate = value;
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// Example: with helpers [Refresh R, NewFindCA N], removing N skips index 0 because its
        /// NewFindCA field is null, then finds N at index 1 with nHelpers 2, so it unadvises N and
        /// keeps the connection point for R.
        /// </summary>
        public void remove_NewFindCA(__DocCodeAnalyzer_NewFindCAEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __DocCodeAnalyzer_SinkHelper h;

                if (m_aEventSinkHelpers == null)
                    return;
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    if (((h.m_NewFindCADelegate != null) && (h.m_NewFindCADelegate.Equals(value))))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Subscription path for Refresh, following the same steps as the other add methods.
        /// </summary>
        public void add_Refresh(__DocCodeAnalyzer_RefreshEventHandler value)
        {
            lock (this)
            {
                __DocCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __DocCodeAnalyzer_SinkHelper();
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                h.m_RefreshDelegate = value;
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// A null value matches nothing, because each stored delegate is compared through Equals
        /// only when it is non-null, so the call then does nothing.
        /// </summary>
        public void remove_Refresh(__DocCodeAnalyzer_RefreshEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __DocCodeAnalyzer_SinkHelper h;

                if (m_aEventSinkHelpers == null)
                    return;
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    if (((h.m_RefreshDelegate != null) && (h.m_RefreshDelegate.Equals(value))))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Subscription path for CollapseAll, following the same steps as the other add methods.
        /// </summary>
        public void add_CollapseAll(__DocCodeAnalyzer_CollapseAllEventHandler value)
        {
            lock (this)
            {
                __DocCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __DocCodeAnalyzer_SinkHelper();
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                h.m_CollapseAllDelegate = value;
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// Counterpart for CollapseAll, which also releases the shared connection point when its
        /// helper was the only one left.
        /// </summary>
        public void remove_CollapseAll(__DocCodeAnalyzer_CollapseAllEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __DocCodeAnalyzer_SinkHelper h;

                if (m_aEventSinkHelpers == null)
                    return;
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    if (((h.m_CollapseAllDelegate != null) && (h.m_CollapseAllDelegate.Equals(value))))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Subscription path for ExpandAll, following the same steps as the other add methods.
        /// </summary>
        public void add_ExpandAll(__DocCodeAnalyzer_ExpandAllEventHandler value)
        {
            lock (this)
            {
                __DocCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __DocCodeAnalyzer_SinkHelper();
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                h.m_ExpandAllDelegate = value;
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// Counterpart for ExpandAll, matching on the ExpandAll field only.
        /// </summary>
        public void remove_ExpandAll(__DocCodeAnalyzer_ExpandAllEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __DocCodeAnalyzer_SinkHelper h;

                if (m_aEventSinkHelpers == null)
                    return;
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    if (((h.m_ExpandAllDelegate != null) && (h.m_ExpandAllDelegate.Equals(value))))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Subscription path for Highlight, following the same steps as the other add methods.
        /// </summary>
        public void add_Highlight(__DocCodeAnalyzer_HighlightEventHandler value)
        {
            lock (this)
            {
                __DocCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __DocCodeAnalyzer_SinkHelper();
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                h.m_HighlightDelegate = value;
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// Counterpart for Highlight, matching on the Highlight field only.
        /// </summary>
        public void remove_Highlight(__DocCodeAnalyzer_HighlightEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __DocCodeAnalyzer_SinkHelper h;

                if (m_aEventSinkHelpers == null)
                    return;
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    if (((h.m_HighlightDelegate != null) && (h.m_HighlightDelegate.Equals(value))))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Subscription path for ClearAll, following the same steps as the other add methods.
        /// </summary>
        public void add_ClearAll(__DocCodeAnalyzer_ClearAllEventHandler value)
        {
            lock (this)
            {
                __DocCodeAnalyzer_SinkHelper h;
                int cookie;

                //If this is the first time a handler is added, initialize the Connection Point
                if (m_ConnectionPoint == null)
                    Init();
                h = new __DocCodeAnalyzer_SinkHelper();
                m_ConnectionPoint.Advise(h, out cookie);
                h.m_dwCookie = cookie;

                h.m_ClearAllDelegate = value;
                m_aEventSinkHelpers.Add(h);


            }
        }

        /// <summary>
        /// Counterpart for ClearAll. After it releases the connection point, the next add of any
        /// event runs Init again.
        /// </summary>
        public void remove_ClearAll(__DocCodeAnalyzer_ClearAllEventHandler value)
        {
            lock (this)
            {
                int nHelpers, i;
                __DocCodeAnalyzer_SinkHelper h;

                if (m_aEventSinkHelpers == null)
                    return;
                nHelpers = m_aEventSinkHelpers.Count;
                for (
                    i = 0;
                    i < nHelpers;
                    i++)
                {
                    h = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[i];
                    if (((h.m_ClearAllDelegate != null) && (h.m_ClearAllDelegate.Equals(value))))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        //Stop receiving events to this sink
                        m_ConnectionPoint.Unadvise(h.m_dwCookie);
                        //If this is the last sink, release the connection point
                        if (nHelpers > 1)
                            break;
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// thisObj must implement IConnectionPointContainer, or the cast throws
        /// InvalidCastException. The connection point lookup waits for the first add.
        /// </summary>
        public __DocCodeAnalyzer_EventProvider(object thisObj)
        {
            m_wkConnectionPointContainer = new System.WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)thisObj, false);
        }

        /// <summary>
        /// As in the other provider, this only suppresses finalization and leaves any advised sinks
        /// in place.
        /// </summary>
        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }
    }
    #endregion
}
