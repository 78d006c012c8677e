/*
 * Maps two COM connection-point notifications of a container object onto .NET delegates. Adding a
 * handler connects lazily on first use, wraps the delegate in a fresh sink helper, registers it
 * with Advise and records the returned cookie. Removing a handler unadvises the first helper with
 * an equal delegate and releases the connection point once no helpers remain, so the next add
 * reconnects. Every add and remove runs under a lock on the provider instance.
 */
namespace DraraRen
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    internal sealed partial class __CCodeWndHandler_EventProvider : __CCodeWndHandler_Event, IDisposable
    {
        /// <summary>
        /// One sink helper per successful add, each with its cookie and one set delegate slot; null
        /// when no subscription is active.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not connected; add methods test it to decide whether Init must run first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Weak so the event source's lifetime is not extended by this provider; Init requires the
        /// target to still be alive.
        /// </summary>
        private WeakReference m_wkConnectionPointContainer;

        /// <summary>
        /// Runs the instance's finalization logic through a virtual reflection call to Finalize,
        /// then suppresses the garbage collector's own finalizer call for this object.
        /// </summary>
        public void Dispose()
        {
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Casts the argument immediately, so a non-container throws here; connecting is deferred
        /// to the first add.
        /// </summary>
        public __CCodeWndHandler_EventProvider(object ConnectionPointContainerObject)
        {
            this.m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer) ConnectionPointContainerObject, false);
        }

        /// <summary>
        /// Must be called with the instance lock held; afterwards the connection point and an empty
        /// helper list are both set.
        /// </summary>
        private void Init()
        {
            // Identifier of the outgoing interface whose connection point is looked up.
            Guid riid = new Guid(new byte[] { 0x87, 0x34, 0x18, 0x60, 230, 14, 0x7c, 70, 0xa3, 0x51, 0x9c, 0x2c, 100, 0x89, 0xb9, 0xfc });
            IConnectionPoint ppCP = null;
            ((IConnectionPointContainer) this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = (IConnectionPoint) ppCP;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Connects if needed, then advises a new helper carrying only the CodeWindowMessage
        /// delegate; repeated adds of one delegate create separate helpers.
        /// </summary>
        public void add_CodeWindowMessage(__CCodeWndHandler_CodeWindowMessageEventHandler kEvents_event_CodeWindowMessageEvent)
        {
            __CCodeWndHandler_SinkHelper element;
            int num;
            bool flag = false;
            try
            {
                // Lock acquisition is tracked through flag so the finally block exits only a
                // monitor actually entered.
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                element = new __CCodeWndHandler_SinkHelper();
                num = 0;
                // The cookie returned here is stored in the helper and later passed to Unadvise;
                // an exception leaves the list unchanged.
                this.m_ConnectionPoint.Advise(element, out num);
                element.m_dwCookie = num;
                element.m_CodeWindowMessageDelegate = kEvents_event_CodeWindowMessageEvent;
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
        /// Same sequence as add_CodeWindowMessage, filling the CodeWindowMessageEx slot instead.
        /// </summary>
        public void add_CodeWindowMessageEx(__CCodeWndHandler_CodeWindowMessageExEventHandler kEvents_event_CodeWindowMessageExEvent)
        {
            __CCodeWndHandler_SinkHelper element;
            int num;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                element = new __CCodeWndHandler_SinkHelper();
                num = 0;
                this.m_ConnectionPoint.Advise(element, out num);
                element.m_dwCookie = num;
                element.m_CodeWindowMessageExDelegate = kEvents_event_CodeWindowMessageExEvent;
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
        /// Removes the first helper whose CodeWindowMessage delegate equals the argument; with no
        /// active subscription or no match nothing happens.
        /// </summary>
        public void remove_CodeWindowMessage(__CCodeWndHandler_CodeWindowMessageEventHandler kEvents_event_CodeWindowMessageEvent)
        {
            int count;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_aEventSinkHelpers != null)
                {
                    // Captured once; safe because the method returns right after removing an
                    // entry.
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        // Skips helpers registered for the Ex event, whose CodeWindowMessage slot
                        // is null.
                        if (((__CCodeWndHandler_SinkHelper) this.m_aEventSinkHelpers[i]).m_CodeWindowMessageDelegate != null)
                        {
                            if (((__CCodeWndHandler_SinkHelper) this.m_aEventSinkHelpers[i]).m_CodeWindowMessageDelegate.Equals(kEvents_event_CodeWindowMessageEvent))
                            {
                                __CCodeWndHandler_SinkHelper helper = (__CCodeWndHandler_SinkHelper) this.m_aEventSinkHelpers[i];
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // If this was the only helper, the list is now empty, so the COM
                                // connection point is released and both fields reset, forcing Init
                                // on the next add.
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
        /// Same removal sequence, matching on the CodeWindowMessageEx slot; one call removes one
        /// registration.
        /// </summary>
        public void remove_CodeWindowMessageEx(__CCodeWndHandler_CodeWindowMessageExEventHandler kEvents_event_CodeWindowMessageExEvent)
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
                        if (((__CCodeWndHandler_SinkHelper) this.m_aEventSinkHelpers[i]).m_CodeWindowMessageExDelegate != null)
                        {
                            if (((__CCodeWndHandler_SinkHelper) this.m_aEventSinkHelpers[i]).m_CodeWindowMessageExDelegate.Equals(kEvents_event_CodeWindowMessageExEvent))
                            {
                                __CCodeWndHandler_SinkHelper helper = (__CCodeWndHandler_SinkHelper) this.m_aEventSinkHelpers[i];
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // With count 1, the removed helper was the last subscription of
                                // either event.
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
    }
}
