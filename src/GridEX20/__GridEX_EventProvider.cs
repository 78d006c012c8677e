/*
 * Turns subscribe and unsubscribe calls for a COM object's outgoing events into connection-point
 * traffic. Each add_ method advises a fresh __GridEX_SinkHelper on a connection point and stores
 * it, with its cookie and handler, in one list shared by every event. Each remove_ method finds
 * the first helper holding an equal handler in that event's field, unadvises it and drops it from
 * the list. Init looks up the connection point lazily, through a weak reference to the container
 * given to the constructor; when the last helper of any event is removed, the connection point is
 * released and the next add_ call looks it up again. Every add_ and remove_ method locks this same
 * instance, so those calls never interleave, and warning 1591 for missing XML comments on public
 * members is switched off for the whole file.
 */
#pragma warning disable 1591

namespace GridEX20
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;
    using Microsoft.Win32;


    internal sealed partial class __GridEX_EventProvider : __GridEX_Event, IDisposable
    {
        /// <summary>
        /// Held weakly (trackResurrection false in the constructor) so this provider does not keep
        /// the container alive. Init reads Target each time it runs, and Target returns null once
        /// the container has been collected; the interface cast then yields null and the
        /// FindConnectionPoint call throws NullReferenceException.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// Every helper advised through any add_ method, across all event kinds, in subscription
        /// order. It is null before the first add_ call and again after the last helper is removed,
        /// and each Init replaces it with a fresh empty list; remove_ methods use its Count to
        /// decide when to release the connection point.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Connection point found by Init and reused by every add_ and remove_ call. A null value
        /// signals that Init must run; it is set together with m_aEventSinkHelpers and cleared
        /// together with it by the final removal.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up the connection point for one fixed outgoing interface on the container and
        /// starts a new, empty helper list. It is only called from add_ methods, inside their lock,
        /// when m_ConnectionPoint is null. If the lookup throws, neither field is assigned, so a
        /// later add_ call simply tries again.
        /// </summary>
        private void Init()
        {
            IConnectionPoint oConnectionPoint = null;
            // Interface ID of the outgoing interface to connect to; FindConnectionPoint matches it
            // against the connection points the container exposes, and every helper advised later
            // is connected on that interface.
            Guid sourceGuid = new Guid(0xDCEC976F, 0x7CE9, 0x437D, 0xB3, 0x8B,
                0x35, 0xD5, 0xFD, 0x05, 0x2B, 0x7A);

            ((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref sourceGuid,
                        out oConnectionPoint);
            // The returned connection point is cached so that later subscriptions skip the lookup
            // entirely.
            m_ConnectionPoint = (IConnectionPoint)oConnectionPoint;
            // A fresh list on every Init means a teardown-and-reinit cycle never sees helpers left
            // over from the earlier connection point.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Subscribes handler by advising a new helper on the connection point, so each call opens
        /// its own connection and gets its own cookie. Example: adding the same NotInList handler
        /// twice produces two helpers with two cookies, and remove_NotInList must then be called
        /// twice to drop both.
        /// </summary>
        public void add_NotInList(__GridEX_NotInListEventHandler handler)
        {
            // The same lock object guards every add_ and remove_ method, so the list and the
            // connection point are never changed by two of these calls at once.
            lock (this)
            {
                // Null here means either no subscription has ever been made or the last one was
                // removed; in both cases the connection point has to be looked up again.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // A separate helper per subscription; its cookie and handler fields tie this one
                // connection to this one handler.
                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                // Advise hands the helper to the COM side, which will call it on the outgoing
                // interface, and returns the cookie that identifies this connection. If Advise
                // throws, the list is left unchanged and the lock is released, but a freshly run
                // Init keeps its connection point and empty list.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                // The cookie must be kept on the helper because Unadvise in the matching remove_
                // method needs it to end exactly this connection.
                sinkHelper.m_dwCookie = dwCookie;

                // Only this event's delegate field is set by this method; remove_NotInList looks
                // for the handler in this field alone.
                sinkHelper.m_NotInListDelegate = handler;
                // Adding to the list only after Advise succeeded keeps the list limited to helpers
                // that are actually connected, and the list holds a managed reference to the
                // helper for as long as it stays subscribed.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Unsubscribes the first helper, in list order, whose NotInList field equals handler: it
        /// drops the helper from the list, ends its connection with the stored cookie and, if that
        /// was the last helper of any event, releases the connection point. A handler that was
        /// never added, or any call made while the list is null, changes nothing.
        /// </summary>
        public void remove_NotInList(__GridEX_NotInListEventHandler handler)
        {
            lock (this)
            {
                // The list is null before any add_ call and after the connection point has been
                // released, so there is nothing to search.
                if (m_aEventSinkHelpers != null)
                {
                    // Taken before anything is removed, so count == 1 below means the list held
                    // only the helper being removed and is now empty.
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        // Delegate.Equals compares the delegate type, target and method, so a new
                        // delegate built from the same instance method on the same object still
                        // matches. A null handler never matches: helpers with a null field are
                        // skipped, and Equals(null) is false for the rest.
                        if (helper.m_NotInListDelegate != null && helper.m_NotInListDelegate.Equals(handler))
                        {
                            // Removed from the list before Unadvise, so if Unadvise throws, the
                            // list no longer holds the helper and the count check below is not
                            // reached.
                            m_aEventSinkHelpers.RemoveAt(i);
                            // The cookie saved by add_NotInList tells the connection point which
                            // of its connections to end.
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // The list is shared: with one NotInList and one SelectionChange
                            // helper, count is 2 when the NotInList helper is removed, so the
                            // connection point stays; removing the SelectionChange helper
                            // afterwards sees count 1 and tears it down.
                            if (count == 1)
                            {
                                // Decrements the runtime callable wrapper's reference count on the
                                // connection point; no helper is still listed on it, because the
                                // list is now empty.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                // Nulling both fields puts the provider back in its initial state,
                                // so the next add_ method of any event runs Init again and builds
                                // a new list.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Stopping after the first match removes one subscription per call and
                            // also avoids indexing the shrunk list with the stale count: with
                            // count 3 and a match at index 0, the list drops to 2 items and
                            // continuing could reach index 2 and throw
                            // ArgumentOutOfRangeException.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Each call costs one Advise round trip and one list entry, whatever handler is passed;
        /// with three SelectionChange subscribers and two NotInList subscribers the list holds five
        /// helpers, all advised on one connection point.
        /// </summary>
        public void add_SelectionChange(__GridEX_SelectionChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // The new helper starts without a cookie; it receives one only after Advise
                // returns, and before it becomes visible in the list.
                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_SelectionChangeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Scans every helper in the shared list, not just SelectionChange ones, so the cost grows
        /// with the total number of subscriptions; helpers added through other add_ methods are
        /// passed over unless their SelectionChange field equals handler.
        /// </summary>
        public void remove_SelectionChange(__GridEX_SelectionChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_SelectionChangeDelegate != null && helper.m_SelectionChangeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Once nulled, any later remove_SelectionChange call stops at the
                                // null check and does nothing until some add_ method has run Init
                                // again.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// If the container behind the weak reference has been collected, the Init call below
        /// throws before any field changes, so a failed add_MouseMove leaves the provider exactly
        /// as it was.
        /// </summary>
        public void add_MouseMove(__GridEX_MouseMoveEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    // Runs at most once per connection lifetime: only the first subscription of
                    // any event, or the first after a full teardown, reaches this call.
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_MouseMoveDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removing a MouseMove handler that was added once and has already been removed leaves
        /// nothing to match, so the loop runs to the end without changes.
        /// </summary>
        public void remove_MouseMove(__GridEX_MouseMoveEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_MouseMoveDelegate != null && helper.m_MouseMoveDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            // Unadvise is called on the same cached connection point the helper
                            // was advised on, because that field is only replaced after the list
                            // has been emptied.
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// This method fills in only the helper's MouseUp field; other handlers need their own add_
        /// calls and get their own connections.
        /// </summary>
        public void add_MouseUp(__GridEX_MouseUpEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                // Set after the cookie; both are assigned before the helper enters the list, so
                // remove_MouseUp never sees a listed helper without its cookie.
                sinkHelper.m_MouseUpDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Worked case: list [MouseUp h, MouseUp h] from two identical subscriptions; one
        /// remove_MouseUp(h) call removes index 0 and unadvises its cookie, leaving one helper and
        /// the connection point in place.
        /// </summary>
        public void remove_MouseUp(__GridEX_MouseUpEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_MouseUpDelegate != null && helper.m_MouseUpDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // The captured count, not the live Count, decides teardown; after
                            // RemoveAt the live Count is one less, so count == 1 is the same test
                            // as an empty list.
                            if (count == 1)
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
        /// Because the lock object is the instance itself, any other code that locks this provider
        /// also blocks KeyPress subscriptions until it lets go.
        /// </summary>
        public void add_KeyPress(__GridEX_KeyPressEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                // Each KeyPress handler lives on its own helper and no combined delegate exists,
                // so removing one handler leaves the other handlers' connections untouched.
                sinkHelper.m_KeyPressDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Takes the same lock as every add_ method, so a concurrent add_KeyPress cannot insert a
        /// helper while this loop indexes the list with its captured count.
        /// </summary>
        public void remove_KeyPress(__GridEX_KeyPressEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_KeyPressDelegate != null && helper.m_KeyPressDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                // After this the connection point's wrapper is no longer held
                                // through this provider, and a wrapper whose count has reached
                                // zero cannot be used again, which is why the field is nulled
                                // next.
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
        /// First subscription example: with both fields null, add_FirstItemChange runs Init, gets a
        /// connection point and an empty list, advises the helper and leaves the list with Count 1.
        /// </summary>
        public void add_FirstItemChange(__GridEX_FirstItemChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_FirstItemChangeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Teardown example: a lone FirstItemChange subscription gives count 1, so the helper is
        /// removed, unadvised and the connection point released, all in one call.
        /// </summary>
        public void remove_FirstItemChange(__GridEX_FirstItemChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_FirstItemChangeDelegate != null && helper.m_FirstItemChangeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Teardown depends only on the shared list count, so a provider with
                            // only a FirstItemChange subscription is released here while one that
                            // also has Click subscribers is not.
                            if (count == 1)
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
        /// Subscribing does not check whether handler is already present; duplicates are allowed
        /// and each gets its own connection.
        /// </summary>
        public void add_LeftColChange(__GridEX_LeftColChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                // The handler reference is stored as given; a null handler is stored too and still
                // gets an advised connection, but remove_LeftColChange can never match it.
                sinkHelper.m_LeftColChangeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Searches from index 0 upward, so among equal LeftColChange handlers the earliest
        /// subscription is the one removed.
        /// </summary>
        public void remove_LeftColChange(__GridEX_LeftColChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_LeftColChangeDelegate != null && helper.m_LeftColChangeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            // Unadvise happens under the lock, so no add_ call can advise or list
                            // a new helper between the RemoveAt above and this call.
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Holding the lock across Init, Advise and the list insert makes the three steps appear as
        /// one to other add_ and remove_ callers.
        /// </summary>
        public void add_RowColChange(__GridEX_RowColChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                // dwCookie comes from the connection point; the provider only stores it and passes
                // it back to Unadvise, never interpreting its value.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_RowColChangeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Returns quietly, without an exception, when handler is not found, so unsubscribing a
        /// RowColChange handler that was never added has no effect.
        /// </summary>
        public void remove_RowColChange(__GridEX_RowColChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_RowColChangeDelegate != null && helper.m_RowColChangeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // count here is the size of the list before RemoveAt; for a list of
                            // four helpers it is 4, so the connection point survives this removal.
                            if (count == 1)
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
        /// Like every add_ method, it leaves the provider connected for as long as at least one
        /// helper of any event remains in the list; a single ColResize subscription is enough to
        /// keep the connection point held.
        /// </summary>
        public void add_ColResize(__GridEX_ColResizeEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                // The connection point receives the helper object itself as the sink; the runtime
                // exposes the managed helper to COM through a wrapper so the connection point can
                // call back into it.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_ColResizeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Example with interleaved events: list [Click a, ColResize b, Click c];
        /// remove_ColResize(b) passes over index 0 unless its ColResize field equals b, matches
        /// index 1, and leaves the Click helpers and the connection point in place.
        /// </summary>
        public void remove_ColResize(__GridEX_ColResizeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_ColResizeDelegate != null && helper.m_ColResizeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Dropping the list reference releases nothing further, since the
                                // list is empty by now and every removed helper was already taken
                                // out of it.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns nothing to the caller; the cookie stays inside the helper, so this provider ends
        /// a RowResize connection only through remove_RowResize with an equal handler.
        /// </summary>
        public void add_RowResize(__GridEX_RowResizeEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                // Only this field marks a helper as a RowResize subscription; the list itself does
                // not record which event each entry belongs to.
                sinkHelper.m_RowResizeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Each call removes at most one helper, so a handler subscribed n times needs n calls; the
        /// (n+1)th call finds no match and does nothing.
        /// </summary>
        public void remove_RowResize(__GridEX_RowResizeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_RowResizeDelegate != null && helper.m_RowResizeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            // Passing the cookie of the helper just taken out of the list ensures
                            // that the connection ended is the one opened for this RowResize
                            // subscription.
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Concurrency example: two threads calling add_CardResize while m_ConnectionPoint is null
        /// take turns on the lock, so Init runs once and the second thread finds the field already
        /// set.
        /// </summary>
        public void add_CardResize(__GridEX_CardResizeEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_CardResizeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Compares with Equals rather than reference identity, so removing with a delegate created
        /// again from the same method and target still finds the CardResize helper.
        /// </summary>
        public void remove_CardResize(__GridEX_CardResizeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_CardResizeDelegate != null && helper.m_CardResizeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // With the list [CardResize x], count is 1: x is removed and
                            // unadvised, then the connection point is released, leaving both
                            // fields null.
                            if (count == 1)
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
        /// Init is the only place that creates the list and it runs whenever the connection point
        /// is null, so by the time the Add at the end runs, m_aEventSinkHelpers has been set.
        /// </summary>
        public void add_DropList(__GridEX_DropListEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                // Advise is made on the cached connection point without rechecking the container,
                // so a subscription can succeed after the container has been collected, as long as
                // the connection point was found earlier.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_DropListDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Never touches the weak container reference; unsubscribing DropList works entirely
        /// through the cached connection point and the stored cookie.
        /// </summary>
        public void remove_DropList(__GridEX_DropListEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_DropListDelegate != null && helper.m_DropListDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The helper is created only after the optional Init, so if Init throws no helper object
        /// is made at all.
        /// </summary>
        public void add_ListSelected(__GridEX_ListSelectedEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                // The connection point may keep its own reference to the helper until Unadvise;
                // the list entry added below is how the provider finds that helper again.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_ListSelectedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Example: list [ListSelected p]; remove_ListSelected(q) with q not equal to p scans one
        /// entry, finds no match and keeps both the helper and the connection point.
        /// </summary>
        public void remove_ListSelected(__GridEX_ListSelectedEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_ListSelectedDelegate != null && helper.m_ListSelectedDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Calls to this method and to remove_UnboundReadData must be paired one-for-one to end all
        /// connections, since every add opens a connection and every remove closes at most one.
        /// </summary>
        public void add_UnboundReadData(__GridEX_UnboundReadDataEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_UnboundReadDataDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// While this scan runs under the lock, no other add_ or remove_ method can change the
        /// list, so indexing with the count taken at the start stays within range up to the single
        /// RemoveAt.
        /// </summary>
        public void remove_UnboundReadData(__GridEX_UnboundReadDataEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_UnboundReadDataDelegate != null && helper.m_UnboundReadDataDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // After this the provider has no list; an add_UnboundReadData call
                                // that follows gets a brand-new list from Init rather than reusing
                                // this one.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Every subscription, including RowDrag ones, lands in the same list, so RowDrag helpers
        /// and those of other events appear interleaved in the order their add_ calls ran.
        /// </summary>
        public void add_RowDrag(__GridEX_RowDragEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                // The helper is the only place the RowDrag handler is kept; the provider has no
                // separate field or table for it.
                sinkHelper.m_RowDragDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Dropping a RowDrag helper from the middle of the list shifts every later entry down by
        /// one; the loop does not observe the shift because it stops right after the removal.
        /// </summary>
        public void remove_RowDrag(__GridEX_RowDragEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_RowDragDelegate != null && helper.m_RowDragDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The container plays no part in this call unless Init runs; the helper is advised on the
        /// cached connection point and the container is read only inside Init.
        /// </summary>
        public void add_InitCustomEdit(__GridEX_InitCustomEditEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_InitCustomEditDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// If the matching InitCustomEdit helper is not first in the list, the scan first passes
        /// over every earlier helper, checking each one's InitCustomEdit field for null before
        /// calling Equals.
        /// </summary>
        public void remove_InitCustomEdit(__GridEX_InitCustomEditEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_InitCustomEditDelegate != null && helper.m_InitCustomEditDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The connection point is reused, not looked up again, for every ShowCustomEdit
        /// subscription after the first; the lookup cost falls only on whichever add_ call runs
        /// Init.
        /// </summary>
        public void add_ShowCustomEdit(__GridEX_ShowCustomEditEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_ShowCustomEditDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Matches on the ShowCustomEdit field only, so the same method subscribed through another
        /// add_ method is not removed here.
        /// </summary>
        public void remove_ShowCustomEdit(__GridEX_ShowCustomEditEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_ShowCustomEditDelegate != null && helper.m_ShowCustomEditDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // count == 1 holds only when this ShowCustomEdit helper was the list's
                            // sole entry; any other subscription of any event keeps count at 2 or
                            // more.
                            if (count == 1)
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
        /// No return value signals the new subscription; callers see failure only as an exception
        /// from Init or Advise, and success as one more entry in the shared list.
        /// </summary>
        public void add_EndCustomEdit(__GridEX_EndCustomEditEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_EndCustomEditDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Works in three steps for the first matching EndCustomEdit helper: delete it from the
        /// list, end its connection with its cookie, then tear down the connection point if the
        /// list started with exactly one entry.
        /// </summary>
        public void remove_EndCustomEdit(__GridEX_EndCustomEditEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_EndCustomEditDelegate != null && helper.m_EndCustomEditDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// After a teardown both fields are null again, so this call runs Init, which reads the
        /// weak reference afresh; if the container is still alive a new connection point is found
        /// and the list starts over at one helper.
        /// </summary>
        public void add_OLECompleteDrag(__GridEX_OLECompleteDragEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_OLECompleteDragDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// A match requires a non-null OLECompleteDrag field; testing for null first keeps Equals
        /// from being called on a null reference, which would throw NullReferenceException.
        /// </summary>
        public void remove_OLECompleteDrag(__GridEX_OLECompleteDragEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_OLECompleteDragDelegate != null && helper.m_OLECompleteDragDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// A call made from code already holding this provider's lock on the same thread re-enters
        /// without blocking, because lock is reentrant for the thread that owns it.
        /// </summary>
        public void add_OLEDragDrop(__GridEX_OLEDragDropEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_OLEDragDropDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// A provider whose list holds only helpers subscribed for other events runs the whole loop
        /// without a match and leaves everything as it was.
        /// </summary>
        public void remove_OLEDragDrop(__GridEX_OLEDragDropEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_OLEDragDropDelegate != null && helper.m_OLEDragDropDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                // Among the add_ and remove_ methods, the connection point is
                                // released only here, after the final helper's Unadvise, so it is
                                // never released while a listed helper is still advised on it.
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
        /// Repeated subscribe and unsubscribe cycles of a single OLEDragOver handler, with nothing
        /// else subscribed, repeat the full Init lookup each time, because each final removal
        /// releases the connection point.
        /// </summary>
        public void add_OLEDragOver(__GridEX_OLEDragOverEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_OLEDragOverDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Runs in time proportional to the position of the match, or to the whole list when there
        /// is none; with 50 helpers and the OLEDragOver handler last, all 50 entries are checked.
        /// </summary>
        public void remove_OLEDragOver(__GridEX_OLEDragOverEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_OLEDragOverDelegate != null && helper.m_OLEDragOverDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The new helper is advised before it is listed, so for a moment the connection point
        /// knows of it while the list does not; the lock keeps remove_ calls from observing that
        /// gap.
        /// </summary>
        public void add_OLEGiveFeedback(__GridEX_OLEGiveFeedbackEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_OLEGiveFeedbackDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// A helper is matched only through its OLEGiveFeedback field, and each helper occupies a
        /// single list index, so one call changes at most one connection.
        /// </summary>
        public void remove_OLEGiveFeedback(__GridEX_OLEGiveFeedbackEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_OLEGiveFeedbackDelegate != null && helper.m_OLEGiveFeedbackDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The handler is accepted as passed, with no validation; the parameter type alone
        /// restricts what can be subscribed for OLESetData.
        /// </summary>
        public void add_OLESetData(__GridEX_OLESetDataEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                // The cookie value is whatever the connection point returns; the provider keeps no
                // count of cookies and relies on each helper to hold its own.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_OLESetDataDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Worked through: list [OLESetData s, Click t], remove_OLESetData(s) matches at index 0
        /// with count 2, so after RemoveAt the list is [Click t] and the connection point stays
        /// open.
        /// </summary>
        public void remove_OLESetData(__GridEX_OLESetDataEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_OLESetDataDelegate != null && helper.m_OLESetDataDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The lock is released whether this returns normally or throws, because the lock statement
        /// exits the monitor in a finally block.
        /// </summary>
        public void add_OLEStartDrag(__GridEX_OLEStartDragEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_OLEStartDragDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// The loop index refers to a list that shrinks by one at the match; the break right after
        /// the teardown check means the index is never used again on the shorter list.
        /// </summary>
        public void remove_OLEStartDrag(__GridEX_OLEStartDragEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_OLEStartDragDelegate != null && helper.m_OLEStartDragDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Any number of BeforeDeleteEX subscriptions share one connection point with all other
        /// events' subscriptions; the connection point sees one advised sink per subscription.
        /// </summary>
        public void add_BeforeDeleteEX(__GridEX_BeforeDeleteEXEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforeDeleteEXDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Unlike the add_ path, this method never calls Init: with no list there is nothing to
        /// unadvise, so a null list ends the call at once.
        /// </summary>
        public void remove_BeforeDeleteEX(__GridEX_BeforeDeleteEXEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforeDeleteEXDelegate != null && helper.m_BeforeDeleteEXDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Performs, in order: lookup if needed, creation of a helper, Advise for a cookie, storing
        /// the cookie and ColButtonClick handler on the helper, and listing it; listing before
        /// Advise would expose a helper without a cookie to remove_ calls.
        /// </summary>
        public void add_ColButtonClick(__GridEX_ColButtonClickEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_ColButtonClickDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Equality follows Delegate.Equals, so for a ColButtonClick handler combined from two
        /// methods, only a delegate with the same invocation list matches.
        /// </summary>
        public void remove_ColButtonClick(__GridEX_ColButtonClickEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_ColButtonClickDelegate != null && helper.m_ColButtonClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// When this is the first subscription of any event, its helper ends up at index 0 of a new
        /// list; later subscriptions append after it.
        /// </summary>
        public void add_RowFormat(__GridEX_RowFormatEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_RowFormatDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// The captured count is read only for the loop bound and the teardown check; for list
        /// [RowFormat r] the count is 1 and i runs from 0 to 0.
        /// </summary>
        public void remove_RowFormat(__GridEX_RowFormatEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_RowFormatDelegate != null && helper.m_RowFormatDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The connection point is not told which event a helper is for; every helper is advised on
        /// the same outgoing interface, and only the helper's BeforePrinting field shows what this
        /// subscription was made for.
        /// </summary>
        public void add_BeforePrinting(__GridEX_BeforePrintingEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforePrintingDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Calling this with a method subscribed only through other add_ methods leaves those
        /// subscriptions alone, because only BeforePrinting fields are compared.
        /// </summary>
        public void remove_BeforePrinting(__GridEX_BeforePrintingEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforePrintingDelegate != null && helper.m_BeforePrintingDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// A subscription can fail after Init succeeded, for example if Advise throws; the provider
        /// then keeps the connection point and an empty list, and the next add_ call skips Init and
        /// reuses them.
        /// </summary>
        public void add_BeforePrintPage(__GridEX_BeforePrintPageEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforePrintPageDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Once the list has been emptied by a final removal, the provider keeps no state from
        /// earlier subscriptions, and removing a BeforePrintPage handler then does nothing at all.
        /// </summary>
        public void remove_BeforePrintPage(__GridEX_BeforePrintPageEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforePrintPageDelegate != null && helper.m_BeforePrintPageDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The handler is attached after Advise returned; add_PrintingProgress gives control back
        /// to the caller only once the connection is made and the helper is listed.
        /// </summary>
        public void add_PrintingProgress(__GridEX_PrintingProgressEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_PrintingProgressDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// For a method subscribed once here and once through another add_ method, this call
        /// unadvises only the PrintingProgress helper; the other connection stays in the list.
        /// </summary>
        public void remove_PrintingProgress(__GridEX_PrintingProgressEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_PrintingProgressDelegate != null && helper.m_PrintingProgressDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Each subscription costs one helper and one list slot, and the slot is given up only by
        /// remove_BeforeColEdit with an equal handler or by the final teardown.
        /// </summary>
        public void add_BeforeColEdit(__GridEX_BeforeColEditEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforeColEditDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// If two BeforeColEdit helpers hold equal handlers, the one added earlier sits at the
        /// lower index and is the one removed.
        /// </summary>
        public void remove_BeforeColEdit(__GridEX_BeforeColEditEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforeColEditDelegate != null && helper.m_BeforeColEditDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Callers that subscribe in a loop open one connection per iteration; ten add_AfterColEdit
        /// calls mean ten Advise calls and ten list entries.
        /// </summary>
        public void add_AfterColEdit(__GridEX_AfterColEditEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_AfterColEditDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Each successful call shortens the shared list by exactly one; a call that finds no
        /// AfterColEdit match leaves its length unchanged.
        /// </summary>
        public void remove_AfterColEdit(__GridEX_AfterColEditEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_AfterColEditDelegate != null && helper.m_AfterColEditDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The BeforeColUpdate field is set once here and never changed later; removal takes the
        /// whole helper out of the list rather than clearing the field.
        /// </summary>
        public void add_BeforeColUpdate(__GridEX_BeforeColUpdateEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforeColUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// A removal leaves the helper object itself unchanged, its cookie and BeforeColUpdate
        /// field still set, but nothing in the provider refers to it afterwards.
        /// </summary>
        public void remove_BeforeColUpdate(__GridEX_BeforeColUpdateEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforeColUpdateDelegate != null && helper.m_BeforeColUpdateDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Subscribing to Error uses the same path as every other event; only the helper field that
        /// receives the handler sets it apart.
        /// </summary>
        public void add_Error(__GridEX_ErrorEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_ErrorDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removing the last Error handler releases the connection point only if no helper of any
        /// other event remains; otherwise those subscriptions keep it open.
        /// </summary>
        public void remove_Error(__GridEX_ErrorEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_ErrorDelegate != null && helper.m_ErrorDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Example of reuse: with a Click helper already listed, add_BeforeUpdate skips Init,
        /// advises on the existing connection point, and the list grows from 1 to 2.
        /// </summary>
        public void add_BeforeUpdate(__GridEX_BeforeUpdateEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforeUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Makes at most one Unadvise call; helpers before the match are only read, never changed.
        /// </summary>
        public void remove_BeforeUpdate(__GridEX_BeforeUpdateEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforeUpdateDelegate != null && helper.m_BeforeUpdateDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The handler is kept in a field typed for this event, so only a delegate of the
        /// AfterColUpdate handler type can be stored there.
        /// </summary>
        public void add_AfterColUpdate(__GridEX_AfterColUpdateEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_AfterColUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Ends the scan at the first match even if later helpers hold equal AfterColUpdate
        /// handlers; for list [v, v, v] three calls empty it, and the third sees count 1 and
        /// releases the connection point.
        /// </summary>
        public void remove_AfterColUpdate(__GridEX_AfterColUpdateEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_AfterColUpdateDelegate != null && helper.m_AfterColUpdateDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// At most two calls reach the COM side here: FindConnectionPoint through Init, and Advise;
        /// everything else changes only managed fields.
        /// </summary>
        public void add_AfterUpdate(__GridEX_AfterUpdateEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_AfterUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Reaches the COM side at most twice: Unadvise for the matching helper and, when it was
        /// the last helper, ReleaseComObject on the connection point's wrapper.
        /// </summary>
        public void remove_AfterUpdate(__GridEX_AfterUpdateEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_AfterUpdateDelegate != null && helper.m_AfterUpdateDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// An exception escaping this method leaves the list at its previous length, because the
        /// Add at the end is the only step that lengthens it.
        /// </summary>
        public void add_Change(__GridEX_ChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_ChangeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// A removal changes the index of every helper after the match, since ArrayList.RemoveAt
        /// shifts later entries down; connections are identified by the cookies stored on helpers,
        /// never by index.
        /// </summary>
        public void remove_Change(__GridEX_ChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_ChangeDelegate != null && helper.m_ChangeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Both the cookie and the ColumnHeaderClick handler are written to the helper while the
        /// lock is held, so a concurrent remove_ call cannot read a half-filled helper from the
        /// list.
        /// </summary>
        public void add_ColumnHeaderClick(__GridEX_ColumnHeaderClickEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_ColumnHeaderClickDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// ColumnHeaderClick handlers can be removed in any order; each call finds its own handler
        /// by equality wherever it sits in the list.
        /// </summary>
        public void remove_ColumnHeaderClick(__GridEX_ColumnHeaderClickEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_ColumnHeaderClickDelegate != null && helper.m_ColumnHeaderClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// When m_ConnectionPoint is already set, this method performs no lookup and relies
        /// entirely on the connection point found by an earlier Init.
        /// </summary>
        public void add_GroupByBoxHeaderClick(__GridEX_GroupByBoxHeaderClickEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_GroupByBoxHeaderClickDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// If the shared list has already been torn down, this ends at the null check without
        /// touching m_ConnectionPoint, which is null at that point too.
        /// </summary>
        public void remove_GroupByBoxHeaderClick(__GridEX_GroupByBoxHeaderClickEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_GroupByBoxHeaderClickDelegate != null && helper.m_GroupByBoxHeaderClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// A handler subscribed here stays connected until it is removed by equality; dropping the
        /// caller's own reference to the delegate does not end the subscription, since the listed
        /// helper still references it.
        /// </summary>
        public void add_BeforeColMove(__GridEX_BeforeColMoveEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforeColMoveDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Example: list [BeforeColMove m1, BeforeColMove m2]; remove_BeforeColMove(m2) skips index
        /// 0 because m1 does not equal m2, removes index 1, unadvises it and keeps the connection
        /// point since count was 2.
        /// </summary>
        public void remove_BeforeColMove(__GridEX_BeforeColMoveEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforeColMoveDelegate != null && helper.m_BeforeColMoveDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Each AfterColMove subscription adds a connection even when an AfterColMove helper for
        /// another handler is already listed; handlers are never merged onto one helper.
        /// </summary>
        public void add_AfterColMove(__GridEX_AfterColMoveEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_AfterColMoveDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Reads m_ConnectionPoint only after a match, and a match means the helper was advised on
        /// it, so the field was set when the helper was added and has not been cleared since.
        /// </summary>
        public void remove_AfterColMove(__GridEX_AfterColMoveEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_AfterColMoveDelegate != null && helper.m_AfterColMoveDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// A helper's cookie is fixed for its lifetime; the same helper is never advised twice,
        /// because each add_ call creates a new one.
        /// </summary>
        public void add_BeforeColumnDrag(__GridEX_BeforeColumnDragEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforeColumnDragDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Unadvise is given the BeforeColumnDrag helper's own cookie, so helpers of other events
        /// keep their connections even when they wrap the same handler method.
        /// </summary>
        public void remove_BeforeColumnDrag(__GridEX_BeforeColumnDragEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforeColumnDragDelegate != null && helper.m_BeforeColumnDragDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Advise and the list insert use the fields as they stand after the optional Init; the
        /// add_ and remove_ methods change those fields only under this same lock, so no such call
        /// alters them in between.
        /// </summary>
        public void add_BeforeGroupDrag(__GridEX_BeforeGroupDragEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforeGroupDragDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// A helper whose BeforeGroupDrag field is set but not equal to handler stays in the list
        /// with its connection open.
        /// </summary>
        public void remove_BeforeGroupDrag(__GridEX_BeforeGroupDragEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforeGroupDragDelegate != null && helper.m_BeforeGroupDragDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Example with three events: after add_Click(a), add_KeyDown(b) and
        /// add_AfterGroupChange(c) the list is [a, b, c], each helper holding its own cookie from
        /// the one connection point.
        /// </summary>
        public void add_AfterGroupChange(__GridEX_AfterGroupChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_AfterGroupChangeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Continuing [a, b, c]: remove_AfterGroupChange(c) scans a and b without a match, removes
        /// c at index 2, and keeps the connection point because count was 3.
        /// </summary>
        public void remove_AfterGroupChange(__GridEX_AfterGroupChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_AfterGroupChangeDelegate != null && helper.m_AfterGroupChangeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// This method and its remove_ counterpart share nothing beyond the list and the connection
        /// point; there is no per-event counter to keep in step.
        /// </summary>
        public void add_BeforeGroupChange(__GridEX_BeforeGroupChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforeGroupChangeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removing a BeforeGroupChange handler from a provider with no other subscriptions also
        /// ends the provider's hold on the connection point until the next subscription of any
        /// event.
        /// </summary>
        public void remove_BeforeGroupChange(__GridEX_BeforeGroupChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforeGroupChangeDelegate != null && helper.m_BeforeGroupChangeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The lock covers the entire subscription, so a slow Advise on the COM side holds up every
        /// other add_ and remove_ call on this provider until it returns.
        /// </summary>
        public void add_AfterDelete(__GridEX_AfterDeleteEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_AfterDeleteDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// The same lock applies here: a slow Unadvise or ReleaseComObject delays every concurrent
        /// add_ or remove_ call on this provider.
        /// </summary>
        public void remove_AfterDelete(__GridEX_AfterDeleteEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_AfterDeleteDelegate != null && helper.m_AfterDeleteDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// A BeforeDelete subscription and a BeforeDeleteEX subscription are separate helpers with
        /// separate cookies; removing one through its own remove_ method leaves the other
        /// connected.
        /// </summary>
        public void add_BeforeDelete(__GridEX_BeforeDeleteEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_BeforeDeleteDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// The scan ignores creation time and event kind; it looks at each helper's BeforeDelete
        /// field in list order and acts on the first equal one.
        /// </summary>
        public void remove_BeforeDelete(__GridEX_BeforeDeleteEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_BeforeDeleteDelegate != null && helper.m_BeforeDeleteDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Returns normally only after the connection point has accepted the helper, so once
        /// add_FetchData returns, the helper has its cookie and is listed.
        /// </summary>
        public void add_FetchData(__GridEX_FetchDataEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_FetchDataDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// ArrayList stores entries as object, so each one is cast back to the helper type before
        /// its FetchData field is read.
        /// </summary>
        public void remove_FetchData(__GridEX_FetchDataEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_FetchDataDelegate != null && helper.m_FetchDataDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Between Advise and the list insert the helper is referenced only by the local variable
        /// and by the connection point.
        /// </summary>
        public void add_FetchIcon(__GridEX_FetchIconEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                // The cookie is copied onto the helper at once, before anything else can fail, so
                // the listed helper always carries the cookie of its own connection.
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_FetchIconDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// For an empty but non-null list, left by an add_ call whose Advise failed after Init,
        /// count is 0 and the loop body never runs.
        /// </summary>
        public void remove_FetchIcon(__GridEX_FetchIconEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_FetchIconDelegate != null && helper.m_FetchIconDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Each add_UnboundDelete raises the list Count by one, and the remove_ methods compare
        /// that Count against 1 to decide on teardown, so subscriptions and the count always move
        /// together.
        /// </summary>
        public void add_UnboundDelete(__GridEX_UnboundDeleteEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_UnboundDeleteDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Example: UnboundDelete handler d subscribed once, then removed twice; the first call
        /// unadvises it and, if it was alone, releases the connection point; the second call finds
        /// a null list and returns.
        /// </summary>
        public void remove_UnboundDelete(__GridEX_UnboundDeleteEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_UnboundDeleteDelegate != null && helper.m_UnboundDeleteDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Subscribing does not touch existing helpers; their cookies, handlers and positions in
        /// the list are unchanged by the append at the end.
        /// </summary>
        public void add_UnboundAddNew(__GridEX_UnboundAddNewEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_UnboundAddNewDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Uses RemoveAt with the found index rather than a removal by value, so the exact entry
        /// that matched is the one taken out.
        /// </summary>
        public void remove_UnboundAddNew(__GridEX_UnboundAddNewEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_UnboundAddNewDelegate != null && helper.m_UnboundAddNewDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Passing a delegate instance already subscribed for UnboundUpdate still creates a second
        /// helper; the two are told apart only by their cookies.
        /// </summary>
        public void add_UnboundUpdate(__GridEX_UnboundUpdateEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_UnboundUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removing an UnboundUpdate handler never affects helpers placed before it in the list,
        /// and the helpers after it keep their relative order.
        /// </summary>
        public void remove_UnboundUpdate(__GridEX_UnboundUpdateEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_UnboundUpdateDelegate != null && helper.m_UnboundUpdateDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// A Click subscription made while other events are subscribed joins the existing
        /// connection point; one made when nothing is subscribed goes through the lookup in Init
        /// first.
        /// </summary>
        public void add_Click(__GridEX_ClickEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_ClickDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Typical round trip: add_Click(h) then remove_Click(h) with nothing else subscribed goes
        /// from null fields, through Init, to a one-entry list, and back to null fields with the
        /// connection point released.
        /// </summary>
        public void remove_Click(__GridEX_ClickEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_ClickDelegate != null && helper.m_ClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// DblClick subscriptions are independent of Click ones; each is its own helper, advised
        /// and unadvised separately.
        /// </summary>
        public void add_DblClick(__GridEX_DblClickEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_DblClickDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Passing a method that is subscribed only through add_Click changes nothing here, since
        /// only DblClick fields are compared.
        /// </summary>
        public void remove_DblClick(__GridEX_DblClickEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_DblClickDelegate != null && helper.m_DblClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// The lock is released before returning, so the KeyDown handler can be removed from
        /// another thread as soon as this call has returned.
        /// </summary>
        public void add_KeyDown(__GridEX_KeyDownEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_KeyDownDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Compares the KeyDown field only; a KeyUp subscription of the same method is a different
        /// helper and stays connected.
        /// </summary>
        public void remove_KeyDown(__GridEX_KeyDownEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_KeyDownDelegate != null && helper.m_KeyDownDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Behaves the same whether KeyUp handlers already exist or not; the only state it checks
        /// is whether the connection point is cached.
        /// </summary>
        public void add_KeyUp(__GridEX_KeyUpEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_KeyUpDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// With list [KeyDown k, KeyUp u], remove_KeyUp(u) finds u at index 1, unadvises it and
        /// leaves the KeyDown helper and the connection point as they were.
        /// </summary>
        public void remove_KeyUp(__GridEX_KeyUpEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_KeyUpDelegate != null && helper.m_KeyUpDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Follows the same order as every other subscription method: Init if needed, new helper,
        /// Advise, cookie, handler, list insert.
        /// </summary>
        public void add_MouseDown(__GridEX_MouseDownEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                __GridEX_SinkHelper sinkHelper = new __GridEX_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;

                sinkHelper.m_MouseDownDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Follows the same order as every other removal method: check the list, find the first
        /// equal MouseDown handler, remove it from the list, Unadvise, tear down if it was alone,
        /// stop.
        /// </summary>
        public void remove_MouseDown(__GridEX_MouseDownEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __GridEX_SinkHelper helper = (__GridEX_SinkHelper)m_aEventSinkHelpers[i];
                        if (helper.m_MouseDownDelegate != null && helper.m_MouseDownDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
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
        /// Only records a weak reference; the connection point is not looked up until the first
        /// add_ call. The cast throws InvalidCastException unless container implements
        /// IConnectionPointContainer, while a null container passes the cast and fails later inside
        /// Init.
        /// </summary>
        public __GridEX_EventProvider(object container)
        {
            m_wkConnectionPointContainer = new WeakReference(((IConnectionPointContainer)container), false);
        }

        /// <summary>
        /// Calls Finalize on this object directly and then tells the garbage collector not to run
        /// the finalizer for it again.
        /// </summary>
        public void Dispose()
        {
            Finalize();
            // Called after Finalize so the runtime takes this object off its finalization queue;
            // without it the finalizer would run a second time when the object is collected.
            GC.SuppressFinalize(this);
        }
    }

#pragma warning restore 1591
}
