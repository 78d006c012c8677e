/*
 * Bridges a COM preview object's outgoing event interface to .NET delegates. Each add_ method
 * finds the object's connection point through Init on first use. It then advises a new sink helper
 * that holds the one handler and the cookie COM returns, and keeps every helper in a single shared
 * list. Each remove_ method finds the first helper whose delegate for that event equals the
 * handler and unadvises it by cookie. If that was the last helper of any event kind, it releases
 * the connection point and drops the list, so the next add starts over; add and remove calls lock
 * the instance and run one at a time.
 */
using System;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Runtime.InteropServices.ComTypes;
using System.Runtime.InteropServices;
using System.Collections;
namespace GridEX20
{
    /// <summary>
    ///		Connects the preview object's COM connection point
    ///		to managed event handlers.
    /// </summary>
    internal sealed partial class __GEXPreview_EventProvider : __GEXPreview_Event, IDisposable
    {
        /// <summary>
        /// Held weakly so the provider does not keep the COM object alive; it is read only in Init.
        /// </summary>
        private WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// One list holds the helpers of all six events, so its total count decides when the
        /// connection point is released, not the count for a single event.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null before the first add and after the last remove; the add_ methods test this null to
        /// decide whether Init must run.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Runs only while m_ConnectionPoint is null, which is before the first add or after the
        /// last helper was removed; the helper list is null at those times too, so creating a fresh
        /// list here discards no helpers.
        /// </summary>
        private void Init()
        {
            IConnectionPoint tmpCP = null;
            // Identifies the outgoing event interface whose connection point is requested;
            // FindConnectionPoint matches it by interface ID.
            Guid g = new Guid(new byte[] {0x9b, 0xcd, 0xaf, 0x66, 0xd2, 0x5f, 0x4f, 0x4d, 0x86, 0x2b, 0x07, 0x00, 0xec, 0x55, 0x6d, 0x38});
            ((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref g, out tmpCP);
            this.m_ConnectionPoint = (IConnectionPoint)tmpCP;
            m_aEventSinkHelpers = new ArrayList();
        }

        public void add_OnCloseClick(__GEXPreview_OnCloseClickEventHandler handler)
        {
            // Locking the instance keeps the lazy Init, the Advise and the list update together
            // against a concurrent add or remove on the same provider.
            lock(this)
            {
                if(null == this.m_ConnectionPoint)
                    this.Init();
                // A new sink per call means subscribing the same handler twice gives two advises
                // and two helpers, and it must then be removed twice.
                __GEXPreview_SinkHelper tmpSinkHelper = new __GEXPreview_SinkHelper();
                int cookie = 0;

                // Advise runs before the helper is stored, so if it throws, no helper without a
                // valid cookie ends up in the list.
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);

                // The cookie is the only value Unadvise accepts, so it travels with the helper
                // that owns it.
                tmpSinkHelper.m_dwCookie = cookie;
                // Only this event's field is set here, and remove_OnCloseClick checks only this
                // field, so helpers created for other events are never matched by it.
                tmpSinkHelper.m_OnCloseClickDelegate = handler;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        public void remove_OnCloseClick(__GEXPreview_OnCloseClickEventHandler handler)
        {
            lock(this)
            {
                // A null list means nothing was added yet or everything was released; removing
                // then does nothing, as does removing a handler that was never added.
                if(null != this.m_aEventSinkHelpers)
                {
                    // Taken before RemoveAt, so a limit of 1 means the matched helper was the last
                    // one of any event kind.
                    int limit  = this.m_aEventSinkHelpers.Count;
                    __GEXPreview_SinkHelper tmp = null;
                    for(int i = 0 ; i < limit ; i++)
                    {
                        tmp = (__GEXPreview_SinkHelper)this.m_aEventSinkHelpers[i];
                        // Delegate Equals compares target and method, so an equal delegate matches
                        // even if it is not the same instance; only the first match is removed.
                        if(null != tmp.m_OnCloseClickDelegate && tmp.m_OnCloseClickDelegate.Equals(handler))
                        {
                            // Leaving the loop right after RemoveAt keeps it from reading entries
                            // whose indices shifted down by one.
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(tmp.m_dwCookie);

                            // Example: with a close-click helper and a zoom helper, limit is 2, so
                            // removing the close-click handler unadvises it and keeps the
                            // connection point for the zoom sink; with a single helper, limit is 1
                            // and execution falls through to the release.
                            if(limit > 1)
                                break;
                            // Releasing the runtime callable wrapper and nulling both fields
                            // returns the provider to its starting state, so a later add_ runs
                            // Init again.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same subscription steps as add_OnCloseClick, with the handler stored in the helper's
        /// print-click field.
        /// </summary>
        public void add_OnPrintClick(__GEXPreview_OnPrintClickEventHandler handler)
        {
            lock(this)
            {
                if(null == this.m_ConnectionPoint)
                    this.Init();
                __GEXPreview_SinkHelper tmpSinkHelper = new __GEXPreview_SinkHelper();
                int cookie = 0;

                this.m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);

                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnPrintClickDelegate = handler;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        /// <summary>
        /// Matches only on the print-click field, while the last-helper test still counts helpers
        /// of every event.
        /// </summary>
        public void remove_OnPrintClick(__GEXPreview_OnPrintClickEventHandler handler)
        {
            lock(this)
            {
                if(null != this.m_aEventSinkHelpers)
                {
                    int limit  = this.m_aEventSinkHelpers.Count;
                    __GEXPreview_SinkHelper tmp = null;
                    for(int i = 0 ; i < limit ; i++)
                    {
                        tmp = (__GEXPreview_SinkHelper)this.m_aEventSinkHelpers[i];
                        if(null != tmp.m_OnPrintClickDelegate && tmp.m_OnPrintClickDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(tmp.m_dwCookie);

                            if(limit > 1)
                                break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same subscription steps as add_OnCloseClick, with the handler stored in the helper's
        /// before-paginating field.
        /// </summary>
        public void add_BeforePaginating(__GEXPreview_BeforePaginatingEventHandler handler)
        {
            lock(this)
            {
                if(null == this.m_ConnectionPoint)
                    this.Init();
                __GEXPreview_SinkHelper tmpSinkHelper = new __GEXPreview_SinkHelper();
                int cookie = 0;

                this.m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);

                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_BeforePaginatingDelegate = handler;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        /// <summary>
        /// Matches only on the before-paginating field; the connection point is released only when
        /// no helper of any event remains.
        /// </summary>
        public void remove_BeforePaginating(__GEXPreview_BeforePaginatingEventHandler handler)
        {
            lock(this)
            {
                if(null != this.m_aEventSinkHelpers)
                {
                    int limit  = this.m_aEventSinkHelpers.Count;
                    __GEXPreview_SinkHelper tmp = null;
                    for(int i = 0 ; i < limit ; i++)
                    {
                        tmp = (__GEXPreview_SinkHelper)this.m_aEventSinkHelpers[i];
                        if(null != tmp.m_BeforePaginatingDelegate && tmp.m_BeforePaginatingDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(tmp.m_dwCookie);

                            if(limit > 1)
                                break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same subscription steps as add_OnCloseClick, with the handler stored in the helper's
        /// after-paginating field.
        /// </summary>
        public void add_AfterPaginating(__GEXPreview_AfterPaginatingEventHandler handler)
        {
            lock(this)
            {
                if(null == this.m_ConnectionPoint)
                    this.Init();
                __GEXPreview_SinkHelper tmpSinkHelper = new __GEXPreview_SinkHelper();
                int cookie = 0;

                this.m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);

                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_AfterPaginatingDelegate = handler;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        /// <summary>
        /// Matches only on the after-paginating field; removing one of several helpers leaves the
        /// connection point advised for the rest.
        /// </summary>
        public void remove_AfterPaginating(__GEXPreview_AfterPaginatingEventHandler handler)
        {
            lock(this)
            {
                if(null != this.m_aEventSinkHelpers)
                {
                    int limit  = this.m_aEventSinkHelpers.Count;
                    __GEXPreview_SinkHelper tmp = null;
                    for(int i = 0 ; i < limit ; i++)
                    {
                        tmp = (__GEXPreview_SinkHelper)this.m_aEventSinkHelpers[i];
                        if(null != tmp.m_AfterPaginatingDelegate && tmp.m_AfterPaginatingDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(tmp.m_dwCookie);

                            if(limit > 1)
                                break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same subscription steps as add_OnCloseClick, with the handler stored in the helper's
        /// zoom-changed field.
        /// </summary>
        public void add_ZoomChanged(__GEXPreview_ZoomChangedEventHandler handler)
        {
            lock(this)
            {
                if(null == this.m_ConnectionPoint)
                    this.Init();
                __GEXPreview_SinkHelper tmpSinkHelper = new __GEXPreview_SinkHelper();
                int cookie = 0;

                this.m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);

                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_ZoomChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        /// <summary>
        /// Matches only on the zoom-changed field; an unknown handler leaves the list and
        /// connection point untouched.
        /// </summary>
        public void remove_ZoomChanged(__GEXPreview_ZoomChangedEventHandler handler)
        {
            lock(this)
            {
                if(null != this.m_aEventSinkHelpers)
                {
                    int limit  = this.m_aEventSinkHelpers.Count;
                    __GEXPreview_SinkHelper tmp = null;
                    for(int i = 0 ; i < limit ; i++)
                    {
                        tmp = (__GEXPreview_SinkHelper)this.m_aEventSinkHelpers[i];
                        if(null != tmp.m_ZoomChangedDelegate && tmp.m_ZoomChangedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(tmp.m_dwCookie);

                            if(limit > 1)
                                break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same subscription steps as add_OnCloseClick, with the handler stored in the helper's
        /// page-changed field.
        /// </summary>
        public void add_PageChanged(__GEXPreview_PageChangedEventHandler handler)
        {
            lock(this)
            {
                if(null == this.m_ConnectionPoint)
                    this.Init();
                __GEXPreview_SinkHelper tmpSinkHelper = new __GEXPreview_SinkHelper();
                int cookie = 0;

                this.m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);

                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_PageChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        /// <summary>
        /// Matches only on the page-changed field; when its helper is the last in the list, the
        /// connection point is released here.
        /// </summary>
        public void remove_PageChanged(__GEXPreview_PageChangedEventHandler handler)
        {
            lock(this)
            {
                if(null != this.m_aEventSinkHelpers)
                {
                    int limit  = this.m_aEventSinkHelpers.Count;
                    __GEXPreview_SinkHelper tmp = null;
                    for(int i = 0 ; i < limit ; i++)
                    {
                        tmp = (__GEXPreview_SinkHelper)this.m_aEventSinkHelpers[i];
                        if(null != tmp.m_PageChangedDelegate && tmp.m_PageChangedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(tmp.m_dwCookie);

                            if(limit > 1)
                                break;
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Only stores the weak reference; the connection point is not looked up until the first
        /// add_ call. The cast throws InvalidCastException when the object does not implement
        /// IConnectionPointContainer.
        /// </summary>
        public __GEXPreview_EventProvider(object objWithConnectionPoint)
        {
            // Passing false makes it a short weak reference, which stops tracking the object once
            // it becomes eligible for finalization.
            m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer)objWithConnectionPoint, false);
        }

        #region IDisposable Members
        /// <summary>
        /// Runs Finalize directly and then tells the GC to skip this object's finalizer, so that
        /// cleanup does not run a second time during collection.
        /// </summary>
        public void Dispose()
        {
            Finalize();
            GC.SuppressFinalize(this);
        }

        #endregion
    }
}
