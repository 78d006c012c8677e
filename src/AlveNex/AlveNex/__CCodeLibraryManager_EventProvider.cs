/*
 * Connects .NET handlers for two events, menu popup and iterative code insertion, to a COM
 * connection point. Each add creates a sink helper that holds one delegate, advises it and keeps
 * it together with its cookie. Each remove finds the first helper holding an equal delegate,
 * unadvises it by cookie and drops it. The connection point and the helper list are created on the
 * first add and reset to null when the last helper goes, so a later add looks the point up again.
 * Add and remove both lock the provider instance.
 */
namespace AlveNex
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Threading;

    internal sealed partial class __CCodeLibraryManager_EventProvider : __CCodeLibraryManager_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor and used by Init for every lookup.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One helper per add call; null before the first add and after the last helper is removed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        private UCOMIConnectionPoint m_ConnectionPoint;

        public __CCodeLibraryManager_EventProvider(object container)
        {
            // The cast throws InvalidCastException if the object lacks the container interface, so
            // a wrong container fails here, not at the first add.
            m_ConnectionPointContainer = (UCOMIConnectionPointContainer) container;
        }

        public void add_MenuPopupAsked(__CCodeLibraryManager_MenuPopupAskedEventHandler handler)
        {
            __CCodeLibraryManager_SinkHelper helper;
            // The remove methods take the same lock, so the lazy Init, the Advise call and the
            // list update can't interleave with a removal.
            Monitor.Enter(this);
            try
            {
                int cookie;
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                helper = new __CCodeLibraryManager_SinkHelper();
                // Advise hands back a cookie; storing it on the helper is what lets
                // remove_MenuPopupAsked unadvise this exact sink later.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MenuPopupAskedDelegate = handler;
                // Every call adds a new helper, so adding one handler twice advises two sinks and
                // needs two removes.
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void add_InsertIterativeCodeAsked(__CCodeLibraryManager_InsertIterativeCodeAskedEventHandler handler)
        {
            __CCodeLibraryManager_SinkHelper helper;
            Monitor.Enter(this);
            try
            {
                int cookie;
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                helper = new __CCodeLibraryManager_SinkHelper();
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                // Only the delegate field set here differs from the menu popup add; remove uses
                // that field to tell the two events apart.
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
            // Runs Finalize directly, then SuppressFinalize keeps the runtime from calling it
            // again.
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        private void Init()
        {
            Guid guid;
            UCOMIConnectionPoint point = null;
            guid = new Guid(new byte[] { 
                0xa4, 0xab, 0x1c, 2, 0x9c, 0x5b, 1, 0x4d, 0xab, 0xf4, 0xf8, 0xa2, 0x71, 0x51, 0xc5, 0xe7
             });
            // The found point and a new empty list replace the fields, so Init starts with no
            // helpers.
            m_ConnectionPointContainer.FindConnectionPoint(ref guid, out point);
            m_ConnectionPoint = point;
            m_aEventSinkHelpers = new ArrayList();
        }

        public void remove_MenuPopupAsked(__CCodeLibraryManager_MenuPopupAskedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // count is taken before any removal; a null list gives 0 and the method changes
                // nothing.
                int count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    do
                    {
                        __CCodeLibraryManager_SinkHelper helper = (__CCodeLibraryManager_SinkHelper) m_aEventSinkHelpers[index];
                        // Helpers from the other add method have this field null and are skipped;
                        // only the first helper with an equal delegate is removed.
                        if (helper.m_MenuPopupAskedDelegate != null && helper.m_MenuPopupAskedDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // count is the size before removal: with 3 helpers, 2 remain and the
                            // connection stays; with 1, the provider is reset below.
                            if (count > 1)
                            {
                                break;
                            }
                            // Clearing both fields makes the next add run Init again.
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

        public void remove_InsertIterativeCodeAsked(__CCodeLibraryManager_InsertIterativeCodeAskedEventHandler handler)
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
                        __CCodeLibraryManager_SinkHelper helper = (__CCodeLibraryManager_SinkHelper) m_aEventSinkHelpers[index];
                        // Same search as remove_MenuPopupAsked, matching the iterative code
                        // delegate; an unknown handler leaves everything unchanged.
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
