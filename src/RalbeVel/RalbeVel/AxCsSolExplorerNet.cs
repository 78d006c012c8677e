/*
 * Subscribes .NET delegates to events raised by a COM object through its connection point, and
 * unsubscribes them again. The provider wraps the object passed to its constructor as a connection
 * point container and, on the first add, looks up one connection point by a fixed interface ID.
 * Every add creates its own sink helper, advises it on that connection point and keeps the
 * returned cookie together with the delegate. A remove finds the first helper holding an equal
 * delegate for the same event, unadvises its cookie and, once no helper is left, drops the
 * connection point so the next add looks it up again. All add and remove calls lock on the
 * provider.
 */
using System;
using System.Runtime.InteropServices;

namespace RalbeVel
{
	// encapsulates delegates used in DSolExplorerEvent
	internal interface __DocSolExplorer_Event 
	{
		/// <summary>
		/// One add/remove pair per event; each method takes a delegate of that event's own handler
		/// type, and the provider below implements every pair with the same subscribe and
		/// unsubscribe steps.
		/// </summary>
		void add_NaviPaneHistorySizeChanged (__DocSolExplorer_NaviPaneHistorySizeChangedEventHandler P_1);
		void remove_NaviPaneHistorySizeChanged (__DocSolExplorer_NaviPaneHistorySizeChangedEventHandler P_1);
		void add_NaviPanePopupAsked (__DocSolExplorer_NaviPanePopupAskedEventHandler P_1);
		void remove_NaviPanePopupAsked (__DocSolExplorer_NaviPanePopupAskedEventHandler P_1);
		void add_NaviPaneStartNodeSearch (__DocSolExplorer_NaviPaneStartNodeSearchEventHandler P_1);
		void remove_NaviPaneStartNodeSearch (__DocSolExplorer_NaviPaneStartNodeSearchEventHandler P_1);
		void add_NaviPaneOnKeyDown (__DocSolExplorer_NaviPaneOnKeyDownEventHandler P_1);
		void remove_NaviPaneOnKeyDown (__DocSolExplorer_NaviPaneOnKeyDownEventHandler P_1);
		void add_NaviPaneToggleNodeGrouping (__DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler P_1);
		void remove_NaviPaneToggleNodeGrouping (__DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler P_1);
		void add_NaviPaneNodeDblClicked (__DocSolExplorer_NaviPaneNodeDblClickedEventHandler P_1);
		void remove_NaviPaneNodeDblClicked (__DocSolExplorer_NaviPaneNodeDblClickedEventHandler P_1);
		void add_RefreshAsked (__DocSolExplorer_RefreshAskedEventHandler P_1);
		void remove_RefreshAsked (__DocSolExplorer_RefreshAskedEventHandler P_1);
		void add_AfterLabelEdit (__DocSolExplorer_AfterLabelEditEventHandler P_1);
		void remove_AfterLabelEdit (__DocSolExplorer_AfterLabelEditEventHandler P_1);
		void add_ToolbarButtonClicked (__DocSolExplorer_ToolbarButtonClickedEventHandler P_1);
		void remove_ToolbarButtonClicked (__DocSolExplorer_ToolbarButtonClickedEventHandler P_1);
		void add_RenameAsked (__DocSolExplorer_RenameAskedEventHandler P_1);
		void remove_RenameAsked (__DocSolExplorer_RenameAskedEventHandler P_1);
		void add_DeleteAsked (__DocSolExplorer_DeleteAskedEventHandler P_1);
		void remove_DeleteAsked (__DocSolExplorer_DeleteAskedEventHandler P_1);
		void add_MruPopupAsked (__DocSolExplorer_MruPopupAskedEventHandler P_1);
		void remove_MruPopupAsked (__DocSolExplorer_MruPopupAskedEventHandler P_1);
		void add_MenuPopupAsked (__DocSolExplorer_MenuPopupAskedEventHandler P_1);
		void remove_MenuPopupAsked (__DocSolExplorer_MenuPopupAskedEventHandler P_1);
		void add_NodeClick (__DocSolExplorer_NodeClickEventHandler P_1);
		void remove_NodeClick (__DocSolExplorer_NodeClickEventHandler P_1);
		void add_NodeDblClick (__DocSolExplorer_NodeDblClickEventHandler P_1);
		void remove_NodeDblClick (__DocSolExplorer_NodeDblClickEventHandler P_1);
		void add_NodeCollapsed (__DocSolExplorer_NodeCollapsedEventHandler P_1);
		void remove_NodeCollapsed (__DocSolExplorer_NodeCollapsedEventHandler P_1);
		void add_NodeExpanded (__DocSolExplorer_NodeExpandedEventHandler P_1);
		void remove_NodeExpanded (__DocSolExplorer_NodeExpandedEventHandler P_1);
	}

