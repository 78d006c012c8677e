/*
 * Bridges .NET event subscription to COM connection points for two tree event sources. Each
 * provider holds its source's connection-point container weakly. On the first add it fetches the
 * container's connection point for one event interface. Every add then advises a fresh sink helper
 * that carries the handler and its cookie. Removes unadvise the matching helper, and dropping the
 * last one releases the connection point so the next add starts over. All add and remove calls
 * lock on the provider instance.
 */
namespace GalvaVan
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    internal sealed partial class __DocControlsTree_EventProvider : __DocControlsTree_Event, IDisposable
    {
        /// <summary>
        /// Held weakly so this provider does not keep the COM source alive; if the target has been
        /// collected, Init's cast yields null and FindConnectionPoint throws.
        /// </summary>
        private WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// One sink helper per added handler, across all event kinds; it is null both before the
        /// first add and after the last remove.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not yet initialized or fully torn down; add methods test this field to decide
        /// whether Init must run.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up the connection point once, then starts an empty helper list; the add methods
        /// call it only under the lock and only when the connection point is null.
        /// </summary>
        private void Init()
        {
            IConnectionPoint ppCP = null;
            // The Guid(byte[]) constructor turns these 16 bytes into the IID that picks which
            // outgoing interface's connection point the container returns.
            Guid riid = new Guid(new byte[] { 
                0xb6, 0x9a, 0xa6, 130, 0x55, 0x84, 0xd1, 0x48, 0xad, 250, 0x17, 100, 0x18, 0xf8, 0x10, 0x2b
             });
            ((IConnectionPointContainer) this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = ppCP;
            // A new list replaces any earlier one, so re-initializing after a full teardown starts
            // from zero helpers.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Each call makes its own COM advise, so adding three handlers yields three sinks and
        /// three cookies rather than one shared sink.
        /// </summary>
        public void add_ExecuteCommandAsked(__DocControlsTree_ExecuteCommandAskedEventHandler value)
        {
            bool flag = false;
            try
            {
                // The flag is set only once the lock is actually taken, so the finally block exits
                // only a lock this thread holds.
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocControlsTree_SinkHelper tobeAdded = new __DocControlsTree_SinkHelper();
                int pdwCookie = 0;
                // Advise comes before any list change, so if it throws, the helper is never
                // stored.
                this.m_ConnectionPoint.Advise(tobeAdded, out pdwCookie);
                // The cookie is the only key Unadvise accepts later, so it must travel with the
                // helper.
                tobeAdded.m_dwCookie = pdwCookie;
                tobeAdded.m_ExecuteCommandAskedDelegate = value;
                // Only the delegate for this event is set; the helper's other delegate fields stay
                // null, which the remove methods rely on to skip it.
                this.m_aEventSinkHelpers.Add(tobeAdded);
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
        /// Removes at most one subscription: the first helper whose delegate for this event equals
        /// the given handler. An unknown or null handler matches nothing, and the call leaves
        /// everything unchanged.
        /// </summary>
        public void remove_ExecuteCommandAsked(__DocControlsTree_ExecuteCommandAskedEventHandler value)
        {
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                // Null means nothing was ever added or everything was already removed, so there is
                // no connection point to talk to.
                if (this.m_aEventSinkHelpers != null)
                {
                    // The count is taken before removal and the loop breaks right after a removal,
                    // so the shrinking list is never indexed past its end.
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    while (index < count)
                    {
                        __DocControlsTree_SinkHelper helper = (__DocControlsTree_SinkHelper) this.m_aEventSinkHelpers[index];
                        // Delegate equality compares target and method (and invocation lists for
                        // multicast), so a handler equal to one that was added matches even if it
                        // is a different delegate instance.
                        if ((helper.m_ExecuteCommandAskedDelegate != null) && helper.m_ExecuteCommandAskedDelegate.Equals((object) value))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            // Unadvise uses the stored cookie, so only this helper's connection is
                            // cut.
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // The count is from before the removal, so a value of 1 means the list
                            // is now empty. For example, with 3 helpers, removing one leaves 2 and
                            // keeps the connection point; with 1 helper, the point is released and
                            // both fields are cleared.
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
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
        /// Same pattern as add_ExecuteCommandAsked; the helper stores only the double-click
        /// delegate.
        /// </summary>
        public void add_NodeDblClick(__DocControlsTree_NodeDblClickEventHandler value)
        {
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocControlsTree_SinkHelper tobeAdded = new __DocControlsTree_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(tobeAdded, out pdwCookie);
                tobeAdded.m_dwCookie = pdwCookie;
                tobeAdded.m_NodeDblClickDelegate = value;
                this.m_aEventSinkHelpers.Add(tobeAdded);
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
        /// Matches only helpers whose double-click delegate is set, so a handler added for another
        /// event is never removed here.
        /// </summary>
        public void remove_NodeDblClick(__DocControlsTree_NodeDblClickEventHandler value)
        {
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    while (index < count)
                    {
                        __DocControlsTree_SinkHelper helper = (__DocControlsTree_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_NodeDblClickDelegate != null) && helper.m_NodeDblClickDelegate.Equals((object) value))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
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
        /// Same pattern as the other adds; each call advises a separate helper holding just the
        /// click delegate.
        /// </summary>
        public void add_NodeClick(__DocControlsTree_NodeClickEventHandler value)
        {
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocControlsTree_SinkHelper tobeAdded = new __DocControlsTree_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(tobeAdded, out pdwCookie);
                tobeAdded.m_dwCookie = pdwCookie;
                tobeAdded.m_NodeClickDelegate = value;
                this.m_aEventSinkHelpers.Add(tobeAdded);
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
        /// Same teardown rule as the other removes: releasing the connection point when the last
        /// helper of any event kind goes.
        /// </summary>
        public void remove_NodeClick(__DocControlsTree_NodeClickEventHandler value)
        {
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    while (index < count)
                    {
                        __DocControlsTree_SinkHelper helper = (__DocControlsTree_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_NodeClickDelegate != null) && helper.m_NodeClickDelegate.Equals((object) value))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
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
        /// The cast throws InvalidCastException at construction if the object is not a
        /// connection-point container; no COM call happens until the first add.
        /// </summary>
        public __DocControlsTree_EventProvider(object connectionPointContainer)
        {
            this.m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer) connectionPointContainer, false);
        }

        /// <summary>
        /// Runs Finalize through reflection, which dispatches to the instance's override if one
        /// exists, then suppresses the GC's own finalizer call so it does not run a second time.
        /// </summary>
        public void Dispose()
        {
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }

    internal sealed partial class __CControlsTree_EventProvider : __CControlsTree_Event, IDisposable
    {
        /// <summary>
        /// Same weak-reference role as in the other provider; only the interface IID in Init
        /// differs.
        /// </summary>
        private WeakReference m_wkConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Same lazy lookup as the other provider's Init but with its own IID, so the two providers
        /// attach to different outgoing interfaces.
        /// </summary>
        private void Init()
        {
            IConnectionPoint ppCP = null;
            Guid riid = new Guid(new byte[] { 
                0x35, 0xc0, 0xd1, 0x3e, 0x1a, 0x2b, 0x1a, 0x4f, 0xa3, 15, 0x19, 0x87, 0xed, 0xbc, 0xc3, 0x9b
             });
            ((IConnectionPointContainer) this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = ppCP;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// This provider exposes only this one event, so every helper in its list carries the
        /// command delegate.
        /// </summary>
        public void add_ExecuteCommandAsked(__CControlsTree_ExecuteCommandAskedEventHandler value)
        {
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __CControlsTree_SinkHelper tobeAdded = new __CControlsTree_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(tobeAdded, out pdwCookie);
                tobeAdded.m_dwCookie = pdwCookie;
                tobeAdded.m_ExecuteCommandAskedDelegate = value;
                this.m_aEventSinkHelpers.Add(tobeAdded);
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
        /// Because every helper here carries the command delegate, the null check only guards
        /// against a helper stored with a null handler.
        /// </summary>
        public void remove_ExecuteCommandAsked(__CControlsTree_ExecuteCommandAskedEventHandler value)
        {
            bool flag = false;
            try
            {
                Monitor.Enter(this, ref flag);
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    while (index < count)
                    {
                        __CControlsTree_SinkHelper helper = (__CControlsTree_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_ExecuteCommandAskedDelegate != null) && helper.m_ExecuteCommandAskedDelegate.Equals((object) value))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Removing the sole remaining helper releases the connection point,
                            // and the next add calls Init again.
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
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
        /// Cast and weak wrap as in the other provider's constructor; no connection point is looked
        /// up yet.
        /// </summary>
        public __CControlsTree_EventProvider(object connectionPointContainer)
        {
            this.m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer) connectionPointContainer, false);
        }

        /// <summary>
        /// Same reflective finalize-then-suppress sequence as the other provider's Dispose.
        /// </summary>
        public void Dispose()
        {
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
