/*
 * Bridges COM connection-point events to .NET delegates for four window events: moved, created,
 * closing and activated. The constructor stores the connection-point container, and the first add_
 * call runs Init, which looks up one connection point by a fixed interface GUID and creates the
 * helper list. Each add_ call advises that connection point with a new sink helper holding one
 * delegate and its cookie, and each remove_ call unadvises the first matching helper. Removing the
 * last helper drops the connection point and list, so the next add_ looks them up again. Every
 * add_ and remove_ locks on this instance.
 */
namespace GalbeVex2K3 {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;
    
    internal sealed partial class __CWindowHandler_EventProvider : __CWindowHandler_Event, System.IDisposable {
        
        /// <summary>
        /// Set only by the constructor and read only by Init.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// One entry per successful add_ call, of any event kind. It is null before the first add_
        /// and again after the last helper is removed.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// A null value means no subscription is active. Each add_ tests it to decide whether Init
        /// must run first.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Callers hold the lock and call this only while m_ConnectionPoint is null. Because it
        /// replaces the list with an empty one, calling it while helpers are advised would drop
        /// them from tracking while they stay connected.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.UCOMIConnectionPoint pCP = null;
            // The 16 bytes form the GUID of the event interface requested from the container.
            System.Guid g = new System.Guid(new byte[] {
                        236,
                        98,
                        83,
                        237,
                        49,
                        228,
                        218,
                        74,
                        190,
                        174,
                        220,
                        69,
                        166,
                        214,
                        39,
                        107});
            this.m_ConnectionPointContainer.FindConnectionPoint(ref g, out pCP);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.UCOMIConnectionPoint)(pCP));
            // The list is created together with the connection point, so both are non-null or both
            // are null.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Subscribes a handler by giving the connection point its own sink helper. Adding the same
        /// handler twice gives two helpers and two cookies.
        /// </summary>
        public void add_WindowMoved(__CWindowHandler_WindowMovedEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CWindowHandler_SinkHelper helper = new __CWindowHandler_SinkHelper();
                int cookie = 0;
                // The cookie returned here is the only key Unadvise accepts for this subscription.
                // If Advise throws, the helper is never added to the list.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_WindowMovedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first helper whose moved delegate equals the handler. It does nothing
        /// if there is no match or no list.
        /// </summary>
        public void remove_WindowMoved(__CWindowHandler_WindowMovedEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                // A null list means nothing is subscribed. Count 0 skips the loop, so a remove
                // before any add, or after the last remove, is a no-op.
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                for (int index = 0; (index < count); index = (index + 1)) {
                    __CWindowHandler_SinkHelper helper = ((__CWindowHandler_SinkHelper)(this.m_aEventSinkHelpers[index]));
                    // Each helper holds only the delegate slot set by the add_ that created it, so
                    // helpers for other events have null here and are skipped.
                    if ((null != helper.m_WindowMovedDelegate)) {
                        // Delegate equality compares target and method, so a new delegate wrapping
                        // the same method matches.
                        if (helper.m_WindowMovedDelegate.Equals(handler)) {
                            // Removing inside the loop is fine only because the loop breaks right
                            // after, and never reads a shifted index.
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // count still holds the size before RemoveAt. With count 3, two
                            // helpers remain and the connection is kept. With count 1, the list is
                            // now empty.
                            if ((count > 1)) {
                                break;
                            }
                            // Nulling both fields lets the next add_ call Init again and get a
                            // fresh connection point and list.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Works the same as add_WindowMoved, but stores the handler in the created-event slot.
        /// </summary>
        public void add_WindowCreated(__CWindowHandler_WindowCreatedEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CWindowHandler_SinkHelper helper = new __CWindowHandler_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_WindowCreatedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Works the same as remove_WindowMoved, but matches on the created-event slot. An empty
        /// list resets the connection.
        /// </summary>
        public void remove_WindowCreated(__CWindowHandler_WindowCreatedEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                for (int index = 0; (index < count); index = (index + 1)) {
                    __CWindowHandler_SinkHelper helper = ((__CWindowHandler_SinkHelper)(this.m_aEventSinkHelpers[index]));
                    if ((null != helper.m_WindowCreatedDelegate)) {
                        if (helper.m_WindowCreatedDelegate.Equals(handler)) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count > 1)) {
                                break;
                            }
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Works the same as add_WindowMoved, but stores the handler in the closing-event slot.
        /// </summary>
        public void add_WindowClosing(__CWindowHandler_WindowClosingEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CWindowHandler_SinkHelper helper = new __CWindowHandler_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_WindowClosingDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Works the same as remove_WindowMoved, but matches on the closing-event slot.
        /// </summary>
        public void remove_WindowClosing(__CWindowHandler_WindowClosingEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                for (int index = 0; (index < count); index = (index + 1)) {
                    __CWindowHandler_SinkHelper helper = ((__CWindowHandler_SinkHelper)(this.m_aEventSinkHelpers[index]));
                    if ((null != helper.m_WindowClosingDelegate)) {
                        if (helper.m_WindowClosingDelegate.Equals(handler)) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count > 1)) {
                                break;
                            }
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Works the same as add_WindowMoved, but stores the handler in the activated-event slot.
        /// </summary>
        public void add_WindowActivated(__CWindowHandler_WindowActivatedEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CWindowHandler_SinkHelper helper = new __CWindowHandler_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_WindowActivatedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Works the same as remove_WindowMoved, but matches on the activated-event slot. The
        /// connection resets when the last helper of any kind goes.
        /// </summary>
        public void remove_WindowActivated(__CWindowHandler_WindowActivatedEventHandler handler) {
            System.Threading.Monitor.Enter(this);
            try {
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                for (int index = 0; (index < count); index = (index + 1)) {
                    __CWindowHandler_SinkHelper helper = ((__CWindowHandler_SinkHelper)(this.m_aEventSinkHelpers[index]));
                    if ((null != helper.m_WindowActivatedDelegate)) {
                        if (helper.m_WindowActivatedDelegate.Equals(handler)) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count > 1)) {
                                break;
                            }
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The cast fails with an exception if the object does not support the connection-point
        /// container interface. No connection point is looked up here; that waits until the first
        /// add_.
        /// </summary>
        public __CWindowHandler_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.UCOMIConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Uses reflection to invoke the Finalize method declared on object against this instance.
        /// It then tells the garbage collector to skip finalization. It does not unadvise helpers
        /// or clear the fields.
        /// </summary>
        public void Dispose() {
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}