	// handles event subscription for DSolExplorerEvent
	internal sealed partial class __DocSolExplorer_EventProvider : System.IDisposable , __DocSolExplorer_Event
		{
		/// <summary>
		/// Set once in the constructor and read only by Init, which asks it for the connection
		/// point.
		/// </summary>
		private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// One sink helper per active subscription, in the order they were added; null before the
		/// first add and again after the last helper is removed.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Null until the first add runs Init, and set back to null when the last subscription is
		/// removed; each add tests it to decide whether Init must run.
		/// </summary>
		private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;

		// Private implementation
		private void Init()
		{
			// Init runs inside the caller's lock, so two threads adding at once cannot both look
			// up the connection point.
			System.Runtime.InteropServices.UCOMIConnectionPoint	tmpConnectionPoint = null;
			// Fixed interface ID of the event interface that the container is asked for; it must
			// match the interface the sink helpers implement.
			System.Guid tmpIID				= new System.Guid(0x462A37F9, 0x1F43, 0x448E, 0x98, 0x4E, 0x2F, 0xFF, 0x4C, 0x33, 0x0B, 0xD2);
			// Asks the container for the connection point of that interface; the result comes back
			// through the out parameter.
			m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
			m_ConnectionPoint		= tmpConnectionPoint;	
			// Starts an empty helper list; the add that called Init appends to it right after.
			m_aEventSinkHelpers	= new System.Collections.ArrayList();
		}

				

