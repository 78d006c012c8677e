#pragma warning disable 1591

namespace BrisaRa {

    using System.Runtime.InteropServices;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.InteropServices", "2.0.0.0")]
    internal sealed partial class __CCommentsChecker_EventProvider : global::BrisaRa.__CCommentsChecker_Event, global::System.IDisposable {
        
        /// <summary>
        /// Field to store a reference to our connection point container
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Field to store our arrayList of our Event connection data.
        /// </summary>
        private global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Field to store our connection point that we use to connect our handlers with the
        /// consumer who supports their implementation.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Retrieves our ConnectionPoint and sets it for our object to use.
        /// </summary>
        private void Init() {

            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = default(global::System.Runtime.InteropServices.ComTypes.IConnectionPoint);
            global::System.Guid __InterfaceID = new global::System.Guid(new byte[] {
                        247,
                        116,
                        136,
                        200,
                        140,
                        111,
                        147,
                        64,
                        138,
                        106,
                        56,
                        30,
                        171,
                        34,
                        166,
                        85});
            m_ConnectionPointContainer.FindConnectionPoint(ref __InterfaceID, out pCP);
            m_ConnectionPoint = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pCP));
            m_aEventSinkHelpers = new global::System.Collections.ArrayList();
        }
        
        public void add_FindMenuPopupAsked(global::BrisaRa.__CCommentsChecker_FindMenuPopupAskedEventHandler handler) {
            // Acquire lock on this object before calling FindConnectionPoint
            global::System.Threading.Monitor.Enter(this);
            try {

                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                global::BrisaRa.__CCommentsChecker_SinkHelper helper = new global::BrisaRa.__CCommentsChecker_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_FindMenuPopupAskedDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        public void remove_FindMenuPopupAsked(global::BrisaRa.__CCommentsChecker_FindMenuPopupAskedEventHandler handler) {
            global::System.Threading.Monitor.Enter(this);
            try {

                if ((this.m_aEventSinkHelpers != null)) {
                    int eventCount = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < eventCount); index = (index + 1)) {
                        global::BrisaRa.__CCommentsChecker_SinkHelper helper = ((global::BrisaRa.__CCommentsChecker_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_FindMenuPopupAskedDelegate != null) 
                                    && handler.Equals(helper.m_FindMenuPopupAskedDelegate))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((eventCount > 1)) {

                                // more than one there so we just need to unadvise the found one.
                                break;
                            }
                            // Else, it is the only connected object we have so we should
                            // release it and set our private fields to null.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        public void add_SelectInCode(global::BrisaRa.__CCommentsChecker_SelectInCodeEventHandler handler) {
            // Acquire lock on this object before calling FindConnectionPoint
            global::System.Threading.Monitor.Enter(this);
            try {

                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                global::BrisaRa.__CCommentsChecker_SinkHelper helper = new global::BrisaRa.__CCommentsChecker_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_SelectInCodeDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        public void remove_SelectInCode(global::BrisaRa.__CCommentsChecker_SelectInCodeEventHandler handler) {
            global::System.Threading.Monitor.Enter(this);
            try {

                if ((this.m_aEventSinkHelpers != null)) {
                    int eventCount = m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < eventCount); index = (index + 1)) {
                        global::BrisaRa.__CCommentsChecker_SinkHelper helper = ((global::BrisaRa.__CCommentsChecker_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_SelectInCodeDelegate != null) 
                                    && handler.Equals(helper.m_SelectInCodeDelegate))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((eventCount > 1)) {

                                // more than one there so we just need to unadvise the found one.
                                break;
                            }
                            // Else, it is the only connected object we have so we should
                            // release it and set our private fields to null.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Constructor that sets up for advise/unadvise handling
        /// </summary>
        public __CCommentsChecker_EventProvider(object connectionPoint) {
            m_ConnectionPointContainer = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(connectionPoint));
        }
        
        public void Dispose() {
            Finalize();
            global::System.GC.SuppressFinalize(this);
        }
    }
}
#pragma warning restore 1591
