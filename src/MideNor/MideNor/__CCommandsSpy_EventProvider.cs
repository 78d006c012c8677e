/*
 * Connects event handlers to a COM object's BeforeExecute and AfterExecute notifications through
 * its connection point. The connection point is looked up only when a handler is added while none
 * is held. Each added handler gets its own sink helper, registered with Advise and kept in one
 * shared list under the cookie Advise returns. Removing a handler unregisters its helper, and
 * removing the last helper releases the connection point. Every add and remove locks on this
 * instance.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;

namespace MideNor
{
	internal sealed partial class __CCommandsSpy_EventProvider : __CCommandsSpy_Event, IDisposable
	{
		/// <summary>
		/// Held weakly so this provider does not keep the container alive; Init reads its target.
		/// </summary>
		private WeakReference m_wkConnectionPointContainer;

		private System.Collections.ArrayList m_aEventSinkHelpers;

		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Looks up the connection point for the event interface named by this GUID and starts an
		/// empty sink list; the add methods call it only when no connection point is held.
		/// </summary>
		void Init()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
			Guid riid = new Guid(new byte[] { 0x2f, 0xb6, 50, 0xb1, 210, 0xa7, 0xff, 0x41, 0x80, 0xa6, 0xb3, 0x47, 0x3a, 0x56, 8, 0x45 });
			((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref riid, out connectionPoint);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)connectionPoint;
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		public void add_BeforeExecute(__CCommandsSpy_BeforeExecuteEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__CCommandsSpy_SinkHelper item = new __CCommandsSpy_SinkHelper();
				int dwCookie = 0;
				// Advise returns a cookie that the matching remove needs for Unadvise, so it is
				// stored on the helper.
				m_ConnectionPoint.Advise(item, out dwCookie);
				item.m_dwCookie = dwCookie;
				item.m_BeforeExecuteDelegate = handler;
				m_aEventSinkHelpers.Add(item);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_BeforeExecute(__CCommandsSpy_BeforeExecuteEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int count = m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						__CCommandsSpy_SinkHelper helper = (__CCommandsSpy_SinkHelper)m_aEventSinkHelpers[i];
						// Only the first matching helper is removed; an unknown handler leaves
						// everything unchanged.
						if ((helper.m_BeforeExecuteDelegate != null) && helper.m_BeforeExecuteDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(helper.m_dwCookie);
							// count is the list size before RemoveAt and covers helpers of both
							// event kinds, so with one BeforeExecute and one AfterExecute helper
							// (count 2), removing either keeps the connection point; only removing
							// the last one releases it and resets state, so the next add calls
							// Init again.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							return;
						}
					}
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void add_AfterExecute(__CCommandsSpy_AfterExecuteEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__CCommandsSpy_SinkHelper item = new __CCommandsSpy_SinkHelper();
				int dwCookie = 0;
				m_ConnectionPoint.Advise(item, out dwCookie);
				item.m_dwCookie = dwCookie;
				item.m_AfterExecuteDelegate = handler;
				m_aEventSinkHelpers.Add(item);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public void remove_AfterExecute(__CCommandsSpy_AfterExecuteEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int count = m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						__CCommandsSpy_SinkHelper helper = (__CCommandsSpy_SinkHelper)m_aEventSinkHelpers[i];
						if ((helper.m_AfterExecuteDelegate != null) && helper.m_AfterExecuteDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(helper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							return;
						}
					}
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		public __CCommandsSpy_EventProvider(object container)
		{
			this.m_wkConnectionPointContainer = new WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container, false);
		}

		public void Dispose()
		{
			// Runs the finalization path directly, then suppresses the finalizer so it is not run
			// again.
			Finalize();
			GC.SuppressFinalize(this);
		}
	}
}
