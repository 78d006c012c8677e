/*
 * Connects managed event handlers to a COM object's connection point, keeping one sink helper per
 * handler. The first add finds the connection point and each add advises a new sink and keeps its
 * cookie. A remove unadvises one matching sink, and removing the last one releases the connection
 * point and clears the list. All access to this state happens under a lock on the instance.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Runtime.InteropServices.ComTypes;

namespace PelveRix
{

    #region EventProvider_RevStr
    internal sealed partial class __CRevStr_EventProvider : __CRevStr_Event, IDisposable
    {
        /// <summary>
        /// A weak reference leaves the container's lifetime to its other owners; Init reads it
        /// through Target.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Shared by all four add and remove methods, and null whenever no sink is advised.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            IConnectionPoint tmpConnectionPoint = null;
            // Interface ID handed to FindConnectionPoint to pick the event connection point.
            Guid tmpIId = new Guid(new byte[] { 
			0x12, 0xce, 0xa3, 0xc2, 0x6a, 0xdf, 0xcd, 0x49, 0x9e, 0x58, 
			0x2f, 0x8a, 0xe5, 0x78, 0x1b, 0xc2 });
            ((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref tmpIId, out tmpConnectionPoint);
            m_ConnectionPoint = (IConnectionPoint)tmpConnectionPoint;
            m_aEventSinkHelpers = new ArrayList();
        }
        public void add_FindMenuPopupAsked(__CRevStr_FindMenuPopupAskedEventHandler NewDelegate)
        {
            try
            {
                // Taken before the null check, so two concurrent first adds cannot both run Init.
                System.Threading.Monitor.Enter(this);
                if (m_ConnectionPoint == null)
                    Init();
                __CRevStr_SinkHelper tmpSinkHelper = new __CRevStr_SinkHelper();
                int tmpCookie = 0;
                // Advise hands the new sink to the COM source, which calls it when the event
                // fires.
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
        public void remove_FindMenuPopupAsked(__CRevStr_FindMenuPopupAskedEventHandler NewDelegate)
        {
            try
            {
                System.Threading.Monitor.Enter(this);
                if (m_aEventSinkHelpers != null)
                {
                    // Fixed before the loop, so it still holds the old count after RemoveAt
                    // shrinks the list.
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int I = 0; I < tmpCount; I = I + 1)
                    {
                        __CRevStr_SinkHelper tmpSinkHelper = (__CRevStr_SinkHelper)m_aEventSinkHelpers[I];
                        // An unset field is skipped, so a sink added for the other event is never
                        // removed here.
                        if ((tmpSinkHelper.m_FindMenuPopupAskedDelegate != null) && (tmpSinkHelper.m_FindMenuPopupAskedDelegate.Equals(NewDelegate)))
                        {
                            m_aEventSinkHelpers.RemoveAt(I);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Example: one sink left, tmpCount 1, so the connection point is
                            // released and both fields are set to null.
                            if (tmpCount <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Ending the loop here removes only the first match, even when the
                            // same delegate was added twice.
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
        public void add_SelectInCode(__CRevStr_SelectInCodeEventHandler NewDelegate)
        {
            try
            {
                System.Threading.Monitor.Enter(this);
                if (m_ConnectionPoint == null)
                    Init();
                __CRevStr_SinkHelper tmpSinkHelper = new __CRevStr_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // Only this field is set, so the sink answers remove_SelectInCode and not
                // remove_FindMenuPopupAsked.
                tmpSinkHelper.m_SelectInCodeDelegate = NewDelegate;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        public void remove_SelectInCode(__CRevStr_SelectInCodeEventHandler NewDelegate)
        {
            try
            {
                System.Threading.Monitor.Enter(this);
                if (m_aEventSinkHelpers != null)
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int I = 0; I < tmpCount; I = I + 1)
                    {
                        __CRevStr_SinkHelper tmpSinkHelper = (__CRevStr_SinkHelper)m_aEventSinkHelpers[I];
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
        public __CRevStr_EventProvider(object ConnectionPointContainer)
        {
            // Stores the container without contacting it.
            m_wkConnectionPointContainer = new System.WeakReference((IConnectionPointContainer)ConnectionPointContainer);
        }
        public void Dispose()
        {
            // Calls Finalize directly, then suppresses the garbage collector's later call to it.
            Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
    #endregion
}
