/*
 * Bridges .NET delegate subscriptions to COM connection-point events on a wrapped object. The
 * constructor only stores the object as a connection point container. The first add call runs Init
 * lazily, which looks up one connection point by a fixed interface GUID and creates the helper
 * list. Each add creates a sink helper, registers it with Advise and records its cookie and
 * delegate. Each remove unregisters and drops the first helper holding an equal delegate. All
 * subscription state is guarded by locking on the instance.
 */
namespace CyreDex
{
    internal sealed partial class __CCommandsSpy_EventProvider : __CCommandsSpy_Event, System.IDisposable
    {
        /// <summary>
        /// Set once by the constructor; the cast there throws if the wrapped object does not
        /// implement the container interface.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one helper per Advise call; null until the first add and set back to null when the
        /// last helper is removed.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null doubles as the "not yet initialized" flag that makes the add methods call Init.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            System.Runtime.InteropServices.UCOMIConnectionPoint tempConnectionPoint = null;
            System.Guid tempGuid = new System.Guid(new byte[16] { 36, 217, 199, 235, 52, 152, 230, 64, 191, 110, 198, 28, 171, 212, 214, 99 });

            // If this lookup throws, m_ConnectionPoint stays null, so the next add attempts Init
            // again.
            m_ConnectionPointContainer.FindConnectionPoint(ref tempGuid, out tempConnectionPoint);
            m_ConnectionPoint = (System.Runtime.InteropServices.UCOMIConnectionPoint)tempConnectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        public void add_AfterExecute(__CCommandsSpy_AfterExecuteEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                var eventSinkHelper = new __CCommandsSpy_SinkHelper();
                int cookie = 0;
                // The source keeps the sink and calls it when the event fires; the returned cookie
                // is the only key Unadvise accepts for this subscription.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                eventSinkHelper.m_AfterExecuteDelegate = handler;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        public void remove_AfterExecute(__CCommandsSpy_AfterExecuteEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                    return;
                // Count is read before any removal; the loop breaks straight after removing, so
                // this stale count never indexes past the shrunken list.
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    do
                    {
                        var eventSinkHelper = (__CCommandsSpy_SinkHelper)m_aEventSinkHelpers[index];
                        // Only the first equal delegate is removed, so a handler added twice needs
                        // two removes; helpers created by add_BeforeExecute have a null delegate
                        // here and are skipped.
                        if (eventSinkHelper.m_AfterExecuteDelegate != null && eventSinkHelper.m_AfterExecuteDelegate.Equals(handler) == true)
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // Count still holds the size before removal, so a value of 1 means the
                            // list is now empty. Both fields are then reset, and the next add
                            // reconnects through Init.
                            if (1 < count)
                                break;
                            else
                            {
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                        index++;
                    }
                    while (index < count);
                }
            }
        }
        public void add_BeforeExecute(__CCommandsSpy_BeforeExecuteEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                var eventSinkHelper = new __CCommandsSpy_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                eventSinkHelper.m_BeforeExecuteDelegate = handler;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
        }

        public void remove_BeforeExecute(__CCommandsSpy_BeforeExecuteEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                    return;
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    do
                    {
                        var eventSinkHelper = (__CCommandsSpy_SinkHelper)m_aEventSinkHelpers[index];
                        // Helpers created by add_AfterExecute have a null delegate here, so both
                        // event kinds can share one list.
                        if (eventSinkHelper.m_BeforeExecuteDelegate != null && eventSinkHelper.m_BeforeExecuteDelegate.Equals(handler) == true)
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // As in the other remove, a count of 1 before removal means the list
                            // is now empty, so the next add calls Init again.
                            if (1 < count)
                                break;
                            else
                            {
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                        index++;
                    }
                    while (index < count);
                }
            }
        }


        /// <summary>
        /// No COM call happens here; the object is contacted only when the first handler is added.
        /// </summary>
        public __CCommandsSpy_EventProvider(object objToWrap)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.UCOMIConnectionPointContainer)objToWrap;
        }

        public void Dispose()
        {
            // Invokes Finalize through reflection on this instance, then tells the GC not to
            // finalize it again.
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}
