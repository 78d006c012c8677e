/*
 * Connects a COM object's outgoing event interface to .NET delegates. Each add_ method wraps one
 * handler in a new sink helper, subscribes it with Advise on one shared connection point, and
 * stores the returned cookie. Each remove_ method finds the matching helper, unsubscribes it by
 * that cookie and drops it. The connection point and the helper list are created together by Init
 * on the first subscription and released together when the last helper goes, so a later
 * subscription looks the connection point up again. All four event kinds share that list and
 * connection point, and every add and remove runs under a lock on this instance.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;
using CalreZo;

namespace CalreZo
{
	internal sealed partial class __CSpChecker_EventProvider : __CSpChecker_Event, IDisposable
	{
		/// <summary>
		/// Reference to the connection point container
		/// </summary>
		private IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Array of all the event sink helpers which hooks to the COM's connection point
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		
		/// <summary>
		/// The connection point maintained for the IID_CSpChecker 
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Looks up the connection point on the container given to the constructor, by the
		/// interface id below, and starts an empty helper list; the add methods call it only while
		/// m_ConnectionPoint is null, which holds before the first subscription and again after the
		/// last one is removed.
		/// </summary>
		private void Init()
		{
			IConnectionPoint pConnectionPoint = null;
			// Interface id of the event interface, built from 16 raw bytes in the layout the
			// Guid(byte[]) constructor expects.
			Guid rGuid = new Guid(new byte[] {
				0xea, 0x0e, 0x12, 0xe7, 0xd8, 0x07, 0xee, 0x44, 
				0xb0, 0x11, 0xf6, 0x8b, 0x23, 0x9b, 0xcc, 0xa5 });
			
			m_ConnectionPointContainer.FindConnectionPoint(ref rGuid, out pConnectionPoint);
			m_ConnectionPoint = (IConnectionPoint)pConnectionPoint;
			// The list is created here rather than in the constructor, so it stays null while no
			// subscription exists; the remove methods use that null to do nothing.
			m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Sink helper is added to the container here.
		/// </summary>
		public void add_CorrectionEnded(__CSpChecker_CorrectionEndedEventHandler CorrectionEndedDelegate)
		{
			// The lock keeps Init, Advise and the list update of concurrent adds and removes from
			// interleaving.
			lock(this)
			{
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				// A new helper and a separate Advise are made on every call, so adding the same
				// delegate twice gives two subscriptions, and two removes are needed to undo them.
				__CSpChecker_SinkHelper SinkHelper = new __CSpChecker_SinkHelper();
				int nCookie = 0;
				// Advise registers the helper with the COM object and yields the cookie that
				// Unadvise needs later; if it throws, the helper never reaches the list.
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				// The add methods set only one delegate field per helper, which is how each
				// remove_ method tells its own helpers apart from those of the other events.
				SinkHelper.m_CorrectionEndedDelegate = CorrectionEndedDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_CorrectionEnded(__CSpChecker_CorrectionEndedEventHandler CorrectionEndedDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					// The count is read before removal; the loop breaks right after the single
					// RemoveAt, so the shrunken list is never indexed past its end.
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__CSpChecker_SinkHelper SinkHelper = (__CSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						// Delegate equality decides the match, and only the first matching helper
						// is removed; if none matches, nothing changes.
						if(null != SinkHelper.m_CorrectionEndedDelegate && SinkHelper.m_CorrectionEndedDelegate.Equals(CorrectionEndedDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							// The helper leaves the list before Unadvise is called with the cookie
							// saved when it was added.
							m_ConnectionPoint.Unadvise(SinkHelper.m_dwCookie);
							// nCount is the size before removal, counted over all four event
							// kinds. The connection point is therefore released only when this was
							// the last helper of any kind. With one SpellAction and one
							// CorrectionEnded helper, the first removal sees 2 and keeps it; the
							// second sees 1 and releases it.
							if(1 >= nCount)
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
		}

		/// <summary>
		/// Sink helper is added to the container here.
		/// </summary>
		public void add_SpellAction(__CSpChecker_SpellActionEventHandler SpellActionDelegate)
		{
			lock(this)
			{
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				__CSpChecker_SinkHelper SinkHelper = new __CSpChecker_SinkHelper();
				int nCookie = 0;
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_SpellActionDelegate = SpellActionDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_SpellAction(__CSpChecker_SpellActionEventHandler SpellActionDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__CSpChecker_SinkHelper SinkHelper = (__CSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						// Same matching rule as remove_CorrectionEnded, applied only to the
						// SpellAction field.
						if(null != SinkHelper.m_SpellActionDelegate && SinkHelper.m_SpellActionDelegate.Equals(SpellActionDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(SinkHelper.m_dwCookie);
							if(1 >= nCount)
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
		}

		/// <summary>
		/// Sink helper is added to the container here.
		/// </summary>
		public void add_SpellMenuPopupAsked(__CSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAskedDelegate)
		{
			lock(this)
			{
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				__CSpChecker_SinkHelper SinkHelper = new __CSpChecker_SinkHelper();
				int nCookie = 0;
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_SpellMenuPopupAskedDelegate = SpellMenuPopupAskedDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_SpellMenuPopupAsked(__CSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAskedDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__CSpChecker_SinkHelper SinkHelper = (__CSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						if(null != SinkHelper.m_SpellMenuPopupAskedDelegate && SinkHelper.m_SpellMenuPopupAskedDelegate.Equals(SpellMenuPopupAskedDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(SinkHelper.m_dwCookie);
							if(1 >= nCount)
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
		}

		/// <summary>
		/// Sink helper is added to the container here.
		/// </summary>
		public void add_SelectInCode(__CSpChecker_SelectInCodeEventHandler SelectInCodeDelegate)
		{
			lock(this)
			{
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				__CSpChecker_SinkHelper SinkHelper = new __CSpChecker_SinkHelper();
				int nCookie = 0;
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_SelectInCodeDelegate = SelectInCodeDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_SelectInCode(__CSpChecker_SelectInCodeEventHandler SelectInCodeDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__CSpChecker_SinkHelper SinkHelper = (__CSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						// Removing a SelectInCode handler can still release the shared connection
						// point when it was the only helper left.
						if(null != SinkHelper.m_SelectInCodeDelegate && SinkHelper.m_SelectInCodeDelegate.Equals(SelectInCodeDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(SinkHelper.m_dwCookie);
							if(1 >= nCount)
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
		}

		/// <summary>
		/// EventProvider constructor. Keeps the reference to the container
		/// </summary>
		public __CSpChecker_EventProvider(object ConnectionPointContainer)
		{
			// Only the container is kept; no connection point is looked up until the first add
			// call. The cast throws InvalidCastException if the object does not implement
			// IConnectionPointContainer.
			m_ConnectionPointContainer = (IConnectionPointContainer)ConnectionPointContainer;
		}

		public void Dispose()
		{
			// Runs this instance's Finalize through reflection, since C# code cannot call it
			// directly, then suppresses finalization so the garbage collector does not run it a
			// second time.
			GetType().GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}

}
