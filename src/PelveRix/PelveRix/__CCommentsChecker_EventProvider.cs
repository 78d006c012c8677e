/*
 * Routes events from a COM connection point to managed delegates, one advised sink helper per
 * handler added. The container is kept only through a weak reference. The connection point and the
 * sink list are created together on the first add and dropped together when the last sink is
 * removed. Add and remove both lock the instance, and each remove takes out at most one matching
 * sink, found by delegate equality.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Runtime.InteropServices.ComTypes;

namespace PelveRix
{

    #region EventProvider_CommentsChecker
    internal sealed partial class __CCommentsChecker_EventProvider : __CCommentsChecker_Event, IDisposable
    {
        private System.WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// Sinks currently advised, in add order; null before the first add and again after the
        /// last sink is removed.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            IConnectionPoint tmpConnectionPoint = null;
            // Interface ID of the outgoing event interface to request from the container;
            // FindConnectionPoint returns the connection point for this ID only.
            Guid tmpIId = new Guid(new byte[] { 
			0x1f, 0xa8, 0x56, 0x0b, 0xe5, 0xea, 0x54, 0x40, 0x8e, 0x5d, 
			0x87, 0x21, 0x5d, 0x89, 0xd1, 0x65 });
            ((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref tmpIId, out tmpConnectionPoint);
            m_ConnectionPoint = (IConnectionPoint)tmpConnectionPoint;
            // A fresh list goes with each new connection point, so cookies from a released
            // connection are not kept beside the new one.
            m_aEventSinkHelpers = new ArrayList();
        }
        public void add_FindMenuPopupAsked(__CCommentsChecker_FindMenuPopupAskedEventHandler NewDelegate)
        {
            try
            {
                System.Threading.Monitor.Enter(this);
                // The lookup is deferred to the first add, so a provider with no subscribers makes
                // no COM call.
                if (m_ConnectionPoint == null)
                    Init();
                __CCommentsChecker_SinkHelper tmpSinkHelper = new __CCommentsChecker_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_FindMenuPopupAskedDelegate = NewDelegate;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        public void remove_FindMenuPopupAsked(__CCommentsChecker_FindMenuPopupAskedEventHandler NewDelegate)
        {
            try
            {
                System.Threading.Monitor.Enter(this);
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int I = 0; I < tmpCount; I = I + 1)
                    {
                        __CCommentsChecker_SinkHelper tmpSinkHelper = (__CCommentsChecker_SinkHelper)m_aEventSinkHelpers[I];
                        // Delegate equality compares target and method, so a delegate built again
                        // from the same method on the same object still matches.
                        if ((tmpSinkHelper.m_FindMenuPopupAskedDelegate != null) && (tmpSinkHelper.m_FindMenuPopupAskedDelegate.Equals(NewDelegate)))
                        {
                            m_aEventSinkHelpers.RemoveAt(I);
                            // The cookie saved on the sink at Advise time identifies which
                            // subscription the connection point drops.
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // tmpCount was read before RemoveAt, so a value of 1 means the sink
                            // just removed was the only one; releasing then lets the next add run
                            // Init again.
                            if (tmpCount <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        public void add_SelectInCode(__CCommentsChecker_SelectInCodeEventHandler NewDelegate)
        {
            try
            {
                System.Threading.Monitor.Enter(this);
                if (m_ConnectionPoint == null)
                    Init();
                __CCommentsChecker_SinkHelper tmpSinkHelper = new __CCommentsChecker_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // Only the SelectInCode field is set, so this sink is matched only by
                // remove_SelectInCode.
                tmpSinkHelper.m_SelectInCodeDelegate = NewDelegate;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        public void remove_SelectInCode(__CCommentsChecker_SelectInCodeEventHandler NewDelegate)
        {
            try
            {
                System.Threading.Monitor.Enter(this);
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int I = 0; I < tmpCount; I = I + 1)
                    {
                        __CCommentsChecker_SinkHelper tmpSinkHelper = (__CCommentsChecker_SinkHelper)m_aEventSinkHelpers[I];
                        if ((tmpSinkHelper.m_SelectInCodeDelegate != null) && (tmpSinkHelper.m_SelectInCodeDelegate.Equals(NewDelegate)))
                        {
                            m_aEventSinkHelpers.RemoveAt(I);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (tmpCount <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        public __CCommentsChecker_EventProvider(object ConnectionPointContainer)
        {
            // Only stores the container; the cast makes a non-container argument fail here rather
            // than at the first add.
            m_wkConnectionPointContainer = new System.WeakReference((IConnectionPointContainer)ConnectionPointContainer);
        }
        public void Dispose()
        {
            // Runs Finalize itself, then SuppressFinalize keeps the garbage collector from calling
            // the finalizer.
            Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
    #endregion
}