		// Event Subscription methods
		public void add_NaviPaneHistorySizeChanged(__DocSolExplorer_NaviPaneHistorySizeChangedEventHandler newDelegate)
		{
			// Locking the provider itself serializes every add and remove, so the list, the
			// connection point and the count read in a remove cannot change underneath another
			// call.
			lock(this)
			{
				// Lazy setup: no connection point is looked up until something subscribes, and it
				// is looked up again after the last remove released it.
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				// A new sink per subscription, even when the same delegate is added twice, so each
				// subscription has its own cookie and is removed one at a time.
				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				// The connection point returns a cookie that identifies this one advise and is
				// needed later to unadvise it.
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				// Only this event's delegate field is set on the helper; its other delegate fields
				// stay null, which is how the remove methods tell helpers of different events
				// apart.
				tmpSink.m_NaviPaneHistorySizeChangedDelegate = newDelegate;
				// Recorded only after Advise returns, so if Advise throws, the list is left as it
				// was.
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Unsubscribes one subscription: scans the helpers in order, removes the first whose
		/// NaviPaneHistorySizeChanged delegate equals the given one, and unadvises its cookie. No
		/// match, or no list at all, means nothing happens.
		/// </summary>
		public void remove_NaviPaneHistorySizeChanged(__DocSolExplorer_NaviPaneHistorySizeChangedEventHandler oldDelegate)
		{
			lock(this)
			{
				// A null list, before any add or after the last remove, gives a count of zero so
				// the loop does not run.
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					// The null check skips helpers made for other events; a null oldDelegate never
					// matches, because Equals on a set delegate returns false for null.
					if (tmpSinkHelper.m_NaviPaneHistorySizeChangedDelegate != null && tmpSinkHelper.m_NaviPaneHistorySizeChangedDelegate.Equals(oldDelegate))
					{
						// The loop breaks right after RemoveAt, so the shifted indices of later
						// helpers are never used; a delegate added twice needs two removes.
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						// Unadvise with the cookie saved at add time detaches this one sink from
						// the COM object.
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						// helperCount is the count before the removal: 2 or more means other
						// helpers still exist, so the connection point is kept.
						if (helperCount > 1)
						{
							break;
						}
						// Reached only when the removed helper was the last one (count 1 before
						// removal). Example: add NodeClick, add NodeExpanded, remove NodeClick
						// (count 2, kept), remove NodeExpanded (count 1, both fields nulled); the
						// next add then runs Init again.
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a NaviPanePopupAsked delegate: Init if needed, then a new sink advised on the
		/// connection point with its cookie and the delegate stored.
		/// </summary>
		public void add_NaviPanePopupAsked(__DocSolExplorer_NaviPanePopupAskedEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_NaviPanePopupAskedDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes the first helper whose NaviPanePopupAsked delegate equals oldDelegate,
		/// unadvising its cookie and releasing the connection point if it was the last helper.
		/// </summary>
		public void remove_NaviPanePopupAsked(__DocSolExplorer_NaviPanePopupAskedEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_NaviPanePopupAskedDelegate != null && tmpSinkHelper.m_NaviPanePopupAskedDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a NaviPaneStartNodeSearch delegate on its own sink, which is kept in the list
		/// until a matching remove.
		/// </summary>
		public void add_NaviPaneStartNodeSearch(__DocSolExplorer_NaviPaneStartNodeSearchEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_NaviPaneStartNodeSearchDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removing a NaviPaneStartNodeSearch delegate that was never added leaves the list and the
		/// connection point untouched.
		/// </summary>
		public void remove_NaviPaneStartNodeSearch(__DocSolExplorer_NaviPaneStartNodeSearchEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_NaviPaneStartNodeSearchDelegate != null && tmpSinkHelper.m_NaviPaneStartNodeSearchDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a NaviPaneOnKeyDown delegate; like the other adds, it can look up the
		/// connection point again after an earlier remove nulled it.
		/// </summary>
		public void add_NaviPaneOnKeyDown(__DocSolExplorer_NaviPaneOnKeyDownEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_NaviPaneOnKeyDownDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes one NaviPaneOnKeyDown subscription; helpers for other events stay in the list
		/// because their NaviPaneOnKeyDown field is null.
		/// </summary>
		public void remove_NaviPaneOnKeyDown(__DocSolExplorer_NaviPaneOnKeyDownEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_NaviPaneOnKeyDownDelegate != null && tmpSinkHelper.m_NaviPaneOnKeyDownDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a NaviPaneToggleNodeGrouping delegate on a new sink with its own cookie.
		/// </summary>
		public void add_NaviPaneToggleNodeGrouping(__DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_NaviPaneToggleNodeGroupingDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes the first matching NaviPaneToggleNodeGrouping subscription; a later duplicate of
		/// the same delegate stays advised.
		/// </summary>
		public void remove_NaviPaneToggleNodeGrouping(__DocSolExplorer_NaviPaneToggleNodeGroupingEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_NaviPaneToggleNodeGroupingDelegate != null && tmpSinkHelper.m_NaviPaneToggleNodeGroupingDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a NaviPaneNodeDblClicked delegate with the same lazy Init, Advise and record
		/// steps.
		/// </summary>
		public void add_NaviPaneNodeDblClicked(__DocSolExplorer_NaviPaneNodeDblClickedEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_NaviPaneNodeDblClickedDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes one NaviPaneNodeDblClicked subscription and unadvises its cookie before deciding
		/// whether the connection point is still needed.
		/// </summary>
		public void remove_NaviPaneNodeDblClicked(__DocSolExplorer_NaviPaneNodeDblClickedEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_NaviPaneNodeDblClickedDelegate != null && tmpSinkHelper.m_NaviPaneNodeDblClickedDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a RefreshAsked delegate; the lock makes the null test and Init happen
		/// together with the Advise.
		/// </summary>
		public void add_RefreshAsked(__DocSolExplorer_RefreshAskedEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_RefreshAskedDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes one RefreshAsked subscription; with no helpers recorded, the count is zero and
		/// the call returns at once.
		/// </summary>
		public void remove_RefreshAsked(__DocSolExplorer_RefreshAskedEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_RefreshAskedDelegate != null && tmpSinkHelper.m_RefreshAskedDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes an AfterLabelEdit delegate on a new sink.
		/// </summary>
		public void add_AfterLabelEdit(__DocSolExplorer_AfterLabelEditEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_AfterLabelEditDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes the first AfterLabelEdit helper whose delegate equals oldDelegate.
		/// </summary>
		public void remove_AfterLabelEdit(__DocSolExplorer_AfterLabelEditEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_AfterLabelEditDelegate != null && tmpSinkHelper.m_AfterLabelEditDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a ToolbarButtonClicked delegate; the cookie is stored on the sink so the
		/// matching remove can unadvise it.
		/// </summary>
		public void add_ToolbarButtonClicked(__DocSolExplorer_ToolbarButtonClickedEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_ToolbarButtonClickedDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes one ToolbarButtonClicked subscription; if it was the only helper left, the
		/// connection point and the list are both released.
		/// </summary>
		public void remove_ToolbarButtonClicked(__DocSolExplorer_ToolbarButtonClickedEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_ToolbarButtonClickedDelegate != null && tmpSinkHelper.m_ToolbarButtonClickedDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a RenameAsked delegate on a new sink added to the end of the list.
		/// </summary>
		public void add_RenameAsked(__DocSolExplorer_RenameAskedEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_RenameAskedDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes one RenameAsked subscription, matching by delegate equality rather than by
		/// reference to the sink.
		/// </summary>
		public void remove_RenameAsked(__DocSolExplorer_RenameAskedEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_RenameAskedDelegate != null && tmpSinkHelper.m_RenameAskedDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a DeleteAsked delegate; each call adds one more advise on the connection
		/// point.
		/// </summary>
		public void add_DeleteAsked(__DocSolExplorer_DeleteAskedEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_DeleteAskedDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes one DeleteAsked subscription and its advise.
		/// </summary>
		public void remove_DeleteAsked(__DocSolExplorer_DeleteAskedEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_DeleteAskedDelegate != null && tmpSinkHelper.m_DeleteAskedDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes an MruPopupAsked delegate on a new sink.
		/// </summary>
		public void add_MruPopupAsked(__DocSolExplorer_MruPopupAskedEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_MruPopupAskedDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes the first matching MruPopupAsked subscription.
		/// </summary>
		public void remove_MruPopupAsked(__DocSolExplorer_MruPopupAskedEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_MruPopupAskedDelegate != null && tmpSinkHelper.m_MruPopupAskedDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a MenuPopupAsked delegate on a new sink.
		/// </summary>
		public void add_MenuPopupAsked(__DocSolExplorer_MenuPopupAskedEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_MenuPopupAskedDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes the first matching MenuPopupAsked subscription and unadvises it.
		/// </summary>
		public void remove_MenuPopupAsked(__DocSolExplorer_MenuPopupAskedEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_MenuPopupAskedDelegate != null && tmpSinkHelper.m_MenuPopupAskedDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a NodeClick delegate on a new sink.
		/// </summary>
		public void add_NodeClick(__DocSolExplorer_NodeClickEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_NodeClickDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes the first matching NodeClick subscription.
		/// </summary>
		public void remove_NodeClick(__DocSolExplorer_NodeClickEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_NodeClickDelegate != null && tmpSinkHelper.m_NodeClickDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a NodeDblClick delegate on a new sink.
		/// </summary>
		public void add_NodeDblClick(__DocSolExplorer_NodeDblClickEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_NodeDblClickDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes the first matching NodeDblClick subscription.
		/// </summary>
		public void remove_NodeDblClick(__DocSolExplorer_NodeDblClickEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_NodeDblClickDelegate != null && tmpSinkHelper.m_NodeDblClickDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a NodeCollapsed delegate on a new sink.
		/// </summary>
		public void add_NodeCollapsed(__DocSolExplorer_NodeCollapsedEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_NodeCollapsedDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes the first matching NodeCollapsed subscription.
		/// </summary>
		public void remove_NodeCollapsed(__DocSolExplorer_NodeCollapsedEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_NodeCollapsedDelegate != null && tmpSinkHelper.m_NodeCollapsedDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Subscribes a NodeExpanded delegate on a new sink.
		/// </summary>
		public void add_NodeExpanded(__DocSolExplorer_NodeExpandedEventHandler newDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null) 
				{
					Init();
				}

				__DocSolExplorer_SinkHelper tmpSink = new __DocSolExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
				tmpSink.m_dwCookie							  = tmpCookie;			
				tmpSink.m_NodeExpandedDelegate = newDelegate;
				m_aEventSinkHelpers.Add(tmpSink);
			}
		}
		/// <summary>
		/// Removes the first matching NodeExpanded subscription.
		/// </summary>
		public void remove_NodeExpanded(__DocSolExplorer_NodeExpandedEventHandler oldDelegate)
		{
			lock(this)
			{
				int helperCount = m_aEventSinkHelpers != null ? m_aEventSinkHelpers.Count : 0;
				for (int helperIndex = 0; helperIndex < helperCount; ++ helperIndex)
				{						
					__DocSolExplorer_SinkHelper tmpSinkHelper = (__DocSolExplorer_SinkHelper)m_aEventSinkHelpers[helperIndex];					
					if (tmpSinkHelper.m_NodeExpandedDelegate != null && tmpSinkHelper.m_NodeExpandedDelegate.Equals(oldDelegate))
					{
						m_aEventSinkHelpers.RemoveAt(helperIndex);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (helperCount > 1)
						{
							break;
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
						break;
					}
				}
			}
		}
				
		/// <summary>
		/// Only stores the container; no connection point is looked up and nothing is advised until
		/// the first add.
		/// </summary>
		public __DocSolExplorer_EventProvider(object container)
		{				
			// The cast throws InvalidCastException here if the object does not implement the
			// connection point container interface.
			m_ConnectionPointContainer = (System.Runtime.InteropServices.UCOMIConnectionPointContainer)container;
		}

		/// <summary>
		/// Runs the class's Finalize cleanup directly, then tells the garbage collector not to run
		/// the finalizer again for this object.
		/// </summary>
		public void Dispose()
		{
			Finalize();
			System.GC.SuppressFinalize(this);
		}
	}
}
