/*
 * Relays events from a COM connection point to .NET delegates for three events:
 * FindMenuPopupAsked, SelectInCode and OperationCompleted. The constructor stores the connection
 * point container, and the first add call finds the connection point through Init. Each add
 * creates a sink helper, advises it on the connection point, and records its cookie and handler in
 * a shared list. A remove unadvises the first helper whose handler matches. When the last helper
 * is removed, the connection point is released and the state reset, so a later add starts over
 * with Init.
 */
namespace ObteVio
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;
	using System.Security.Permissions;
	
	sealed partial class __CExtFind_EventProvider : __CExtFind_Event, IDisposable 
	{
		/// <summary>
		/// Set once by the constructor and read only by Init, which can run again after the last
		/// handler is removed.
		/// </summary>
		private IConnectionPointContainer m_ConnectionPointContainer;
		
		/// <summary>
		/// Holds one sink helper per subscribed handler. It is null before the first add and after
		/// the last removal.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;
		
		/// <summary>
		/// Null doubles as the "not connected" flag that makes each add call Init.
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;

		void Init() 
		{
			IConnectionPoint aConnectionPoint = null;
			Guid tmp = new Guid("d92cb440-94f7-45c1-ba0b-24c8128118d0");
			// The interface ID is passed by reference because FindConnectionPoint takes it that
			// way.
			m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out aConnectionPoint);
			m_ConnectionPoint = (IConnectionPoint) aConnectionPoint;
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}
		
		public void add_FindMenuPopupAsked(__CExtFind_FindMenuPopupAskedEventHandler handler) 
		{
			// Locking on this keeps concurrent add and remove calls from corrupting the list or
			// the connection point.
			System.Threading.Monitor.Enter(this);
			try 
			{
				if (m_ConnectionPoint == null) 
				{
					this.Init();
				}
				__CExtFind_SinkHelper aSinkHelper = new __CExtFind_SinkHelper();
				int aCookie = 0;
				// If Advise throws, nothing has been added to the list yet, so the state stays
				// consistent.
				m_ConnectionPoint.Advise(aSinkHelper, out aCookie);
				// The cookie is what remove later passes to Unadvise to detach exactly this sink.
				aSinkHelper.m_dwCookie = aCookie;
				aSinkHelper.m_FindMenuPopupAskedDelegate = handler;
				m_aEventSinkHelpers.Add(aSinkHelper);
			}
			finally 
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public void remove_FindMenuPopupAsked(__CExtFind_FindMenuPopupAskedEventHandler handler) 
		{
			System.Threading.Monitor.Enter(this);
			try 
			{
				if (m_aEventSinkHelpers != null) 
				{
					int aCounter = m_aEventSinkHelpers.Count;
					int aIdx = 0;
					for (; aIdx < aCounter; aIdx++) 
					{
						__CExtFind_SinkHelper aSinkHelper = (__CExtFind_SinkHelper)m_aEventSinkHelpers[aIdx];
						// Only the first matching helper is removed, so a handler added twice
						// needs two removals.
						if (aSinkHelper.m_FindMenuPopupAskedDelegate != null && aSinkHelper.m_FindMenuPopupAskedDelegate.Equals(handler)) 
						{
							m_aEventSinkHelpers.RemoveAt(aIdx);
							m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
							// aCounter is the count before RemoveAt. For example, with one handler
							// the count is 1, the list is now empty, and the connection point is
							// released.
							if (aCounter == 1) 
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

		/// <summary>
		/// Same flow as add_FindMenuPopupAsked, but only the SelectInCode delegate is set on the
		/// new helper.
		/// </summary>
		public void add_SelectInCode(__CExtFind_SelectInCodeEventHandler handler) 
		{
			System.Threading.Monitor.Enter(this);
			try 
			{
				if (m_ConnectionPoint == null) 
				{
					this.Init();
				}
				__CExtFind_SinkHelper aSinkHelper = new __CExtFind_SinkHelper();
				int aCookie = 0;
				m_ConnectionPoint.Advise(aSinkHelper, out aCookie);
				aSinkHelper.m_dwCookie = aCookie;
				aSinkHelper.m_SelectInCodeDelegate = handler;
				m_aEventSinkHelpers.Add(aSinkHelper);
			}
			finally 
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public void remove_SelectInCode(__CExtFind_SelectInCodeEventHandler handler) 
		{
			System.Threading.Monitor.Enter(this);
			try 
			{
				if (m_aEventSinkHelpers != null) 
				{
					int aCounter = m_aEventSinkHelpers.Count;
					int aIdx = 0;
					for (; aIdx < aCounter; aIdx++) 
					{
						__CExtFind_SinkHelper aSinkHelper = (__CExtFind_SinkHelper)m_aEventSinkHelpers[aIdx];
						// Helpers made for other events have this delegate null and are skipped.
						if (aSinkHelper.m_SelectInCodeDelegate != null && aSinkHelper.m_SelectInCodeDelegate.Equals(handler)) 
						{
							m_aEventSinkHelpers.RemoveAt(aIdx);
							m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
							if (aCounter == 1) 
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

	/// <summary>
	/// Helpers are shared in one list across all three events, so the connection stays open while
	/// any event has a handler.
	/// </summary>
	public void add_OperationCompleted(__CExtFind_OperationCompletedEventHandler handler) 
		{
			System.Threading.Monitor.Enter(this);
			try 
			{
				if (m_ConnectionPoint == null) 
				{
					this.Init();
				}
				__CExtFind_SinkHelper aSinkHelper = new __CExtFind_SinkHelper();
				int aCookie = 0;
				m_ConnectionPoint.Advise(aSinkHelper, out aCookie);
				aSinkHelper.m_dwCookie = aCookie;
				aSinkHelper.m_OperationCompletedDelegate = handler;
				m_aEventSinkHelpers.Add(aSinkHelper);
			}
			finally 
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public void remove_OperationCompleted(__CExtFind_OperationCompletedEventHandler handler) 
		{
			System.Threading.Monitor.Enter(this);
			try 
			{
				if (m_aEventSinkHelpers != null) 
				{
					int aCounter = m_aEventSinkHelpers.Count;
					int aIdx = 0;
					for (; aIdx < aCounter; aIdx++) 
					{
						__CExtFind_SinkHelper aSinkHelper = (__CExtFind_SinkHelper)m_aEventSinkHelpers[aIdx];
						if (aSinkHelper.m_OperationCompletedDelegate != null && aSinkHelper.m_OperationCompletedDelegate.Equals(handler)) 
						{
							m_aEventSinkHelpers.RemoveAt(aIdx);
							m_ConnectionPoint.Unadvise(aSinkHelper.m_dwCookie);
							// Removing the last OperationCompleted handler also disconnects other
							// events only if none remain, since the count covers the whole list.
							if (aCounter == 1) 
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

		public __CExtFind_EventProvider(Object objConnectionPointContainer) 
		{
			// The cast throws if the object does not implement IConnectionPointContainer.
			m_ConnectionPointContainer = (IConnectionPointContainer)objConnectionPointContainer;
		}
		
		public void Dispose() 
		{
			Finalize();
			// Suppressing finalization keeps the cleanup in Finalize from running a second time.
			GC.SuppressFinalize(this);
		}
	}
}
