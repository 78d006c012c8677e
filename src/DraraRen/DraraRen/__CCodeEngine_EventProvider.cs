/*
 * Bridges COM connection-point events of a container object to .NET delegates for four
 * notifications. Each add method lazily connects to the container's connection point on first use,
 * wraps the delegate in a new sink helper, registers that helper with Advise and keeps it with its
 * cookie. Each remove method finds the first helper holding an equal delegate, unregisters it with
 * Unadvise and, when it was the last one, releases the connection point. All add and remove calls
 * lock on the provider instance, so the helper list and the connection point change together.
 */
namespace DraraRen
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    internal sealed partial class __CCodeEngine_EventProvider : __CCodeEngine_Event, IDisposable
    {
        /// <summary>
        /// Sink helpers, one per successful add call, each holding its Advise cookie and one
        /// delegate; null before the first add and again after the last matching remove.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Doubles as the connected flag: add methods call Init only while this is null, and
        /// removing the last helper sets it back to null.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Held weakly so the provider does not keep the event source alive; Init needs the target
        /// to still be reachable, otherwise its interface call is made on a null target and throws.
        /// </summary>
        private WeakReference m_wkConnectionPointContainer;

        /// <summary>
        /// Invokes Finalize through reflection, which dispatches virtually to the most derived
        /// override, so any finalization logic of this instance runs now; SuppressFinalize then
        /// keeps the garbage collector from running it a second time.
        /// </summary>
        public void Dispose()
        {
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only stores the container; the cast throws InvalidCastException for objects that do not
        /// implement IConnectionPointContainer, and no connection is made until the first add call.
        /// </summary>
        public __CCodeEngine_EventProvider(object ConnectionPointContainerObject)
        {
            this.m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer) ConnectionPointContainerObject, false);
        }

        /// <summary>
        /// Looks up the connection point for one outgoing interface and creates an empty helper
        /// list, so after it returns both fields are non-null; callers must already hold the
        /// instance lock.
        /// </summary>
        private void Init()
        {
            // Interface identifier of the event interface whose connection point is requested;
            // FindConnectionPoint takes it by reference.
            Guid riid = new Guid(new byte[] { 0xf3, 0x2d, 0xa2, 0xc1, 0x2a, 0x48, 0x25, 0x43, 0x89, 0x77, 0x19, 0xf4, 0x98, 0xbf, 170, 0xe5 });
            IConnectionPoint ppCP = null;
            ((IConnectionPointContainer) this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = (IConnectionPoint) ppCP;
            // A fresh list is created on every Init, so helpers from an earlier connection never
            // carry over.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Subscribes a handler: connects on first use, then registers a new sink helper whose only
        /// set delegate slot is the DocumentRefreshed one; adding the same delegate twice creates
        /// two helpers and two Advise registrations.
        /// </summary>
        public void add_DocumentRefreshed(__CCodeEngine_DocumentRefreshedEventHandler kEvents_event_DocumentRefreshedEvent)
        {
            __CCodeEngine_SinkHelper element;
            int num;
            bool flag = false;
            try
            {
                // The lockTaken overload sets flag only once the lock is held, so the finally
                // block never exits a monitor it did not enter.
                Monitor.Enter(this, ref flag);
                // True on the first subscription and again after the last handler was removed,
                // since removal nulls the connection point.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                element = new __CCodeEngine_SinkHelper();
                num = 0;
                // Registers the helper as a sink with the event source; the returned cookie is the
                // only handle Unadvise accepts later. If Advise throws, the helper is never added
                // to the list.
                this.m_ConnectionPoint.Advise(element, out num);
                // Cookie and delegate are stored before the helper enters the list, so a later
                // remove always finds a usable cookie.
                element.m_dwCookie = num;
                element.m_DocumentRefreshedDelegate = kEvents_event_DocumentRefreshedEvent;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                // Releases the lock on every exit path, including exceptions from Init or Advise.
                if (flag)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same subscription sequence as add_DocumentRefreshed, but fills the ElementAdded slot of
        /// the new helper.
        /// </summary>
        public void add_ElementAdded(__CCodeEngine_ElementAddedEventHandler kEvents_event_ElementAddedEvent)
        {
            __CCodeEngine_SinkHelper element;
            int num;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                element = new __CCodeEngine_SinkHelper();
                num = 0;
                this.m_ConnectionPoint.Advise(element, out num);
                element.m_dwCookie = num;
                element.m_ElementAddedDelegate = kEvents_event_ElementAddedEvent;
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
        /// Same subscription sequence, filling the ElementChanged slot; the helper's other delegate
        /// slots stay null.
        /// </summary>
        public void add_ElementChanged(__CCodeEngine_ElementChangedEventHandler kEvents_event_ElementChangedEvent)
        {
            __CCodeEngine_SinkHelper element;
            int num;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                element = new __CCodeEngine_SinkHelper();
                num = 0;
                this.m_ConnectionPoint.Advise(element, out num);
                element.m_dwCookie = num;
                element.m_ElementChangedDelegate = kEvents_event_ElementChangedEvent;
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
        /// Same subscription sequence, filling the ElementRemoved slot.
        /// </summary>
        public void add_ElementRemoved(__CCodeEngine_ElementRemovedEventHandler kEvents_event_ElementRemovedEvent)
        {
            __CCodeEngine_SinkHelper element;
            int num;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                element = new __CCodeEngine_SinkHelper();
                num = 0;
                this.m_ConnectionPoint.Advise(element, out num);
                element.m_dwCookie = num;
                element.m_ElementRemovedDelegate = kEvents_event_ElementRemovedEvent;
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
        /// Unsubscribes a handler by finding the first helper whose DocumentRefreshed delegate
        /// equals the argument, removing it and unadvising its cookie; a delegate that was never
        /// added leaves everything unchanged.
        /// </summary>
        public void remove_DocumentRefreshed(__CCodeEngine_DocumentRefreshedEventHandler kEvents_event_DocumentRefreshedEvent)
        {
            int count;
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                // Null when nothing was ever added or the last helper was removed, making the call
                // a no-op.
                if (this.m_aEventSinkHelpers != null)
                {
                    // Count is read once; this stays valid because the loop returns immediately
                    // after its single RemoveAt.
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        // Helpers created by the other add methods leave this slot null, so the
                        // check avoids calling Equals on null.
                        if (((__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i]).m_DocumentRefreshedDelegate != null)
                        {
                            // Delegate equality compares target and method, so a different
                            // delegate instance wrapping the same method on the same object still
                            // matches.
                            if (((__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i]).m_DocumentRefreshedDelegate.Equals(kEvents_event_DocumentRefreshedEvent))
                            {
                                __CCodeEngine_SinkHelper helper = (__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i];
                                // The helper leaves the list before Unadvise, so even if Unadvise
                                // throws it is no longer tracked.
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // Count was measured before removal: with one helper, count is 1
                                // and the list is now empty, so the connection point is released
                                // and both fields are nulled, making the next add call run Init
                                // again.
                                if (count == 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                // Only the first match is removed; a delegate added twice needs
                                // two remove calls.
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
        /// Same removal sequence as remove_DocumentRefreshed, matching on the ElementAdded slot.
        /// </summary>
        public void remove_ElementAdded(__CCodeEngine_ElementAddedEventHandler kEvents_event_ElementAddedEvent)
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
                        if (((__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i]).m_ElementAddedDelegate != null)
                        {
                            if (((__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i]).m_ElementAddedDelegate.Equals(kEvents_event_ElementAddedEvent))
                            {
                                __CCodeEngine_SinkHelper helper = (__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i];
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
        /// Same removal sequence, matching on the ElementChanged slot.
        /// </summary>
        public void remove_ElementChanged(__CCodeEngine_ElementChangedEventHandler kEvents_event_ElementChangedEvent)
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
                        if (((__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i]).m_ElementChangedDelegate != null)
                        {
                            if (((__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i]).m_ElementChangedDelegate.Equals(kEvents_event_ElementChangedEvent))
                            {
                                __CCodeEngine_SinkHelper helper = (__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i];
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
        /// Same removal sequence, matching on the ElementRemoved slot; helpers for other events are
        /// skipped.
        /// </summary>
        public void remove_ElementRemoved(__CCodeEngine_ElementRemovedEventHandler kEvents_event_ElementRemovedEvent)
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
                        if (((__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i]).m_ElementRemovedDelegate != null)
                        {
                            if (((__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i]).m_ElementRemovedDelegate.Equals(kEvents_event_ElementRemovedEvent))
                            {
                                __CCodeEngine_SinkHelper helper = (__CCodeEngine_SinkHelper) this.m_aEventSinkHelpers[i];
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count == 1)
                                {
                                    // Reached only when the removed helper was the sole entry,
                                    // e.g. one ElementRemoved handler and no other subscriptions.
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
