/*
 * Lets managed handlers subscribe to a COM object's outgoing events through its connection point,
 * with one sink helper per added handler. The first add looks up the connection point on the
 * container and starts an empty sink list. Each add then calls Advise with a new sink and keeps
 * that sink, with its cookie, in the list. A remove unadvises the first sink holding an equal
 * delegate and, once the last sink is gone, releases the connection point so a later add looks it
 * up again.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Runtime.InteropServices.ComTypes;

namespace PelveRix
{

    #region EventProvider_Browser
    internal sealed partial class __CBrowser_EventProvider : __CBrowser_Event, IDisposable
    {
        /// <summary>
        /// Held weakly so this provider does not keep the COM container alive; Init needs the
        /// container to still be reachable through Target.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Null means not connected, and each add method checks it to decide whether Init must run
        /// first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            IConnectionPoint tmpConnectionPoint = null;
            Guid tmpIId = new Guid(new byte[] { 
			0x96, 0xd0, 0x8d, 0xfb, 0x08, 0xb3, 0x01, 0x4e, 0x86, 0x7a, 
			0x4c, 0xcd, 0x37, 0xcb, 0x31, 0x05 });
            ((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref tmpIId, out tmpConnectionPoint);
            m_ConnectionPoint = (IConnectionPoint)tmpConnectionPoint;
            m_aEventSinkHelpers = new ArrayList();
        }
        public void add_FindMenuPopupAsked(__CBrowser_FindMenuPopupAskedEventHandler NewDelegate)
        {
            try
            {
                // Locking the instance makes the lazy Init, the Advise and the list update one
                // step against concurrent add and remove calls.
                System.Threading.Monitor.Enter(this);
                if (m_ConnectionPoint == null)
                    Init();
                __CBrowser_SinkHelper tmpSinkHelper = new __CBrowser_SinkHelper();
                int tmpCookie = 0;
                // Each handler gets its own sink and its own subscription, so adding the same
                // delegate twice makes two sinks and each remove takes away one.
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                // Unadvise only takes this cookie, so it is stored on the sink for the matching
                // remove.
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_FindMenuPopupAskedDelegate = NewDelegate;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        public void remove_FindMenuPopupAsked(__CBrowser_FindMenuPopupAskedEventHandler NewDelegate)
        {
            try
            {
                System.Threading.Monitor.Enter(this);
                if (m_aEventSinkHelpers != null)
                {
                    // Count is read before any removal, so after a match it still tells how many
                    // sinks there were.
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int I = 0; I < tmpCount; I = I + 1)
                    {
                        __CBrowser_SinkHelper tmpSinkHelper = (__CBrowser_SinkHelper)m_aEventSinkHelpers[I];
                        if ((tmpSinkHelper.m_FindMenuPopupAskedDelegate != null) && (tmpSinkHelper.m_FindMenuPopupAskedDelegate.Equals(NewDelegate)))
                        {
                            m_aEventSinkHelpers.RemoveAt(I);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Example: with two sinks, tmpCount is 2, so one sink is unadvised and
                            // the connection stays; with one sink, the list is now empty, the
                            // connection point is released and both fields go null.
                            if (tmpCount <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Only the first matching sink is removed per call.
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
        public void add_SelectInCode(__CBrowser_SelectInCodeEventHandler NewDelegate)
        {
            try
            {
                System.Threading.Monitor.Enter(this);
                if (m_ConnectionPoint == null)
                    Init();
                __CBrowser_SinkHelper tmpSinkHelper = new __CBrowser_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_SelectInCodeDelegate = NewDelegate;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        public void remove_SelectInCode(__CBrowser_SelectInCodeEventHandler NewDelegate)
        {
            try
            {
                System.Threading.Monitor.Enter(this);
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int I = 0; I < tmpCount; I = I + 1)
                    {
                        __CBrowser_SinkHelper tmpSinkHelper = (__CBrowser_SinkHelper)m_aEventSinkHelpers[I];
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
        public __CBrowser_EventProvider(object ConnectionPointContainer)
        {
            m_wkConnectionPointContainer = new System.WeakReference((IConnectionPointContainer)ConnectionPointContainer);
        }
        public void Dispose()
        {
            // Calls the class's Finalize method directly, then SuppressFinalize stops the garbage
            // collector from calling the finalizer later.
            Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
    #endregion
}
