/*
 * Connects COM connection-point events from the __CSolutionExplorer interface to .NET delegates.
 * The provider wraps an object cast to IConnectionPointContainer. The first add_ call runs Init,
 * which looks up one connection point and creates the list of sink helpers. Every add_ call
 * creates a new sink helper and advises it. It stores the returned cookie and the handler in the
 * helper and appends the helper to the list. When the source fires, the helper's matching method
 * forwards to that handler if it is set. Each remove_ call unadvises the first helper holding an
 * equal handler, and it lets go of the connection point when the only helper goes. All add_ and
 * remove_ calls lock on the provider instance.
 */
namespace ObneMex {
    
    /// <summary>
    /// Event sink helper class
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class @__CSolutionExplorer_SinkHelper : __CSolutionExplorer {
        /// <summary>
        /// Callback for __CSolutionExplorer.EmptyAreaMenuAsked event
        /// </summary>
        public __CSolutionExplorer_EmptyAreaMenuAskedEventHandler m_EmptyAreaMenuAskedDelegate;
        
        /// <summary>
        /// Callback for __CSolutionExplorer.NaviAreaMenuAsked event
        /// </summary>
        public __CSolutionExplorer_NaviAreaMenuAskedEventHandler m_NaviAreaMenuAskedDelegate;
        
        /// <summary>
        /// Callback for __CSolutionExplorer.InsertCustomAttrClass event
        /// </summary>
        public __CSolutionExplorer_InsertCustomAttrClassEventHandler m_InsertCustomAttrClassDelegate;
        
        /// <summary>
        /// Callback for __CSolutionExplorer.InsertCustomExcClass event
        /// </summary>
        public __CSolutionExplorer_InsertCustomExcClassEventHandler m_InsertCustomExcClassDelegate;
        
        /// <summary>
        /// Callback for __CSolutionExplorer.ImplementInterface event
        /// </summary>
        public __CSolutionExplorer_ImplementInterfaceEventHandler m_ImplementInterfaceDelegate;
        
        /// <summary>
        /// Callback for __CSolutionExplorer.ImplementObjConstrDestr event
        /// </summary>
        public __CSolutionExplorer_ImplementObjConstrDestrEventHandler m_ImplementObjConstrDestrDelegate;
        
        /// <summary>
        /// Callback for __CSolutionExplorer.ImplementCommonObjOps event
        /// </summary>
        public __CSolutionExplorer_ImplementCommonObjOpsEventHandler m_ImplementCommonObjOpsDelegate;
        
        /// <summary>
        /// Callback for __CSolutionExplorer.ImplementMemberOverride event
        /// </summary>
        public __CSolutionExplorer_ImplementMemberOverrideEventHandler m_ImplementMemberOverrideDelegate;
        
        /// <summary>
        /// Callback for __CSolutionExplorer.NodeClick event
        /// </summary>
        public __CSolutionExplorer_NodeClickEventHandler m_NodeClickDelegate;
        
        /// <summary>
        /// Callback for __CSolutionExplorer.OptionsChanged event
        /// </summary>
        public __CSolutionExplorer_OptionsChangedEventHandler m_OptionsChangedDelegate;
        
        /// <summary>
        /// The IConnectionPoint cookie
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// The COM source calls this through the advised event interface. It forwards to the
        /// handler stored by add_EmptyAreaMenuAsked. Only one delegate field is filled per helper,
        /// so a helper created for any other event ignores this call.
        /// </summary>
        public void EmptyAreaMenuAsked() {
            if ((this.m_EmptyAreaMenuAskedDelegate != null)) {
                this.m_EmptyAreaMenuAskedDelegate();
            }
        }
        
        /// <summary>
        /// Passes all five arguments to the handler unchanged and in the same order. A helper whose
        /// NaviAreaMenuAsked field is still null, such as one advised for a different event, does
        /// nothing.
        /// </summary>
        public void NaviAreaMenuAsked(bool a, short b, short c, bool d, short e) {
            if ((this.m_NaviAreaMenuAskedDelegate != null)) {
                this.m_NaviAreaMenuAskedDelegate(a, b, c, d, e);
            }
        }
        
        /// <summary>
        /// Parameterless forward. It runs only on the helper created by add_InsertCustomAttrClass,
        /// because every other helper leaves this field null.
        /// </summary>
        public void InsertCustomAttrClass() {
            if ((this.m_InsertCustomAttrClassDelegate != null)) {
                this.m_InsertCustomAttrClassDelegate();
            }
        }
        
        /// <summary>
        /// Parameterless forward, filled only by add_InsertCustomExcClass. It is skipped on every
        /// other helper.
        /// </summary>
        public void InsertCustomExcClass() {
            if ((this.m_InsertCustomExcClassDelegate != null)) {
                this.m_InsertCustomExcClassDelegate();
            }
        }
        
        /// <summary>
        /// Forwards to the handler set by add_ImplementInterface. On any other helper the null
        /// check makes this a no-op.
        /// </summary>
        public void ImplementInterface() {
            if ((this.m_ImplementInterfaceDelegate != null)) {
                this.m_ImplementInterfaceDelegate();
            }
        }
        
        /// <summary>
        /// Forwards to the handler set by add_ImplementObjConstrDestr, if this helper holds one.
        /// </summary>
        public void ImplementObjConstrDestr() {
            if ((this.m_ImplementObjConstrDestrDelegate != null)) {
                this.m_ImplementObjConstrDestrDelegate();
            }
        }
        
        /// <summary>
        /// Forwards to the handler set by add_ImplementCommonObjOps, if this helper holds one.
        /// </summary>
        public void ImplementCommonObjOps() {
            if ((this.m_ImplementCommonObjOpsDelegate != null)) {
                this.m_ImplementCommonObjOpsDelegate();
            }
        }
        
        /// <summary>
        /// Forwards to the handler set by add_ImplementMemberOverride, if this helper holds one.
        /// </summary>
        public void ImplementMemberOverride() {
            if ((this.m_ImplementMemberOverrideDelegate != null)) {
                this.m_ImplementMemberOverrideDelegate();
            }
        }
        
        /// <summary>
        /// The element is passed by ref. If a handler assigns a different CodeElement to its
        /// parameter, that new reference is what the COM caller sees after this method returns.
        /// </summary>
        public void NodeClick(ref EnvDTE.CodeElement a) {
            if ((this.m_NodeClickDelegate != null)) {
                this.m_NodeClickDelegate(ref a);
            }
        }
        
        /// <summary>
        /// Each add_OptionsChanged call advises a separate helper. With two subscriptions, the
        /// source therefore holds two sinks and reaches each handler through its own helper.
        /// </summary>
        public void OptionsChanged() {
            if ((this.m_OptionsChangedDelegate != null)) {
                this.m_OptionsChangedDelegate();
            }
        }
        
        /// <summary>
        /// Starts with cookie 0 and every delegate null, so any sink method called before the
        /// owning add_ method fills a delegate does nothing. The constructor is internal, so only
        /// code in this assembly creates helpers.
        /// </summary>
        internal __CSolutionExplorer_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_EmptyAreaMenuAskedDelegate = null;
            this.m_NaviAreaMenuAskedDelegate = null;
            this.m_InsertCustomAttrClassDelegate = null;
            this.m_InsertCustomExcClassDelegate = null;
            this.m_ImplementInterfaceDelegate = null;
            this.m_ImplementObjConstrDestrDelegate = null;
            this.m_ImplementCommonObjOpsDelegate = null;
            this.m_ImplementMemberOverrideDelegate = null;
            this.m_NodeClickDelegate = null;
            this.m_OptionsChangedDelegate = null;
        }
    }
    
    /// <summary>
    /// Event connection point class
    /// </summary>
    internal sealed partial class __CSolutionExplorer_EventProvider : __CSolutionExplorer_Event, global::System.IDisposable {
        
        /// <summary>
        /// Reference to the IConnectionPointContainer object
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// List of event sink helpers
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null until the first add_ call runs Init, and set back to null when a remove_ call takes
        /// away the only remaining helper. The add_ methods treat null as the signal to run Init
        /// again.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the connection point for the event interface named by the 16-byte id and starts
        /// an empty helper list. It is called only under the lock and only while m_ConnectionPoint
        /// is null, so it never replaces a connection point that still has helpers advised.
        /// </summary>
        private void Init() {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint tmpConnectionPoint = null;
            // The Guid(byte[]) constructor requires exactly 16 bytes. This id has to name the
            // interface the source offers through FindConnectionPoint.
            global::System.Guid tmpIID = new global::System.Guid(new byte[] { 1, 69, 138, 234, 233, 167, 131, 67, 130, 253, 148, 171, 76, 221, 2, 116 });
            // The connection point comes back through the out parameter. The cast on the next line
            // only restates its declared type.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
            this.m_ConnectionPoint = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)(tmpConnectionPoint));
            // A new list is created together with each new connection point. Helpers advised on a
            // connection point that was released are therefore never mixed with helpers on the new
            // one.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Subscribes func by creating one dedicated sink helper for it. Helpers are never shared
        /// between handlers or events.
        /// </summary>
        public void add_EmptyAreaMenuAsked(__CSolutionExplorer_EmptyAreaMenuAskedEventHandler func) {
            // Locks on this provider so that lazy Init and list changes from concurrent add_ and
            // remove_ calls cannot interleave. The finally block releases the lock even when
            // Advise throws.
            global::System.Threading.Monitor.Enter(this);
            try {
                // On the first subscription, or after the last helper was removed, the connection
                // point is looked up again here.
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
                int tmpCookie = 0;
                // Advise registers the helper as a sink and returns the cookie needed to
                // unregister it. If Advise throws, the helper is never stored in the list.
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // The handler is stored only after Advise returns. Until then, the helper's null
                // check skips any call that arrives.
                tmpSinkHelper.m_EmptyAreaMenuAskedDelegate = func;
                // The list keeps the helper reachable and lets a later remove_ call find its
                // cookie.
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first helper, in list order, whose EmptyAreaMenuAsked delegate equals
        /// func. Other helpers stay advised, including any holding the same handler from a repeated
        /// add. If there are no subscriptions or none matches, nothing happens.
        /// </summary>
        public void remove_EmptyAreaMenuAsked(__CSolutionExplorer_EmptyAreaMenuAskedEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                // This is null before the first add_ call and after the last helper was removed.
                // In both cases there is nothing to unadvise.
                if ((this.m_aEventSinkHelpers != null)) {
                    // mx is the count before any removal. Below, it decides whether the removed
                    // helper was the only one.
                    int mx = this.m_aEventSinkHelpers.Count;
                    int count = 0;
                    if ((0 < mx)) {
                        do {
                            __CSolutionExplorer_SinkHelper tmpSinkHelper = ((__CSolutionExplorer_SinkHelper)(this.m_aEventSinkHelpers[count]));
                            // Delegate Equals compares target and method list, so a new delegate
                            // built from the same method on the same object still matches. A
                            // helper made for another event has null here and is skipped.
                            if (((tmpSinkHelper.m_EmptyAreaMenuAskedDelegate != null) 
                                        && tmpSinkHelper.m_EmptyAreaMenuAskedDelegate.Equals(func))) {
                                this.m_aEventSinkHelpers.RemoveAt(count);
                                // Unadvise takes the cookie that Advise returned for this
                                // particular helper, so only this sink is disconnected.
                                this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                                // With 3 helpers, mx is 3, so the loop stops here and 2 helpers
                                // stay on the live connection point. With 1 helper, mx is 1 and
                                // the else branch tears the connection down.
                                if ((1 < mx)) {
                                    break;
                                }
                                else {
                                    // Releases the runtime callable wrapper's reference to the
                                    // connection point and nulls both fields. The next add_ call
                                    // then runs Init and gets a new connection point and list.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    break;
                                }
                            }
                            // The loop runs at most mx times and stops at the first match, so the
                            // index shift caused by RemoveAt never affects it.
                            count = (count + 1);
                        }
                        while ((count < mx));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Follows the same sequence as add_EmptyAreaMenuAsked but fills
        /// m_NaviAreaMenuAskedDelegate. The helper's other fields stay null, so it reacts only to
        /// NaviAreaMenuAsked calls.
        /// </summary>
        public void add_NaviAreaMenuAsked(__CSolutionExplorer_NaviAreaMenuAskedEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
                int tmpCookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_NaviAreaMenuAskedDelegate = func;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Matches only on m_NaviAreaMenuAskedDelegate. A helper created by any other add_ method
        /// is never unadvised here, even when its handler has the same target object.
        /// </summary>
        public void remove_NaviAreaMenuAsked(__CSolutionExplorer_NaviAreaMenuAskedEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int mx = this.m_aEventSinkHelpers.Count;
                    int count = 0;
                    if ((0 < mx)) {
                        do {
                            __CSolutionExplorer_SinkHelper tmpSinkHelper = ((__CSolutionExplorer_SinkHelper)(this.m_aEventSinkHelpers[count]));
                            if (((tmpSinkHelper.m_NaviAreaMenuAskedDelegate != null) 
                                        && tmpSinkHelper.m_NaviAreaMenuAskedDelegate.Equals(func))) {
                                this.m_aEventSinkHelpers.RemoveAt(count);
                                this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                                // Take helpers [EmptyAreaMenuAsked, NaviAreaMenuAsked], which give
                                // mx 2. Removing the second breaks here and keeps the connection
                                // point for the first.
                                if ((1 < mx)) {
                                    break;
                                }
                                else {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    break;
                                }
                            }
                            count = (count + 1);
                        }
                        while ((count < mx));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a parameterless handler. Adding the same handler twice creates two helpers
        /// and two cookies, and the handler runs twice per event until both are removed.
        /// </summary>
        public void add_InsertCustomAttrClass(__CSolutionExplorer_InsertCustomAttrClassEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
                int tmpCookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_InsertCustomAttrClassDelegate = func;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// One call removes one subscription. If the handler was added twice, the first call
        /// unadvises the earlier helper, and a second call is needed for the other one.
        /// </summary>
        public void remove_InsertCustomAttrClass(__CSolutionExplorer_InsertCustomAttrClassEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int mx = this.m_aEventSinkHelpers.Count;
                    int count = 0;
                    if ((0 < mx)) {
                        do {
                            __CSolutionExplorer_SinkHelper tmpSinkHelper = ((__CSolutionExplorer_SinkHelper)(this.m_aEventSinkHelpers[count]));
                            if (((tmpSinkHelper.m_InsertCustomAttrClassDelegate != null) 
                                        && tmpSinkHelper.m_InsertCustomAttrClassDelegate.Equals(func))) {
                                this.m_aEventSinkHelpers.RemoveAt(count);
                                this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                                if ((1 < mx)) {
                                    break;
                                }
                                else {
                                    // Reached only when mx was 1, so the list has just become
                                    // empty and no advised helper remains on the connection point
                                    // being released.
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    break;
                                }
                            }
                            count = (count + 1);
                        }
                        while ((count < mx));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Runs Init only when m_ConnectionPoint is null. Whichever add_ method runs first triggers
        /// it, and all later subscriptions share that connection point and list.
        /// </summary>
        public void add_InsertCustomExcClass(__CSolutionExplorer_InsertCustomExcClassEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
                int tmpCookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_InsertCustomExcClassDelegate = func;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Walks the list by index from 0. Because it breaks right after RemoveAt, the shifted
        /// indices are never read.
        /// </summary>
        public void remove_InsertCustomExcClass(__CSolutionExplorer_InsertCustomExcClassEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int mx = this.m_aEventSinkHelpers.Count;
                    int count = 0;
                    if ((0 < mx)) {
                        do {
                            __CSolutionExplorer_SinkHelper tmpSinkHelper = ((__CSolutionExplorer_SinkHelper)(this.m_aEventSinkHelpers[count]));
                            if (((tmpSinkHelper.m_InsertCustomExcClassDelegate != null) 
                                        && tmpSinkHelper.m_InsertCustomExcClassDelegate.Equals(func))) {
                                this.m_aEventSinkHelpers.RemoveAt(count);
                                this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                                if ((1 < mx)) {
                                    break;
                                }
                                else {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    break;
                                }
                            }
                            count = (count + 1);
                        }
                        while ((count < mx));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes func for ImplementInterface. Advise, cookie storage, handler storage and list
        /// append happen in that order under the lock.
        /// </summary>
        public void add_ImplementInterface(__CSolutionExplorer_ImplementInterfaceEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
                int tmpCookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_ImplementInterfaceDelegate = func;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unadvises the first helper whose ImplementInterface delegate equals func. A null func
        /// never matches, because a helper only matches when its stored delegate is non-null and
        /// Equals(func) is true.
        /// </summary>
        public void remove_ImplementInterface(__CSolutionExplorer_ImplementInterfaceEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int mx = this.m_aEventSinkHelpers.Count;
                    int count = 0;
                    if ((0 < mx)) {
                        do {
                            __CSolutionExplorer_SinkHelper tmpSinkHelper = ((__CSolutionExplorer_SinkHelper)(this.m_aEventSinkHelpers[count]));
                            if (((tmpSinkHelper.m_ImplementInterfaceDelegate != null) 
                                        && tmpSinkHelper.m_ImplementInterfaceDelegate.Equals(func))) {
                                this.m_aEventSinkHelpers.RemoveAt(count);
                                this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                                if ((1 < mx)) {
                                    break;
                                }
                                else {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    break;
                                }
                            }
                            count = (count + 1);
                        }
                        while ((count < mx));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes func for ImplementObjConstrDestr through a new helper with its own cookie.
        /// </summary>
        public void add_ImplementObjConstrDestr(__CSolutionExplorer_ImplementObjConstrDestrEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
                int tmpCookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_ImplementObjConstrDestrDelegate = func;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one ImplementObjConstrDestr subscription. Once the list had only this helper,
        /// the connection point is released and both fields are reset to null.
        /// </summary>
        public void remove_ImplementObjConstrDestr(__CSolutionExplorer_ImplementObjConstrDestrEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int mx = this.m_aEventSinkHelpers.Count;
                    int count = 0;
                    if ((0 < mx)) {
                        do {
                            __CSolutionExplorer_SinkHelper tmpSinkHelper = ((__CSolutionExplorer_SinkHelper)(this.m_aEventSinkHelpers[count]));
                            if (((tmpSinkHelper.m_ImplementObjConstrDestrDelegate != null) 
                                        && tmpSinkHelper.m_ImplementObjConstrDestrDelegate.Equals(func))) {
                                this.m_aEventSinkHelpers.RemoveAt(count);
                                this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                                if ((1 < mx)) {
                                    break;
                                }
                                else {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    break;
                                }
                            }
                            count = (count + 1);
                        }
                        while ((count < mx));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes func for ImplementCommonObjOps. If Init or Advise throws, the exception
        /// leaves the method after finally has released the lock.
        /// </summary>
        public void add_ImplementCommonObjOps(__CSolutionExplorer_ImplementCommonObjOpsEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
                int tmpCookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_ImplementCommonObjOpsDelegate = func;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first matching ImplementCommonObjOps helper. When the helper list is null,
        /// the call returns without touching the connection point.
        /// </summary>
        public void remove_ImplementCommonObjOps(__CSolutionExplorer_ImplementCommonObjOpsEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int mx = this.m_aEventSinkHelpers.Count;
                    int count = 0;
                    if ((0 < mx)) {
                        do {
                            __CSolutionExplorer_SinkHelper tmpSinkHelper = ((__CSolutionExplorer_SinkHelper)(this.m_aEventSinkHelpers[count]));
                            if (((tmpSinkHelper.m_ImplementCommonObjOpsDelegate != null) 
                                        && tmpSinkHelper.m_ImplementCommonObjOpsDelegate.Equals(func))) {
                                this.m_aEventSinkHelpers.RemoveAt(count);
                                this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                                if ((1 < mx)) {
                                    break;
                                }
                                else {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    break;
                                }
                            }
                            count = (count + 1);
                        }
                        while ((count < mx));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes func for ImplementMemberOverride through a new helper appended at the end of
        /// the list.
        /// </summary>
        public void add_ImplementMemberOverride(__CSolutionExplorer_ImplementMemberOverrideEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
                int tmpCookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_ImplementMemberOverrideDelegate = func;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Because helpers are appended, and the search starts at index 0, the oldest matching
        /// ImplementMemberOverride subscription is removed first.
        /// </summary>
        public void remove_ImplementMemberOverride(__CSolutionExplorer_ImplementMemberOverrideEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int mx = this.m_aEventSinkHelpers.Count;
                    int count = 0;
                    if ((0 < mx)) {
                        do {
                            __CSolutionExplorer_SinkHelper tmpSinkHelper = ((__CSolutionExplorer_SinkHelper)(this.m_aEventSinkHelpers[count]));
                            if (((tmpSinkHelper.m_ImplementMemberOverrideDelegate != null) 
                                        && tmpSinkHelper.m_ImplementMemberOverrideDelegate.Equals(func))) {
                                this.m_aEventSinkHelpers.RemoveAt(count);
                                this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                                if ((1 < mx)) {
                                    break;
                                }
                                else {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    break;
                                }
                            }
                            count = (count + 1);
                        }
                        while ((count < mx));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes func for NodeClick. The handler receives the CodeElement by ref, as the
        /// helper's NodeClick forwards it.
        /// </summary>
        public void add_NodeClick(__CSolutionExplorer_NodeClickEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
                int tmpCookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_NodeClickDelegate = func;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first helper whose NodeClick delegate equals func. Helpers for every other
        /// event are left in place and stay advised.
        /// </summary>
        public void remove_NodeClick(__CSolutionExplorer_NodeClickEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int mx = this.m_aEventSinkHelpers.Count;
                    int count = 0;
                    if ((0 < mx)) {
                        do {
                            __CSolutionExplorer_SinkHelper tmpSinkHelper = ((__CSolutionExplorer_SinkHelper)(this.m_aEventSinkHelpers[count]));
                            if (((tmpSinkHelper.m_NodeClickDelegate != null) 
                                        && tmpSinkHelper.m_NodeClickDelegate.Equals(func))) {
                                this.m_aEventSinkHelpers.RemoveAt(count);
                                this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                                if ((1 < mx)) {
                                    break;
                                }
                                else {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    break;
                                }
                            }
                            count = (count + 1);
                        }
                        while ((count < mx));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes func for OptionsChanged through a new helper with its own cookie.
        /// </summary>
        public void add_OptionsChanged(__CSolutionExplorer_OptionsChangedEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
                int tmpCookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_OptionsChangedDelegate = func;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one OptionsChanged subscription. If it was the only helper left, mx is 1, so the
        /// connection point is released and the next add_ call starts over with Init.
        /// </summary>
        public void remove_OptionsChanged(__CSolutionExplorer_OptionsChangedEventHandler func) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int mx = this.m_aEventSinkHelpers.Count;
                    int count = 0;
                    if ((0 < mx)) {
                        do {
                            __CSolutionExplorer_SinkHelper tmpSinkHelper = ((__CSolutionExplorer_SinkHelper)(this.m_aEventSinkHelpers[count]));
                            if (((tmpSinkHelper.m_OptionsChangedDelegate != null) 
                                        && tmpSinkHelper.m_OptionsChangedDelegate.Equals(func))) {
                                this.m_aEventSinkHelpers.RemoveAt(count);
                                this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                                if ((1 < mx)) {
                                    break;
                                }
                                else {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                    break;
                                }
                            }
                            count = (count + 1);
                        }
                        while ((count < mx));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Constructor for CSolutionExplorer_EventProvider
        /// </summary>
        public __CSolutionExplorer_EventProvider(object objToConvert) {
            // The cast throws InvalidCastException when the object does not implement
            // IConnectionPointContainer. A null argument passes the cast, and the first add_ call
            // then fails inside Init. Nothing else is looked up until that first add_ call.
            this.m_ConnectionPointContainer = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(objToConvert));
        }
        
        /// <summary>
        /// The IDispose.Dispose implementation
        /// </summary>
        public void Dispose() {
            // Calls this instance's Finalize directly, then SuppressFinalize so that the garbage
            // collector does not run the finalizer again for this object.
            this.Finalize();
            global::System.GC.SuppressFinalize(this);
        }
    }
}
