/*
 * Connects .NET handlers to four window events raised through a COM connection point. Each add_
 * method finds the connection point on first use, registers a new sink helper for the handler with
 * Advise, and keeps that helper in a list. Each remove_ method finds the first helper holding an
 * equal delegate for its event, calls Unadvise with the helper's cookie and drops it from the
 * list. The connection point and the list are created together in Init and cleared together when
 * the last helper is removed. Every add and remove locks on the instance, so these two fields
 * change together.
 */
namespace EvveTia
{
    internal sealed partial class __CWindowHandler_EventProvider : System.IDisposable, __CWindowHandler_Event
    {
        /// <summary>
        /// Weak reference, so this provider does not keep the container alive; Init reads Target
        /// when the first handler is added after construction or after a full teardown.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// One sink helper per added handler, in the order added. It is null before Init and again
        /// after the last removal. Each helper has only the delegate field for the event it was
        /// added for.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// A null value tells the add methods to call Init before calling Advise.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Called only from the add methods, under the lock, when no connection point is held. It
        /// asks the container for the connection point of the event interface named by riid and
        /// starts a fresh, empty helper list.
        /// </summary>
        private void Init()
        {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            // Interface identifier of the outgoing event interface, built from its 16-byte layout.
            var riid = new System.Guid(new byte[16] { 201, 101, 8, 165, 43, 109, 77, 67, 152, 65, 35, 246, 126, 137, 95, 216 });
            ((global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref riid, out pCP);
            this.m_ConnectionPoint = (global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)pCP;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        /// <summary>
        /// Each call makes its own sink and its own Advise. Adding the same handler twice gives two
        /// connections and two list entries, and each needs its own remove.
        /// </summary>
        public void add_WindowActivated(__CWindowHandler_WindowActivatedEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                    Init();
                var csh = new global::EvveTia.__CWindowHandler_SinkHelper();
                var dwCookie = 0;
                // Advise registers the sink with the COM source and returns the cookie that
                // Unadvise needs later. If Advise throws, nothing is added to the list.
                this.m_ConnectionPoint.Advise(csh, out dwCookie);
                csh.m_dwCookie = dwCookie;
                // Only this delegate field is set. remove_WindowActivated matches helpers on this
                // field.
                csh.m_WindowActivatedDelegate = handler;
                this.m_aEventSinkHelpers.Add(csh);
            }
        }
        /// <summary>
        /// Removes at most one helper, the first whose WindowActivated delegate equals the handler.
        /// It does nothing if the list is null or no helper matches.
        /// </summary>
        public void remove_WindowActivated(__CWindowHandler_WindowActivatedEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // The count is read before any removal. The loop breaks right after RemoveAt,
                    // so the old count is never used as an index after the list shrinks.
                    var count = this.m_aEventSinkHelpers.Count;
                    for (var i = 0; i < count; i++)
                    {
                        var csh = (global::EvveTia.__CWindowHandler_SinkHelper)this.m_aEventSinkHelpers[i];
                        // Delegate.Equals compares target and method. For example, with helpers
                        // for Activated and then Closing, removing the Activated handler skips the
                        // Closing helper because that helper's Activated field is null.
                        if ((csh.m_WindowActivatedDelegate != null) && csh.m_WindowActivatedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(csh.m_dwCookie);
                            // A count of 1 means this helper was the only one. The connection
                            // point is released and both fields are set to null, so the next add
                            // calls Init again. With a count of 2, the connection stays open for
                            // the remaining helper.
                            if (count == 1)
                            {
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = (global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                                this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same pattern as add_WindowActivated, storing the handler in the WindowClosing field.
        /// </summary>
        public void add_WindowClosing(__CWindowHandler_WindowClosingEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                    Init();
                var csh = new global::EvveTia.__CWindowHandler_SinkHelper();
                var dwCookie = 0;
                this.m_ConnectionPoint.Advise(csh, out dwCookie);
                csh.m_dwCookie = dwCookie;
                csh.m_WindowClosingDelegate = handler;
                this.m_aEventSinkHelpers.Add(csh);
            }
        }
        /// <summary>
        /// Same pattern as remove_WindowActivated, matching only helpers whose WindowClosing field
        /// equals the handler.
        /// </summary>
        public void remove_WindowClosing(__CWindowHandler_WindowClosingEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    var count = this.m_aEventSinkHelpers.Count;
                    for (var i = 0; i < count; i++)
                    {
                        var csh = (global::EvveTia.__CWindowHandler_SinkHelper)this.m_aEventSinkHelpers[i];
                        if ((csh.m_WindowClosingDelegate != null) && csh.m_WindowClosingDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(csh.m_dwCookie);
                            if (count == 1)
                            {
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = (global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                                this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same pattern as add_WindowActivated, storing the handler in the WindowCreated field.
        /// </summary>
        public void add_WindowCreated(__CWindowHandler_WindowCreatedEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                    Init();
                var csh = new global::EvveTia.__CWindowHandler_SinkHelper();
                var dwCookie = 0;
                this.m_ConnectionPoint.Advise(csh, out dwCookie);
                csh.m_dwCookie = dwCookie;
                csh.m_WindowCreatedDelegate = handler;
                this.m_aEventSinkHelpers.Add(csh);
            }
        }
        /// <summary>
        /// Same pattern as remove_WindowActivated, matching only on the WindowCreated field.
        /// </summary>
        public void remove_WindowCreated(__CWindowHandler_WindowCreatedEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    var count = this.m_aEventSinkHelpers.Count;
                    for (var i = 0; i < count; i++)
                    {
                        var csh = (global::EvveTia.__CWindowHandler_SinkHelper)this.m_aEventSinkHelpers[i];
                        if ((csh.m_WindowCreatedDelegate != null) && csh.m_WindowCreatedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(csh.m_dwCookie);
                            if (count == 1)
                            {
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = (global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                                this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same pattern as add_WindowActivated, storing the handler in the WindowMoved field.
        /// </summary>
        public void add_WindowMoved(__CWindowHandler_WindowMovedEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                    Init();
                var csh = new global::EvveTia.__CWindowHandler_SinkHelper();
                var dwCookie = 0;
                this.m_ConnectionPoint.Advise(csh, out dwCookie);
                csh.m_dwCookie = dwCookie;
                csh.m_WindowMovedDelegate = handler;
                this.m_aEventSinkHelpers.Add(csh);
            }
        }
        /// <summary>
        /// Same pattern as remove_WindowActivated, matching only on the WindowMoved field.
        /// </summary>
        public void remove_WindowMoved(__CWindowHandler_WindowMovedEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    var count = this.m_aEventSinkHelpers.Count;
                    for (var i = 0; i < count; i++)
                    {
                        var csh = (global::EvveTia.__CWindowHandler_SinkHelper)this.m_aEventSinkHelpers[i];
                        if ((csh.m_WindowMovedDelegate != null) && csh.m_WindowMovedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(csh.m_dwCookie);
                            if (count == 1)
                            {
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = (global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)null;
                                this.m_aEventSinkHelpers = (System.Collections.ArrayList)null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Only stores a weak reference. The cast throws InvalidCastException if the object does
        /// not implement IConnectionPointContainer. No COM call is made until the first handler is
        /// added.
        /// </summary>
        public __CWindowHandler_EventProvider(object connectionPointContainerObject)
        {
            this.m_wkConnectionPointContainer = new System.WeakReference((global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)connectionPointContainerObject);
        }
        public void Dispose()
        {
            // Finds the non-public instance Finalize method by reflection and runs it now.
            // SuppressFinalize then keeps the garbage collector from running it a second time.
            GetType().GetMethod("Finalize", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}
