using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Collections;
using System.Runtime.InteropServices.ComTypes;
using System.Security.Permissions;

namespace AldeMex
{
    // This interface corresponds to dispatch methods of the CExtFind.CExtFind class.
    [Guid("9A6CEA41-A7DE-4CA2-B0C3-0BFFFF25F41C")]
    [ComEventInterface(typeof(__CExtFind), typeof(__CExtFind_EventProvider))]
    [ComVisible(false)]
    public interface __CExtFind_Event
    {
        /// <summary>
        /// One DispId per event.
        /// </summary>
        [DispId(1610744000)]
        event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;

        [DispId(1610744001)]
        event __CExtFind_SelectInCodeEventHandler SelectInCode;

        [DispId(1610744002)]
        event __CExtFind_OperationCompletedEventHandler OperationCompleted;
    }

    // Class handling the events provided by the CExtFind.CExtFind class.
    [PermissionSet(SecurityAction.InheritanceDemand, Name = "FullTrust")]
    [PermissionSet(SecurityAction.LinkDemand, Name = "FullTrust")]
    internal sealed partial class __CExtFind_EventProvider : __CExtFind_Event, IDisposable
    {
        /// <summary>
        /// Called under the lock, only while m_ConnectionPoint is null. Each later add reuses the
        /// same connection point and list.
        /// </summary>
        private void Init()
        {
            IConnectionPoint connectionPoint = null;
            // This IID names the outgoing interface asked of the container. The sinks advised
            // below must implement that interface, so it has to match the component's event
            // interface.
            Guid tmpGuid = new Guid(0x37F75051, 0x24B7, 0x4239, 0x8D, 0x88, 0xA7, 0x47, 0xE4, 0xDF, 0x44, 0x94);
            ((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref tmpGuid, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new ArrayList();
        }

        // Add or remove the "__CExtFind_FindMenuPopupAskedEventHandler" event handler.
        public void add_FindMenuPopupAsked(__CExtFind_FindMenuPopupAskedEventHandler handler)
        {
            // One lock covers the lazy Init, the Advise call and the list update. Otherwise two
            // first adds could each run Init.
            lock (this)
            {
                // Initialize the event if necessary.
                if (m_ConnectionPoint == null)
                    Init();

                // Create a new sink helper.
                __CExtFind_SinkHelper sinkHelper = new __CExtFind_SinkHelper();

                // Advise the connection point container of the new sink.
                int cookie = 0;
                // Every handler gets its own sink and cookie. If Advise throws, nothing is added
                // to the list.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                // The cookie is the only key Unadvise accepts, so it is kept on the sink.
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_FindMenuPopupAskedDelegate = handler;

                // Add the new sink to the event store.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        public void remove_FindMenuPopupAsked(__CExtFind_FindMenuPopupAskedEventHandler handler)
        {
            lock (this)
            {
                // The list is null before the first add and after the last removal. Removing then
                // does nothing.
                if (m_aEventSinkHelpers != null)
                {
                    // Look for the specified event handler.
                    int pos = 0;
                    // Count is taken before RemoveAt. The loop breaks right after removing, so the
                    // stale count is never used to index.
                    int count = m_aEventSinkHelpers.Count;
                    while (pos < count)
                    {
                        __CExtFind_SinkHelper sinkHelper = (__CExtFind_SinkHelper)m_aEventSinkHelpers[pos];
                        // Matching is by delegate equality, and only the first match goes. A
                        // handler added twice needs two removals. A null or unknown handler
                        // removes nothing.
                        if (sinkHelper.m_FindMenuPopupAskedDelegate != null && sinkHelper.m_FindMenuPopupAskedDelegate.Equals(handler))
                        {
                            // Remove the event handler.
                            m_aEventSinkHelpers.RemoveAt(pos);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            // If this was the only delegate then we have to release all
                            // event related objects.
                            if (count == 1)
                            {
                                // Count was read before removal, so 1 means the list is now empty.
                                // The list holds sinks of all three events, so the connection is
                                // freed only when no handler of any kind is left. Nulling both
                                // fields makes the next add run Init again.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }

                            break;
                        }
                        pos++;
                    }
                }
            }
        }

        // Add or remove the "__CExtFind_SelectInCodeEventHandler" event handler.
        public void add_SelectInCode(__CExtFind_SelectInCodeEventHandler handler)
        {
            lock (this)
            {
                // Initialize the event if necessary.
                if (m_ConnectionPoint == null)
                    Init();

                // Create a new sink helper.
                __CExtFind_SinkHelper sinkHelper = new __CExtFind_SinkHelper();

                // Advise the connection point container of the new sink.
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_SelectInCodeDelegate = handler;

                // Add the new sink to the event store.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Follows the same matching and release rules as remove_FindMenuPopupAsked.
        /// </summary>
        public void remove_SelectInCode(__CExtFind_SelectInCodeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    // Look for the specified event handler.
                    int pos = 0;
                    int count = m_aEventSinkHelpers.Count;
                    while (pos < count)
                    {
                        __CExtFind_SinkHelper sinkHelper = (__CExtFind_SinkHelper)m_aEventSinkHelpers[pos];
                        if (sinkHelper.m_SelectInCodeDelegate != null && sinkHelper.m_SelectInCodeDelegate.Equals(handler))
                        {
                            // Remove the event handler.
                            m_aEventSinkHelpers.RemoveAt(pos);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            // If this was the only delegate then we have to release all
                            // event related objects.
                            if (count == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }

                            break;
                        }
                        pos++;
                    }
                }
            }
        }

        // Add or remove the "__CExtFind_OperationCompletedEventHandler" event handler.
        public void add_OperationCompleted(__CExtFind_OperationCompletedEventHandler handler)
        {
            lock (this)
            {
                // Initialize the event if necessary.
                if (m_ConnectionPoint == null)
                    Init();

                // Create a new sink helper.
                __CExtFind_SinkHelper sinkHelper = new __CExtFind_SinkHelper();

                // Advise the connection point container of the new sink.
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_OperationCompletedDelegate = handler;

                // Add the new sink to the event store.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Follows the same matching and release rules as remove_FindMenuPopupAsked.
        /// </summary>
        public void remove_OperationCompleted(__CExtFind_OperationCompletedEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    // Look for the specified event handler.
                    int pos = 0;
                    int count = m_aEventSinkHelpers.Count;
                    while (pos < count)
                    {
                        __CExtFind_SinkHelper sinkHelper = (__CExtFind_SinkHelper)m_aEventSinkHelpers[pos];
                        if (sinkHelper.m_OperationCompletedDelegate != null && sinkHelper.m_OperationCompletedDelegate.Equals(handler))
                        {
                            // Remove the event handler.
                            m_aEventSinkHelpers.RemoveAt(pos);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                            // If this was the only delegate then we have to release all
                            // event related objects.
                            if (count == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }

                            break;
                        }
                        pos++;
                    }
                }
            }
        }

        // Constructor.
        public __CExtFind_EventProvider(object connectionPointContainer)
        {
            // The weak reference keeps the provider from holding the component alive. Init reads
            // Target when the first handler is attached.
            m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer)connectionPointContainer, false);
        }

        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }

        // Class members.
        private WeakReference m_wkConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers = null;
        /// <summary>
        /// Set in Init and cleared with m_aEventSinkHelpers, so the two are null together.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint = null;
    }
}
