/*
 * Forwards four keyboard notifications from a COM connection-point container to .NET delegates.
 * Subscribing connects lazily, advises a new sink helper per delegate and stores the cookie;
 * unsubscribing unadvises the first helper holding an equal delegate. When the last helper goes,
 * the connection point is released and both the point and the helper list reset to null, so a
 * later subscription reconnects. All subscription changes lock on the provider instance.
 */
namespace DraraRen
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    internal sealed partial class __CKeyboardEvents_EventProvider : __CKeyboardEvents_Event, IDisposable
    {
        /// <summary>
        /// Active sink helpers; each holds one delegate and the Advise cookie needed to unregister
        /// it, and the list is null while nothing is subscribed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Acts as the connected marker: add methods call Init while it is null, and the last
        /// removal nulls it again.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Weak reference to the event source; Init needs its target still reachable.
        /// </summary>
        private WeakReference m_wkConnectionPointContainer;

        /// <summary>
        /// Invokes Finalize via reflection, which reaches the most derived override, then tells the
        /// garbage collector not to finalize this object again.
        /// </summary>
        public void Dispose()
        {
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Stores the source without connecting; the cast fails at once for an object lacking
        /// IConnectionPointContainer.
        /// </summary>
        public __CKeyboardEvents_EventProvider(object ConnectionPointContainerObject)
        {
            this.m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer) ConnectionPointContainerObject, false);
        }

        /// <summary>
        /// Requires the caller to hold the instance lock; leaves a connection point and an empty
        /// helper list in place.
        /// </summary>
        private void Init()
        {
            // Identifier of the event interface requested from the container.
            Guid riid = new Guid(new byte[] { 0x4b, 0x31, 0x29, 0x17, 230, 0xd4, 0x3f, 0x4d, 0xae, 0xc1, 0x44, 0x11, 0x3, 0xf4, 0xea, 0x98 });
            IConnectionPoint ppCP = null;
            ((IConnectionPointContainer) this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = (IConnectionPoint) ppCP;
            // A new list on each connection, so no stale helpers survive a disconnect.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Connects on first use, then registers a fresh helper whose KeyDown slot holds the
        /// delegate; each call adds one independent registration.
        /// </summary>
        public void add_KeyDown(__CKeyboardEvents_KeyDownEventHandler kEvents_event_KeyDownEvent)
        {
            __CKeyboardEvents_SinkHelper element;
            int num;
            bool flag = false;
            try
            {
                // The flag becomes true only after the lock is taken, guarding the Exit in
                // finally.
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                element = new __CKeyboardEvents_SinkHelper();
                num = 0;
                // Advise hands the helper to the source and yields the cookie stored next; if it
                // throws, nothing is added.
                this.m_ConnectionPoint.Advise(element, out num);
                element.m_dwCookie = num;
                element.m_KeyDownDelegate = kEvents_event_KeyDownEvent;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                if (flag)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same sequence as add_KeyDown, filling the KeyDownEx slot.
        /// </summary>
        public void add_KeyDownEx(__CKeyboardEvents_KeyDownExEventHandler kEvents_event_KeyDownExEvent)
        {
            __CKeyboardEvents_SinkHelper element;
            int num;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                element = new __CKeyboardEvents_SinkHelper();
                num = 0;
                this.m_ConnectionPoint.Advise(element, out num);
                element.m_dwCookie = num;
                element.m_KeyDownExDelegate = kEvents_event_KeyDownExEvent;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                if (flag)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same sequence, filling the KeyUp slot.
        /// </summary>
        public void add_KeyUp(__CKeyboardEvents_KeyUpEventHandler kEvents_event_KeyUpEvent)
        {
            __CKeyboardEvents_SinkHelper element;
            int num;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                element = new __CKeyboardEvents_SinkHelper();
                num = 0;
                this.m_ConnectionPoint.Advise(element, out num);
                element.m_dwCookie = num;
                element.m_KeyUpDelegate = kEvents_event_KeyUpEvent;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                if (flag)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same sequence, filling the KeyUpEx slot.
        /// </summary>
        public void add_KeyUpEx(__CKeyboardEvents_KeyUpExEventHandler kEvents_event_KeyUpExEvent)
        {
            __CKeyboardEvents_SinkHelper element;
            int num;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                element = new __CKeyboardEvents_SinkHelper();
                num = 0;
                this.m_ConnectionPoint.Advise(element, out num);
                element.m_dwCookie = num;
                element.m_KeyUpExDelegate = kEvents_event_KeyUpExEvent;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                if (flag)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the first helper whose KeyDown delegate equals the argument and unadvises it; a
        /// missing match or no active subscription leaves state unchanged.
        /// </summary>
        public void remove_KeyDown(__CKeyboardEvents_KeyDownEventHandler kEvents_event_KeyDownEvent)
        {
            int count;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    // Count is read once before the loop; the single RemoveAt is followed by an
                    // immediate return, so indices never shift mid-loop.
                    for (int i = 0; i < count; i++)
                    {
                        // Helpers for the other three events have a null KeyDown slot and are
                        // passed over.
                        if (((__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i]).m_KeyDownDelegate != null)
                        {
                            if (((__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i]).m_KeyDownDelegate.Equals(kEvents_event_KeyDownEvent))
                            {
                                __CKeyboardEvents_SinkHelper helper = (__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // Example: two helpers for KeyDown and KeyUp give count 2, so
                                // removing KeyDown keeps the connection; removing KeyUp afterwards
                                // sees count 1 and disconnects.
                                if (count == 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                // Stops after the first match, so duplicate subscriptions need one
                                // remove each.
                                return;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (flag)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same removal sequence, matching on the KeyDownEx slot.
        /// </summary>
        public void remove_KeyDownEx(__CKeyboardEvents_KeyDownExEventHandler kEvents_event_KeyDownExEvent)
        {
            int count;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        if (((__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i]).m_KeyDownExDelegate != null)
                        {
                            if (((__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i]).m_KeyDownExDelegate.Equals(kEvents_event_KeyDownExEvent))
                            {
                                __CKeyboardEvents_SinkHelper helper = (__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count == 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (flag)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same removal sequence, matching on the KeyUp slot.
        /// </summary>
        public void remove_KeyUp(__CKeyboardEvents_KeyUpEventHandler kEvents_event_KeyUpEvent)
        {
            int count;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        if (((__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i]).m_KeyUpDelegate != null)
                        {
                            if (((__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i]).m_KeyUpDelegate.Equals(kEvents_event_KeyUpEvent))
                            {
                                __CKeyboardEvents_SinkHelper helper = (__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count == 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (flag)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same removal sequence, matching on the KeyUpEx slot.
        /// </summary>
        public void remove_KeyUpEx(__CKeyboardEvents_KeyUpExEventHandler kEvents_event_KeyUpExEvent)
        {
            int count;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        // Guards Equals against helpers whose KeyUpEx slot was never set.
                        if (((__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i]).m_KeyUpExDelegate != null)
                        {
                            if (((__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i]).m_KeyUpExDelegate.Equals(kEvents_event_KeyUpExEvent))
                            {
                                __CKeyboardEvents_SinkHelper helper = (__CKeyboardEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count == 1)
                                {
                                    // The last helper is gone, so the COM reference is released
                                    // and the fields reset, letting the next add run Init again.
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (flag)
                {
                    Monitor.Exit(this);
                }
            }
        }
    }
}
