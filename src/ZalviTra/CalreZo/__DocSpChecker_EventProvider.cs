/*
 * Connects a COM object's outgoing event interface to .NET delegates for eight events. Subscribing
 * wraps a handler in a new sink helper, registers it with Advise on one connection point and keeps
 * the cookie; unsubscribing finds the helper by delegate equality, calls Unadvise with that cookie
 * and drops it. Init creates the connection point and the helper list on the first subscription.
 * Both are released and set to null when the last helper of any event is removed, so the next
 * subscription runs Init again. A lock on this instance serializes every add and remove.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;
using CalreZo;

namespace CalreZo
{
	internal sealed partial class __DocSpChecker_EventProvider : __DocSpChecker_Event, IDisposable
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
		/// The connection point maintained for the IID_DocSpChecker 
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Called only while m_ConnectionPoint is null, so it runs on the first subscription and
		/// again after a full release, never while helpers are still registered.
		/// </summary>
		private void Init()
		{
			IConnectionPoint pConnectionPoint = null;
			// Interface id of the event interface, passed as the 16 bytes the Guid(byte[])
			// constructor takes.
			Guid rGuid = new Guid(new byte[] {
				0x9e, 0x33, 0xdf, 0x85, 0x5b, 0x1c, 0x29, 0x4b, 
				0x9f, 0xd8, 0x39, 0x8e, 0xb9, 0x2a, 0xb4, 0x78 });
			
			m_ConnectionPointContainer.FindConnectionPoint(ref rGuid, out pConnectionPoint);
			m_ConnectionPoint = (IConnectionPoint)pConnectionPoint;
			// A fresh list pairs with the fresh connection point; the cookies of helpers
			// registered earlier belonged to a connection point that has already been released.
			m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Sink helper is added to the container here.
		/// </summary>
		public void add_SpellMenuPopupAsked(__DocSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAskedDelegate)
		{
			// Both fields are read and written only inside this lock, so Init cannot run twice for
			// two concurrent first subscribers.
			lock(this)
			{
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				// Each call creates its own helper, even for a delegate already subscribed, so the
				// same handler can be registered more than once.
				__DocSpChecker_SinkHelper SinkHelper = new __DocSpChecker_SinkHelper();
				int nCookie = 0;
				// The helper is passed to the COM object as the sink; the cookie returned here is
				// the only key Unadvise accepts later.
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				// The cookie and delegate are stored only after Advise succeeds, and the helper
				// joins the list last.
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_SpellMenuPopupAskedDelegate = SpellMenuPopupAskedDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_SpellMenuPopupAsked(__DocSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAskedDelegate)
		{
			lock(this)
			{
				// A remove before any add, or after the last helper was released, finds the list
				// null and returns without touching the connection point.
				if(null != m_aEventSinkHelpers)
				{
					// Taken before the loop and never updated; the break after the single removal
					// keeps that stale count harmless.
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__DocSpChecker_SinkHelper SinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						// Helpers made by the other add methods have no SpellMenuPopupAsked
						// delegate set, so the null check skips them before Equals is reached.
						if(null != SinkHelper.m_SpellMenuPopupAskedDelegate && SinkHelper.m_SpellMenuPopupAskedDelegate.Equals(SpellMenuPopupAskedDelegate))
						{
							// Taking the helper out of the list first means it is no longer
							// counted, even if Unadvise throws.
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(SinkHelper.m_dwCookie);
							// A count of 1 before removal means the list is now empty. For
							// example, with a Refresh and a Highlight helper registered, removing
							// either one sees 2 and keeps the connection point.
							if(1 >= nCount)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								// Nulling the list as well as the connection point makes later
								// removes no-ops and makes the next add call Init.
								m_aEventSinkHelpers = null;
							}
							// Only one helper is removed per call; a delegate subscribed twice
							// keeps its second subscription.
							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Sink helper is added to the container here.
		/// </summary>
		public void add_SpellNewAsked(__DocSpChecker_SpellNewAskedEventHandler SpellNewAskedDelegate)
		{
			lock(this)
			{
				// Any add, whatever its event, triggers Init when the shared connection point is
				// absent.
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				__DocSpChecker_SinkHelper SinkHelper = new __DocSpChecker_SinkHelper();
				int nCookie = 0;
				// Every helper, whichever event it serves, is advised on the same connection point
				// and kept in the same list.
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_SpellNewAskedDelegate = SpellNewAskedDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_SpellNewAsked(__DocSpChecker_SpellNewAskedEventHandler SpellNewAskedDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__DocSpChecker_SinkHelper SinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						// Matching compares only the SpellNewAsked field, so a delegate equal to
						// one registered for another event is not removed here.
						if(null != SinkHelper.m_SpellNewAskedDelegate && SinkHelper.m_SpellNewAskedDelegate.Equals(SpellNewAskedDelegate))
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
		public void add_NewFindSpell(__DocSpChecker_NewFindSpellEventHandler NewFindSpellDelegate)
		{
			lock(this)
			{
				// The NewFindSpell subscription follows the same order: Init if needed, then
				// Advise, then store the cookie and delegate, then add to the list.
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				__DocSpChecker_SinkHelper SinkHelper = new __DocSpChecker_SinkHelper();
				int nCookie = 0;
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_NewFindSpellDelegate = NewFindSpellDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_NewFindSpell(__DocSpChecker_NewFindSpellEventHandler NewFindSpellDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__DocSpChecker_SinkHelper SinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						// The search runs from index 0, so with duplicates the earliest
						// registration is removed first.
						if(null != SinkHelper.m_NewFindSpellDelegate && SinkHelper.m_NewFindSpellDelegate.Equals(NewFindSpellDelegate))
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
		public void add_Refresh(__DocSpChecker_RefreshEventHandler RefreshDelegate)
		{
			lock(this)
			{
				// Refresh helpers count toward the shared total that decides when the connection
				// point is released.
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				__DocSpChecker_SinkHelper SinkHelper = new __DocSpChecker_SinkHelper();
				int nCookie = 0;
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_RefreshDelegate = RefreshDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_Refresh(__DocSpChecker_RefreshEventHandler RefreshDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__DocSpChecker_SinkHelper SinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						if(null != SinkHelper.m_RefreshDelegate && SinkHelper.m_RefreshDelegate.Equals(RefreshDelegate))
						{
							// Removal from the list and Unadvise both happen while the lock is
							// still held.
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
		public void add_CollapseAll(__DocSpChecker_CollapseAllEventHandler CollapseAllDelegate)
		{
			lock(this)
			{
				// The lock also covers Init, so a concurrent remove cannot null the connection
				// point between the check and Advise.
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				__DocSpChecker_SinkHelper SinkHelper = new __DocSpChecker_SinkHelper();
				int nCookie = 0;
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_CollapseAllDelegate = CollapseAllDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_CollapseAll(__DocSpChecker_CollapseAllEventHandler CollapseAllDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__DocSpChecker_SinkHelper SinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						if(null != SinkHelper.m_CollapseAllDelegate && SinkHelper.m_CollapseAllDelegate.Equals(CollapseAllDelegate))
						{
							// After RemoveAt the remaining helpers shift down one index, but the
							// loop ends at once, so none is skipped.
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
		public void add_ExpandAll(__DocSpChecker_ExpandAllEventHandler ExpandAllDelegate)
		{
			lock(this)
			{
				// Once the connection point has been released, a new ExpandAll subscription looks
				// it up again through Init.
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				__DocSpChecker_SinkHelper SinkHelper = new __DocSpChecker_SinkHelper();
				int nCookie = 0;
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_ExpandAllDelegate = ExpandAllDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_ExpandAll(__DocSpChecker_ExpandAllEventHandler ExpandAllDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__DocSpChecker_SinkHelper SinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						if(null != SinkHelper.m_ExpandAllDelegate && SinkHelper.m_ExpandAllDelegate.Equals(ExpandAllDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(SinkHelper.m_dwCookie);
							if(1 >= nCount)
							{
								// The connection point is released only here and in the other
								// remove methods, never while a helper of any event is still
								// listed.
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
		public void add_Highlight(__DocSpChecker_HighlightEventHandler HighlightDelegate)
		{
			lock(this)
			{
				// Highlight handlers use the same shared connection point and helper list as the
				// other seven events.
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				__DocSpChecker_SinkHelper SinkHelper = new __DocSpChecker_SinkHelper();
				int nCookie = 0;
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_HighlightDelegate = HighlightDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_Highlight(__DocSpChecker_HighlightEventHandler HighlightDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__DocSpChecker_SinkHelper SinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						// A Highlight delegate that was never added, or was already removed,
						// matches nothing, and the list stays as it was.
						if(null != SinkHelper.m_HighlightDelegate && SinkHelper.m_HighlightDelegate.Equals(HighlightDelegate))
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
		public void add_ClearAll(__DocSpChecker_ClearAllEventHandler ClearAllDelegate)
		{
			lock(this)
			{
				// ClearAll handlers are subscribed in the same way as every other event here.
				if(null == m_ConnectionPoint)
				{
					Init();
				}

				__DocSpChecker_SinkHelper SinkHelper = new __DocSpChecker_SinkHelper();
				int nCookie = 0;
				m_ConnectionPoint.Advise(SinkHelper, out nCookie);
				SinkHelper.m_dwCookie = nCookie;
				SinkHelper.m_ClearAllDelegate = ClearAllDelegate;
				m_aEventSinkHelpers.Add(SinkHelper);
			}
		}

		/// <summary>
		/// Sink helper is removed from the container here.
		/// </summary>
		public void remove_ClearAll(__DocSpChecker_ClearAllEventHandler ClearAllDelegate)
		{
			lock(this)
			{
				if(null != m_aEventSinkHelpers)
				{
					int nCount = m_aEventSinkHelpers.Count;
					for(int i = 0; i < nCount; i++)
					{
						__DocSpChecker_SinkHelper SinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
						// Only the first helper whose ClearAll field equals the given delegate is
						// removed.
						if(null != SinkHelper.m_ClearAllDelegate && SinkHelper.m_ClearAllDelegate.Equals(ClearAllDelegate))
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
		public __DocSpChecker_EventProvider(object ConnectionPointContainer)
		{
			// The constructor does no COM calls; the container is used only later by Init. A
			// non-container object throws InvalidCastException here.
			m_ConnectionPointContainer = (IConnectionPointContainer)ConnectionPointContainer;
		}

		public void Dispose()
		{
			// Reflection reaches this instance's Finalize, which C# code cannot call by name;
			// SuppressFinalize then keeps the garbage collector from running it again.
			GetType().GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}

}
