/*
 * Connects managed delegates to a COM event source through the standard connection-point protocol.
 * The provider wraps an object that must implement IConnectionPointContainer, finds one connection
 * point on first use, and for each add call creates a new sink, advises it, and stores the cookie
 * the source returns. When the source raises an event, each advised sink forwards the call to its
 * one stored delegate, if it has one. Remove calls find the sink by delegate equality and unadvise
 * it. Removing the last sink releases the connection point, so a later add calls Init again.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using EnvDTE;
namespace ValdeTro
{
	/// <summary>
	/// ClassInterfaceType.None keeps COM from getting a generated class interface, so callers see
	/// only the event interface this class implements.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden)][ClassInterface(ClassInterfaceType.None)]
	public sealed class __CDesignerAnalyzer_SinkHelper:__CDesignerAnalyzer
	{
		/// <summary>
		/// Each sink gets exactly one of these four delegates from the provider's add methods, and
		/// the other three stay null.
		/// </summary>
		public __CDesignerAnalyzer_MenuPopupAskedEventHandler m_MenuPopupAskedDelegate;
		public __CDesignerAnalyzer_OperationAskedEventHandler m_OperationAskedDelegate;
		public __CDesignerAnalyzer_BrowseInCodeAskedEventHandler m_BrowseInCodeAskedDelegate;
		public __CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler m_BrowseInCodeDiffSizeDelegate;
		/// <summary>
		/// Cookie returned by IConnectionPoint.Advise, kept so the matching remove method can pass
		/// it to Unadvise.
		/// </summary>
		public int m_dwCookie;
		/// <summary>
		/// The source can call any event method on every advised sink, so the null check lets a
		/// sink made for a different event ignore this call.
		/// </summary>
		public void MenuPopupAsked(float arg0, float arg1, 
			bool arg2, bool arg3, int arg4, bool arg5, bool arg6, string arg7)
		{
			if(m_MenuPopupAskedDelegate != null)
				m_MenuPopupAskedDelegate.Invoke(arg0, arg1, 
					arg2, arg3, arg4, arg5, arg6, arg7);
		}
		public void OperationAsked(short arg0, string arg1)
		{
			if(m_OperationAskedDelegate != null)
				m_OperationAskedDelegate.Invoke(arg0, arg1);
		}
		public void BrowseInCodeAsked(ProjectItem arg0, string arg1)
		{
			if(m_BrowseInCodeAskedDelegate != null)
				m_BrowseInCodeAskedDelegate.Invoke(arg0, arg1);
		}
		public void BrowseInCodeDiffSize(ProjectItem arg0, string arg1, string arg2)
		{
			if(m_BrowseInCodeDiffSizeDelegate != null)
				m_BrowseInCodeDiffSizeDelegate.Invoke(arg0, arg1, arg2);
		}
		/// <summary>
		/// Internal, so only code in this assembly, such as the provider, can create sinks.
		/// </summary>
		internal __CDesignerAnalyzer_SinkHelper()
		{
			m_dwCookie = 0;
			m_MenuPopupAskedDelegate = null;
			m_OperationAskedDelegate = null;
			m_BrowseInCodeAskedDelegate = null;
			m_BrowseInCodeDiffSizeDelegate = null;
		}
	}
	internal sealed partial class __CDesignerAnalyzer_EventProvider:__CDesignerAnalyzer_Event,IDisposable
	{
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Sinks currently advised, in the order they were added; null before the first add and
		/// again after the last one is removed.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
		/// <summary>
		/// Needs m_ConnectionPointContainer, set by the constructor; if FindConnectionPoint fails,
		/// the exception is thrown before either field is assigned, so the next add retries Init.
		/// </summary>
		private void Init()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
			Guid aGuid = new Guid(new byte[] { 
                0x1f, 0x5d, 0x66, 0x99, 0xcd, 0x6a, 0xca, 0x42, 0xaa, 0x78, 0x33, 
                0xeb, 0x98, 0x96, 0xb6, 0xa2
            });
			m_ConnectionPointContainer.FindConnectionPoint(ref aGuid, out pCP);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) pCP;
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}
		public void add_MenuPopupAsked(__CDesignerAnalyzer_MenuPopupAskedEventHandler NewDelegate)
		{
			// Locks this instance, so add and remove calls never change the list and the
			// connection point at the same time.
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
				__CDesignerAnalyzer_SinkHelper aSink = new 
					__CDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				// Advise runs before the sink is stored; if it throws, the list is unchanged and
				// the new sink is dropped.
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				aSink.m_dwCookie = dwCookie;
				aSink.m_MenuPopupAskedDelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_MenuPopupAsked(__CDesignerAnalyzer_MenuPopupAskedEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__CDesignerAnalyzer_SinkHelper aSink = 
							(__CDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						// Only the first sink whose delegate equals the argument is removed;
						// passing a delegate that was never added changes nothing.
						if(aSink.m_MenuPopupAskedDelegate != null &&
							aSink.m_MenuPopupAskedDelegate.Equals(NewDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
							// iCount is the count before RemoveAt. With two sinks, the first
							// removal sees 2 and keeps the connection point; the second sees 1,
							// releases the connection point and nulls both fields.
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
		/// Same add steps as MenuPopupAsked, but the new sink carries only the OperationAsked
		/// delegate.
		/// </summary>
		public void add_OperationAsked(__CDesignerAnalyzer_OperationAskedEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
				__CDesignerAnalyzer_SinkHelper aSink = new 
					__CDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				aSink.m_dwCookie = dwCookie;
				aSink.m_OperationAskedDelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_OperationAsked(__CDesignerAnalyzer_OperationAskedEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__CDesignerAnalyzer_SinkHelper aSink = 
							(__CDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						if(aSink.m_OperationAskedDelegate != null &&
							aSink.m_OperationAskedDelegate.Equals(NewDelegate))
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
		public void add_BrowseInCodeAsked(__CDesignerAnalyzer_BrowseInCodeAskedEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
				__CDesignerAnalyzer_SinkHelper aSink = new 
					__CDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				aSink.m_dwCookie = dwCookie;
				aSink.m_BrowseInCodeAskedDelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_BrowseInCodeAsked(__CDesignerAnalyzer_BrowseInCodeAskedEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__CDesignerAnalyzer_SinkHelper aSink = 
							(__CDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						if(aSink.m_BrowseInCodeAskedDelegate != null &&
							aSink.m_BrowseInCodeAskedDelegate.Equals(NewDelegate))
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
		public void add_BrowseInCodeDiffSize(__CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
				__CDesignerAnalyzer_SinkHelper aSink = new 
					__CDesignerAnalyzer_SinkHelper();
				Int32 dwCookie = 0;
				m_ConnectionPoint.Advise(aSink,out dwCookie);
				aSink.m_dwCookie = dwCookie;
				aSink.m_BrowseInCodeDiffSizeDelegate = NewDelegate;
				m_aEventSinkHelpers.Add(aSink);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_BrowseInCodeDiffSize(__CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler NewDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					Int32 iCount = m_aEventSinkHelpers.Count;
					for(Int32 i = 0; i < iCount; i++)
					{
						__CDesignerAnalyzer_SinkHelper aSink = 
							(__CDesignerAnalyzer_SinkHelper) m_aEventSinkHelpers[i];
						if(aSink.m_BrowseInCodeDiffSizeDelegate != null &&
							aSink.m_BrowseInCodeDiffSizeDelegate.Equals(NewDelegate))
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
		/// The cast throws InvalidCastException when Source does not implement
		/// IConnectionPointContainer; the connection point is not looked up until the first add.
		/// </summary>
		public __CDesignerAnalyzer_EventProvider(Object Source)
		{
			m_ConnectionPointContainer = 
				(System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)Source;
		}
		/// <summary>
		/// GC.SuppressFinalize after the explicit Finalize call keeps the garbage collector from
		/// running the finalizer a second time.
		/// </summary>
		public void Dispose()
		{
			Finalize();
			GC.SuppressFinalize(this);
		}
	}
}
