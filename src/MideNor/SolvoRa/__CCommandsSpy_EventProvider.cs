/*
 * Bridges a COM connection point to the .NET BeforeExecute and AfterExecute events. The first
 * handler added looks up the connection point for one fixed interface GUID on the container passed
 * to the constructor. Each added handler gets its own sink helper, which is advised on that point
 * and stores its cookie and delegate. Removing a handler unadvises the first helper whose delegate
 * matches it. When that was the last helper, the point is released and the shared fields are
 * nulled, so the next add reconnects.
 */
#pragma warning disable 1591
namespace SolvoRa
{
    using System.Collections;

    using System.Windows.Forms;

    using System.Runtime.InteropServices.ComTypes;

    using System.Runtime.InteropServices;


    using System;

    internal sealed partial class __CCommandsSpy_EventProvider : global::SolvoRa.__CCommandsSpy_Event, IDisposable
    {
        /// <summary>
        /// Set by a cast in the constructor, so a container that is not an
        /// IConnectionPointContainer fails there rather than at the first add.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one helper per added handler from either event; it is null before the first add
        /// and again after the last removal.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not connected; the add accessors test it to decide whether to run Init.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            IConnectionPoint pointUnk = null;
            // FindConnectionPoint takes the interface ID by ref, hence the local copy.
            Guid tmp = new Guid(new byte[] { 53, 4, 231, 125, 103, 187, 65, 71, 139, 187, 102, 244, 151, 251, 233, 196 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pointUnk);
            this.m_ConnectionPoint = (IConnectionPoint)pointUnk;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public event global::SolvoRa.__CCommandsSpy_BeforeExecuteEventHandler BeforeExecute
        {
            add
            {
                // Locking the instance serializes adds and removes of both events, which share the
                // connection point and helper list.
                System.Threading.Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    global::SolvoRa.__CCommandsSpy_SinkHelper helper = new global::SolvoRa.__CCommandsSpy_SinkHelper();
                    int cookieVal = 0;
                    // The returned cookie is what Unadvise needs later to disconnect exactly this
                    // helper.
                    this.m_ConnectionPoint.Advise(helper, out cookieVal);
                    helper.m_dwCookie = cookieVal;
                    // Only the BeforeExecute field is set; the remove accessor matches helpers by
                    // this field alone.
                    helper.m_BeforeExecuteDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }

            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        // Count is read before RemoveAt, so count <= 1 below means the removed
                        // helper was the last one. For example, one handler on each event gives
                        // count 2, so removing either keeps the connection.
                        int count = this.m_aEventSinkHelpers.Count;
                        int index = 0;
                        if (0 < count)
                        {
                            do
                            {
                                global::SolvoRa.__CCommandsSpy_SinkHelper helper = (global::SolvoRa.__CCommandsSpy_SinkHelper)this.m_aEventSinkHelpers[index];
                                // Equality finds the first matching helper; a handler added twice
                                // needs two removes.
                                if (helper.m_BeforeExecuteDelegate != null && helper.m_BeforeExecuteDelegate.Equals(value))
                                {
                                    this.m_aEventSinkHelpers.RemoveAt(index);
                                    this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    // Releasing and nulling both fields returns to the unconnected
                                    // state, so a later add calls Init again.
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    // Only one helper goes per call, and stopping here avoids
                                    // reading past the shortened list.
                                    break;
                                }
                                index++;
                            } while (index < count);
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        public event global::SolvoRa.__CCommandsSpy_AfterExecuteEventHandler AfterExecute
        {
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    global::SolvoRa.__CCommandsSpy_SinkHelper helper = new global::SolvoRa.__CCommandsSpy_SinkHelper();
                    int cookieVal = 0;
                    this.m_ConnectionPoint.Advise(helper, out cookieVal);
                    helper.m_dwCookie = cookieVal;
                    helper.m_AfterExecuteDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }

            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        int index = 0;
                        if (0 < count)
                        {
                            do
                            {
                                global::SolvoRa.__CCommandsSpy_SinkHelper helper = (global::SolvoRa.__CCommandsSpy_SinkHelper)this.m_aEventSinkHelpers[index];
                                // Helpers created for BeforeExecute have a null field here and are
                                // skipped.
                                if (helper.m_AfterExecuteDelegate != null && helper.m_AfterExecuteDelegate.Equals(value))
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
                            } while (index < count);
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        public __CCommandsSpy_EventProvider(object container)
        {
            // No connection is made yet; the container is queried only when a handler is added.
            this.m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }

        public void Dispose()
        {
            // SuppressFinalize afterwards keeps the garbage collector from running the finalizer a
            // second time.
            this.Finalize();
            GC.SuppressFinalize(this);
        }
    }
}
#pragma warning restore 1591
