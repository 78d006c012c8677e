/*
 * Bridges a COM event source to managed delegates for seven events, using the connection-point
 * protocol. The provider takes an IConnectionPointContainer, looks up one connection point lazily
 * under a lock, and gives each added handler its own advised sink and cookie. The sink forwards
 * each incoming event to the single delegate it was given and ignores the rest. Some event
 * arguments pass by reference, so values a handler writes go back to the COM caller. Removing the
 * last sink releases the connection point and resets the provider to its first-use state.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.Win32;
namespace ValdeTro
{
	/// <summary>
	/// Hidden from type library browsers, and exposes no class interface, so COM reaches it only
	/// through the implemented event interface.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)][TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class __DocDesignerAnalyzer_SinkHelper:__DocDesignerAnalyzer
	{
		/// <summary>
		/// At most one of these seven delegates is non-null on any sink the provider creates; the
		/// rest stay null from the constructor.
		/// </summary>
		public __DocDesignerAnalyzer_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
		public __DocDesignerAnalyzer_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;
		public __DocDesignerAnalyzer_NewFindDAEventHandler m_NewFindDADelegate;
		public __DocDesignerAnalyzer_RefreshEventHandler m_RefreshDelegate;
		public __DocDesignerAnalyzer_CollapseAllEventHandler m_CollapseAllDelegate;
		public __DocDesignerAnalyzer_ExpandAllEventHandler m_ExpandAllDelegate;
		public __DocDesignerAnalyzer_ClearAllEventHandler m_ClearAllDelegate;
		/// <summary>
		/// Zero until the provider copies in the value from Advise; Unadvise later uses it to
		/// detach this sink.
		/// </summary>
		public int m_dwCookie;
		/// <summary>
		/// Every argument passes by ref into the delegate, so a handler that changes one, for
		/// example setting arg4 to true, changes the value the COM caller sees after this call
		/// returns.
		/// </summary>
		public void FindMenuPopupAsked(ref float arg0, ref float arg1, 
			ref bool arg2, ref int arg3, ref bool arg4, ref string arg5)
		{
			if(m_FindMenuPopupAskedDelegate != null)
				m_FindMenuPopupAskedDelegate(ref arg0, ref arg1, 
					ref arg2, ref arg3, ref arg4, ref arg5);
		}
		/// <summary>
		/// The handler may replace arg0 with a different object, and that replacement goes back to
		/// the caller through the ref parameter.
		/// </summary>
		public void FindSelectInCode(ref object arg0)
		{
			if(m_FindSelectInCodeDelegate != null)
				m_FindSelectInCodeDelegate(ref arg0);
		}
		/// <summary>
		/// Takes no arguments and returns nothing; it only calls the stored delegate, and only when
		/// one is set.
		/// </summary>
		public void NewFindDA()
		{
			if(m_NewFindDADelegate != null)
				m_NewFindDADelegate();
		}
		public void Refresh()
		{
			if(m_RefreshDelegate != null)
				m_RefreshDelegate();
		}
		public void CollapseAll()
		{
			if(m_CollapseAllDelegate != null)
				m_CollapseAllDelegate();
		}
		public void ExpandAll()
		{
			if(m_ExpandAllDelegate != null)
				m_ExpandAllDelegate();
		}
		public void ClearAll()
		{
			if(m_ClearAllDelegate != null)
				m_ClearAllDelegate();
		}
		/// <summary>
		/// All fields start at zero or null, so a sink ignores every event until the provider
		/// stores one delegate in it.
		/// </summary>
		internal __DocDesignerAnalyzer_SinkHelper()
		{
			m_dwCookie = 0;
			m_FindMenuPopupAskedDelegate = null;
			m_FindSelectInCodeDelegate = null;
			m_NewFindDADelegate = null;
			m_RefreshDelegate = null;
			m_CollapseAllDelegate = null;
			m_ExpandAllDelegate = null;
			m_ClearAllDelegate = null;
		}
	}
	internal sealed partial class __DocDesignerAnalyzer_EventProvider:__DocDesignerAnalyzer_Event,IDisposable
	{
		/// <summary>
		/// Set once in the constructor and kept for the provider's lifetime, so Init can run again
		/// after a full teardown.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Null exactly when m_ConnectionPoint is null: Init sets both, and removing the last sink
		/// clears both.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
		/// <summary>
		/// Asks the container for the connection point of one event interface, identified by the
		/// GUID bytes below, then starts an empty sink list.
		/// </summary>
		private void Init()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
			Guid aGuid = new Guid(new byte[] { 
                0x1a, 0x52, 0x8a, 0x5e, 0xff, 0x5f, 0x0c, 0x4b, 0xaa, 0xfa, 0x55, 
                0x32, 0xd8, 0x4e, 0x80, 0x3b
            });
			m_ConnectionPointContainer.FindConnectionPoint(ref aGuid, out pCP);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) pCP;
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}
		/// <summary>
		/// Creates one new sink per call, so adding the same delegate twice advises two sinks and
		/// delivers each event to it twice.
		/// </summary>
		public void add_FindMenuPopupAsked(__DocDesignerAnalyzer_FindMenuPopupAskedEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				// Lazy setup: only the first add, or the first add after the last remove, runs
				// Init.
				if(m_ConnectionPoint == null)
					Init();
				__DocDesignerAnalyzer_SinkHelper aSink = new 
					__DocDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				// The cookie is stored before the sink is added to the list, so every listed sink
				// can be unadvised.
				aSink.m_dwCookie = dwCookie;
				aSink.m_FindMenuPopupAskedDelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Scans the sinks in the order they were added and detaches at most one; a null or unknown
		/// delegate, or a list that was never created, leaves everything unchanged.
		/// </summary>
		public void remove_FindMenuPopupAsked(__DocDesignerAnalyzer_FindMenuPopupAskedEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__DocDesignerAnalyzer_SinkHelper aSink = 
							(__DocDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						// Delegate equality compares target and method, so a new delegate built
						// from the same instance method still matches the stored one.
						if(aSink.m_FindMenuPopupAskedDelegate != null &&
							aSink.m_FindMenuPopupAskedDelegate.Equals(NewDelegate))
						{
							// The list entry is removed before Unadvise, so if Unadvise throws,
							// the sink is already gone from the list even though the source may
							// still hold it.
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
							// Compares the count from before RemoveAt: one sink left means the
							// list is now empty, so the connection point is released.
							if(iCount == 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							// Stops after the first match because RemoveAt has shifted later
							// entries and iCount is now larger than the list.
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
		/// Same lazy setup and advise steps as FindMenuPopupAsked; only the field that receives the
		/// delegate differs.
		/// </summary>
		public void add_FindSelectInCode(__DocDesignerAnalyzer_FindSelectInCodeEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
				__DocDesignerAnalyzer_SinkHelper aSink = new 
					__DocDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				aSink.m_dwCookie = dwCookie;
				aSink.m_FindSelectInCodeDelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Like the other remove methods, it finds only sinks whose FindSelectInCode delegate is
		/// set, so a sink made for another event is never removed here.
		/// </summary>
		public void remove_FindSelectInCode(__DocDesignerAnalyzer_FindSelectInCodeEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__DocDesignerAnalyzer_SinkHelper aSink = 
							(__DocDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						if(aSink.m_FindSelectInCodeDelegate != null &&
							aSink.m_FindSelectInCodeDelegate.Equals(NewDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
							if(iCount == 1)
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
		/// Each handler added here gets its own cookie, so each can later be removed on its own.
		/// </summary>
		public void add_NewFindDA(__DocDesignerAnalyzer_NewFindDAEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
				__DocDesignerAnalyzer_SinkHelper aSink = new 
					__DocDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				aSink.m_dwCookie = dwCookie;
				aSink.m_NewFindDADelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_NewFindDA(__DocDesignerAnalyzer_NewFindDAEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__DocDesignerAnalyzer_SinkHelper aSink = 
							(__DocDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						if(aSink.m_NewFindDADelegate != null &&
							aSink.m_NewFindDADelegate.Equals(NewDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
							if(iCount == 1)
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
		/// The Refresh delegate takes no arguments; its sink stores it and gets a cookie just like
		/// the other sinks.
		/// </summary>
		public void add_Refresh(__DocDesignerAnalyzer_RefreshEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
				__DocDesignerAnalyzer_SinkHelper aSink = new 
					__DocDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				aSink.m_dwCookie = dwCookie;
				aSink.m_RefreshDelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Removing a Refresh handler while sinks for other events remain leaves the connection
		/// point open, because iCount counts every sink.
		/// </summary>
		public void remove_Refresh(__DocDesignerAnalyzer_RefreshEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__DocDesignerAnalyzer_SinkHelper aSink = 
							(__DocDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						if(aSink.m_RefreshDelegate != null &&
							aSink.m_RefreshDelegate.Equals(NewDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
							if(iCount == 1)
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
		/// Adds a CollapseAll handler in its own sink, under the same instance lock as every other
		/// add and remove.
		/// </summary>
		public void add_CollapseAll(__DocDesignerAnalyzer_CollapseAllEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
				__DocDesignerAnalyzer_SinkHelper aSink = new 
					__DocDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				aSink.m_dwCookie = dwCookie;
				aSink.m_CollapseAllDelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Removes the first matching CollapseAll sink; when no sink matches, the loop ends without
		/// changing anything.
		/// </summary>
		public void remove_CollapseAll(__DocDesignerAnalyzer_CollapseAllEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__DocDesignerAnalyzer_SinkHelper aSink = 
							(__DocDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						if(aSink.m_CollapseAllDelegate != null &&
							aSink.m_CollapseAllDelegate.Equals(NewDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
							if(iCount == 1)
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
		/// Adds an ExpandAll handler; the connection point is created first if no sink is currently
		/// advised.
		/// </summary>
		public void add_ExpandAll(__DocDesignerAnalyzer_ExpandAllEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
				__DocDesignerAnalyzer_SinkHelper aSink = new 
					__DocDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				aSink.m_dwCookie = dwCookie;
				aSink.m_ExpandAllDelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// The ExpandAll remove path; it releases the connection point only if this was the only
		/// sink of any kind.
		/// </summary>
		public void remove_ExpandAll(__DocDesignerAnalyzer_ExpandAllEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__DocDesignerAnalyzer_SinkHelper aSink = 
							(__DocDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						if(aSink.m_ExpandAllDelegate != null &&
							aSink.m_ExpandAllDelegate.Equals(NewDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
							if(iCount == 1)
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
		/// Adds a ClearAll handler; if Advise throws, the lock is still released by the finally
		/// block.
		/// </summary>
		public void add_ClearAll(__DocDesignerAnalyzer_ClearAllEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
				__DocDesignerAnalyzer_SinkHelper aSink = new 
					__DocDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				aSink.m_dwCookie = dwCookie;
				aSink.m_ClearAllDelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// The ClearAll remove path; afterwards an add must run Init again if this removal emptied
		/// the list.
		/// </summary>
		public void remove_ClearAll(__DocDesignerAnalyzer_ClearAllEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__DocDesignerAnalyzer_SinkHelper aSink = 
							(__DocDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						if(aSink.m_ClearAllDelegate != null &&
							aSink.m_ClearAllDelegate.Equals(NewDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
							if(iCount == 1)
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
		/// Stores the source only; no COM call is made until the first add, so a bad source that
		/// passes the cast fails later, in Init.
		/// </summary>
		public __DocDesignerAnalyzer_EventProvider(Object Source)
		{
			m_ConnectionPointContainer = 
				(System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)Source;
		}
		/// <summary>
		/// Calls Finalize directly and then suppresses finalization, so the cleanup runs once, from
		/// here, rather than again from the garbage collector.
		/// </summary>
		public void Dispose()
		{
			Finalize();
			GC.SuppressFinalize(this);
		}
	}
}
