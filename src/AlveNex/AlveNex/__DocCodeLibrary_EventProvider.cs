/*
 * Carries .NET handlers for the menu popup and iterative code insertion events over a COM
 * connection point, one sink helper per added handler. The connection point and the list of
 * advised helpers are set up on demand by the first add and cleared when the last matching remove
 * takes the only helper left. Each helper stores the cookie from Advise so its own sink can be
 * unadvised. A lock on the provider instance is held by every add and remove, so the two fields
 * are always changed together.
 */
namespace AlveNex
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Threading;

    internal sealed partial class __DocCodeLibrary_EventProvider : __DocCodeLibrary_Event, IDisposable
    {
        /// <summary>
        /// Cast from the constructor argument; Init looks up the connection point through it.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Helpers currently advised; null whenever no handler is attached.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null together with m_aEventSinkHelpers; a null value tells an add to call Init.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;

        public __DocCodeLibrary_EventProvider(object container)
        {
            m_ConnectionPointContainer = (UCOMIConnectionPointContainer) container;
        }

        public void add_MenuPopupAsked(__DocCodeLibrary_MenuPopupAskedEventHandler handler)
        {
            __DocCodeLibrary_SinkHelper helper;
            // The remove methods lock the same instance, so registration and removal never
            // overlap.
            Monitor.Enter(this);
            try
            {
                int cookie;
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                helper = new __DocCodeLibrary_SinkHelper();
                // The cookie returned by Advise is the only handle Unadvise accepts, so it is kept
                // on the helper.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MenuPopupAskedDelegate = handler;
                // No duplicate check: the same handler added twice gives two helpers.
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void add_InsertIterativeCodeAsked(__DocCodeLibrary_InsertIterativeCodeAskedEventHandler handler)
        {
            __DocCodeLibrary_SinkHelper helper;
            Monitor.Enter(this);
            try
            {
                int cookie;
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                helper = new __DocCodeLibrary_SinkHelper();
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                // Setting only this delegate field is what marks the helper as belonging to the
                // iterative code event.
                helper.m_InsertIterativeCodeAskedDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void Dispose()
        {
            // Finalize runs now, and SuppressFinalize stops the runtime from running it a second
            // time.
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        private void Init()
        {
            Guid guid;
            UCOMIConnectionPoint point = null;
            guid = new Guid(new byte[] { 230, 211, 20, 0x4e, 10, 0x8d, 0x1f, 0x40, 0xac, 0x6b, 0x42, 0x8b, 0x7d, 0x45, 0xbb, 0x71 });
            // The connection point found for the source interface is stored, and a new empty
            // helper list is started.
            m_ConnectionPointContainer.FindConnectionPoint(ref guid, out point);
            m_ConnectionPoint = point;
            m_aEventSinkHelpers = new ArrayList();
        }

        public void remove_MenuPopupAsked(__DocCodeLibrary_MenuPopupAskedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // Read once up front; a null list means nothing is attached, so count is 0 and the
                // loop is skipped.
                int count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    do
                    {
                        __DocCodeLibrary_SinkHelper helper = (__DocCodeLibrary_SinkHelper) m_aEventSinkHelpers[index];
                        // The first helper whose menu popup delegate equals the handler is
                        // removed; later equal ones stay for later calls.
                        if (helper.m_MenuPopupAskedDelegate != null && helper.m_MenuPopupAskedDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // count is the pre-removal size, so a value of 1 means the list is now
                            // empty: e.g. count 2 keeps the connection, count 1 resets it.
                            if (count > 1)
                            {
                                break;
                            }
                            // With the fields null, the next add looks the connection point up
                            // again through Init.
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                        index++;
                    }
                    while (index < count);
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void remove_InsertIterativeCodeAsked(__DocCodeLibrary_InsertIterativeCodeAskedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    do
                    {
                        __DocCodeLibrary_SinkHelper helper = (__DocCodeLibrary_SinkHelper) m_aEventSinkHelpers[index];
                        // Helpers holding a menu popup delegate have this field null and never
                        // match here.
                        if (helper.m_InsertIterativeCodeAskedDelegate != null && helper.m_InsertIterativeCodeAskedDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count > 1)
                            {
                                break;
                            }
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                        index++;
                    }
                    while (index < count);
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
    }
}
