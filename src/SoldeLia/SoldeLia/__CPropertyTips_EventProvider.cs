/*
 * Connects .NET event subscribers to a COM object's connection point. The constructor keeps only a
 * weak reference to the container. The first subscription to either event looks up the connection
 * point and creates the sink list. Each add creates a sink helper, advises it to the connection
 * point, and stores the returned cookie and the delegate in that helper, which goes into one list
 * shared by both events. Each remove unadvises the first helper holding an equal delegate, and
 * once the list is empty it releases the connection point so a later add starts over through Init.
 * All add and remove work runs under a monitor lock on the instance.
 */
#pragma warning disable 1591

namespace SoldeLia
{
    internal sealed class __CPropertyTips_EventProvider : __CPropertyTips_Event, System.IDisposable
    {
        /// <summary>
        /// Weak, so this provider does not keep the COM container alive; Init reads its Target
        /// whenever the connection point has to be found again.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;

        /// <summary>
        /// Holds the sink helpers of both events together; null before the first add and again
        /// after the last remove.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Null means not yet connected or already released; both add accessors test it to decide
        /// whether to call Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint val = null;
            // Interface ID of the event interface whose connection point is requested from the
            // container.
            System.Guid iid = new System.Guid(new byte[]
            {
                254,
                90,
                122,
                51,
                229,
                2,
                217,
                79,
                184,
                215,
                103,
                80,
                61,
                14,
                249,
                148
            });
            ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref iid, out val);
            this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)val;
            // A fresh empty list on every Init, so helpers from an earlier connection are never
            // reused.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public event __CPropertyTips_OnTimerEventHandler OnTimer
        {
            add
            {
                bool lockTaken = false;
                try
                {
                    // The lock is on this instance; lockTaken lets the finally block exit the
                    // monitor only if Enter actually acquired it.
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    // Every add makes its own helper and Advise call, so subscribing the same
                    // delegate twice yields two helpers with two cookies, and two removes are
                    // needed to undo it.
                    __CPropertyTips_SinkHelper __CPropertyTips_SinkHelper = new __CPropertyTips_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(__CPropertyTips_SinkHelper, out cookie);
                    // The cookie is kept so remove can hand it back to Unadvise for this exact
                    // helper.
                    __CPropertyTips_SinkHelper.m_dwCookie = cookie;
                    __CPropertyTips_SinkHelper.m_OnTimerDelegate = value;
                    m_aEventSinkHelpers.Add(__CPropertyTips_SinkHelper);
                }
                finally
                {
                    if (lockTaken)
                    {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            remove
            {
                bool lockTaken = false;
                try
                {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if (m_aEventSinkHelpers != null)
                    {
                        int count = m_aEventSinkHelpers.Count;
                        int num = 0;
                        if (0 < count)
                        {
                            // Scans from index 0 and stops at the first helper whose OnTimer
                            // delegate equals value; a helper whose OnTimer delegate is null is
                            // passed over.
                            while (true)
                            {
                                __CPropertyTips_SinkHelper __CPropertyTips_SinkHelper = (__CPropertyTips_SinkHelper)m_aEventSinkHelpers[num];
                                if (__CPropertyTips_SinkHelper.m_OnTimerDelegate != null && __CPropertyTips_SinkHelper.m_OnTimerDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(num);
                                    m_ConnectionPoint.Unadvise(__CPropertyTips_SinkHelper.m_dwCookie);
                                    // count was read before RemoveAt, so count <= 1 means the list
                                    // is now empty. With one OnTimer helper and one CloseOnTimer
                                    // helper, count is 2 and the connection stays open after
                                    // removing either one.
                                    if (count <= 1)
                                    {
                                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                                num++;
                                // Every helper was checked without a match, so return and leave
                                // the list and connection unchanged.
                                if (num >= count)
                                {
                                    return;
                                }
                            }
                        }
                    }
                }
                finally
                {
                    if (lockTaken)
                    {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }

        /// <summary>
        /// Follows the same pattern as OnTimer, but the helper stores the delegate in its
        /// CloseOnTimer field; both events share one list and one connection point.
        /// </summary>
        public event __CPropertyTips_CloseOnTimerEventHandler CloseOnTimer
        {
            add
            {
                bool lockTaken = false;
                try
                {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    __CPropertyTips_SinkHelper __CPropertyTips_SinkHelper = new __CPropertyTips_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(__CPropertyTips_SinkHelper, out cookie);
                    __CPropertyTips_SinkHelper.m_dwCookie = cookie;
                    __CPropertyTips_SinkHelper.m_CloseOnTimerDelegate = value;
                    m_aEventSinkHelpers.Add(__CPropertyTips_SinkHelper);
                }
                finally
                {
                    if (lockTaken)
                    {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            remove
            {
                bool lockTaken = false;
                try
                {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if (m_aEventSinkHelpers != null)
                    {
                        int count = m_aEventSinkHelpers.Count;
                        int num = 0;
                        if (0 < count)
                        {
                            while (true)
                            {
                                __CPropertyTips_SinkHelper __CPropertyTips_SinkHelper = (__CPropertyTips_SinkHelper)m_aEventSinkHelpers[num];
                                if (__CPropertyTips_SinkHelper.m_CloseOnTimerDelegate != null && __CPropertyTips_SinkHelper.m_CloseOnTimerDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(num);
                                    m_ConnectionPoint.Unadvise(__CPropertyTips_SinkHelper.m_dwCookie);
                                    // Counts helpers of both events, so the connection point is
                                    // released only when the removed helper was the last one of
                                    // either kind.
                                    if (count <= 1)
                                    {
                                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                                num++;
                                if (num >= count)
                                {
                                    return;
                                }
                            }
                        }
                    }
                }
                finally
                {
                    if (lockTaken)
                    {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }

        public __CPropertyTips_EventProvider(object container)
        {
            // The cast throws here if container does not implement IConnectionPointContainer,
            // rather than later inside Init.
            m_wkConnectionPointContainer = new System.WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container, false);
        }

        public void Dispose()
        {
            // Invokes the Finalize method declared on object through reflection on this instance,
            // then tells the runtime not to run a finalizer for it.
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}

#pragma warning restore 1591
